' Computes where segments cross circles, the angle of a point as seen from an origin, circles
' through three points, perpendicular feet on lines, and the Y values where a vertical line
' crosses a polyline, with comparison and arithmetic values read by index from BinaryResources.
' FindAnglefromX is the core angle routine: its typed overloads unpack coordinates and pass the
' target first and the origin second, and both Circle_InterLine overloads and
' FindAngle_From3Points call it to turn points into angles. The projection helpers all reach the
' Y-first FindProjectionPointToLine, and the segment checks then compare Node_DistancePlan results
' against Node_Distance. Results go back mostly through ByRef parameters, with a Boolean or Double
' return reporting the outcome.
Partial Module GeometryHelpers

    ''' <summary>
    ''' Finds one crossing of the segment (x1,y1)-(x2,y2) with the circle and writes it to interX,
    ''' interY and interAngle. When several branches match, each later one overwrites the earlier
    ''' result, so only the last match is returned. y1 is ByVal while the other inputs are ByRef,
    ''' but the function writes only to the three inter outputs.
    ''' </summary>
    Public Function Circle_InterLine(ByRef x1 As Double, ByVal y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef centerX As Double, ByRef centerY As Double, ByRef radius As Double, ByRef interX As Double, ByRef interY As Double, ByRef interAngle As Double) As Boolean
        ' found starts from one resource lookup and every successful branch sets it from another,
        ' and the quadratic step further down runs only if found is still False at that point.
        Dim found As Boolean = BinaryResources.GetInt(1) <> 0
        Dim slope As Double
        Dim edgeX As Double, crossY As Double, quadA As Double, quadB As Double, quadC As Double, shift As Double
        Dim root1 As Double, root2 As Double
        ' A vertical segment has no finite slope, so the circle's leftmost and rightmost X values
        ' and the crossing at x = x1 are tested directly instead of through the quadratic.
        If x2 = x1 Then
            edgeX = centerX - radius
            ' Touch at the circle's leftmost X: the segment must span centerY, tested in whichever
            ' order y1 and y2 run. Only interY and interAngle are written here, and interX keeps
            ' the value the caller passed in.
            If edgeX = x1 Then
                If y1 < y2 Then
                    ' Each half of the test turns a comparison into 1 or 0 and compares it with a
                    ' resource integer; And, unlike AndAlso, evaluates both halves.
                    If If(Not (y1 <= centerY), 1, 0) = BinaryResources.GetInt(1) And If(Not (centerY <= y2), 1, 0) = BinaryResources.GetInt(1) Then
                        interY = centerY
                        interAngle = BinaryResources.GetDouble(10)
                        found = BinaryResources.GetInt(0) <> 0
                    End If
                ElseIf If(Not (y2 <= centerY), 1, 0) = BinaryResources.GetInt(1) And If(Not (centerY <= y1), 1, 0) = BinaryResources.GetInt(1) Then
                    interY = centerY
                    interAngle = BinaryResources.GetDouble(10)
                    found = BinaryResources.GetInt(0) <> 0
                End If
            End If
            ' The line lies to the right of the left edge, and crossY is centerY minus the root
            ' term, so only that one crossing at x = x1 is considered, kept if it is inside the
            ' segment's Y range. If x1 is past the right edge the radicand is negative and
            ' Math.Sqrt returns NaN.
            If edgeX < x1 Then
                crossY = centerY - Math.Sqrt(Math.Pow(radius, BinaryResources.GetDouble(11)) - Math.Pow(x1 - centerX, BinaryResources.GetDouble(11)))
                If If(Not (crossY <= Math.Max(y1, y2)), 1, 0) = BinaryResources.GetInt(1) And If(Not (crossY >= Math.Min(y1, y2)), 1, 0) = BinaryResources.GetInt(1) Then
                    interY = crossY
                    interX = x1
                    found = BinaryResources.GetInt(0) <> 0
                End If
            End If
            ' edgeX is reused for the rightmost X, so this block and the next one test the right
            ' side.
            edgeX = centerX + radius
            If edgeX = x1 Then
                If y1 < y2 Then
                    If If(Not (y1 <= centerY), 1, 0) = BinaryResources.GetInt(1) And If(Not (centerY <= y2), 1, 0) = BinaryResources.GetInt(1) Then
                        interY = centerY
                        interAngle = BinaryResources.GetDouble(8)
                        found = BinaryResources.GetInt(0) <> 0
                    End If
                ElseIf If(Not (y2 <= centerY), 1, 0) = BinaryResources.GetInt(1) And If(Not (centerY <= y1), 1, 0) = BinaryResources.GetInt(1) Then
                    interY = centerY
                    interAngle = BinaryResources.GetDouble(8)
                    found = BinaryResources.GetInt(0) <> 0
                End If
            End If
            ' For x1 strictly between the two edges both this block and the left-side block match
            ' and compute the same centerY-minus-root point, so the second write does not change
            ' the result.
            If edgeX > x1 Then
                crossY = centerY - Math.Sqrt(Math.Pow(radius, BinaryResources.GetDouble(11)) - Math.Pow(x1 - centerX, BinaryResources.GetDouble(11)))
                If If(Not (crossY <= Math.Max(y1, y2)), 1, 0) = BinaryResources.GetInt(1) And If(Not (crossY >= Math.Min(y1, y2)), 1, 0) = BinaryResources.GetInt(1) Then
                    interY = crossY
                    interX = x1
                    found = BinaryResources.GetInt(0) <> 0
                End If
            End If
        Else
            Try
                ' The Else branch guarantees x2 <> x1, so the denominator is nonzero.
                slope = (y2 - y1) / (x2 - x1)
            Catch ex As Exception
            End Try
            ' When the slope equals the GetDouble(8) value and the segment sits on the row y =
            ' centerY, the circle's two horizontal extremes are tested as touch points against the
            ' segment's X span, in the direction the segment runs.
            If slope = BinaryResources.GetDouble(8) And y1 = centerY Then
                If x1 < x2 Then
                    edgeX = centerX - radius
                    If If(Not (x1 <= edgeX), 1, 0) = BinaryResources.GetInt(1) And If(Not (edgeX <= x2), 1, 0) = BinaryResources.GetInt(1) Then
                        interX = edgeX
                        interY = centerY
                        found = BinaryResources.GetInt(0) <> 0
                        interAngle = BinaryResources.GetDouble(10)
                    End If
                    ' The right extreme is tested after the left, so a segment covering both ends
                    ' with the right point and its angle value.
                    edgeX = centerX + radius
                    If If(Not (x1 <= edgeX), 1, 0) = BinaryResources.GetInt(1) And If(Not (edgeX <= x2), 1, 0) = BinaryResources.GetInt(1) Then
                        interX = edgeX
                        interY = centerY
                        found = BinaryResources.GetInt(0) <> 0
                        interAngle = BinaryResources.GetDouble(8)
                    End If
                Else
                    edgeX = centerX - radius
                    If If(Not (x2 <= edgeX), 1, 0) = BinaryResources.GetInt(1) And If(Not (edgeX <= x1), 1, 0) = BinaryResources.GetInt(1) Then
                        interX = edgeX
                        interY = centerY
                        found = BinaryResources.GetInt(0) <> 0
                        interAngle = BinaryResources.GetDouble(10)
                    End If
                    edgeX = centerX + radius
                    If If(Not (x2 <= edgeX), 1, 0) = BinaryResources.GetInt(1) And If(Not (edgeX <= x1), 1, 0) = BinaryResources.GetInt(1) Then
                        interX = edgeX
                        interY = centerY
                        found = BinaryResources.GetInt(0) <> 0
                        interAngle = BinaryResources.GetDouble(8)
                    End If
                End If
            End If
            If Not found Then
                ' Relative to centerY, the line's height at x is slope*x + shift; quadA, quadB and
                ' quadC are built from slope, shift, centerX and radius and passed to
                ' Solve_Quadratic, whose roots are candidate X values. Example: segment
                ' (0,3)-(2,7) with center (1,1) gives slope 2 and shift 3 - 0 - 1 = 2, so at x = 1
                ' the line is 4 above centerY, matching y1 + slope*(1 - 0) = 5.
                quadA = BinaryResources.GetDouble(9) + Math.Pow(slope, BinaryResources.GetDouble(11))
                shift = y1 - slope * x1 - centerY
                quadC = Math.Pow(shift, BinaryResources.GetDouble(11)) + Math.Pow(centerX, BinaryResources.GetDouble(11)) - Math.Pow(radius, BinaryResources.GetDouble(11))
                quadB = BinaryResources.GetDouble(11) * slope * shift - BinaryResources.GetDouble(11) * centerX
                If Solve_Quadratic(root1, root2, quadA, quadB, quadC) Then
                    ' Each root is kept only if it falls in the segment's X span, tested in the
                    ' segment's direction; root2 is checked last, so when both qualify root2 is
                    ' the one returned.
                    If x1 <= x2 Then
                        If If(Not (x1 <= root1), 1, 0) = BinaryResources.GetInt(1) And If(Not (root1 <= x2), 1, 0) = BinaryResources.GetInt(1) Then
                            interX = root1
                            found = BinaryResources.GetInt(0) <> 0
                        End If
                        If If(Not (x1 <= root2), 1, 0) = BinaryResources.GetInt(1) And If(Not (root2 <= x2), 1, 0) = BinaryResources.GetInt(1) Then
                            interX = root2
                            found = BinaryResources.GetInt(0) <> 0
                        End If
                    Else
                        If If(Not (x2 <= root1), 1, 0) = BinaryResources.GetInt(1) And If(Not (root1 <= x1), 1, 0) = BinaryResources.GetInt(1) Then
                            interX = root1
                            found = BinaryResources.GetInt(0) <> 0
                        End If
                        If If(Not (x2 <= root2), 1, 0) = BinaryResources.GetInt(1) And If(Not (root2 <= x1), 1, 0) = BinaryResources.GetInt(1) Then
                            interX = root2
                            found = BinaryResources.GetInt(0) <> 0
                        End If
                    End If
                    If found Then
                        ' Y comes from the segment's own line equation, and the angle uses the
                        ' crossing as target and the circle's center as origin.
                        interY = slope * (interX - x1) + y1
                        interAngle = FindAnglefromX(interX, interY, centerX, centerY)
                    End If
                End If
            End If
        End If
        Return found
    End Function

    ''' <summary>
    ''' Returns the angle of the target (x1, y1) as seen from the origin (x2, y2). Axis-aligned
    ''' cases return fixed resource values. Otherwise Math.Atan of the absolute rise over run gives
    ''' a base angle from 0 up to π/2, and the quadrant branches add it to or subtract it from
    ''' resource values.
    ''' </summary>
    Public Function FindAnglefromX(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As Double
        Dim angle As Double = BinaryResources.GetDouble(8)
        ' On the same row the answer depends only on which side of the origin the target lies. A
        ' target exactly on the origin matches neither test and falls through to the column test
        ' below, where it takes the y1 <= y2 value.
        If y1 = y2 Then
            If x1 < x2 Then
                angle = BinaryResources.GetDouble(10)
                Return angle
            End If
            If x1 > x2 Then
                angle = BinaryResources.GetDouble(8)
                Return angle
            End If
        End If
        ' On the same column, targets above and below the origin get different resource values,
        ' and coincident points take the Else value.
        If x1 = x2 Then
            If y1 > y2 Then
                angle = BinaryResources.GetDouble(12)
            Else
                angle = BinaryResources.GetDouble(14)
            End If
        Else
            ' Example: target (1, 1) from origin (0, 0) gives Math.Atan(1/1) ≈ 0.785. Because x1 >
            ' x2 and y1 > y2 match none of the three branches, 0.785 is returned unchanged.
            angle = Math.Atan(Math.Abs(y1 - y2) / Math.Abs(x1 - x2))
            If x1 < x2 And y1 < y2 Then
                angle = BinaryResources.GetDouble(10) + angle
            ElseIf x1 > x2 And y1 < y2 Then
                angle = BinaryResources.GetDouble(397) - angle
            ElseIf x1 < x2 And y1 > y2 Then
                angle = BinaryResources.GetDouble(10) - angle
            End If
        End If
        Return angle
    End Function

    ''' <summary>
    ''' These overloads take the origin first but pass the target's coordinates first to the core
    ''' routine, which expects the target before the origin.
    ''' </summary>
    Public Function FindAnglefromX(ByRef origin As PointF, ByRef target As PointF) As Double
        Return FindAnglefromX(target.X, target.Y, origin.X, origin.Y)
    End Function

    Public Function FindAnglefromX(ByRef origin As SlabReinforcement.SlabPoint, ByRef target As SlabReinforcement.SlabPoint) As Double
        Return FindAnglefromX(target.X, target.Y, origin.X, origin.Y)
    End Function

    Public Function FindAnglefromX(ByRef origin As SlabReinforcement.SlabPoint, ByRef target As NodeTools.Node) As Double
        Return FindAnglefromX(target.X, target.Y, origin.X, origin.Y)
    End Function

    Public Function FindAnglefromX(ByRef origin As NodeTools.Node, ByRef target As NodeTools.Node) As Double
        Return FindAnglefromX(target.X, target.Y, origin.X, origin.Y)
    End Function

    Public Function FindAnglefromX(ByRef origin As GraphDrawing2.DataPoint, ByRef target As GraphDrawing2.DataPoint) As Double
        Return FindAnglefromX(target.X, target.Y, origin.X, origin.Y)
    End Function

    Public Function FindAnglefromX(ByRef origin As HelixPile.sNodeCl, ByRef target As HelixPile.sNodeCl) As Double
        Return FindAnglefromX(target.x, target.y, origin.x, origin.y)
    End Function

    ''' <summary>
    ''' Z takes the place of Y, so the angle is measured in the X-Z plane.
    ''' </summary>
    Public Function FindAngleFromXZ(ByRef origin As SlabReinforcement.SlabPoint, ByRef target As SlabReinforcement.SlabPoint) As Double
        Return FindAnglefromX(target.X, target.Z, origin.X, origin.Z)
    End Function

    ''' <summary>
    ''' Returns the angle swept from point 1 to point 2 about the vertex, both measured with
    ''' FindAnglefromX. If the end angle is smaller, a resource value is added to it so the
    ''' difference runs forward from the start. The Catch sets both angles to the same value, so any
    ''' exception yields a difference of zero.
    ''' </summary>
    Public Function FindAngle_From3Points(ByRef vertexX As Double, ByRef vertexY As Double, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As Double
        Dim startAngle As Double, endAngle As Double
        Try
            startAngle = FindAnglefromX(x1, y1, vertexX, vertexY)
            endAngle = FindAnglefromX(x2, y2, vertexX, vertexY)
            If endAngle < startAngle Then
                endAngle += BinaryResources.GetDouble(397)
            End If
        Catch ex As Exception
            endAngle = BinaryResources.GetDouble(8)
            startAngle = BinaryResources.GetDouble(8)
        End Try
        Return endAngle - startAngle
    End Function

    Public Function FindAngle_From3Points(ByRef vertex As NodeTools.Node, ByRef point1 As NodeTools.Node, ByRef point2 As NodeTools.Node) As Double
        Return FindAngle_From3Points(vertex.X, vertex.Y, point1.X, point1.Y, point2.X, point2.Y)
    End Function

    Public Function FindAngle_From3Points(ByRef vertex As SlabReinforcement.SlabPoint, ByRef point1 As SlabReinforcement.SlabPoint, ByRef point2 As SlabReinforcement.SlabPoint) As Double
        Return FindAngle_From3Points(vertex.X, vertex.Y, point1.X, point1.Y, point2.X, point2.Y)
    End Function

    Public Function FindAngle_From3Points(ByRef vertex As PointF, ByRef point1 As PointF, ByRef point2 As PointF) As Double
        Return FindAngle_From3Points(vertex.X, vertex.Y, point1.X, point1.Y, point2.X, point2.Y)
    End Function

    Public Function FindAngle_From3Points(ByRef vertex As GraphDrawing2.DataPoint, ByRef point1 As GraphDrawing2.DataPoint, ByRef point2 As GraphDrawing2.DataPoint) As Double
        Return FindAngle_From3Points(vertex.X, vertex.Y, point1.X, point1.Y, point2.X, point2.Y)
    End Function

    ''' <summary>
    ''' Collects every qualifying crossing of the segment and the circle into intersectX, intersectY
    ''' and intersectAngle, which are assigned only when something is found. With fullCircle False,
    ''' the vertical case tests only the lower crossing and the other cases drop points above
    ''' centerY; with it True, the upper crossings are kept too.
    ''' </summary>
    Public Function Circle_InterLine(ByRef x1 As Double, ByVal y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef centerX As Double, ByRef centerY As Double, ByRef radius As Double, ByRef intersectX() As Double, ByRef intersectY() As Double, ByRef intersectAngle() As Double, ByRef fullCircle As Boolean) As Boolean
        Dim slope As Double
        Dim xs() As Double, ys() As Double, angles() As Double
        Dim root1 As Double, root2 As Double
        Dim found As Boolean = BinaryResources.GetInt(1) <> 0
        Dim edgeX As Double, leftX As Double, rightX As Double, lowerY As Double, upperY As Double
        ' lastIndex is the index of the newest entry, and -1 means none yet. xs, ys and angles
        ' grow together, so equal indexes describe one point.
        Dim lastIndex As Integer = -1
        If x2 = x1 Then
            edgeX = centerX - radius
            ' Strictly inside the circle's X range the vertical line crosses twice: lowerY is
            ' centerY minus the root term and upperY is centerY plus it, each kept only if it lies
            ' in the segment's Y range.
            If x1 > edgeX And x1 < centerX + radius Then
                lowerY = centerY - Math.Sqrt(Math.Pow(radius, BinaryResources.GetDouble(11)) - Math.Pow(x1 - centerX, BinaryResources.GetDouble(11)))
                If If(Not (Math.Max(y1, y2) >= lowerY), 1, 0) = BinaryResources.GetInt(1) And If(Not (Math.Min(y1, y2) <= lowerY), 1, 0) = BinaryResources.GetInt(1) Then
                    ' Each hit advances lastIndex and resizes all three arrays with ReDim
                    ' Preserve, which keeps earlier entries, before the new point is written at
                    ' lastIndex.
                    lastIndex = lastIndex + BinaryResources.GetInt(0)
                    ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                    xs(lastIndex) = x1
                    ys(lastIndex) = lowerY
                    angles(lastIndex) = FindAnglefromX(x1, lowerY, centerX, centerY)
                    found = BinaryResources.GetInt(0) <> 0
                End If
                If fullCircle Then
                    upperY = centerY + Math.Sqrt(Math.Pow(radius, BinaryResources.GetDouble(11)) - Math.Pow(x1 - centerX, BinaryResources.GetDouble(11)))
                    If If(Not (Math.Max(y1, y2) >= upperY), 1, 0) = BinaryResources.GetInt(1) And If(Not (Math.Min(y1, y2) <= upperY), 1, 0) = BinaryResources.GetInt(1) Then
                        lastIndex = lastIndex + BinaryResources.GetInt(0)
                        ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                        xs(lastIndex) = x1
                        ys(lastIndex) = upperY
                        angles(lastIndex) = FindAnglefromX(x1, upperY, centerX, centerY)
                        found = BinaryResources.GetInt(0) <> 0
                    End If
                End If
            Else
                ' x1 exactly on the left or right extreme gives one touch point at centerY,
                ' recorded only if the segment's Y range covers centerY in either order. Its angle
                ' is a fixed resource value, not a FindAnglefromX result.
                If edgeX = x1 Then
                    If y1 < y2 Then
                        If If(Not (y1 <= centerY), 1, 0) = BinaryResources.GetInt(1) And If(Not (centerY <= y2), 1, 0) = BinaryResources.GetInt(1) Then
                            lastIndex = lastIndex + BinaryResources.GetInt(0)
                            ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                            ys(lastIndex) = centerY
                            xs(lastIndex) = x1
                            angles(lastIndex) = BinaryResources.GetDouble(10)
                            found = BinaryResources.GetInt(0) <> 0
                        End If
                    ElseIf If(Not (y2 <= centerY), 1, 0) = BinaryResources.GetInt(1) And If(Not (centerY <= y1), 1, 0) = BinaryResources.GetInt(1) Then
                        lastIndex = lastIndex + BinaryResources.GetInt(0)
                        ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                        ys(lastIndex) = centerY
                        xs(lastIndex) = x1
                        angles(lastIndex) = BinaryResources.GetDouble(10)
                        found = BinaryResources.GetInt(0) <> 0
                    End If
                End If
                edgeX = centerX + radius
                If edgeX = x1 Then
                    If y1 < y2 Then
                        If If(Not (y1 <= centerY), 1, 0) = BinaryResources.GetInt(1) And If(Not (centerY <= y2), 1, 0) = BinaryResources.GetInt(1) Then
                            lastIndex = lastIndex + BinaryResources.GetInt(0)
                            ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                            ys(lastIndex) = centerY
                            ' edgeX equals x1 inside this test, so storing edgeX records the same
                            ' X as the left-side block's x1.
                            xs(lastIndex) = edgeX
                            angles(lastIndex) = BinaryResources.GetDouble(8)
                            found = BinaryResources.GetInt(0) <> 0
                        End If
                    ElseIf If(Not (y2 <= centerY), 1, 0) = BinaryResources.GetInt(1) And If(Not (centerY <= y1), 1, 0) = BinaryResources.GetInt(1) Then
                        lastIndex = lastIndex + BinaryResources.GetInt(0)
                        ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                        ys(lastIndex) = centerY
                        xs(lastIndex) = edgeX
                        angles(lastIndex) = BinaryResources.GetDouble(8)
                        found = BinaryResources.GetInt(0) <> 0
                    End If
                End If
            End If
        Else
            Dim quadA As Double, quadB As Double, quadC As Double, shift As Double
            Try
                ' Rise and run are rounded to a resource-given number of decimals before dividing,
                ' so tiny differences can become exact zeros. If the run rounds to zero, Double
                ' division gives an infinite or NaN slope rather than throwing.
                slope = Math.Round(y2 - y1, BinaryResources.GetInt(19))
                Dim run As Double = Math.Round(x2 - x1, BinaryResources.GetInt(19))
                slope /= run
            Catch ex As Exception
            End Try
            ' When the slope matches the GetDouble(8) value and y1 lies within the circle's
            ' vertical extent, the crossings at height y1 are centerX minus and plus the root
            ' term, each kept if it is inside the segment's X span.
            If slope = BinaryResources.GetDouble(8) AndAlso (If(Not (y1 <= centerY + radius), 1, 0) = BinaryResources.GetInt(1) And If(Not (y1 >= centerY - radius), 1, 0) = BinaryResources.GetInt(1)) Then
                If Not fullCircle AndAlso y1 > centerY Then
                    ' Leaves before anything is recorded, so found keeps its initial value and the
                    ' output arrays are not touched.
                    Return found
                End If
                leftX = centerX - Math.Sqrt(Math.Pow(radius, BinaryResources.GetDouble(11)) - Math.Pow(y1 - centerY, BinaryResources.GetDouble(11)))
                If If(Not (leftX >= Math.Min(x1, x2)), 1, 0) = BinaryResources.GetInt(1) And If(Not (leftX <= Math.Max(x1, x2)), 1, 0) = BinaryResources.GetInt(1) Then
                    lastIndex = lastIndex + BinaryResources.GetInt(0)
                    ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                    xs(lastIndex) = leftX
                    ys(lastIndex) = y1
                    angles(lastIndex) = FindAnglefromX(xs(lastIndex), ys(lastIndex), centerX, centerY)
                    found = BinaryResources.GetInt(0) <> 0
                End If
                rightX = centerX + Math.Sqrt(Math.Pow(radius, BinaryResources.GetDouble(11)) - Math.Pow(y1 - centerY, BinaryResources.GetDouble(11)))
                If If(Not (rightX >= Math.Min(x1, x2)), 1, 0) = BinaryResources.GetInt(1) And If(Not (rightX <= Math.Max(x1, x2)), 1, 0) = BinaryResources.GetInt(1) Then
                    lastIndex = lastIndex + BinaryResources.GetInt(0)
                    ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                    xs(lastIndex) = rightX
                    ys(lastIndex) = y1
                    angles(lastIndex) = FindAnglefromX(xs(lastIndex), ys(lastIndex), centerX, centerY)
                    found = BinaryResources.GetInt(0) <> 0
                End If
            End If
            If Not found Then
                ' Skipped when the row case recorded a point; otherwise the same slope and shift
                ' coefficients as the single-point overload are built.
                quadA = BinaryResources.GetDouble(9) + Math.Pow(slope, BinaryResources.GetDouble(11))
                shift = y1 - slope * x1 - centerY
                quadC = Math.Pow(shift, BinaryResources.GetDouble(11)) + Math.Pow(centerX, BinaryResources.GetDouble(11)) - Math.Pow(radius, BinaryResources.GetDouble(11))
                quadB = BinaryResources.GetDouble(11) * slope * shift - BinaryResources.GetDouble(11) * centerX
                Dim solved As Boolean = Solve_Quadratic(root1, root2, quadA, quadB, quadC)
                ' Both roots are rounded even when Solve_Quadratic reports no solution, but they
                ' are used only when solved is True. SwapValues is called on the pair when root2 <
                ' root1.
                root2 = Math.Round(root2, BinaryResources.GetInt(19))
                root1 = Math.Round(root1, BinaryResources.GetInt(19))
                If root2 < root1 Then
                    SwapValues(root1, root2)
                End If
                If solved Then
                    If If(Not (Math.Min(x1, x2) <= root1), 1, 0) = BinaryResources.GetInt(1) And If(Not (root1 <= Math.Max(x2, x1)), 1, 0) = BinaryResources.GetInt(1) Then
                        ' Each root's Y comes from the segment's line. With fullCircle False a
                        ' point above centerY is dropped, despite the lowerY and upperY names.
                        lowerY = y1 + slope * (root1 - x1)
                        If fullCircle OrElse Not (lowerY > centerY) Then
                            lastIndex = lastIndex + BinaryResources.GetInt(0)
                            ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                            xs(lastIndex) = root1
                            ys(lastIndex) = lowerY
                            angles(lastIndex) = FindAnglefromX(xs(lastIndex), ys(lastIndex), centerX, centerY)
                            found = BinaryResources.GetInt(0) <> 0
                        End If
                    End If
                    If If(Not (Math.Min(x1, x2) <= root2), 1, 0) = BinaryResources.GetInt(1) And If(Not (root2 <= Math.Max(x2, x1)), 1, 0) = BinaryResources.GetInt(1) Then
                        upperY = y1 + slope * (root2 - x1)
                        If fullCircle OrElse Not (upperY > centerY) Then
                            lastIndex = lastIndex + BinaryResources.GetInt(0)
                            ReDim Preserve xs(lastIndex + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve ys(lastIndex + BinaryResources.GetInt(0) - 1)
                            ReDim Preserve angles(lastIndex + BinaryResources.GetInt(0) - 1)
                            xs(lastIndex) = root2
                            ys(lastIndex) = upperY
                            angles(lastIndex) = FindAnglefromX(xs(lastIndex), ys(lastIndex), centerX, centerY)
                            found = BinaryResources.GetInt(0) <> 0
                        End If
                    End If
                End If
            End If
        End If
        If found Then
            ' Outputs are sized and then replaced by the local arrays, so the caller's arrays stay
            ' as they were when nothing is found.
            ReDim intersectX(lastIndex + BinaryResources.GetInt(0) - 1)
            ReDim intersectY(lastIndex + BinaryResources.GetInt(0) - 1)
            ReDim intersectAngle(lastIndex + BinaryResources.GetInt(0) - 1)
            intersectX = xs
            intersectY = ys
            intersectAngle = angles
        End If
        Return found
    End Function

    ''' <summary>
    ''' Finds a circle through three points from the slopes of chords 1-2 and 2-3. centerX uses both
    ''' slopes, centerY uses slope1 and centerX, and radius is the distance from point 1 to that
    ''' center. Equal X on a chord, equal slopes, or a zero slope1 lead to division by zero, which
    ''' for Double gives Infinity or NaN outputs rather than an exception. Example: for (0,0),
    ''' (1,1), (2,0), slope1 = 1 and slope2 = -1, the centerX numerator is 0 - 1 - 3 = -4, and
    ''' slope2 - slope1 is -2.
    ''' </summary>
    Public Sub Circle_FindRadiusAndCenterFrom3Points(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef radius As Double, ByRef centerX As Double, ByRef centerY As Double)
        Dim slope1 As Double = (y2 - y1) / (x2 - x1)
        Dim slope2 As Double = (y3 - y2) / (x3 - x2)
        centerX = (slope1 * slope2 * (y1 - y3) + slope2 * (x1 + x2) - slope1 * (x2 + x3)) / (BinaryResources.GetDouble(11) * (slope2 - slope1))
        centerY = -(BinaryResources.GetDouble(9) / slope1) * (centerX - (x1 + x2) / BinaryResources.GetDouble(11)) + (y1 + y2) / BinaryResources.GetDouble(11)
        radius = Math.Sqrt(Math.Pow(x1 - centerX, BinaryResources.GetDouble(11)) + Math.Pow(y1 - centerY, BinaryResources.GetDouble(11)))
    End Sub

    Public Sub Circle_FindRadiusAndCenterFrom3Points(ByRef point1 As SlabReinforcement.SlabPoint, ByRef point2 As SlabReinforcement.SlabPoint, ByRef point3 As SlabReinforcement.SlabPoint, ByRef center As SlabReinforcement.SlabPoint, ByRef radius As Double)
        ' The center is written through center.X and center.Y by reference, and the points' Z
        ' values play no part.
        Circle_FindRadiusAndCenterFrom3Points(point1.X, point1.Y, point2.X, point2.Y, point3.X, point3.Y, radius, center.X, center.Y)
    End Sub

    ''' <summary>
    ''' Foot (xp, yp) of the perpendicular from (x, y) to the line through (x0, y0) at angle from X.
    ''' Its callers pass the line point with Y first; the work is done by Projection_PointToLine.
    ''' </summary>
    Public Function FindProjectionPointToLine(ByRef y0 As Double, ByRef x0 As Double, ByRef angle As Double, ByRef x As Double, ByRef y As Double, ByRef xp As Double, ByRef yp As Double) As Boolean
        Projection_PointToLine(x0, y0, angle, x, y, xp, yp)
        Return True
    End Function

    Public Function FindProjectionPointToLine(ByRef lineStart As DeepExLink.Vertex, ByRef lineEnd As DeepExLink.Vertex, ByRef point As DeepExLink.Vertex, ByRef projection As DeepExLink.Vertex) As Boolean
        ' The line's direction is the angle of lineEnd as seen from lineStart. projection is
        ' created when Nothing so that the ByRef writes to its x and y have an object to land in.
        Dim lineAngle As Double = FindAnglefromX(lineEnd.x, lineEnd.y, lineStart.x, lineStart.y)
        If projection Is Nothing Then
            projection = New DeepExLink.Vertex()
        End If
        Return FindProjectionPointToLine(lineStart.x, lineStart.y, lineAngle, point.x, point.y, projection.x, projection.y)
    End Function

    Public Function FindProjectionPointToLine(ByRef lineStart As NodeTools.Node, ByRef lineEnd As NodeTools.Node, ByRef point As NodeTools.Node, ByRef projection As NodeTools.Node) As Boolean
        ' lineStart goes in with Y first, following the parameter order of the core overload, and
        ' the foot comes back through projection.X and projection.Y by reference.
        Dim lineAngle As Double = FindAnglefromX(lineEnd.X, lineEnd.Y, lineStart.X, lineStart.Y)
        Return FindProjectionPointToLine(lineStart.Y, lineStart.X, lineAngle, point.X, point.Y, projection.X, projection.Y)
    End Function

    Public Function FindProjectionPointToLine(ByRef lineStart As SlabReinforcement.SlabPoint, ByRef lineEnd As SlabReinforcement.SlabPoint, ByRef point As SlabReinforcement.SlabPoint, ByRef projection As SlabReinforcement.SlabPoint) As Boolean
        Dim lineAngle As Double = FindAnglefromX(lineEnd.X, lineEnd.Y, lineStart.X, lineStart.Y)
        Return FindProjectionPointToLine(lineStart.Y, lineStart.X, lineAngle, point.X, point.Y, projection.X, projection.Y)
    End Function

    Public Function FindProjectionPointToLineVector(ByRef linePoint As SlabReinforcement.SlabPoint, ByRef lineAngle As Double, ByRef point As SlabReinforcement.SlabPoint, ByRef projection As SlabReinforcement.SlabPoint) As Boolean
        ' Defines the line by one point and an angle instead of two points.
        Return FindProjectionPointToLine(linePoint.Y, linePoint.X, lineAngle, point.X, point.Y, projection.X, projection.Y)
    End Function

    ''' <summary>
    ''' Returns the distance from pointNode to its foot on the line through lineNode at lineAngle,
    ''' combining the X, Y and Z differences through Math.Pow and Math.Sqrt. projection.z is not set
    ''' here, so the Z term uses whatever value a new sNodeCl starts with.
    ''' </summary>
    Public Function FindDistance_ProjectionPointofpointinline_to_point(ByRef lineNode As HelixPile.sNodeCl, ByRef lineAngle As Double, ByRef pointNode As HelixPile.sNodeCl) As Double
        Dim lineX As Double = lineNode.x
        Dim lineY As Double = lineNode.y
        Dim pointX As Double = pointNode.x
        Dim pointY As Double = pointNode.y
        Dim projectionX As Double, projectionY As Double
        FindProjectionPointToLine(lineY, lineX, lineAngle, pointX, pointY, projectionX, projectionY)
        Dim projection As New HelixPile.sNodeCl()
        projection.x = projectionX
        projection.y = projectionY
        Return Math.Sqrt(Math.Pow(pointNode.x - projection.x, BinaryResources.GetDouble(11)) + Math.Pow(pointNode.y - projection.y, BinaryResources.GetDouble(11)) + Math.Pow(pointNode.z - projection.z, BinaryResources.GetDouble(11)))
    End Function

    ''' <summary>
    ''' Reports whether the perpendicular foot falls on the segment. The foot is off the segment
    ''' when its plan distances to the two ends add up to more than the segment length. Example:
    ''' with plan distances 5 and 1 and a length of 4, 6 &gt; 4 means off the segment; with 1 and 3
    ''' the sum equals 4, so it is on. The two outcomes set result from different resource lookups,
    ''' and projection keeps the foot for the caller.
    ''' </summary>
    Public Function FindProjectionPointToLineSegment(ByRef lineStart As NodeTools.Node, ByRef lineEnd As NodeTools.Node, ByRef point As NodeTools.Node, ByRef projection As NodeTools.Node) As Boolean
        Dim result As Boolean
        If FindProjectionPointToLine(lineStart, lineEnd, point, projection) Then
            Dim startDistance As Double = Node_DistancePlan(lineStart, projection)
            Dim endDistance As Double = Node_DistancePlan(lineEnd, projection)
            Dim lineLength As Double = Node_Distance(lineStart, lineEnd)
            ' Both sides are rounded to a resource-given number of decimals so that a foot on the
            ' segment, whose distances sum to the length, is not pushed outside by floating-point
            ' noise. The length uses Node_Distance while the parts use Node_DistancePlan.
            If Math.Round(startDistance + endDistance, BinaryResources.GetInt(15)) > Math.Round(lineLength, BinaryResources.GetInt(15)) Then
                result = BinaryResources.GetInt(1) <> 0
            Else
                result = BinaryResources.GetInt(0) <> 0
            End If
        Else
            result = BinaryResources.GetInt(1) <> 0
        End If
        Return result
    End Function

    ''' <summary>
    ''' Uses the same on-segment test, but returns the plan distance from the point to its foot when
    ''' the foot is on the segment, and a resource value otherwise. projection is a new Node built
    ''' from a Boolean resource lookup.
    ''' </summary>
    Public Function PointIntersectionWithinLineDistanceProjection(ByRef lineStart As NodeTools.Node, ByRef lineEnd As NodeTools.Node, ByRef point As NodeTools.Node) As Double
        Dim distance As Double
        Dim projection As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
        If FindProjectionPointToLine(lineStart, lineEnd, point, projection) Then
            Dim startDistance As Double = Node_DistancePlan(lineStart, projection)
            Dim endDistance As Double = Node_DistancePlan(lineEnd, projection)
            Dim lineLength As Double = Node_Distance(lineStart, lineEnd)
            If Math.Round(startDistance + endDistance, BinaryResources.GetInt(15)) > Math.Round(lineLength, BinaryResources.GetInt(15)) Then
                distance = BinaryResources.GetDouble(3)
            Else
                distance = Node_DistancePlan(projection, point)
            End If
        Else
            distance = BinaryResources.GetDouble(3)
        End If
        Return distance
    End Function

    ''' <summary>
    ''' Collects the Y values where the vertical line at x crosses the edges between consecutive
    ''' points and writes them into the caller's yValues, sorting them in descending order if asked.
    ''' Edges whose two ends share X are skipped because their slope is undefined. Each new Y is
    ''' compared with an already stored entry, so a value repeated where x passes through a shared
    ''' vertex can be dropped.
    ''' </summary>
    Public Function Inter_ClosedPath_MultiYatX(ByRef points As List(Of GraphDrawing2.DataPoint), ByRef yValues() As Double, ByRef x As Double, ByVal sortDescending As Boolean) As Boolean
        Dim result As Boolean
        Dim i As Integer, j As Integer, lastPoint As Integer
        Dim lastIndex As Integer = -1
        ' Any exception inside is swallowed, and the result is still decided from lastIndex below.
        Try
            lastPoint = points.Count - BinaryResources.GetInt(0)
            Dim y As Double, slope As Double
            For i = BinaryResources.GetInt(1) To lastPoint - BinaryResources.GetInt(0)
                j = i + BinaryResources.GetInt(0)
                ' The edge is used only if x lies within its X range, tested with both halves
                ' evaluated by And.
                If points(i).X <> points(j).X AndAlso (If(Not (x >= Math.Min(points(i).X, points(j).X)), 1, 0) = BinaryResources.GetInt(1) And If(Not (x <= Math.Max(points(i).X, points(j).X)), 1, 0) = BinaryResources.GetInt(1)) Then
                    slope = (points(j).Y - points(i).Y) / (points(j).X - points(i).X)
                    y = points(i).Y + slope * (x - points(i).X)
                    If lastIndex <= BinaryResources.GetInt(1) OrElse y <> yValues(lastIndex - BinaryResources.GetInt(0)) Then
                        lastIndex = lastIndex + BinaryResources.GetInt(0)
                        ReDim Preserve yValues(lastIndex + BinaryResources.GetInt(0) - 1)
                        yValues(lastIndex) = y
                    End If
                End If
            Next
            If If(points(BinaryResources.GetInt(1)).X = points(lastPoint).X, 1, 0) = BinaryResources.GetInt(1) And If(points(BinaryResources.GetInt(1)).Y = points(lastPoint).Y, 1, 0) = BinaryResources.GetInt(1) Then
                i = lastPoint
                j = BinaryResources.GetInt(1)
                If points(i).X <> points(j).X AndAlso (If(Not (x >= Math.Min(points(i).X, points(j).X)), 1, 0) = BinaryResources.GetInt(1) And If(Not (x <= Math.Max(points(i).X, points(j).X)), 1, 0) = BinaryResources.GetInt(1)) Then
                    slope = (points(j).Y - points(i).Y) / (points(j).X - points(i).X)
                    y = points(i).Y + slope * (x - points(i).X)
                    If lastIndex <= BinaryResources.GetInt(1) OrElse Math.Round(y, BinaryResources.GetInt(18)) <> Math.Round(yValues(lastIndex - BinaryResources.GetInt(0)), BinaryResources.GetInt(18)) Then
                        If IsEven(lastIndex) Then
                            lastIndex = lastIndex + BinaryResources.GetInt(0)
                            ReDim Preserve yValues(lastIndex + BinaryResources.GetInt(0) - 1)
                            yValues(lastIndex) = y
                        End If
                    End If
                End If
            End If
            If lastIndex >= BinaryResources.GetInt(0) Then
                ' Compares every pair i < j and swaps when the earlier value is smaller, which
                ' puts larger values first; for example, 2, 5, 3 becomes 5, 2, 3 and then 5, 3, 2.
                ' Without sortDescending, yValues keep the order in which the edges were met.
                If sortDescending Then
                    For i = BinaryResources.GetInt(1) To yValues.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
                        For j = i + BinaryResources.GetInt(0) To yValues.GetUpperBound(BinaryResources.GetInt(1))
                            If yValues(i) < yValues(j) Then
                                SwapValues(yValues(i), yValues(j))
                            End If
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
        ' The result depends on lastIndex alone, and since yValues is ByRef, entries written
        ' before an exception stay with the caller.
        If lastIndex >= BinaryResources.GetInt(1) Then
            result = BinaryResources.GetInt(0) <> 0
        Else
            result = BinaryResources.GetInt(1) <> 0
        End If
        Return result
    End Function
End Module
