' Plane and 3-D geometry helpers shared by several point types: area of a closed path split at the
' four lines of an axis-aligned box, winding-angle point-in-polygon tests, polygon centroid,
' trapezoid areas, angle utilities, polar offsets, and node distance and plan-match checks. The
' boundary-area functions close the ring, split its edges at x = Xmax, Xmin and y = Ymax, Ymin
' through Path_Insert_Xintersect, and pass the points to Region_Area and Region_Area_Centroid.
' Every PointInPolygon overload sums GetAngle, which is built from DotProduct, CrossProductLength
' and the module's own Single-precision ATan2. The overload families repeat one body per point
' type, so a change to one usually has to be repeated in its siblings.
Imports System.Math

Partial Module GeometryHelpers

    ''' <summary>
    ''' Returns the absolute area of the closed path P_x/P_y after splitting it at the four boundary
    ''' lines and adjusting its points against them. It also writes the centroid, but only when that
    ''' area is nonzero. An exception anywhere in the body returns 0.
    ''' </summary>
    Public Function Path_Area_WithinBoundaries(ByRef P_x() As Double, ByRef P_y() As Double, ByVal Xmin As Double, ByVal Xmax As Double, ByVal Ymin As Double, ByVal Ymax As Double, ByRef Centroid_x As Double, ByRef centroid_y As Double) As Double
        Dim Post_Area As Double
        Try
            'Localize Array
            Dim Last_Index As Integer = P_x.GetUpperBound(0)

            Dim x() As Double = Nothing
            Dim y() As Double = Nothing
            Array_Copy(P_x, x)
            Array_Copy(P_y, y)

            'Close Array
            Last_Index = x.GetUpperBound(0)
            ' If the first and last points differ, the first point is appended so the ring is
            ' closed. For example, a four-corner square becomes five points whose last equals the
            ' first. A path that is already closed is left as it is.
            If (x(0) <> x(Last_Index)) Or (y(0) <> y(Last_Index)) Then
                ReDim Preserve x(Last_Index + 1)
                ReDim Preserve y(Last_Index + 1)
                Last_Index = Last_Index + 1
                x(Last_Index) = P_x(0)
                y(Last_Index) = P_y(0)
            End If

            'Add Path X point
            Try
                ' Each boundary line gets its own Try, so a failure on one line still lets the
                ' other three be processed.
                Path_Insert_Xintersect(x, y, Xmax)
            Catch ex As Exception
            End Try

            Try
                Path_Insert_Xintersect(x, y, Xmin)
            Catch ex As Exception
            End Try

            Try
                ' Swapping the arrays lets the same x-line routine cut horizontal lines: y is
                ' passed as the coordinate cut at Ymax, and x travels along with it.
                Path_Insert_Xintersect(y, x, Ymax)
            Catch ex As Exception
            End Try

            Try
                Path_Insert_Xintersect(y, x, Ymin)
            Catch ex As Exception
            End Try

            'Adjust all points to the boundaries
            Last_Index = x.GetUpperBound(0)
            Dim i As Integer
            For i = 0 To Last_Index
                x(i) = Max(x(i), Xmax)
            Next
            For i = 0 To Last_Index
                x(i) = Min(x(i), Xmin)
            Next
            For i = 0 To Last_Index
                y(i) = Max(y(i), Ymax)
            Next
            For i = 0 To Last_Index
                y(i) = Min(y(i), Ymin)
            Next

            ' Region_Area is called with False here, while the SlabPoint overload passes True.
            ' Only a nonzero signed area goes on to the centroid. Abs at the end keeps the path's
            ' direction from changing the sign of the result.
            Post_Area = Region_Area(x, y, False)
            'use this since the second option of calculating area defaults to all region flattening
            If Post_Area <> 0 Then
                Call Region_Area_Centroid(x, y, Post_Area, Centroid_x, centroid_y)
            End If
        Catch ex As Exception
            Return 0
        End Try
        Return Math.Abs(Post_Area)
    End Function

    ''' <summary>
    ''' Runs the same closing and splitting steps on a SlabPoint list, but computes no centroid,
    ''' calls Region_Area with True and returns its value without Abs. An empty list makes x(0)
    ''' throw, which the outer Try turns into 0.
    ''' </summary>
    Public Function Path_Area_WithinBoundaries(ByRef Pt As List(Of SlabReinforcement.SlabPoint), ByVal Xmin As Double, ByVal Xmax As Double, ByVal Ymin As Double, ByVal Ymax As Double) As Double
        'Localize Array
        Try
            Dim Last_Index As Integer = Pt.Count - 1
            Dim Post_Area As Double

            Dim x(Last_Index) As Double, y(Last_Index) As Double
            Dim i As Integer
            For i = 0 To Last_Index
                x(i) = Pt(i).X
                y(i) = Pt(i).Y
            Next

            'Close Array
            Last_Index = x.GetUpperBound(0)
            If (x(0) <> x(Last_Index)) Or (y(0) <> y(Last_Index)) Then
                ReDim Preserve x(Last_Index + 1)
                ReDim Preserve y(Last_Index + 1)
                Last_Index = Last_Index + 1
                x(Last_Index) = Pt(0).X
                y(Last_Index) = Pt(0).Y
            End If

            'Add Path X point
            Try
                Path_Insert_Xintersect(x, y, Xmax)
            Catch ex As Exception
            End Try

            Try
                Path_Insert_Xintersect(x, y, Xmin)
            Catch ex As Exception
            End Try

            Try
                Path_Insert_Xintersect(y, x, Ymax)
            Catch ex As Exception
            End Try

            Try
                Path_Insert_Xintersect(y, x, Ymin)
            Catch ex As Exception
            End Try

            'Adjust all points to the boundaries
            Last_Index = x.GetUpperBound(0)
            For i = 0 To Last_Index
                x(i) = Max(x(i), Xmax)
            Next
            For i = 0 To Last_Index
                x(i) = Min(x(i), Xmin)
            Next
            For i = 0 To Last_Index
                y(i) = Max(y(i), Ymax)
            Next
            For i = 0 To Last_Index
                y(i) = Min(y(i), Ymin)
            Next

            'use this since the second option of calculating area defaults to all region flattening
            Post_Area = Region_Area(x, y, True)
            Return Post_Area
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Inserts value into an ascending array and returns its new index, or -1 if nothing was
    ''' inserted. With {1,3,5}, the value 0 goes to index 0, 4 goes to index 2 (between 3 and 5),
    ''' and 6 is appended at index 3. A value equal to an existing entry passes no strict test, so
    ''' the array is left unchanged and -1 comes back. An empty or Nothing array throws on Arr(0),
    ''' which is caught and gives -1.
    ''' </summary>
    Public Function Array_InsertSequenceValue(ByRef Arr() As Double, ByVal value As Double) As Integer
        Array_InsertSequenceValue = -1
        Try
            Dim Last_index As Integer = Arr.GetUpperBound(0)
            Dim minvalue As Double = Arr(0)
            Dim maxvalue As Double = Arr(Last_index)

            If value < minvalue Then
                Array_InsertSequenceValue = 0
                Array_InsertPoint(Arr, value, 0)
                Exit Function
            ElseIf value > maxvalue Then
                Array_InsertSequenceValue = Last_index + 1
                ' Grows the array by one slot so the new maximum can be written at the old length.
                ReDim Preserve Arr(Array_InsertSequenceValue + 1 - 1)
                Arr(Array_InsertSequenceValue) = value
                Exit Function
            End If

            Dim i As Integer = 0
            For i = 1 To Last_index
                If Arr(i) > value And Arr(i - 1) < value Then
                    Array_InsertSequenceValue = i
                    Array_InsertPoint(Arr, value, Array_InsertSequenceValue)
                    Exit Function
                End If
            Next
        Catch ex As Exception
            'do nothing
        End Try
    End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Winding-angle test. For each edge, GetAngle gives the signed angle at (x, y) between the
    ''' edge's two ends; the sum is about ±2π inside and about 0 outside, so comparing |Sum| with π
    ''' absorbs Single rounding. With the unit square, (0.5, 0.5) adds four quarter turns (2π) and
    ''' gives True, while (2, 0.5) sums to 0 and gives False. The first term closes the polygon from
    ''' the last vertex to the first, and a repeated closing vertex only adds a zero angle. An empty
    ''' input throws, since there is no Try.
    ''' </summary>
    Public Function PointInPolygon(ByVal Pts() As GraphDrawing2.DataPoint, ByVal x As Single, ByVal y As Single) As Boolean
        Dim Count As Integer = Pts.Length - 1
        Dim i As Integer, Sum As Single
        Sum = GetAngle(Pts(Count).X, Pts(Count).Y, x, y, Pts(0).X, Pts(0).Y)
        For i = 0 To Count - 1
            Sum += GetAngle(Pts(i).X, Pts(i).Y, x, y, Pts(i + 1).X, Pts(i + 1).Y)
        Next

        Return (Math.Abs(Sum) > PI)

    End Function

    ''' <summary>
    ''' Same winding sum over a DataPoint list. Double coordinates are narrowed to Single when
    ''' passed to GetAngle, so very large coordinates lose precision.
    ''' </summary>
    Public Function PointInPolygon(ByRef Pts As List(Of GraphDrawing2.DataPoint), ByVal x As Double, ByVal y As Double) As Boolean
        Dim Count As Integer = Pts.Count - 1
        Dim i As Integer, Sum As Single
        Sum = GetAngle(Pts(Count).X, Pts(Count).Y, x, y, Pts(0).X, Pts(0).Y)
        For i = 0 To Count - 1
            Sum += GetAngle(Pts(i).X, Pts(i).Y, x, y, Pts(i + 1).X, Pts(i + 1).Y)
        Next

        Return (Math.Abs(Sum) > PI)

    End Function
    ''' <summary>
    ''' Same test for an sNodeCl list, through its lowercase x/y members.
    ''' </summary>
    Public Function PointInPolygon(ByRef Pts As List(Of HelixPile.sNodeCl), ByVal x As Double, ByVal y As Double) As Boolean
        Dim Count As Integer = Pts.Count - 1
        Dim i As Integer, Sum As Single
        Sum = GetAngle(Pts(Count).x, Pts(Count).y, x, y, Pts(0).x, Pts(0).y)
        For i = 0 To Count - 1
            Sum += GetAngle(Pts(i).x, Pts(i).y, x, y, Pts(i + 1).x, Pts(i + 1).y)
        Next

        Return (Math.Abs(Sum) > PI)

    End Function
    ''' <summary>
    ''' Same test for a list of NodeTools.Node.
    ''' </summary>
    Public Function PointInPolygon(ByRef Pts As List(Of NodeTools.Node), ByVal x As Double, ByVal y As Double) As Boolean
        Dim Count As Integer = Pts.Count - 1
        Dim i As Integer, Sum As Single
        Sum = GetAngle(Pts(Count).X, Pts(Count).Y, x, y, Pts(0).X, Pts(0).Y)
        For i = 0 To Count - 1
            Sum += GetAngle(Pts(i).X, Pts(i).Y, x, y, Pts(i + 1).X, Pts(i + 1).Y)
        Next

        Return (Math.Abs(Sum) > PI)

    End Function
    ''' <summary>
    ''' Same test for a list of SlabPoint.
    ''' </summary>
    Public Function PointInPolygon(ByRef Pts As List(Of SlabReinforcement.SlabPoint), ByVal x As Double, ByVal y As Double) As Boolean
        Dim Count As Integer = Pts.Count - 1
        Dim i As Integer, Sum As Single
        Sum = GetAngle(Pts(Count).X, Pts(Count).Y, x, y, Pts(0).X, Pts(0).Y)
        For i = 0 To Count - 1
            Sum += GetAngle(Pts(i).X, Pts(i).Y, x, y, Pts(i + 1).X, Pts(i + 1).Y)
        Next

        Return (Math.Abs(Sum) > PI)

    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    Public Function PointInPolygon(ByRef Pts_x() As Double, ByRef Pts_y() As Double, ByVal x As Double, ByVal y As Double) As Boolean
        ' On an array, Count equals its length. Pts_y needs at least as many entries as Pts_x.
        Dim Count As Integer = Pts_x.Count - 1
        Dim i As Integer, Sum As Single
        Sum = GetAngle(Pts_x(Count), Pts_y(Count), x, y, Pts_x(0), Pts_y(0))
        For i = 0 To Count - 1
            Sum += GetAngle(Pts_x(i), Pts_y(i), x, y, Pts_x(i + 1), Pts_y(i + 1))
        Next

        Return (Math.Abs(Sum) > PI)

    End Function

    ''' <summary>
    ''' Same test for parallel List(Of Double) coordinates.
    ''' </summary>
    Public Function PointInPolygon(ByRef Pts_x As List(Of Double), ByRef Pts_y As List(Of Double), ByVal x As Double, ByVal y As Double) As Boolean
        Dim Count As Integer = Pts_x.Count - 1
        Dim i As Integer, Sum As Single
        Sum = GetAngle(Pts_x(Count), Pts_y(Count), x, y, Pts_x(0), Pts_y(0))
        For i = 0 To Count - 1
            Sum += GetAngle(Pts_x(i), Pts_y(i), x, y, Pts_x(i + 1), Pts_y(i + 1))
        Next

        Return (Math.Abs(Sum) > PI)

    End Function


    ''' <summary>
    ''' Centroid by the shoelace formula. Each edge adds its cross term x1*y2 − x2*y1 to dblArea
    ''' (twice the signed area) and weighted terms to dblSumX and dblSumY; dividing by 3*dblArea
    ''' equals the usual 1/(6A). For (0,0),(1,0),(1,1),(0,1): dblArea = 2, dblSumX = 3 and dblSumY =
    ''' 3, giving (0.5, 0.5). Nothing or an empty list leaves (0, 0), one point is returned as it
    ''' is, and two points give their midpoint.
    ''' </summary>
    Public Sub PolygonCentroid(ByVal pPolygon As List(Of GraphDrawing2.DataPoint), ByRef pdblX As Double, ByRef pdblY As Double)
        pdblX = 0 : pdblY = 0
        Dim N As Integer = If(pPolygon Is Nothing, 0, pPolygon.Count)
        If N = 0 Then
            Exit Sub
        ElseIf N = 1 Then
            pdblX = pPolygon(0).X : pdblY = pPolygon(0).Y
            Exit Sub
        ElseIf N = 2 Then
            pdblX = 1 / 2 * (pPolygon(0).X + pPolygon(1).X)
            pdblY = 1 / 2 * (pPolygon(0).Y + pPolygon(1).Y)
            Exit Sub
        End If
        Dim dblArea = 0.0#, dblSumX = 0.0#, dblSumY = 0.0#
        For i = 0 To N - 1
            ' Mod N wraps the last vertex back to the first, so the ring closes without the caller
            ' repeating the first point; a repeated one only adds a zero term.
            Dim j = (i + 1) Mod N
            Dim x1 = pPolygon(i).X : Dim y1 = pPolygon(i).Y
            Dim x2 = pPolygon(j).X : Dim y2 = pPolygon(j).Y
            Dim Area = x1 * y2 - x2 * y1
            dblArea += Area
            dblSumX += (x1 + x2) * Area
            dblSumY += (y1 + y2) * Area
        Next

        Const Epsilon As Double = 0.0000001
        ' Collinear or coincident points make dblArea near zero, and dividing by it would blow up.
        If Math.Abs(dblArea) < Epsilon Then
            ' Polygon has no area: use the mean of its points
            Dim SumX As Double = 0 : Dim SumY As Double = 0
            For Each tPoint As GraphDrawing2.DataPoint In pPolygon
                SumX += tPoint.X
                SumY += tPoint.Y
            Next
            pdblX = SumX / N : pdblY = SumY / N
            Exit Sub
        End If
        pdblX = dblSumX / (3 * dblArea)
        pdblY = dblSumY / (3 * dblArea)
    End Sub

    ''' <summary>
    ''' Signed trapezoid area between the segment and the x axis. For example, (0,1)→(2,3) gives
    ''' 0.5*4*2 = 4, and the reverse direction gives −4, so summing over a closed path yields its
    ''' signed area.
    ''' </summary>
    Public Function AreaUnderLineSegment(ByRef x_i As Double, ByRef y_i As Double, ByRef x_i1 As Double, ByRef y_i1 As Double) As Double
        Return 1 / 2 * (y_i1 + y_i) * (x_i1 - x_i)
    End Function

    Public Function AreaUnderLineSegment(ByRef x_i As Double, ByRef y_i As Double, ByRef x_i1 As Double, ByRef y_i1 As Double, ByVal b_Absolute As Boolean) As Double
        ' True drops the sign; False defers to the signed overload.
        If b_Absolute = True Then
            Return Math.Abs(1 / 2 * (y_i1 + y_i) * (x_i1 - x_i))
        Else
            Return AreaUnderLineSegment(x_i, y_i, x_i1, y_i1)
        End If
    End Function
    ''' <summary>
    ''' Quadrant-aware arctangent in Single. It takes |atan(Y/X)| in [0, π/2], mirrors it to π − ret
    ''' when X &lt; 0 and negates it when Y &lt; 0, so results lie in (−π, π]. For Y = −1, X = −1
    ''' the steps give π/4, then 3π/4, then −3π/4. |X| below 1e-6 counts as vertical: π/2, or −π/2
    ''' when Y &lt; 0. Y = 0 with X &lt; 0 gives π.
    ''' </summary>
    Public Function ATan2(ByVal Y As Single, ByVal X As Single) As Single
        ' calculate atan using atan on range [0,pi/2]
        Dim ret As Single
        If Math.Abs(X) < 0.000001 Then
            ret = PI / 2
        Else
            ret = CSng(Math.Abs(Math.Atan(Y / X)))
        End If
        ' adjust for quadrant
        ' 2 & 3
        If X < 0 Then
            ret = PI - ret
        End If
        ' 3 & 4
        If Y < 0 Then
            ret = -ret
        End If
        ATan2 = ret
    End Function
    ''' <summary>
    ''' Signed angle at pt1 from the vector toward pt to the vector toward pt2, from ATan2(cross,
    ''' dot); it is positive for a counterclockwise turn. For pt = (1,0), pt1 = (0,0), pt2 = (0,1):
    ''' cross is 1 and dot is 0, giving π/2.
    ''' </summary>
    Public Function GetAngle(ByVal ptX As Single, ByVal ptY As Single, ByVal pt1X As Single, ByVal pt1Y As Single, ByVal pt2X As Single, ByVal pt2Y As Single) As Single
        Dim dotProductValue As Single = DotProduct(ptX, ptY, pt1X, pt1Y, pt2X, pt2Y)
        Return ATan2(CrossProductLength(ptX, ptY, pt1X, pt1Y, pt2X, pt2Y), dotProductValue)
    End Function

    ''' <summary>
    ''' |a||b|cos of the angle between pt − pt1 and pt2 − pt1; its sign says whether the angle is
    ''' under a right angle.
    ''' </summary>
    Private Function DotProduct(ByVal ptX As Single, ByVal ptY As Single, ByVal pt1X As Single, ByVal pt1Y As Single, ByVal pt2X As Single, ByVal pt2Y As Single) As Single
        Dim ax As Single = ptX - pt1X
        Dim ay As Single = ptY - pt1Y
        Dim bx As Single = pt2X - pt1X
        Dim by As Single = pt2Y - pt1Y
        Return ax * bx + ay * by
    End Function

    ''' <summary>
    ''' z component of (pt − pt1) × (pt2 − pt1), equal to |a||b|sin of the angle; its sign gives the
    ''' turn direction.
    ''' </summary>
    Public Function CrossProductLength(ByVal ptX As Single, ByVal ptY As Single, ByVal pt1X As Single, ByVal pt1Y As Single, ByVal pt2X As Single, ByVal pt2Y As Single) As Single
        Dim ax As Single = ptX - pt1X
        Dim ay As Single = ptY - pt1Y
        Dim bx As Single = pt2X - pt1X
        Dim by As Single = pt2Y - pt1Y
        Return ax * by - ay * bx
    End Function

    ''' <summary>
    ''' Vect1 and Vect2 are direction angles in radians, turned into unit vectors about the origin.
    ''' The result is the signed turn from the first to the second, wrapped into (−π, π]. For 0 and
    ''' 3π/2: cross is −1 and dot is 0, giving −π/2.
    ''' </summary>
    Public Function GetAngleFromVectors(ByRef Vect1 As Double, ByRef Vect2 As Double) As Single
        Dim Dot As Single = DotProduct(Math.Cos(Vect1), Math.Sin(Vect1), 0, 0, Math.Cos(Vect2), Math.Sin(Vect2))
        Return ATan2(CrossProductLength(Math.Cos(Vect1), Math.Sin(Vect1), 0, 0, Math.Cos(Vect2), Math.Sin(Vect2)), Dot)
    End Function

    Public Function ToRadians(ByRef a As Double) As Double
        Return a * Math.PI / 180
    End Function
    Public Function ArcCos(ByRef a As Double) As Double
        ' Arccosine through arctangent: 2*atan(1) is π/2. For a = 0.5, atan(−0.577) = −π/6, plus
        ' π/2 gives π/3. At a = 1, the division gives −Infinity and the result is 0. |a| > 1 gives
        ' NaN from the square root.
        Return Math.Atan(-a / Math.Sqrt(-a * a + 1)) + 2 * Math.Atan(1)
    End Function
    Public Function DEG(ByRef a As Double) As Double
        Return a * 180 / Math.PI
    End Function
    Public Function TangentOfTwoCircles(ByRef x0 As Double, ByRef y0 As Double, ByRef x1 As Double, ByRef y1 As Double, ByRef x_latitude As Double, ByRef y_latitude As Double) As Boolean
        Dim Result As Boolean
        Dim a_angle As Double
        Dim b_tangent As Double
        Dim d_longitude As Double

        ' These two checks return False when the span x1 − y1..x1 + y1 lies within x0 − y0..x0 +
        ' y0, or the other way round. Otherwise the formulas below write x_latitude and
        ' y_latitude, and Result = 1 converts to True.
        If (x0 - y0 <= x1 - y1) And (x0 + y0 >= x1 + y1) Then Return False
        If (x1 - y1 <= x0 - y0) And (x1 + y1 >= x0 + y0) Then Return False

        Try
            Dim Temp As Double
            Temp = (y1 - y0) / (x1 - x0)
            a_angle = Math.PI - ArcCos(Temp)

            b_tangent = -Math.Cos(a_angle) / Math.Sin(a_angle)
            d_longitude = y0 * Math.Sin(a_angle) + Math.Cos(a_angle) * (x0 + y0 * Math.Cos(a_angle)) / Math.Sin(a_angle)
            x_latitude = b_tangent
            y_latitude = d_longitude
            Result = 1
        Catch ex As Exception
            Result = False
        End Try

        Return Result

    End Function
    ''' <summary>
    ''' Works with a circle of radius DiameterMin centred on (x1, y1) and the point (x0, y0), and
    ''' returns a slope in y_latitude. When x0 lies strictly within x1 ± DiameterMin, y_Latitude0
    ''' and y_Latitude1 are the circle's upper and lower y at x0. A point exactly on either one
    ''' takes FindAnglefromX's angle less a quarter turn as the slope. A point strictly between them
    ''' returns False and leaves y_latitude unwritten.
    ''' </summary>
    Public Function TangentOfPointToCircle(ByRef x0 As Double, ByRef y0 As Double, ByRef x1 As Double, ByRef y1 As Double, ByRef DiameterMin As Double, ByRef y_latitude As Double) As Boolean
        Dim a_angle As Double

        TangentOfPointToCircle = False

        If (x0 > x1 - DiameterMin And x0 < x1 + DiameterMin) Then
            Dim y_Latitude0 As Object = (Math.Sqrt(Math.Pow(DiameterMin, 2) - Math.Pow(x0 - x1, 2)) + y1)
            Dim y_Latitude1 As Object = (-Math.Sqrt(Math.Pow(DiameterMin, 2) - Math.Pow(x0 - x1, 2)) + y1)
            If (y0 = y_Latitude0) Then
                a_angle = FindAnglefromX(x0, y0, x1, y1)
                a_angle = a_angle - Math.PI / 2
                y_latitude = Math.Tan(a_angle)
                TangentOfPointToCircle = True
                Exit Function
            End If
            If (y0 = y_Latitude1) Then
                a_angle = FindAnglefromX(x0, y0, x1, y1)
                a_angle = a_angle - Math.PI / 2
                y_latitude = Math.Tan(a_angle)
                TangentOfPointToCircle = True
                Exit Function
            End If
            If (y0 < y_Latitude0) And (y0 > y_Latitude1) Then
                Exit Function
            End If
        End If

        ' For the remaining points, R_side is the distance from the point to the centre, beta =
        ' asin(radius/distance) and gamma = asin((x1 − x0)/distance). Their sum less π/2 is turned
        ' into a slope with Tan.
        Dim b_length As Double = x1 - x0 'tangent
        Dim R_side As Double = Math.Sqrt(Math.Pow(b_length, 2) + Math.Pow(y0 - y1, 2)) 'hypothenuse
        Dim beta As Double = Math.Asin(DiameterMin / R_side)
        Dim gamma As Double = Math.Asin(b_length / R_side)
        a_angle = beta + gamma - Math.PI / 2
        y_latitude = Math.Tan(a_angle)
        Return True

    End Function

    ''' <summary>
    ''' Offsets SourceNode by R_Distance along a plan angle alpha (from +X toward +Y) and an
    ''' elevation angle beta. The angles are degrees unless RadToRise_Batter is True, in which case
    ''' they are used as radians. The horizontal reach is |R·cos b| and Z changes by R·sin b. For R
    ''' = 10, alpha = 90° and beta = 0: X is unchanged, Y gains 10 and Z is unchanged.
    ''' </summary>
    Public Function Return_NodeFromPolarRotation(ByRef SourceNode As NodeTools.Node, ByRef R_Distance As Double, ByRef Rotation_Alpha As Double, ByRef Rotation_Beta As Double, ByVal RadToRise_Batter As Boolean) As NodeTools.Node

        Dim inputNode As NodeTools.Node = SourceNode
        ' Turns angles given in degrees into the radians that Cos and Sin take.
        Const LC_DEGREE_TO_RAD As Double = Math.PI / 180.0#
        Dim a = Rotation_Alpha
        Dim b = Rotation_Beta
        If (Not RadToRise_Batter) Then
            a *= LC_DEGREE_TO_RAD
            b *= LC_DEGREE_TO_RAD
        End If
        Dim R = Math.Abs(R_Distance * Math.Cos(b))

        inputNode.X = SourceNode.X + R * Math.Cos(a)
        inputNode.Y = SourceNode.Y + R * Math.Sin(a)
        inputNode.Z = SourceNode.Z + R_Distance * Math.Sin(b)

        Return inputNode

    End Function


    ''' <summary>
    ''' Makes an estimate because it does not take into consideration Z or XY rotation
    ''' </summary>
    Public Function NodesMatchPlan(ByRef a As NodeTools.Node, ByRef b As NodeTools.Node, Optional ByVal ZeroDifferentialRound As Boolean = False) As Boolean
        ' Only X and Y are compared; Z is ignored. Comparison is exact by default. With
        ' ZeroDifferentialRound, each coordinate is first rounded to 2 decimals (Math.Round rounds
        ' halves to even), so 2.341 and 2.344 match, but 2.344 and 2.346 (2.34 against 2.35)
        ' don't, although they are closer.
        If (Not ZeroDifferentialRound) Then
            If (a.X = b.X And a.Y = b.Y) Then
                Return True
            Else
                Return False
            End If
        Else
            If (Math.Round(a.X, 2) = Math.Round(b.X, 2) And Math.Round(a.Y, 2) = Math.Round(b.Y, 2)) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Same plan match for SlabPoint pairs.
    ''' </summary>
    Public Function NodesMatchPlan(ByRef a As SlabReinforcement.SlabPoint, ByRef b As SlabReinforcement.SlabPoint, Optional ByVal ZeroDifferentialRound As Boolean = False) As Boolean
        If (Not ZeroDifferentialRound) Then
            If (a.X = b.X And a.Y = b.Y) Then
                Return True
            Else
                Return False
            End If
        Else
            If (Math.Round(a.X, 2) = Math.Round(b.X, 2) And Math.Round(a.Y, 2) = Math.Round(b.Y, 2)) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Mixed overload: a Vertex's lowercase x/y against a Node's X/Y, with the same rules.
    ''' </summary>
    Public Function NodesMatchPlan(ByRef a As DeepExLink.Vertex, ByRef b As NodeTools.Node, Optional ByVal ZeroDifferentialRound As Boolean = False) As Boolean
        If (Not ZeroDifferentialRound) Then
            If (a.x = b.X And a.y = b.Y) Then
                Return True
            Else
                Return False
            End If
        Else
            If (Math.Round(a.x, 2) = Math.Round(b.X, 2) And Math.Round(a.y, 2) = Math.Round(b.Y, 2)) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Same plan match for Vertex pairs.
    ''' </summary>
    Public Function NodesMatchPlan(ByRef a As DeepExLink.Vertex, ByRef b As DeepExLink.Vertex, Optional ByVal ZeroDifferentialRound As Boolean = False) As Boolean
        If (Not ZeroDifferentialRound) Then
            If (a.x = b.x And a.y = b.y) Then
                Return True
            Else
                Return False
            End If
        Else
            If (Math.Round(a.x, 2) = Math.Round(b.x, 2) And Math.Round(a.y, 2) = Math.Round(b.y, 2)) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Same plan match for DataPoint pairs.
    ''' </summary>
    Public Function NodesMatchPlan(ByRef a As GraphDrawing2.DataPoint, ByRef b As GraphDrawing2.DataPoint, Optional ByVal ZeroDifferentialRound As Boolean = False) As Boolean
        If (Not ZeroDifferentialRound) Then
            If (a.X = b.X And a.Y = b.Y) Then
                Return True
            Else
                Return False
            End If
        Else
            If (Math.Round(a.X, 2) = Math.Round(b.X, 2) And Math.Round(a.Y, 2) = Math.Round(b.Y, 2)) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Same plan match for sNodeCl pairs.
    ''' </summary>
    Public Function NodesMatchPlan(ByRef a As HelixPile.sNodeCl, ByRef b As HelixPile.sNodeCl, Optional ByVal ZeroDifferentialRound As Boolean = False) As Boolean
        If (Not ZeroDifferentialRound) Then
            If (a.x = b.x And a.y = b.y) Then
                Return True
            Else
                Return False
            End If
        Else
            If (Math.Round(a.x, 2) = Math.Round(b.x, 2) And Math.Round(a.y, 2) = Math.Round(b.y, 2)) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Straight 3-D Euclidean distance; the overloads below differ only in point type.
    ''' </summary>
    Public Function Node_Distance(ByRef a As NodeTools.Node, ByRef b As NodeTools.Node) As Double
        Return Math.Sqrt(Math.Pow(b.X - a.X, 2) + Math.Pow(b.Y - a.Y, 2) + Math.Pow(b.Z - a.Z, 2))
    End Function

    Public Function Node_Distance(ByRef a As DeepExLink.Vertex, ByRef b As DeepExLink.Vertex) As Double
        Return Math.Sqrt(Math.Pow(b.x - a.x, 2) + Math.Pow(b.y - a.y, 2) + Math.Pow(b.z - a.z, 2))
    End Function
    Public Function Node_Distance(ByRef a As SlabReinforcement.SlabPoint, ByRef b As SlabReinforcement.SlabPoint) As Double
        Return Math.Sqrt(Math.Pow(b.X - a.X, 2) + Math.Pow(b.Y - a.Y, 2) + Math.Pow(b.Z - a.Z, 2))
    End Function
    ''' <summary>
    ''' a.Z holds several elevations. zIndex is clamped into 0..upper bound, so an out-of-range
    ''' index picks the nearest end: with three layers, zIndex 5 uses Z(2) and −1 uses Z(0). An
    ''' exception, such as an empty or Nothing Z array, is caught and the function returns the
    ''' Double default 0.
    ''' </summary>
    Public Function Node_Distance(ByRef a As NodeWithLayers, ByRef b As NodeTools.Node, ByRef zIndex As Integer) As Double
        Dim zLastIndex As Integer
        Try

            zLastIndex = Min(a.Z.GetUpperBound(0), zIndex)
            zLastIndex = Max(zLastIndex, 0)
            Return Math.Sqrt(Math.Pow(b.X - a.X, 2) + Math.Pow(b.Y - a.Y, 2) + Math.Pow(b.Z - a.Z(zLastIndex), 2))

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Each node's index is clamped against its own Z array (the _A index uses b's bounds, the _B
    ''' index uses a's). When the array lengths differ, the two elevations can come from different
    ''' positions.
    ''' </summary>
    Public Function Node_Distance(ByRef a As NodeWithLayers, ByRef b As NodeWithLayers, ByRef zIndex As Integer) As Double
        Dim zLastIndex_A As Integer, zLastIndex_B As Integer
        Try
            zLastIndex_A = Min(b.Z.GetUpperBound(0), zIndex)
            zLastIndex_A = Max(zLastIndex_A, 0)

            zLastIndex_B = Min(a.Z.GetUpperBound(0), zIndex)
            zLastIndex_B = Max(zLastIndex_B, 0)
            Node_Distance = Math.Sqrt(Math.Pow(b.X - a.X, 2) + Math.Pow(b.Y - a.Y, 2) + Math.Pow(b.Z(zLastIndex_A) - a.Z(zLastIndex_B), 2))

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Mirror of the overload above, with the layered node as b.
    ''' </summary>
    Public Function Node_Distance(ByRef a As NodeTools.Node, ByRef b As NodeWithLayers, ByRef zIndex As Integer) As Double
        Dim zLastIndex As Integer
        Try
            zLastIndex = Min(b.Z.GetUpperBound(0), zIndex)
            zLastIndex = Max(zLastIndex, 0)
            Return Math.Sqrt(Math.Pow(b.X - a.X, 2) + Math.Pow(b.Y - a.Y, 2) + Math.Pow(b.Z(zLastIndex) - a.Z, 2))

        Catch ex As Exception

        End Try
    End Function
    Public Function Node_Distance(ByRef a As HelixPile.sNodeCl, ByRef b As HelixPile.sNodeCl) As Double
        Return Math.Sqrt(Math.Pow(b.x - a.x, 2) + Math.Pow(b.y - a.y, 2) + Math.Pow(b.z - a.z, 2))
    End Function
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Plan distance: Z is ignored, so nodes stacked vertically are at distance 0.
    ''' </summary>
    Public Function Node_DistancePlan(ByRef a As SlabReinforcement.SlabPoint, ByRef b As SlabReinforcement.SlabPoint) As Double
        Return Math.Sqrt(Math.Pow(b.X - a.X, 2) + Math.Pow(b.Y - a.Y, 2))
    End Function
    Public Function Node_DistancePlan(ByRef a As NodeTools.Node, ByRef b As NodeTools.Node) As Double
        Return Math.Sqrt(Math.Pow(b.X - a.X, 2) + Math.Pow(b.Y - a.Y, 2))
    End Function
    Public Function Node_DistancePlan(ByRef a As HelixPile.sNodeCl, ByRef b As HelixPile.sNodeCl) As Double
        Return Math.Sqrt(Math.Pow(b.x - a.x, 2) + Math.Pow(b.y - a.y, 2))
    End Function


End Module
