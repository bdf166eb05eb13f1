''' <summary>
''' Describes a 2D profile over x in which each vertex stores the y reached from the left (YLeft)
''' and from the right (YRight), so a vertical step can sit at one x. Segment j runs from (x(j),
''' YRight(j)) to (x(j+1), YLeft(j+1)). The above, below and on tests classify a point either by
''' interpolating along this polyline, which relies on x ascending, or, when UseRayCast is set, by
''' closing the polyline into a polygon and ray casting. The mesh helpers add the segments to a
''' meshGMSH, using a locally reduced size over [xmeshi, xmeshF] that CheckcorectedMesh computes
''' against another profile.
''' </summary>
Public Class FEsurfaces
    ''' <summary>
    ''' x, YLeft and YRight are parallel lists: index i of each belongs to the same vertex.
    ''' </summary>
    Public x As New List(Of Double)
    Public YLeft As New List(Of Double)
    Public YRight As New List(Of Double)
    ''' <summary>
    ''' When hascorectedMesh is set, getCorrectedMesh returns this size for x within [xmeshi,
    ''' xmeshF] instead of the requested one.
    ''' </summary>
    Public CorrectedMesh As Double
    Public xmeshi As Double
    Public xmeshF As Double

    Public hascorectedMesh As Boolean = False

    Public UseRayCast As Boolean = False

    ''' <summary>
    ''' Bottom y that closes the polygon in isBellowOrOnSurface_Raycast.
    ''' </summary>
    Public ModelBot As Double = NumericConstants.GetDouble(8)
    ''' <summary>
    ''' Tolerance for the ray-cast bounding-box checks and for PointOnSegment.
    ''' </summary>
    Private ε As Double = NumericConstants.GetDouble(455)

    ''' <summary>
    ''' Appends without sorting, rounding each value to NumericConstants.GetInt(19) decimals. Call
    ''' SortX afterwards when points arrive out of order, because the interpolating tests assume
    ''' ascending x.
    ''' </summary>
    Sub addPoint(ByVal x As Double, ByVal yL As Double, ByVal yR As Double)
        Me.x.Add(Math.Round(x, NumericConstants.GetInt(19)))
        Me.YLeft.Add(Math.Round(yL, NumericConstants.GetInt(19)))
        Me.YRight.Add(Math.Round(yR, NumericConstants.GetInt(19)))
    End Sub


    ''' <summary>
    ''' Stops without change when xo equals a vertex it reaches. When xo falls strictly inside a
    ''' segment, the unrounded values are inserted into all three lists and the method returns.
    ''' </summary>
    Sub addPointAndPosition(ByVal xo As Double, ByVal yL As Double, ByVal yR As Double)
        For j As Integer = 0 To Me.x.Count - 1
            If xo = Me.x(j) OrElse xo = Me.x(j + 1) Then Exit For

            If xo > Me.x(j) And xo < Me.x(j + 1) Then
                Me.x.Insert(j, xo)
                Me.YLeft.Insert(j, yL)
                Me.YRight.Insert(j, yR)
                Return
            End If

        Next
    End Sub
    ''' <summary>
    ''' True when some x is smaller than the one before it, meaning the list is not ascending. Empty
    ''' or single-point lists give False.
    ''' </summary>
    Function CheckIfBiDirectionalDefinition() As Boolean
        For i = 1 To Me.x.Count - 1
            If Me.x(i) < Me.x(i - 1) Then
                Return True
            End If
        Next
        Return False
    End Function
    Sub addPointAndPositionKeepTop(ByVal xo, ByVal yL, ByVal yR)
    End Sub
    ''' <summary>
    ''' Like the overload above, but derives the heights from the right value of vertex j and the
    ''' left value of vertex j+1. Both sides get the same value, so the new vertex has no step.
    ''' </summary>
    Sub addPointAndPosition(ByVal xo As Double)
        For j As Integer = 0 To Me.x.Count - 1
            If xo = Me.x(j) OrElse xo = Me.x(j + 1) Then Exit For

            If xo > Me.x(j) And xo < Me.x(j + 1) Then
                Me.x.Insert(j, xo)
                YLeft.Insert(j, (YRight(j) + YLeft(j + 1)) / NumericConstants.GetDouble(11))
                YRight.Insert(j, (YRight(j) + YLeft(j + 1)) / NumericConstants.GetDouble(11))
                Return
            End If

        Next

    End Sub


#Region "check if point is above surface"
    ''' <summary>
    ''' In ray-cast mode, a point on the surface counts as above, because isbellow_Raycast returns
    ''' False for on-surface points.
    ''' </summary>
    Public Function isaboveOrOnSurface(ByVal xp As Double, ByVal yp As Double, Optional ByVal side As Integer = 0)
        If UseRayCast Then
            Return Not isbellow_Raycast(xp, yp)
        End If

        Dim y As Double
        For j As Integer = 0 To Me.x.Count - 2
            If xp > Me.x(j) And xp < Me.x(j + 1) Then
                ' Interpolates from the right value of vertex j to the left value of vertex j+1.
                ' Example: x = 0 and 10, YRight(0) = 2, YLeft(1) = 4 and xp = 5 give y = 3, so yp
                ' = 3 returns True.
                y = YRight(j) + (YLeft(j + 1) - YRight(j)) * (xp - Me.x(j)) / (Me.x(j + 1) - Me.x(j))

                ' Both values are rounded to NumericConstants.GetInt(15) decimals, so tiny
                ' floating differences compare as equal.
                If Math.Round(yp, NumericConstants.GetInt(15)) >= Math.Round(y, NumericConstants.GetInt(15)) Then
                    Return True
                Else
                    Return False
                End If

            End If
            ' At a vertex, side 0 compares with YLeft and any other side with YRight; the choice
            ' only matters where the two differ.
            If xp = Me.x(j) Then
                If side = 0 Then
                    y = YLeft(j)
                Else
                    y = YRight(j)
                End If
                If Math.Round(yp, NumericConstants.GetInt(15)) >= Math.Round(y, NumericConstants.GetInt(15)) Then
                    Return True
                Else
                    Return False
                End If


            End If
            If xp = Me.x(j + 1) Then
                If side = 0 Then
                    y = YLeft(j + 1)
                Else
                    y = YRight(j + 1)
                End If
                If Math.Round(yp, NumericConstants.GetInt(15)) >= Math.Round(y, NumericConstants.GetInt(15)) Then

                    Return True
                Else
                    Return False
                End If


            End If

        Next
        ' Reached when no segment holds xp, for example when xp is outside the x range. A message
        ' box is shown and 0 is returned, which reads as False when converted to Boolean.
        MsgBox(StringResources.Decode("", 59740), MsgBoxStyle.OkOnly)
        Return 0
    End Function

    ''' <summary>
    ''' Strictly above: equal rounded values give False. The ray-cast branch negates
    ''' isBellowOrOnSurface_Raycast, so points on the surface are not above.
    ''' </summary>
    Public Function isabove(ByVal xp, ByVal yp, Optional ByVal side = 0)

        Dim y As Double

        If UseRayCast Then

            Dim isbelow As Boolean = isBellowOrOnSurface_Raycast(xp, yp)
            Return Not isbelow
        Else
            For j As Integer = 0 To Me.x.Count - 2
                If xp > Me.x(j) And xp < Me.x(j + 1) Then
                    y = YRight(j) + (YLeft(j + 1) - YRight(j)) * (xp - Me.x(j)) / (Me.x(j + 1) - Me.x(j))

                    If Math.Round(yp, NumericConstants.GetInt(15)) > Math.Round(y, NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If

                End If
                If xp = Me.x(j) Then


                    ' Side 2 uses the higher of YLeft and YRight, so at a step the point must
                    ' clear the step's top.
                    If side = 0 Then
                        y = YLeft(j)
                    ElseIf side = 1 Then
                        y = YRight(j)
                    ElseIf side = 2 Then
                        y = Math.Max(YLeft(j), YRight(j))
                    End If

                    If Math.Round(yp, NumericConstants.GetInt(15)) > Math.Round(y, NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If


                End If
                If xp = Me.x(j + 1) Then


                    If side = 0 Then
                        y = YLeft(j + 1)
                    ElseIf side = 1 Then
                        y = YRight(j + 1)
                    ElseIf side = 2 Then
                        y = Math.Max(YLeft(j + 1), YRight(j + 1))
                    End If

                    If Math.Round(yp, NumericConstants.GetInt(15)) > Math.Round(y, NumericConstants.GetInt(15)) Then

                        Return True
                    Else
                        Return False
                    End If


                End If

            Next
            MsgBox(StringResources.Decode("", 62505), MsgBoxStyle.OkOnly)
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Works like isaboveOrOnSurface with &lt;= instead of &gt;=. Side 2 takes the higher value at
    ''' a step, so any point up to the step's top counts.
    ''' </summary>
    Public Function isbelowOrOnSurface(ByVal xp, ByVal yp, Optional ByVal side = 0)


        If UseRayCast Then

            Return isBellowOrOnSurface_Raycast(xp, yp)

        Else
            Dim y As Double
            For j As Integer = 0 To Me.x.Count - 2
                If xp > Me.x(j) And xp < Me.x(j + 1) Then
                    y = YRight(j) + (YLeft(j + 1) - YRight(j)) * (xp - Me.x(j)) / (Me.x(j + 1) - Me.x(j))

                    If Math.Round(yp, NumericConstants.GetInt(15)) <= Math.Round(y, NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If

                End If
                If xp = Me.x(j) Then


                    If side = 0 Then
                        y = YLeft(j)
                    ElseIf side = 1 Then
                        y = YRight(j)
                    ElseIf side = 2 Then
                        y = Math.Max(YRight(j), YLeft(j))
                    End If

                    If Math.Round(yp, NumericConstants.GetInt(15)) <= Math.Round(y, NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If


                End If
                If xp = Me.x(j + 1) Then


                    If side = 0 Then
                        y = YLeft(j + 1)
                    ElseIf side = 1 Then
                        y = YRight(j + 1)
                    ElseIf side = 2 Then
                        y = Math.Max(YLeft(j + 1), YRight(j + 1))
                    End If

                    If Math.Round(yp, NumericConstants.GetInt(15)) <= Math.Round(y, NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If


                End If

            Next
            MsgBox(StringResources.Decode("", 59192), MsgBoxStyle.OkOnly)
            Return 0
        End If

    End Function


    ''' <summary>
    ''' Equality after rounding. At a vertex only the chosen side's value matches, so a point
    ''' partway up a vertical step is not on the surface here. The ray-cast branch ignores side.
    ''' </summary>
    Public Function isonSurface(ByVal xp, ByVal yp, Optional ByVal side = 0)

        If UseRayCast Then
            Return isonSurface_Raycast(xp, yp)
        Else
            Dim y As Double
            For j As Integer = 0 To Me.x.Count - 2
                If xp > Me.x(j) And xp < Me.x(j + 1) Then
                    y = YRight(j) + (YLeft(j + 1) - YRight(j)) * (xp - Me.x(j)) / (Me.x(j + 1) - Me.x(j))

                    If Math.Round(yp, NumericConstants.GetInt(15)) = Math.Round(y, NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If

                End If
                If xp = Me.x(j) Then
                    If side = 0 Then
                        y = YLeft(j)
                    Else
                        y = YRight(j)
                    End If

                    If Math.Round(yp, NumericConstants.GetInt(15)) = Math.Round(y, NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If


                End If
                If xp = Me.x(j + 1) Then
                    If side = 0 Then
                        y = YLeft(j + 1)
                    Else
                        y = YRight(j + 1)
                    End If

                    If Math.Round(yp, NumericConstants.GetInt(15)) = Math.Round(y, NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If


                End If

            Next

            MsgBox(StringResources.Decode("", 63100), MsgBoxStyle.OkOnly)
            Return 0

        End If
    End Function

    ''' <summary>
    ''' At a vertex the point matches when it equals either YLeft or YRight, so both ends of a step
    ''' count but points between them do not.
    ''' </summary>
    Public Function isonSurfaceBothSides(xp, yp)

        If UseRayCast Then
            Return isonSurface_Raycast(xp, yp)

        Else

            Dim y As Double
            For j As Integer = 0 To Me.x.Count - 2
                If xp > Me.x(j) And xp < Me.x(j + 1) Then
                    y = YRight(j) + (YLeft(j + 1) - YRight(j)) * (xp - Me.x(j)) / (Me.x(j + 1) - Me.x(j))

                    If Math.Round(yp, NumericConstants.GetInt(15)) = Math.Round(y, NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If

                End If
                If xp = Me.x(j) Then

                    If Math.Round(yp, NumericConstants.GetInt(15)) = Math.Round(YLeft(j), NumericConstants.GetInt(15)) Then
                        Return True
                    ElseIf Math.Round(yp, NumericConstants.GetInt(15)) = Math.Round(YRight(j), NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If


                End If
                If xp = Me.x(j + 1) Then

                    If Math.Round(yp, NumericConstants.GetInt(15)) = Math.Round(YLeft(j + 1), NumericConstants.GetInt(15)) Then
                        Return True
                    ElseIf Math.Round(yp, NumericConstants.GetInt(15)) = Math.Round(YRight(j + 1), NumericConstants.GetInt(15)) Then
                        Return True
                    Else
                        Return False
                    End If

                End If

            Next

            MsgBox(StringResources.Decode("", 61868), MsgBoxStyle.OkOnly)
            Return 0

        End If
    End Function

    ''' <summary>
    ''' Strictly below, and unlike the tests above it compares raw values without rounding. In
    ''' ray-cast mode it defers to isbellow_Raycast, which returns False on the surface.
    ''' </summary>
    Public Function isbelow(ByVal xp, ByVal yp, Optional ByVal side = 0)


        If UseRayCast Then

            Return isbellow_Raycast(xp, yp)


        Else

            Dim y As Double
            For j As Integer = 0 To Me.x.Count - 2
                If xp > Me.x(j) And xp < Me.x(j + 1) Then
                    y = YRight(j) + (YLeft(j + 1) - YRight(j)) * (xp - Me.x(j)) / (Me.x(j + 1) - Me.x(j))

                    If yp < y Then
                        Return True
                    Else
                        Return False
                    End If

                End If
                If xp = Me.x(j) Then

                    If side = 0 Then
                        y = YLeft(j)
                    Else
                        y = YRight(j)
                    End If
                    If yp < y Then
                        Return True
                    Else
                        Return False
                    End If

                End If
                If xp = Me.x(j + 1) Then

                    If side = 0 Then
                        y = YLeft(j + 1)
                    Else
                        y = YRight(j + 1)
                    End If

                    If yp < y Then

                        Return True
                    Else
                        Return False
                    End If

                End If

            Next
            MsgBox(StringResources.Decode("", 60839), MsgBoxStyle.OkOnly)
            Return 0
        End If
    End Function
#End Region
    ''' <summary>
    ''' Builds the profile polygon, closes it down to ModelBot and applies the even-odd ray test.
    ''' Points on the surface line return True.
    ''' </summary>
    Function isBellowOrOnSurface_Raycast(ByRef xp As Double, ByRef yp As Double) As Boolean


        Dim ε As Double = Me.ε


        Dim xSrf As New List(Of Double)
        Dim ySrf As New List(Of Double)
        For i = 0 To Me.x.Count - 1
            ' A vertex whose sides differ by less than NumericConstants.GetDouble(677) becomes one
            ' point. Otherwise it becomes two points at the same x, left value first, which gives
            ' a vertical edge.
            If Math.Abs(Me.YLeft(i) - Me.YRight(i)) < NumericConstants.GetDouble(677) Then
                xSrf.Add(Me.x(i))
                ySrf.Add(Me.YLeft(i))
            Else
                xSrf.Add(Me.x(i))
                ySrf.Add(Me.YLeft(i))
                xSrf.Add(Me.x(i))
                ySrf.Add(Me.YRight(i))
            End If
        Next
        Dim range As Integer = Math.Min(xSrf.Count, ySrf.Count)

        ' Fewer than NumericConstants.GetInt(2) points cannot form the polygon, so the method
        ' returns False.
        If range < NumericConstants.GetInt(2) Then Return False

        Dim xMin As Double = xSrf(0)
        Dim xMax As Double = xSrf(0)
        Dim yMin As Double = ySrf(0)
        Dim yMax As Double = ySrf(0)
        For i = 1 To range - 1
            If xSrf(i) < xMin Then
                xMin = xSrf(i)
            End If
            If xSrf(i) > xMax Then
                xMax = xSrf(i)
            End If
            If ySrf(i) < yMin Then
                yMin = ySrf(i)
            End If
            If ySrf(i) > yMax Then
                yMax = ySrf(i)
            End If
        Next

        ' The polygon closes from the last surface point down to (xMax, ModelBot), across to
        ' (xMin, ModelBot), then back up to the first point through the loop's wrap-around edge.
        ' This outline is simple when the points ascend in x. yMin is lowered to ModelBot so the
        ' box test below covers the filled region.
        xSrf.Add(xMax)
        ySrf.Add(ModelBot)
        xSrf.Add(xMin)
        ySrf.Add(ModelBot)
        yMin = ModelBot
        range = Math.Min(xSrf.Count, ySrf.Count)

        ' Points outside the bounding box widened by ε are outside.
        If xp < xMin - ε OrElse xp > xMax + ε OrElse yp < yMin - ε OrElse yp > yMax + ε Then
            Return False
        End If
        If isonSurface_Raycast(xp, yp) Then
            Return True
        End If

        ' Even-odd rule: a ray from the point toward +x crosses the edge from point prevIndex to
        ' point i when one end is strictly above yp and the other is not, and xp lies left of the
        ' edge at height yp. The span test means y2 never equals y1 in the division. Example: with
        ' points (0,5), (10,5) and ModelBot set to -20, the point (5,0) crosses only the edge from
        ' (10,-20) to (10,5), so it is inside.
        Dim inside As Boolean = False
        Dim prevIndex As Integer = range - 1
        For i = 0 To range - 1
            Dim x1 As Double = xSrf(i)
            Dim y1 As Double = ySrf(i)
            Dim x2 As Double = xSrf(prevIndex)
            Dim y2 As Double = ySrf(prevIndex)


            If y1 > yp <> y2 > yp AndAlso xp < (x2 - x1) * (yp - y1) / (y2 - y1) + x1 Then
                inside = Not inside
            End If
            prevIndex = i
        Next

        Return inside

    End Function


    ''' <summary>
    ''' True when the point lies within ε of any consecutive pair of profile points, including the
    ''' vertical edges at steps. The closing edges used by the ray tests are not checked.
    ''' </summary>
    Function isonSurface_Raycast(ByRef xp As Double, ByRef yp As Double) As Boolean

        Dim ε As Double = Me.ε

        Dim xSrf As New List(Of Double)
        Dim ySrf As New List(Of Double)
        For i = 0 To Me.x.Count - 1
            If Math.Abs(Me.YLeft(i) - Me.YRight(i)) < NumericConstants.GetDouble(677) Then
                xSrf.Add(Me.x(i))
                ySrf.Add(Me.YLeft(i))
            Else
                xSrf.Add(Me.x(i))
                ySrf.Add(Me.YLeft(i))
                xSrf.Add(Me.x(i))
                ySrf.Add(Me.YRight(i))
            End If
        Next

        For i As Integer = 0 To Math.Min(xSrf.Count, ySrf.Count) - 2
            If PointOnSegment(xSrf(i), ySrf(i), xSrf(i + 1), ySrf(i + 1), xp, yp, ε) Then
                Return True
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' Strictly below. It uses the same polygon as isBellowOrOnSurface_Raycast, but closed at yMin
    ''' minus NumericConstants.GetDouble(9) instead of at ModelBot, and points on the surface line
    ''' return False.
    ''' </summary>
    Function isbellow_Raycast(ByRef xp As Double, ByRef yp As Double) As Boolean
        Dim ε As Double = Me.ε
        Dim xSrf As New List(Of Double)
        Dim ySrf As New List(Of Double)
        For i = 0 To Me.x.Count - 1
            If Math.Abs(Me.YLeft(i) - Me.YRight(i)) < NumericConstants.GetDouble(677) Then
                xSrf.Add(Me.x(i))
                ySrf.Add(Me.YLeft(i))
            Else
                xSrf.Add(Me.x(i))
                ySrf.Add(Me.YLeft(i))
                xSrf.Add(Me.x(i))
                ySrf.Add(Me.YRight(i))
            End If
        Next
        ' There is no count check before xSrf(0), so the profile needs at least one vertex.
        Dim range As Integer = Math.Min(xSrf.Count, ySrf.Count)

        Dim xMin As Double = xSrf(0)
        Dim xMax As Double = xSrf(0)
        Dim yMin As Double = ySrf(0)
        Dim yMax As Double = ySrf(0)
        For i = 1 To range - 1
            If xSrf(i) < xMin Then
                xMin = xSrf(i)
            End If
            If xSrf(i) > xMax Then
                xMax = xSrf(i)
            End If
            If ySrf(i) < yMin Then
                yMin = ySrf(i)
            End If
            If ySrf(i) > yMax Then
                yMax = ySrf(i)
            End If
        Next

        xSrf.Add(xMax)
        ySrf.Add(yMin - NumericConstants.GetDouble(9))
        xSrf.Add(xMin)
        ySrf.Add(yMin - NumericConstants.GetDouble(9))
        yMin = yMin - NumericConstants.GetDouble(9)

        range = Math.Min(xSrf.Count, ySrf.Count)

        If xp < xMin - ε OrElse xp > xMax + ε OrElse yp < yMin - ε OrElse yp > yMax + ε Then
            Return False
        End If
        If isonSurface_Raycast(xp, yp) Then
            Return False
        End If

        Dim inside As Boolean = False
        Dim prevIndex As Integer = range - 1
        For i = 0 To range - 1
            Dim x1 As Double = xSrf(i)
            Dim y1 As Double = ySrf(i)
            Dim x2 As Double = xSrf(prevIndex)
            Dim y2 As Double = ySrf(prevIndex)

            If y1 > yp <> y2 > yp AndAlso xp < (x2 - x1) * (yp - y1) / (y2 - y1) + x1 Then
                inside = Not inside
            End If
            prevIndex = i
        Next

        Return inside

    End Function
    ''' <summary>
    ''' The point must lie inside the segment's box widened by tolerance, with a cross product of at
    ''' most tolerance and a projection between the two ends. The cross product scales with segment
    ''' length, so the allowed distance from the line is tolerance divided by that length. Example:
    ''' segment (0,0)-(4,0) and point (2,0) give cross 0, dot 8 and squared length 16, so the result
    ''' is True; (5,0) already fails the box.
    ''' </summary>
    Private Function PointOnSegment(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal xp As Double, ByVal yp As Double, tolerance As Double) As Boolean

        If xp < Math.Min(x1, x2) - tolerance OrElse xp > Math.Max(x1, x2) + tolerance OrElse yp < Math.Min(y1, y2) - tolerance OrElse yp > Math.Max(y1, y2) + tolerance Then
            Return False
        End If

        Dim dx As Double = x2 - x1
        Dim dy As Double = y2 - y1
        Dim dxb As Double = xp - x1
        Dim dyb As Double = yp - y1

        Dim crossProduct As Double = dx * dyb - dy * dxb
        If Math.Abs(crossProduct) > tolerance Then
            Return False
        End If

        Dim dotProduct As Double = dxb * dx + dyb * dy
        If dotProduct < -tolerance Then
            Return False
        End If

        Dim squaredLength As Double = dx * dx + dy * dy
        If dotProduct > squaredLength + tolerance Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Takes the surface segment under the midpoint of the given segment (through getLine with
    ''' side) and intersects its infinite line with the given segment. Returns the crossing's
    ''' distance from (x1, y1) as a fraction of the segment length, or -1 when the lines are
    ''' parallel or the crossing lies outside the given segment's box. Example: segment (0,0)-(0,10)
    ''' against a surface piece from (-5,4) to (5,4) meets at (0,4) and returns 0.4.
    ''' </summary>
    Function GetIntersectionDistance(ByVal x1, ByVal y1, ByVal x2, ByVal y2, ByVal side)
        Dim xp As Object = (x1 + x2) / 2
        Dim yp As Object = (y1 + y2) / 2

        Dim x3, y3, x4, y4 As Double
        getLine(xp, yp, x3, y3, x4, y4, side)

        If (x1 - x2) * (y3 - y4) - (y1 - y2) * (x3 - x4) = 0 Then
            'parallel
            Return -1
        End If

        Dim intersectionX1 As Double = ((x1 * y2 - y1 * x2) * (x3 - x4) - (x1 - x2) * (x3 * y4 - y3 * x4)) / ((x1 - x2) * (y3 - y4) - (y1 - y2) * (x3 - x4))
        Dim intersectionY1 As Double = ((x1 * y2 - y1 * x2) * (y3 - y4) - (y1 - y2) * (x3 * y4 - y3 * x4)) / ((x1 - x2) * (y3 - y4) - (y1 - y2) * (x3 - x4))


        ' Coordinates are rounded to NumericConstants.GetInt(16) decimals before the box
        ' comparison, so a crossing within that rounding of an end still counts.
        If (Math.Round(intersectionX1, NumericConstants.GetInt(16)) >= Math.Round(Math.Min(x1, x2), NumericConstants.GetInt(16)) And
            Math.Round(intersectionX1, NumericConstants.GetInt(16)) <= Math.Round(Math.Max(x1, x2), NumericConstants.GetInt(16))) AndAlso
           (Math.Round(intersectionY1, NumericConstants.GetInt(16)) >= Math.Round(Math.Min(y1, y2), NumericConstants.GetInt(16)) And
            Math.Round(intersectionY1, NumericConstants.GetInt(16)) <= Math.Round(Math.Max(y1, y2), NumericConstants.GetInt(16))) Then

            Return Math.Sqrt((intersectionX1 - x1) ^ 2 + (intersectionY1 - y1) ^ 2) / Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        Else
            'no intersection
            Return -1

        End If

    End Function

    ''' <summary>
    ''' Returns the profile height at xp by the same interpolation as the tests, with side choosing
    ''' YLeft (0) or YRight at a vertex. Returns 0 when no segment holds xp.
    ''' </summary>
    Function getY(ByVal xp, Optional ByVal side = 0)
        Dim y As Double
        For j As Integer = 0 To Me.x.Count - 2
            If xp > Me.x(j) And xp < Me.x(j + 1) Then
                y = YRight(j) + (YLeft(j + 1) - YRight(j)) * (xp - Me.x(j)) / (Me.x(j + 1) - Me.x(j))
                Return y
            End If
            If xp = Me.x(j) Then

                If side = 0 Then
                    y = YLeft(j)
                Else
                    y = YRight(j)
                End If
                Return y
            End If
            If xp = Me.x(j + 1) Then

                If side = 0 Then
                    y = YLeft(j + 1)
                Else
                    y = YRight(j + 1)
                End If

                Return y
            End If

        Next

        Return 0
    End Function


    ''' <summary>
    ''' For each segment, gets or creates mesh points at (x(j), YRight(j)) and (x(j+1), YLeft(j+1))
    ''' with the size from getCorrectedMesh, then adds a segment between them. The vertical edge
    ''' between YLeft and YRight at a step is not added.
    ''' </summary>
    Sub AddinMesh(ByRef mesh As meshGMSH, ByVal meshD As Double)
        Dim c_i As Integer
        Dim c_f As Integer
        ' Holds the size for the current point. It shadows the field of the same name, which
        ' getCorrectedMesh reads.
        Dim CorrectedMesh As Double

        CorrectedMesh = meshD
        For j As Integer = 0 To Me.x.Count - 2

            CorrectedMesh = getCorrectedMesh(Me.x(j), meshD)
            c_i = mesh.CheckIfExistingElseNewPoint(Me.x(j), Me.YRight(j), CorrectedMesh, True)
            CorrectedMesh = getCorrectedMesh(Me.x(j + 1), meshD)
            c_f = mesh.CheckIfExistingElseNewPoint(Me.x(j + 1), Me.YLeft(j + 1), CorrectedMesh, True)
            mesh.addsegment(New MeshSegment(mesh.points(c_i), mesh.points(c_f)))
        Next


    End Sub


    ''' <summary>
    ''' Returns the ends of the segment that strictly contains xp. When xp equals a vertex or lies
    ''' outside the range, the ByRef outputs are left unchanged.
    ''' </summary>
    Sub getSegment(ByVal xp, ByVal yp, ByRef x1, ByRef x2, ByRef y1, ByRef y2)
        Dim ys As Double
        For j As Integer = 0 To Me.x.Count - 2
            If xp > Me.x(j) And xp < Me.x(j + 1) Then
                ys = YRight(j) + (YLeft(j + 1) - YRight(j)) * (xp - Me.x(j)) / (Me.x(j + 1) - Me.x(j))
                x1 = Me.x(j)
                x2 = Me.x(j + 1)
                y1 = Me.YRight(j)
                y2 = Me.YLeft(j + 1)
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Like getSegment, but at a vertex side picks the neighbouring segment. At x(j) it takes the
    ''' right-hand segment when j is 0 or side is 1, otherwise the left one. At x(j+1) it takes the
    ''' left-hand segment when that is the last vertex or side is 0, otherwise the right one.
    ''' Example: x = 0, 5, 10 and xp = 5 give the segment 0 to 5 for side 0 and 5 to 10 for side 1.
    ''' </summary>
    Sub getLine(ByVal xp, ByVal yp, ByRef x1, ByRef y1, ByRef x2, ByRef y2, ByVal side)
        For j As Integer = 0 To Me.x.Count - 2
            If xp > Me.x(j) And xp < Me.x(j + 1) Then
                x1 = Me.x(j)
                x2 = Me.x(j + 1)
                y1 = Me.YRight(j)
                y2 = Me.YLeft(j + 1)
                Exit Sub
            End If
            If xp = Me.x(j) Then
                If j = 0 Or side = 1 Then
                    x1 = Me.x(j)
                    x2 = Me.x(j + 1)
                    y1 = Me.YRight(j)
                    y2 = Me.YLeft(j + 1)
                Else
                    x1 = Me.x(j - 1)
                    x2 = Me.x(j)
                    y1 = Me.YRight(j - 1)
                    y2 = Me.YLeft(j)
                End If
                Exit Sub
            End If
            If xp = Me.x(j + 1) Then
                If j + 1 = Me.x.Count - 1 Or side = 0 Then
                    x1 = Me.x(j)
                    x2 = Me.x(j + 1)
                    y1 = Me.YRight(j)
                    y2 = Me.YLeft(j + 1)
                Else
                    x1 = Me.x(j + 1)
                    x2 = Me.x(j + 2)
                    y1 = Me.YRight(j + 1)
                    y2 = Me.YLeft(j + 2)
                End If
                Exit Sub
            End If


        Next

    End Sub
    Sub AddInMeshol(ByVal mesh As meshGMSH, ByVal meshD As Double)
        Dim n As Integer = mesh.points.Count
    End Sub

    ''' <summary>
    ''' Returns CorrectedMesh when hascorectedMesh is set and x, rounded to
    ''' NumericConstants.GetInt(18) decimals, lies within [xmeshi, xmeshF] inclusive. Otherwise
    ''' returns meshd.
    ''' </summary>
    Function getCorrectedMesh(x, meshd)

        If hascorectedMesh Then

            If Math.Round(xmeshi, NumericConstants.GetInt(18)) <= Math.Round(x, NumericConstants.GetInt(18)) And Math.Round(x, NumericConstants.GetInt(18)) <= Math.Round(xmeshF, NumericConstants.GetInt(18)) Then
                Return CorrectedMesh
            End If

        End If

        Return meshd

    End Function


    ''' <summary>
    ''' Appends the profile from x1 to x2 to the caller's lists: x1 with its right-side height,
    ''' every vertex strictly between with its right-side height, and x2 with its left-side height.
    ''' Example: x = 0, 5, 10 with x1 = 2 and x2 = 8 appends x values 2, 5, 8.
    ''' </summary>
    Sub getSurfaceSegment(ByVal x1 As Double, ByVal x2 As Double _
                         , ByRef xsuri As List(Of Double), ByRef ysuri As List(Of Double))
        xsuri.Add(x1)
        ysuri.Add(getY(x1, 1))


        For j As Integer = 0 To Me.x.Count - 1
            If Me.x(j) > x1 And Me.x(j) < x2 Then
                xsuri.Add(Me.x(j))
                ysuri.Add(getY(Me.x(j), 1))

            End If

        Next

        xsuri.Add(x2)
        ysuri.Add(getY(x2, 0))

    End Sub


    ''' <summary>
    ''' Compares this profile with another one, used late bound through yaxies and getY, at evenly
    ''' spaced samples over their shared x range. It looks for where the two come within
    ''' NumericConstants.GetDouble(69) times DistMax of each other.
    ''' </summary>
    Sub CheckcorectedMesh(surface, DistMax)

        Dim xmin As Double = Math.Max(Me.x(0), CDbl(surface.yaxies(0)))
        Dim xmax As Double = Math.Min(Me.x(Me.x.Count - 1), CDbl(surface.yaxies(surface.yaxies.Count - 1)))

        Dim hasmeshi As Boolean = False
        ' First pass: the first sample where either side's gap is within the limit, yet larger
        ' than NumericConstants.GetDouble(8) after rounding, sets xmeshi. The corrected size is
        ' NumericConstants.GetDouble(83) times the left-side gap.
        For j As Integer = 0 To NumericConstants.GetInt(37)
            Dim xr As Double = xmin + (j / NumericConstants.GetDouble(359)) * (xmax - xmin)
            Dim y1 As Double = getY(xr, 0)
            Dim ys1 As Double = surface.getY(xr)
            Dim y2 As Double = getY(xr, 1)
            Dim ys2 As Double = surface.getY(xr, 1)

            If Math.Abs(y2 - ys2) <= NumericConstants.GetDouble(69) * DistMax And Math.Round(Math.Abs(y2 - ys2), NumericConstants.GetInt(18)) > NumericConstants.GetDouble(8) Then

                xmeshi = xr
                CorrectedMesh = NumericConstants.GetDouble(83) * Math.Abs(y1 - ys1)
                hascorectedMesh = True
                hasmeshi = True
                Exit For
            End If
            If Math.Abs(y1 - ys1) <= NumericConstants.GetDouble(69) * DistMax And Math.Round(Math.Abs(y1 - ys1), NumericConstants.GetInt(18)) > NumericConstants.GetDouble(8) Then
                xmeshi = xr
                CorrectedMesh = NumericConstants.GetDouble(83) * Math.Abs(y1 - ys1)
                hascorectedMesh = True
                hasmeshi = True
                Exit For
            End If
        Next
        ' Second pass: xmeshF becomes the last sample where either gap is within the limit, with
        ' no lower bound on the gap.
        For j As Integer = 0 To NumericConstants.GetInt(37)
            Dim xr As Double = xmin + (j / NumericConstants.GetDouble(359)) * (xmax - xmin)
            Dim y1 As Double = getY(xr, 0)
            Dim ys1 As Double = surface.getY(xr)
            Dim y2 As Double = getY(xr, 1)
            Dim ys2 As Double = surface.getY(xr, 1)

            If Math.Abs(y2 - ys2) <= NumericConstants.GetDouble(69) * DistMax Then
                xmeshF = xr
            End If
            If Math.Abs(y1 - ys1) <= NumericConstants.GetDouble(69) * DistMax Then
                xmeshF = xr
            End If

        Next
        ' Only when a start was found are the same settings copied onto the other profile, so both
        ' use one corrected size over one range. This profile's own fields were already set above.
        If hasmeshi Then
            surface.hascorectedMesh = hascorectedMesh
            surface.CorrectedMesh = CorrectedMesh
            surface.xmeshi = xmeshi
            surface.xmeshF = xmeshF
        End If


    End Sub

    ''' <summary>
    ''' Insertion sort by x that carries YLeft and YRight along with each x. It stops at the first
    ''' earlier x that is not greater, so vertices with equal x keep their input order.
    ''' </summary>
    Sub SortX()

        Dim pos As Integer
        For i As Integer = 1 To Me.x.Count - 1
            Dim yp As Double = Me.x(i)
            Dim ypL As Double = Me.YLeft(i)
            Dim ypR As Double = Me.YRight(i)
            pos = i - 1
            While (pos >= 0)
                If Me.x(pos) <= yp Then
                    Exit While
                End If
                Me.YLeft(pos + 1) = Me.YLeft(pos)
                Me.YRight(pos + 1) = Me.YRight(pos)
                Me.x(pos + 1) = Me.x(pos)
                pos = pos - 1
            End While
            Me.YLeft(pos + 1) = ypL
            Me.YRight(pos + 1) = ypR
            Me.x(pos + 1) = yp
        Next

    End Sub

End Class
