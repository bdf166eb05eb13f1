' Finds where a straight level or a segment meets a polyline or polygon given as coordinate
' arrays, point arrays or lists, and grows paths with new points at such crossings. The
' Inter_ClosedPath_X/Y functions walk consecutive point pairs and widen a min/max pair that starts
' inverted by max_worldSize, so an untouched pair means no crossing. The
' Inter_ClosedPath_MultiYatX overloads gather every y where a vertical line at x meets a
' non-vertical edge into a caller-owned array, grown by ReDim Preserve and optionally sorted
' largest first. Each overload adds the closing edge (last point back to first) only under its own
' flag and closure test. The list and point overloads of the segment functions copy coordinates
' into plain arrays and hand them to the array versions.
Option Strict Off
Option Explicit On

Imports DeepExLink
Imports Clipper2Lib
Imports System.Runtime.InteropServices
Imports DevExpress.XtraPrinting.Native
Imports System.Drawing.Printing
Imports GMap.NET.WindowsForms.Markers

Partial Module GeometryHelpers

    ''' <summary>
    ''' Takes a level that is compared against the y coordinates and returns in
    ''' InterVal_Left/InterVal_Right the smallest and largest x where any edge reaches that level.
    ''' Only pairs (i, i + 1) are tested, so the edge from the last point back to the first counts
    ''' only when the arrays repeat the first point at the end.
    ''' </summary>
    Public Function Inter_ClosedPath_Y(ByRef xarray() As Double, ByRef yarray() As Double, ByRef x As Double, ByRef InterVal_Left As Double, ByRef InterVal_Right As Double) As Boolean

        Dim Index As Integer
        Dim pt_x As Double
        Dim p1_x As Double
        Dim p1_y As Double
        Dim p2_x As Double
        Dim p2_y As Double
        Dim pl As Double
        Dim pr As Double
        Dim CurVal As Double

        Inter_ClosedPath_Y = True

        ' Upper bound of xarray is also used for yarray, so both arrays must have the same length;
        ' a single point gives no edges and the result is False.
        Dim ArrayUpperBound As Integer = xarray.GetUpperBound(0)

        ' Left starts far above and Right far below any coordinate, so the first crossing replaces
        ' both. Example: xarray(0) = 5 gives Left = 5 + 1E20 and Right = 5 - 1E20; a first
        ' crossing at x = 3 sets both to 3.
        InterVal_Left = xarray(0) + max_worldSize
        InterVal_Right = xarray(0) - max_worldSize
        CurVal = InterVal_Right

        ' Edge i runs from point i to point i + 1; the last point is never the start of an edge
        ' here.
        For Index = 0 To ArrayUpperBound - 1

            p1_x = xarray(Index)
            p1_y = yarray(Index)
            p2_x = xarray(Index + 1)
            p2_y = yarray(Index + 1)

            ' pl and pr are the y range of the edge, despite the names also used for x ranges
            ' below.
            pl = Math.Min(p1_y, p2_y)
            pr = Math.Max(p1_y, p2_y)
            ' Equivalent to pl <= x <= pr, so an edge that only touches the level at an end point
            ' still counts. A vertex lying exactly on the level is met by both edges that share it
            ' and gives the same x twice, which the min/max does not mind.
            If (Not (x >= pl)) = False And (Not (x <= pr)) = False Then
                ' A sloped edge meets the level at one point; Find_VALinBetweenX is given the
                ' level followed by the edge's (y, x) end points and returns the x used for the
                ' bounds.
                If pl <> pr Then
                    pt_x = Find_VALinBetweenX(x, p1_y, p1_x, p2_y, p2_x)
                    InterVal_Left = Math.Min(pt_x, InterVal_Left)
                    InterVal_Right = Math.Max(pt_x, InterVal_Right)
                Else

                    ' An edge lying flat on the level touches it along its whole length, so both
                    ' of its end x values widen the bounds.
                    pt_x = Math.Min(p1_x, p2_x)
                    InterVal_Left = (Math.Min(pt_x, InterVal_Left))

                    pt_x = Math.Max(p1_x, p2_x)
                    InterVal_Right = (Math.Max(InterVal_Right, pt_x))

                End If

            End If

        Next

        ' False when the bounds are still inverted, so no edge met the level.
        If InterVal_Left > InterVal_Right Then
            Inter_ClosedPath_Y = False
        End If

    End Function

    ''' <summary>
    ''' Same scan with the axes swapped: the level y is compared against the x coordinates, and the
    ''' bounds are the lowest and highest y where an edge reaches it. Example: square
    ''' (0,0),(4,0),(4,4),(0,4),(0,0) with level 2 meets the two horizontal edges at y = 0 and y =
    ''' 4, so Left = 0 and Right = 4.
    ''' </summary>
    Public Function Inter_ClosedPath_X(ByRef xarray() As Double, ByRef yarray() As Double, ByRef y As Double, ByRef InterVal_Left As Double, ByRef InterVal_Right As Double) As Boolean

        Dim Index As Integer
        Dim pt_x As Double
        Dim p1_x As Double
        Dim p1_y As Double
        Dim p2_x As Double
        Dim p2_y As Double
        Dim pl As Double
        Dim pr As Double
        Dim CurVal As Double

        Inter_ClosedPath_X = True

        Dim ArrayUpperBound As Integer = xarray.GetUpperBound(0)

        ' Bounds start inverted around the first point's y so the first crossing overwrites them.
        InterVal_Left = yarray(0) + max_worldSize
        InterVal_Right = yarray(0) - max_worldSize
        CurVal = InterVal_Right

        For Index = 0 To ArrayUpperBound - 1

            p1_x = xarray(Index)
            p1_y = yarray(Index)
            p2_x = xarray(Index + 1)
            p2_y = yarray(Index + 1)

            pl = Math.Min(p1_x, p2_x)
            pr = Math.Max(p1_x, p2_x)
            ' Inclusive test on the edge's x range; the vertical edges at x = 0 or 4 in the square
            ' example only match when the level equals their x.
            If (Not (y >= pl)) = False And (Not (y <= pr)) = False Then
                If pl <> pr Then
                    pt_x = Find_VALinBetweenX(y, p1_x, p1_y, p2_x, p2_y)
                    InterVal_Right = Math.Max(pt_x, InterVal_Right)
                    InterVal_Left = Math.Min(pt_x, InterVal_Left)
                Else

                    ' A vertical edge at the level spans from its lower to its upper y, and both
                    ' ends widen the bounds.
                    pt_x = Math.Max(p1_y, p2_y)
                    InterVal_Right = Math.Max(InterVal_Right, pt_x)

                    pt_x = Math.Min(p1_y, p2_y)
                    InterVal_Left = Math.Min(InterVal_Left, pt_x)

                End If

            End If

        Next

        If InterVal_Left > InterVal_Right Then
            Inter_ClosedPath_X = False
        End If

    End Function

    ''' <summary>
    ''' PointF version of the scan against x coordinates; note the argument order puts the bounds
    ''' before the level. Unlike the array version it also tests the closing edge from the last
    ''' point back to the first.
    ''' </summary>
    Public Function Inter_ClosedPath_X(ByRef Points() As PointF, ByRef InterVal_Left As Double, ByRef InterVal_Right As Double, ByRef y As Double) As Boolean

        Dim Index As Integer
        Dim pt_x As Double
        Dim p1_x As Double
        Dim p1_y As Double
        Dim p2_x As Double
        Dim p2_y As Double
        Dim pl As Double
        Dim pr As Double
        Dim CurVal As Double

        Inter_ClosedPath_X = True

        ' Points must hold at least one element, since Points(0) is read before any edge is
        ' tested.
        Dim ArrayUpperBound As Integer = Points.GetUpperBound(0)

        InterVal_Left = Points(0).Y + max_worldSize
        InterVal_Right = Points(0).Y - max_worldSize
        CurVal = InterVal_Right

        For Index = 0 To ArrayUpperBound - 1

            p1_x = Points(Index).X
            p1_y = Points(Index).Y
            p2_x = Points(Index + 1).X
            p2_y = Points(Index + 1).Y

            pl = Math.Min(p1_x, p2_x)
            pr = Math.Max(p1_x, p2_x)
            If (Not (y >= pl)) = False And (Not (y <= pr)) = False Then
                If pl <> pr Then
                    pt_x = Find_VALinBetweenX(y, p1_x, p1_y, p2_x, p2_y)
                    InterVal_Right = Math.Max(pt_x, InterVal_Right)
                    InterVal_Left = Math.Min(pt_x, InterVal_Left)
                Else

                    pt_x = Math.Max(p1_y, p2_y)
                    InterVal_Right = Math.Max(InterVal_Right, pt_x)

                    pt_x = Math.Min(p1_y, p2_y)
                    InterVal_Left = Math.Min(InterVal_Left, pt_x)

                End If

            End If

        Next

        ' The closing edge is checked only when the path has at least two points and its first and
        ' last X differ, which also keeps the closing edge from being vertical so the flat case
        ' needs no handling here.
        If ArrayUpperBound > 0 Then
            If (Points(0).X <> Points(ArrayUpperBound).X) Then
                p1_x = Points(0).X
                p1_y = Points(0).Y
                p2_x = Points(ArrayUpperBound).X
                p2_y = Points(ArrayUpperBound).Y

                pl = Math.Min(p1_x, p2_x)
                pr = Math.Max(p1_x, p2_x)
                If (Not (y >= pl)) = False And (Not (y <= pr)) = False Then
                    ' The closing edge passes the first point as p1 and the last as p2, the
                    ' reverse of the loop's order; the crossing is the same either way for a
                    ' straight edge.
                    pt_x = Find_VALinBetweenX(y, p1_x, p1_y, p2_x, p2_y)
                    InterVal_Right = Math.Max(pt_x, InterVal_Right)
                    InterVal_Left = Math.Min(pt_x, InterVal_Left)
                End If
            End If
        End If

        If InterVal_Left > InterVal_Right Then
            Inter_ClosedPath_X = False
        End If

    End Function

    ''' <summary>
    ''' Looks for the first interior vertex (index 1 to upper bound minus 1) that equals (x, y)
    ''' exactly and classifies the turn made there from the shape of its two neighbouring edges.
    ''' Returns -1 when no interior vertex matches or when the vertex matches no pattern,
    ''' dr_NOValidPath for the two nested-polygon shapes, and dr_ReEntrantPoly1/2/3 for the others.
    ''' </summary>
    Public Function Inter_ClosePath_ReEntrant(ByRef xarray() As Double, ByRef yarray() As Double, ByRef x As Double, ByRef y As Double) As Integer

        ' Re-Entrant Poly is the one that leaves the point it self

        Inter_ClosePath_ReEntrant = -1

        Dim ArrayUpperBound As Integer = xarray.GetUpperBound(0)
        Dim Index As Integer = 0
        Dim p1_x As Double
        Dim p1_y As Double
        Dim p2_x As Double
        Dim p2_y As Double
        Dim p3_x As Double
        Dim p3_y As Double

        ' The first and last points have no neighbour on one side and are never tested.
        For Index = 1 To ArrayUpperBound - 1

            p1_x = xarray(Index - 1)
            p1_y = yarray(Index - 1)
            p2_x = xarray(Index)
            p2_y = yarray(Index)
            p3_x = xarray(Index + 1)
            p3_y = yarray(Index + 1)

            ' Exact floating-point equality; a point that differs by rounding from the vertex is
            ' not found and the result stays -1.
            If y = p2_y And x = p2_x Then

                ' Previous point has the same y and smaller x, next point has the same x and
                ' larger y.
                If p1_y = p2_y And p2_x = p3_x And p2_x > p1_x And p3_y > p2_y Then
                    ' polygon inside another one
                    Inter_ClosePath_ReEntrant = dr_NOValidPath
                    Exit For
                End If

                ' Previous point has the same y and smaller x, next point has both larger x and
                ' larger y.
                If p1_y = p2_y And p2_x < p3_x And p2_x > p1_x And p3_y > p2_y Then
                    ' polygon inside another one
                    Inter_ClosePath_ReEntrant = dr_NOValidPath
                    Exit For
                End If

                '-----------------------------------

                If p1_x = p2_x And p2_y < p1_y And p2_y = p3_y And p3_x > p2_x Then
                    ' poly1 is the poly I leave
                    Inter_ClosePath_ReEntrant = dr_ReEntrantPoly2
                    Exit For
                End If

                ' Previous point has smaller x and larger y, next point has the same y and larger
                ' x.
                If p1_x < p2_x And p2_y < p1_y And p2_y = p3_y And p3_x > p2_x Then
                    ' poly1 is the poly I leave
                    Inter_ClosePath_ReEntrant = dr_ReEntrantPoly2
                    Exit For
                End If

                ' Previous point has the same y and larger x, next point has the same x and
                ' smaller y.
                If p2_x < p1_x And p2_y = p1_y And p3_y < p2_y And p2_x = p3_x Then
                    'agiren --- polygon1 is the big one 
                    Inter_ClosePath_ReEntrant = dr_ReEntrantPoly1
                    Exit For
                End If

                ' Previous point has the same x and smaller y, next point has the same y and
                ' smaller x.
                If p1_x = p2_x And p2_y > p1_y And p2_y = p3_y And p3_x < p2_x Then
                    'agiren --- polygon1 is the big one 
                    Inter_ClosePath_ReEntrant = dr_ReEntrantPoly3
                    Exit For
                End If

                '----------------------------------
                p1_x = p2_x
                p1_y = p2_y

                ' The first matching vertex ends the search even when none of the patterns fit, so
                ' a later vertex at the same place is never examined.
                Exit For

            End If

        Next
    End Function

    ''' <summary>
    ''' Fills yarray_ with the y of every point where a vertical line at x meets a non-vertical
    ''' edge, in path order or largest first when InterValSort is True, and returns whether any was
    ''' found. Only pairs (i, i + 1) are used, so no closing edge is added. When nothing is found
    ''' yarray_ keeps whatever the caller passed in.
    ''' </summary>
    Public Function Inter_ClosedPath_MultiYatX(ByRef xarray() As Double, ByRef yarray() As Double, ByRef yarray_() As Double, ByRef x As Double,
                                               InterValSort As Boolean) As Boolean

        ' yarray_ is a collection of y where x is between the xarray values - it should be Declared with an empty space as argument
        ' check if there is no intersect then the yarray_ would be nothing

        Dim Index As Integer
        Dim Index1 As Integer
        Dim pts_x As Double
        Dim pts_y As Double
        Dim p1_x As Double
        Dim p1_y As Double
        Dim p2_x As Double
        Dim p2_y As Double
        Dim pl As Double
        Dim pr As Double
        Dim PtCounter As Integer
        PtCounter = -1

        Try

            Dim ArrayUpperBound As Integer = xarray.GetUpperBound(0)

            For Index = 0 To ArrayUpperBound - 1

                Index1 = Index + 1

                p1_x = xarray(Index)
                p1_y = yarray(Index)
                p2_x = xarray(Index1)
                p2_y = yarray(Index1)

                ' Vertical edges are skipped: their slope would divide by zero, and their end
                ' points are already reached through the neighbouring edges.
                If p1_x <> p2_x Then

                    pl = Math.Min(p1_x, p2_x)
                    pr = Math.Max(p1_x, p2_x)

                    ' Inclusive on both ends, so a line passing exactly through a vertex is met by
                    ' both edges sharing it; the duplicate check below is what removes the second
                    ' copy.
                    If (Not (x >= pl)) = False And (Not (x <= pr)) = False Then
                        ' pts_y holds the slope and pts_x the resulting y. Example: edge (1.0,
                        ' 1.5)-(2.0, 1.6) with x = 1.52 gives slope 0.1 and y = 1.5 + 0.1 * 0.52 =
                        ' 1.552.
                        pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                        pts_x = p1_y + (pts_y * (x - p1_x))

                        ' The first crossing is always stored. After that, a value is dropped
                        ' only when it exactly equals yarray_(PtCounter), the most recent entry.
                        If PtCounter < 0 Then

                            PtCounter += 1

                            ' yarray_ grows by one element per accepted crossing, keeping the
                            ' earlier values.
                            ReDim Preserve yarray_(PtCounter)
                            yarray_(PtCounter) = pts_x

                        Else

                            If pts_x <> yarray_(PtCounter) Then

                                PtCounter += 1

                                ReDim Preserve yarray_(PtCounter)
                                yarray_(PtCounter) = pts_x

                            End If

                        End If
                    End If
                End If
            Next

            If PtCounter >= 0 Then

                ' it was found

                ' it needs to be sorted

                If InterValSort = True Then

                    ' Exchange sort: each pair is passed to SwapValues whenever the earlier entry
                    ' is smaller, which leaves the largest value first. Example: 1, 3, 2 ends as
                    ' 3, 2, 1.
                    For Index = 0 To yarray_.GetUpperBound(0) - 1

                        For Index1 = Index + 1 To yarray_.GetUpperBound(0)

                            If yarray_(Index) < yarray_(Index1) Then
                                SwapValues(yarray_(Index), yarray_(Index1))
                            End If
                        Next
                    Next
                End If

            End If

        Catch ex As Exception

        End Try

        ' The result depends only on PtCounter, so if an exception is swallowed after some
        ' crossings were stored the call still returns True with the values gathered so far.
        If PtCounter < 0 Then
            Inter_ClosedPath_MultiYatX = False
        Else
            Inter_ClosedPath_MultiYatX = True
        End If
    End Function

    ''' <summary>
    ''' Same collection as the overload above, plus the closing edge from the last point back to the
    ''' first when last_ is True and the path does not already end on its first point.
    ''' </summary>
    Public Function Inter_ClosedPath_MultiYatX(ByRef xarray() As Double, ByRef yarray() As Double, ByRef yarray_() As Double, ByRef x As Double,
                                               InterValSort As Boolean, ByRef last_ As Boolean) As Boolean

        ' yarray_ is a collection of y where x is between the xarray values - it should be Declared with an empty space as argument
        ' check if there is no intersect then the yarray_ would be nothing

        Dim Index As Integer
        Dim Index_last As Integer
        Dim Index1 As Integer
        Dim pts_x As Double
        Dim pts_y As Double
        Dim p1_x As Double
        Dim p1_y As Double
        Dim p2_x As Double
        Dim p2_y As Double
        Dim pl As Double
        Dim pr As Double
        Dim PtCounter As Integer
        PtCounter = -1

        Try

            Dim ArrayUpperBound As Integer = xarray.GetUpperBound(0)

            For Index = 0 To ArrayUpperBound - 1

                Index1 = Index + 1

                p1_x = xarray(Index)
                p1_y = yarray(Index)
                p2_x = xarray(Index1)
                p2_y = yarray(Index1)

                If p1_x <> p2_x Then

                    pl = Math.Min(p1_x, p2_x)
                    pr = Math.Max(p1_x, p2_x)

                    If (Not (x >= pl)) = False And (Not (x <= pr)) = False Then
                        pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                        pts_x = p1_y + (pts_y * (x - p1_x))

                        If PtCounter < 0 Then

                            PtCounter += 1

                            ReDim Preserve yarray_(PtCounter)
                            yarray_(PtCounter) = pts_x

                        Else

                            If pts_x <> yarray_(PtCounter) Then

                                PtCounter += 1

                                ReDim Preserve yarray_(PtCounter)
                                yarray_(PtCounter) = pts_x

                            End If

                        End If
                    End If
                End If
            Next

            'special for last point

            If last_ = True Then

                ' A path whose last point equals its first already contains its closing edge, so
                ' nothing more is added.
                If (xarray(ArrayUpperBound) = xarray(0)) And (yarray(0) = yarray(ArrayUpperBound)) Then

                Else
                    Index1 = 0
                    Index_last = ArrayUpperBound

                    p1_x = xarray(Index_last)
                    p1_y = yarray(Index_last)
                    p2_x = xarray(Index1)
                    p2_y = yarray(Index1)

                    If p1_x <> p2_x Then

                        pl = Math.Min(p1_x, p2_x)
                        pr = Math.Max(p1_x, p2_x)

                        ' The closing edge uses pl < x <= pr, so a line through the closing edge's
                        ' lower-x end point is not counted here; that end is a path vertex already
                        ' met by the edge next to it.
                        If (x > pl And (Not (x <= pr)) = False) Then
                            pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                            pts_x = p1_y + (pts_y * (x - p1_x))

                            ' The closing crossing is appended without comparing it to the
                            ' previous entry, so it may repeat the last stored value.
                            PtCounter += 1

                            ReDim Preserve yarray_(PtCounter)
                            yarray_(PtCounter) = pts_x

                        End If

                    End If
                End If
            End If

            If PtCounter >= 0 Then

                ' it was found

                ' it needs to be sorted

                If InterValSort = True Then

                    For Index = 0 To yarray_.GetUpperBound(0) - 1

                        For Index1 = Index + 1 To yarray_.GetUpperBound(0)

                            If yarray_(Index) < yarray_(Index1) Then
                                SwapValues(yarray_(Index), yarray_(Index1))
                            End If
                        Next
                    Next
                End If

            End If

        Catch ex As Exception

        End Try

        If PtCounter < 0 Then
            Inter_ClosedPath_MultiYatX = False
        Else
            Inter_ClosedPath_MultiYatX = True
        End If
    End Function

    ''' <summary>
    ''' DataPoint array version of the overload with last_: identical steps, reading X and Y from
    ''' each element instead of two parallel arrays.
    ''' </summary>
    Public Function Inter_ClosedPath_MultiYatX(ByRef xarray() As GraphDrawing2.DataPoint, ByRef yarray_() As Double, ByRef x As Double,
                                               InterValSort As Boolean, ByRef last_ As Boolean) As Boolean

        ' yarray_ is a collection of y where x is between the xarray values - it should be Declared with an empty space as argument
        ' check if there is no intersect then the yarray_ would be nothing

        Dim Index As Integer
        Dim Index_last As Integer
        Dim Index1 As Integer
        Dim pts_x As Double
        Dim pts_y As Double
        Dim p1_x As Double
        Dim p1_y As Double
        Dim p2_x As Double
        Dim p2_y As Double
        Dim pl As Double
        Dim pr As Double
        Dim PtCounter As Integer
        PtCounter = -1

        Try

            Dim ArrayUpperBound As Integer = xarray.GetUpperBound(0)

            For Index = 0 To ArrayUpperBound - 1

                Index1 = Index + 1

                p1_x = xarray(Index).X
                p1_y = xarray(Index).Y
                p2_x = xarray(Index1).X
                p2_y = xarray(Index1).Y

                If p1_x <> p2_x Then

                    pl = Math.Min(p1_x, p2_x)
                    pr = Math.Max(p1_x, p2_x)

                    If (Not (x >= pl)) = False And (Not (x <= pr)) = False Then
                        pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                        pts_x = p1_y + (pts_y * (x - p1_x))

                        If PtCounter < 0 Then

                            PtCounter += 1

                            ReDim Preserve yarray_(PtCounter)
                            yarray_(PtCounter) = pts_x

                        Else

                            If pts_x <> yarray_(PtCounter) Then

                                PtCounter += 1

                                ReDim Preserve yarray_(PtCounter)
                                yarray_(PtCounter) = pts_x

                            End If

                        End If
                    End If
                End If
            Next

            'special for last point

            If last_ = True Then

                ' Closed paths (last point equal to first) skip the extra closing edge, as in the
                ' array version.
                If (xarray(ArrayUpperBound).X = xarray(0).X) And (xarray(0).Y = xarray(ArrayUpperBound).Y) Then

                Else
                    Index1 = 0
                    Index_last = ArrayUpperBound

                    p1_x = xarray(Index_last).X
                    p1_y = xarray(Index_last).Y
                    p2_x = xarray(Index1).X
                    p2_y = xarray(Index1).Y

                    If p1_x <> p2_x Then

                        pl = Math.Min(p1_x, p2_x)
                        pr = Math.Max(p1_x, p2_x)

                        ' Lower end of the closing edge's x range is excluded, as in the array
                        ' version, and the value is appended without a duplicate check.
                        If (x > pl And (Not (x <= pr)) = False) Then
                            pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                            pts_x = p1_y + (pts_y * (x - p1_x))

                            PtCounter += 1

                            ReDim Preserve yarray_(PtCounter)
                            yarray_(PtCounter) = pts_x

                        End If

                    End If
                End If
            End If

            If PtCounter >= 0 Then

                ' it was found

                ' it needs to be sorted

                If InterValSort = True Then

                    For Index = 0 To yarray_.GetUpperBound(0) - 1

                        For Index1 = Index + 1 To yarray_.GetUpperBound(0)

                            If yarray_(Index) < yarray_(Index1) Then
                                SwapValues(yarray_(Index), yarray_(Index1))
                            End If
                        Next
                    Next
                End If

            End If

        Catch ex As Exception

        End Try

        If PtCounter < 0 Then
            Inter_ClosedPath_MultiYatX = False
        Else
            Inter_ClosedPath_MultiYatX = True
        End If
    End Function

    ''' <summary>
    ''' Vertex list version: the crossings go into yarray. After the main loop the closing edge from
    ''' the last vertex back to the first is handled in one of two ways, chosen by whether the path
    ''' already ends on its first vertex and by Continuous.
    ''' </summary>
    Public Function Inter_ClosedPath_MultiYatX(ByRef xarray As List(Of DeepExLink.Vertex), ByRef yarray() As Double, ByRef x As Double,
                                               InterValSort As Boolean, Continuous As Boolean) As Boolean

        ' yarray_ is a collection of y where x is between the xarray values - it should be Declared with an empty space as argument
        ' check if there is no intersect then the yarray_ would be nothing

        Dim pts_x As Double
        Dim pts_y As Double
        Dim p1_x As Double
        Dim p1_y As Double
        Dim p2_x As Double
        Dim p2_y As Double
        Dim pl As Double
        Dim pr As Double
        Dim PtCounter As Integer
        PtCounter = -1
        Dim ArrayUpperBound As Integer

        Try

            ' Count - 1 gives the upper index; a list with one vertex has no edges, so only the
            ' closing-edge code below can add anything.
            ArrayUpperBound = xarray.Count - 1

            Dim Index As Integer
            For Index = 0 To ArrayUpperBound - 1

                p1_x = xarray(Index).x
                p1_y = xarray(Index).y
                p2_x = xarray(Index + 1).x
                p2_y = xarray(Index + 1).y
                If p1_x <> p2_x Then

                    pl = Math.Min(p1_x, p2_x)
                    pr = Math.Max(p1_x, p2_x)

                    If (Not (x >= pl)) = False And (Not (x <= pr)) = False Then
                        pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                        pts_x = p1_y + (pts_y * (x - p1_x))

                        If PtCounter < 0 Then

                            PtCounter += 1

                            ReDim Preserve yarray(PtCounter)

                            yarray(PtCounter) = pts_x

                        Else

                            If pts_x <> yarray(PtCounter) Then
                                PtCounter += 1

                                ReDim Preserve yarray(PtCounter)

                                yarray(PtCounter) = pts_x

                            End If

                        End If
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
        ' special case for last segment
        If xarray(0).x = xarray(ArrayUpperBound).x And xarray(0).y = xarray(ArrayUpperBound).y Then
            p1_x = xarray(ArrayUpperBound).x
            p1_y = xarray(ArrayUpperBound).y
            p2_x = xarray(0).x
            p2_y = xarray(0).y
            If p1_x <> p2_x Then

                pl = Math.Min(p1_x, p2_x)
                pr = Math.Max(p1_x, p2_x)

                If (Not (x >= pl)) = False And (Not (x <= pr)) = False Then
                    pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                    pts_x = p1_y + (pts_y * (x - p1_x))
                    PtCounter += 1
                    ReDim Preserve yarray(PtCounter)
                    yarray(PtCounter) = pts_x

                End If
            End If
        Else
            ' For a path that does not end on its first vertex, Continuous = True treats it as
            ' closed and tests the edge from the last vertex back to the first with the same
            ' inclusive range and duplicate check as the main loop.
            If Continuous = True Then
                Dim Index As Integer = ArrayUpperBound
                p1_x = xarray(Index).x
                p1_y = xarray(Index).y
                p2_x = xarray(0).x
                p2_y = xarray(0).y

                If p1_x <> p2_x Then

                    pl = Math.Min(p1_x, p2_x)
                    pr = Math.Max(p1_x, p2_x)

                    If (Not (x >= pl)) = False And (Not (x <= pr)) = False Then
                        pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                        pts_x = p1_y + (pts_y * (x - p1_x))

                        If PtCounter < 0 Then

                            PtCounter += 1

                            ReDim Preserve yarray(PtCounter)

                            yarray(PtCounter) = pts_x

                        Else

                            If pts_x <> yarray(PtCounter) Then

                                PtCounter += 1

                                ReDim Preserve yarray(PtCounter)

                                yarray(PtCounter) = pts_x

                            End If

                        End If
                    End If
                End If

            End If

        End If

        ' Sorting runs outside the Try, after the closing edge, so the closing crossing is placed
        ' in order with the others.
        If PtCounter >= 0 Then

            ' it was found

            ' it needs to be sorted

            If InterValSort = True Then
                Dim Index As Integer
                Dim Index1 As Integer
                For Index = 0 To yarray.GetUpperBound(0) - 1

                    For Index1 = Index + 1 To yarray.GetUpperBound(0)

                        If yarray(Index) < yarray(Index1) Then
                            SwapValues(yarray(Index), yarray(Index1))
                        End If
                    Next
                Next

            End If

        End If


        If PtCounter < 0 Then
            Inter_ClosedPath_MultiYatX = False
        Else
            Inter_ClosedPath_MultiYatX = True
        End If
    End Function

    ''' <summary>
    ''' DataPoint list version. The comments below explain why an already closed path gets no extra
    ''' closing edge, while an open path gets one only when LastpointEqualsFirstPoint is True (the
    ''' default), with the same duplicate check as the main loop.
    ''' </summary>
    Public Function Inter_ClosedPath_MultiYatX(ByRef xarray As List(Of GraphDrawing2.DataPoint), ByRef yarray() As Double, ByRef x As Double,
                                               InterValSort As Boolean, Optional LastpointEqualsFirstPoint As Boolean = True) As Boolean

        ' yarray_ is a collection of y where x is between the xarray values - it should be Declared with an empty space as argument
        ' check if there is no intersect then the yarray_ would be nothing
        ' example ---> x = 1.52, xp1 = 1.0, xp2 = 2.0, yp1 = 1.5, yp2 = 1.6
        ' if x was equal or close to xp1 or xp2 then interpolation bound will be close or equal to yp1 or yp2 
        ' that will create an issue where the interpolation bound would not be an even number
        ' that happens when the polygon passes the x value at an segment's end points
        ' to avoid that in both location at xp1 and xp2 we only will add the intersect ( yp1 or yp2) once if it is not added before
        ' strill there is one issue do to the floating rounding and that why a rounding will happen
        ' to select what value will be round up and what down the Islistbound technic is used for that 

        Dim pts_x As Double
        Dim pts_y As Double
        Dim p1_x As Double
        Dim p1_y As Double
        Dim p2_x As Double
        Dim p2_y As Double
        Dim pl As Double
        Dim pr As Double
        Dim PtCounter As Integer
        PtCounter = -1

        Try

            Dim ArrayUpperBound As Integer = xarray.Count - 1

            Dim Index As Integer
            For Index = 0 To ArrayUpperBound - 1

                p1_x = xarray(Index).X
                p1_y = xarray(Index).Y
                p2_x = xarray(Index + 1).X
                p2_y = xarray(Index + 1).Y
                If p1_x <> p2_x Then

                    pl = Math.Min(p1_x, p2_x)
                    pr = Math.Max(p1_x, p2_x)

                    If (Not (x >= pl)) = False And (Not (x <= pr)) = False Then
                        pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                        pts_x = p1_y + (pts_y * (x - p1_x))

                        If PtCounter < 0 Then

                            PtCounter += 1

                            ReDim Preserve yarray(PtCounter)

                            yarray(PtCounter) = pts_x

                        Else

                            If pts_x <> yarray(PtCounter) Then
                                PtCounter += 1

                                ReDim Preserve yarray(PtCounter)

                                yarray(PtCounter) = pts_x

                            End If

                        End If
                    End If
                End If
            Next

            If xarray(0).X = xarray(ArrayUpperBound).X And xarray(0).Y = xarray(ArrayUpperBound).Y Then
                ' Think about it --> if the path is closed and yes the Last point is equals to the first one
                ' then the in between points will not create mirrored x coordinate sin the same path
                ' meaning few points with same x values --- for the rest of x values they will be mirror to each other
                ' considering that when the path is closed we can exclude the last segment of path since it was used 
                ' by previous segment
                ' that will solve the problem where the x value is camed between the two images of the last segment
                ' it was inserting some extra point not intended - case closed contour
            Else
                ' The flag asks for an open path to be treated as closed; the edge from the last
                ' point back to the first is then tested like any other edge.
                If LastpointEqualsFirstPoint = True Then
                    With xarray
                        p1_x = .Item(ArrayUpperBound).X
                        p1_y = .Item(ArrayUpperBound).Y
                        p2_x = .Item(0).X
                        p2_y = .Item(0).Y
                    End With


                    If p1_x <> p2_x Then

                        pl = Math.Min(p1_x, p2_x)
                        pr = Math.Max(p1_x, p2_x)

                        If (Not (x >= pl)) = False And (Not (x <= pr)) = False Then
                            pts_y = (p2_y - p1_y) / (p2_x - p1_x)
                            pts_x = p1_y + (pts_y * (x - p1_x))

                            If PtCounter < 0 Then

                                PtCounter += 1

                                ReDim Preserve yarray(PtCounter)

                                yarray(PtCounter) = pts_x

                            Else

                                If pts_x <> yarray(PtCounter) Then

                                    PtCounter += 1

                                    ReDim Preserve yarray(PtCounter)

                                    yarray(PtCounter) = pts_x

                                End If

                            End If
                        End If
                    End If
                End If
            End If

            ' With a closed path of n crossings, the largest-first order pairs entry 0 with 1, 2
            ' with 3 and so on as the inside spans along the line.
            If PtCounter >= 0 Then

                ' it was found

                ' it needs to be sorted

                If InterValSort = True Then

                    For Index = 0 To yarray.GetUpperBound(0) - 1

                        For Index1 = Index + 1 To yarray.GetUpperBound(0)

                            If yarray(Index) < yarray(Index1) Then
                                SwapValues(yarray(Index), yarray(Index1))
                            End If
                        Next
                    Next

                End If

            End If

        Catch ex As Exception

        End Try

        If PtCounter < 0 Then
            Inter_ClosedPath_MultiYatX = False
        Else
            Inter_ClosedPath_MultiYatX = True
        End If
    End Function

    ''' <summary>
    ''' Linear interpolation of y at x along the first segment whose x range contains x, searched
    ''' from the start of the path. The segment's start index is returned through index and the
    ''' function returns True; with no such segment it returns False and leaves y unchanged.
    ''' </summary>
    Public Function Find_Path_surfaceY_at_x(ByRef xarray() As Double, yarray() As Double, ByRef x As Double, ByRef y As Double,
                                            ByRef index As Integer) As Boolean

        Find_Path_surfaceY_at_x = False
        Try
            ' index is the caller's ByRef variable used as the loop counter, so its value on
            ' return is the segment found, or one past the last start index when nothing matches.
            For index = 0 To xarray.GetUpperBound(0) - 1

                Dim pl As Double
                Dim pr As Double
                pl = Math.Min(xarray(index), xarray(index + 1))
                pr = Math.Max(xarray(index), xarray(index + 1))

                ' Inclusive range, so an x equal to a shared vertex is answered by the earlier of
                ' the two segments.
                If (Not (pl <= x)) = False And (Not (x <= pr)) = False Then
                    ' Example: segment (0, 10)-(4, 18) with x = 1 gives y = 10 + 8 * 1 / 4 = 12.
                    y = yarray(index) + ((yarray(index + 1) - yarray(index)) * (x - xarray(index)) / (xarray(index + 1) - xarray(index)))

                    Return True
                End If
            Next

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Splits every segment whose open x range contains Xvalue, inserting an interpolated point so
    ''' that each such segment gets a vertex at exactly Xvalue. The function declares no return type
    ''' and returns no value; the result is the changed arrays.
    ''' </summary>
    Public Function Path_Insert_Xintersect(ByRef xarray() As Double, ByRef yarray() As Double, ByRef Xvalue As Double)

        ' it does for closed and open path
        ' Xvalue will be used in xarray as new x values between its end
        ' if Xvalue matchs to one of the existing array will not add a new array

        Try
1:
            ' The scan restarts from the first segment after every insertion, because the inserted
            ' element shifts the later indexes and the upper bound.
            For i = 0 To xarray.GetUpperBound(0) - 1

                Dim pl As Double
                Dim pr As Double
                pl = Math.Min(xarray(i), xarray(i + 1))
                pr = Math.Max(xarray(i), xarray(i + 1))

                ' Strict on both ends: a segment that already starts or ends at Xvalue is left
                ' alone, and after a split both halves end at Xvalue, which is why the restart
                ' cannot split the same segment again.
                If ((pl < Xvalue) And (Xvalue < pr)) Then
                    ' Example: segment (0, 0)-(4, 8) with Xvalue = 1 gives New_yValue = 0 + 8 * 1
                    ' / 4 = 2.
                    Dim New_yValue As Double = yarray(i) + ((yarray(i + 1) - yarray(i)) * (Xvalue - xarray(i)) / (xarray(i + 1) - xarray(i)))

                    ' x and y are given the same position i + 1 so the two arrays stay paired
                    ' point by point.
                    Array_InsertPoint(xarray, Xvalue, i + 1)

                    Array_InsertPoint(yarray, New_yValue, i + 1)

                    ' After the split the loop starts over; it stops once no segment has Xvalue
                    ' strictly inside its x range.
                    GoTo 1 ' positive 
                End If
            Next

        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Inserts the point (Xvalue, Yvalue) into the first segment, from the start of the path, whose
    ''' open x range contains Xvalue. Yvalue is taken as given, not interpolated; only one point is
    ''' inserted even if later segments also span Xvalue.
    ''' </summary>
    Public Function Path_Insert_Xintersect(ByRef xarray() As Double, ByRef yarray() As Double, ByRef Xvalue As Double, ByRef Yvalue As Double) As Boolean

        ' it does for closed and open path
        ' Xvalue will be used in xarray as new x values between its end
        ' if Xvalue matchs to one of the existing array will not add a new array

        Try


            For i = 0 To xarray.GetUpperBound(0) - 1

                Dim pl As Double
                Dim pr As Double
                pl = Math.Min(xarray(i), xarray(i + 1))
                pr = Math.Max(xarray(i), xarray(i + 1))

                If ((pl < Xvalue) And (Xvalue < pr)) Then
                    Dim New_yValue As Double = Yvalue

                    Array_InsertPoint(xarray, Xvalue, i + 1)

                    Array_InsertPoint(yarray, New_yValue, i + 1)

                    ' True means a point was inserted; the loop does not go on, so later segments
                    ' are never split by this call.
                    Return True ' positive 
                End If
            Next

        Catch ex As Exception

        End Try
        Return False

    End Function


    ''' <summary>
    ''' Copies the vertex list into two coordinate arrays and passes them to
    ''' Path_Segment_Intersect_Array, whose answer is returned.
    ''' </summary>
    Public Function Path_Segment_Intersect(ByRef xarray As List(Of DeepExLink.Vertex), ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double,
                                           ByRef Xres As Double, ByRef Yres As Double) As Boolean

        ' Return 0 is turned into False by the Boolean return type; a null or empty list leaves
        ' Xres and Yres unchanged.
        If xarray Is Nothing Then Return 0
        If xarray.Count <= 0 Then Return 0

        Dim i As Integer

        Dim ArrayUpperBound As Integer = xarray.Count - 1
        ' New Double(ArrayUpperBound) {} gives Count elements, one per vertex.
        Dim xArrayp() As Double = New Double(ArrayUpperBound) {}
        Dim yArrayp() As Double = New Double(ArrayUpperBound) {}

        For i = 0 To ArrayUpperBound
            xArrayp(i) = xarray.Item(i).x
            yArrayp(i) = xarray.Item(i).y
        Next

        Return Path_Segment_Intersect_Array(xArrayp, yArrayp, X1, Y1, X2, Y2, Xres, Yres)

    End Function

    ''' <summary>
    ''' DataPoint list version of the copy-and-delegate wrapper above.
    ''' </summary>
    Public Function Path_Segment_Intersect(ByRef xarray As List(Of GraphDrawing2.DataPoint), ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double,
                                           ByRef Xres As Double, ByRef Yres As Double) As Boolean

        If xarray Is Nothing Then Return 0
        If xarray.Count <= 0 Then Return 0

        Dim i As Integer

        Dim ArrayUpperBound As Integer = xarray.Count - 1
        Dim xArrayp() As Double = New Double(ArrayUpperBound) {}
        Dim yArrayp() As Double = New Double(ArrayUpperBound) {}

        For i = 0 To ArrayUpperBound
            xArrayp(i) = xarray.Item(i).X
            yArrayp(i) = xarray.Item(i).Y
        Next

        Return Path_Segment_Intersect_Array(xArrayp, yArrayp, X1, Y1, X2, Y2, Xres, Yres)

    End Function

    ''' <summary>
    ''' Copies the vertex list into arrays and returns every crossing with the segment through the
    ''' array version of Path_Segment_Intersect_List.
    ''' </summary>
    Public Function Path_Segment_Intersect_List(ByRef xarray As List(Of DeepExLink.Vertex), ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double,
                                                ByRef Xres() As Double, ByRef Yres() As Double) As Boolean

        If xarray Is Nothing Then Return 0
        If xarray.Count <= 0 Then Return 0

        Dim i As Integer

        Dim ArrayUpperBound As Integer = xarray.Count - 1
        Dim xArrayp() As Double = New Double(ArrayUpperBound) {}
        Dim yArrayp() As Double = New Double(ArrayUpperBound) {}

        For i = 0 To ArrayUpperBound
            xArrayp(i) = xarray.Item(i).x
            yArrayp(i) = xarray.Item(i).y
        Next

        Return Path_Segment_Intersect_List(xArrayp, yArrayp, X1, Y1, X2, Y2, Xres, Yres)


    End Function

    ''' <summary>
    ''' DataPoint list version of the wrapper above; Xres and Yres are replaced by the array
    ''' version.
    ''' </summary>
    Public Function Path_Segment_Intersect_List(ByRef xarray As List(Of GraphDrawing2.DataPoint), ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double,
                                            ByRef Xres() As Double, ByRef Yres() As Double) As Boolean

        If xarray Is Nothing Then Return 0
        If xarray.Count <= 0 Then Return 0

        Dim i As Integer

        Dim ArrayUpperBound As Integer = xarray.Count - 1
        Dim xArrayp() As Double = New Double(ArrayUpperBound) {}
        Dim yArrayp() As Double = New Double(ArrayUpperBound) {}

        For i = 0 To ArrayUpperBound
            xArrayp(i) = xarray.Item(i).X
            yArrayp(i) = xarray.Item(i).Y
        Next

        Return Path_Segment_Intersect_List(xArrayp, yArrayp, X1, Y1, X2, Y2, Xres, Yres)


    End Function

    ''' <summary>
    ''' Collects every crossing of the segment c1-c2 with the path as new DataPoints appended to
    ''' IntersectionPoint, which the caller must supply as an existing list; earlier entries are
    ''' kept.
    ''' </summary>
    Public Function Path_Segment_Intersect_List_Dpoints(ByRef xarray As List(Of GraphDrawing2.DataPoint), ByRef c1 As GraphDrawing2.DataPoint, ByRef c2 As GraphDrawing2.DataPoint, ByRef IntersectionPoint As List(Of GraphDrawing2.DataPoint)) As Boolean

        If xarray Is Nothing Then Return 0
        If xarray.Count <= 0 Then Return 0

        Dim i As Integer

        Dim ArrayUpperBound As Integer = xarray.Count - 1
        Dim xArrayp() As Double = New Double(ArrayUpperBound) {}
        Dim yArrayp() As Double = New Double(ArrayUpperBound) {}

        For i = 0 To ArrayUpperBound
            xArrayp(i) = xarray.Item(i).X
            yArrayp(i) = xarray.Item(i).Y
        Next

        ' X and Y start as Nothing and are filled only when the array version finds a crossing.
        Dim X, Y As Double()

        Dim ret = Path_Segment_Intersect_List(xArrayp, yArrayp, c1.X, c1.Y, c2.X, c2.Y, X, Y)

        If X IsNot Nothing AndAlso X.GetUpperBound(0) >= 0 Then
            For i = 0 To X.GetUpperBound(0)
                ' X and Y come from the same call and have the same length, so Y(i) pairs with
                ' X(i).
                IntersectionPoint.Add(New GraphDrawing2.DataPoint With {.X = X(i), .Y = Y(i)})
            Next
        End If

        Return ret

    End Function


    ''' <summary>
    ''' Removes from nList, in place, every node for which PlanNode.NodeMatchesToPlan returns True
    ''' with the argument 8, and returns the same list instance.
    ''' </summary>
    Public Function NodeListRemoveMatchingPlanNodes(ByRef nList As List(Of SlabReinforcement.SlabPoint), ByRef PlanNode As SlabReinforcement.SlabPoint) As List(Of SlabReinforcement.SlabPoint)

        Dim i As Integer
        ' Walking from the end means RemoveAt only shifts items that were already checked, so no
        ' item is skipped.
        For i = nList.Count - 1 To 0 Step -1
            If PlanNode.NodeMatchesToPlan(nList.Item(i), 8) Then
                nList.RemoveAt(i)
            End If
        Next

        Return nList
    End Function

    ''' <summary>
    ''' Every crossing of the segment (X1, Y1)-(X2, Y2) with the path xarray/yarray, in path order.
    ''' Xres and Yres are Nothing when there is none; the result tells whether there is one.
    ''' </summary>
    Public Function Path_Segment_Intersect_List(ByRef xarray() As Double, ByRef yarray() As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                                                ByRef Xres() As Double, ByRef Yres() As Double) As Boolean
        ' Both outputs are cleared first, so a False result always leaves them as Nothing.
        Xres = Nothing : Yres = Nothing
        If xarray Is Nothing Then Return False
        Dim xs As New List(Of Double), ys As New List(Of Double)
        ' The query segment is written as (X1, Y1) + t * (ex, ey) and each path edge as point i +
        ' u * (px, py).
        Dim ex As Double = X2 - X1, ey As Double = Y2 - Y1
        For i As Integer = 0 To xarray.GetUpperBound(0) - 1
            Dim px As Double = xarray(i + 1) - xarray(i), py As Double = yarray(i + 1) - yarray(i)
            ' den is the 2D cross product of the two directions; zero means parallel, and such
            ' edges are skipped even when they overlap the query segment.
            Dim den As Double = ex * py - ey * px
            If den = 0 Then Continue For
            ' Solving both parametric forms for the common point. Example: query (0,0)-(4,0) and
            ' edge (1,-1)-(1,1) give ex = 4, py = 2, den = 8, t = 2 / 8 = 0.25 and u = 4 / 8 =
            ' 0.5, so the crossing is (1, 0).
            Dim t As Double = ((xarray(i) - X1) * py - (yarray(i) - Y1) * px) / den
            Dim u As Double = ((xarray(i) - X1) * ey - (yarray(i) - Y1) * ex) / den
            ' Both parameters inclusive: a crossing exactly at a path vertex is found by the edge
            ' ending there (u = 1) and by the next one (u = 0), so it appears twice.
            If t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1 Then
                xs.Add(X1 + t * ex)
                ys.Add(Y1 + t * ey)
            End If
        Next
        ' Only pairs (i, i + 1) are tested, so a path that should be closed has to repeat its
        ' first point at the end.
        If xs.Count = 0 Then Return False
        Xres = xs.ToArray : Yres = ys.ToArray
        Return True
    End Function

    ''' <summary>
    ''' The same crossings added to points as plan points (Z 0), in path order.
    ''' </summary>
    Public Function Path_Segment_Intersect_List(ByRef xarray() As Double, ByRef yarray() As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                                                ByRef points As List(Of SlabReinforcement.SlabPoint)) As Boolean
        ' Delegates to the array version above, so crossings keep the same order and the same
        ' inclusive end points.
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        If Not Path_Segment_Intersect_List(xarray, yarray, X1, Y1, X2, Y2, xs, ys) Then Return False
        For i As Integer = 0 To xs.GetUpperBound(0)
            ' Points are appended to the caller's list, which must already exist; earlier entries
            ' stay.
            points.Add(New SlabReinforcement.SlabPoint(xs(i), ys(i), 0))
        Next
        Return True
    End Function

    ''' <summary>
    ''' The same crossings into lists, each with the index of the path point that follows it
    ''' (the place where the crossing is inserted into the path).
    ''' </summary>
    Public Function Path_Segment_Intersect_ArrayList(ByRef xarray() As Double, ByRef yarray() As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                                                     ByRef Xres As List(Of Double), ByRef Yres As List(Of Double), ByRef Indexes As List(Of Integer)) As Boolean
        ' Xres, Yres and Indexes must be existing lists; results are appended, not replaced, so
        ' several calls can gather crossings into the same lists.
        If xarray Is Nothing Then Return False
        Dim found As Boolean = False
        Dim ex As Double = X2 - X1, ey As Double = Y2 - Y1
        For i As Integer = 0 To xarray.GetUpperBound(0) - 1
            Dim px As Double = xarray(i + 1) - xarray(i), py As Double = yarray(i + 1) - yarray(i)
            Dim den As Double = ex * py - ey * px
            If den = 0 Then Continue For
            Dim t As Double = ((xarray(i) - X1) * py - (yarray(i) - Y1) * px) / den
            Dim u As Double = ((xarray(i) - X1) * ey - (yarray(i) - Y1) * ex) / den
            If t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1 Then
                Xres.Add(X1 + t * ex)
                Yres.Add(Y1 + t * ey)
                ' i + 1 is the index of the point that ends the crossed edge. Example: a crossing
                ' on the edge from point 2 to point 3 records 3, the position where the crossing
                ' would be inserted.
                Indexes.Add(i + 1)
                found = True
            End If
        Next
        Return found
    End Function

    ''' <summary>
    ''' Length of the first of n segments, as a share of the whole, when each segment is ratio
    ''' times the one before and together they fill the whole: 1 / (1 + ratio + ... + ratio^(n-1)).
    ''' </summary>
    Public Function ExponentialSegmentFactorLength(ByVal n As Integer, ByVal ratio As Double) As Double
        ' Zero or fewer segments give 0.
        If n <= 0 Then Return 0
        ' With ratio 1 the formula below would be 0 / 0; equal segments each take 1 / n.
        If ratio = 1 Then Return 1 / n
        ' Closed form of the geometric sum. Example: n = 3, ratio = 2 gives (2 - 1) / (8 - 1) =
        ' 1/7, so the segments are 1/7, 2/7 and 4/7 of the whole.
        Return (ratio - 1) / (ratio ^ n - 1)
    End Function

    ''' Half-width of the search range that the closed-path crossings start from (larger than any drawing).
    Private Const max_worldSize As Double = 1.0E+20
    ''' Results of Inter_ClosePath_ReEntrant: no valid path (the wall search reads only results above 0),
    ''' or which polygon the path leaves at the vertex.
    Private Const dr_NOValidPath As Integer = 0
    ''' <summary>
    ''' Inter_ClosePath_ReEntrant returns -1, below all of these, when the point is not an interior
    ''' vertex of the path or matches none of its shapes.
    ''' </summary>
    Private Const dr_ReEntrantPoly1 As Integer = 1
    Private Const dr_ReEntrantPoly2 As Integer = 2
    Private Const dr_ReEntrantPoly3 As Integer = 3
End Module
