Partial Module SlopeStability2
#Region "Cuttings SurfaceLine"

    ''' <summary>
    ''' Builds a slip polyline that follows a user-drawn surface line only where it lies at or below
    ''' the ground profile. It extends the first buried segment back to the ground and trims the
    ''' last one where it comes out again. Each segment is split into pieces about one slice width
    ''' wide. When direction is 1 the points are scanned from last to first, otherwise from first to
    ''' last.
    ''' </summary>
    Public Sub GenerateCustomSurface(ByRef stage As Integer, ByRef slipX() As Double, ByRef slipY() As Double, ByRef groundX() As Double, ByRef groundY() As Double, ByRef settings As SlopeSearchSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef surface As SurfaceLineModule.SurfaceLine, ByRef direction As Integer)
        Dim idx, lastPoint, pos, mark, stepDir As Integer
        Dim crossX, slope, crossY As Double
        Dim fromAbove As Boolean
        Dim firstIn, lastIn, divisions, top As Integer
        Dim sliceWidth As Double

        ' pos is where the scan starts, mark is where it ends and stepDir is the increment, so one
        ' pair of loops serves both scan directions.
        lastPoint = surface.Points.GetUpperBound(0)
        pos = 0
        mark = lastPoint
        stepDir = 1
        If direction = 1 Then
            pos = lastPoint
            mark = 0
            stepDir = -1
        End If
        slipX = Nothing
        slipY = Nothing

        ' depths(i) is the ground Y at the point's X minus the point's Y, so zero or positive
        ' means the point is on or below the ground and negative means it is above it.
        Dim depths(lastPoint) As Double
        For idx = 0 To lastPoint
            Call GeometryHelpers.Find_VALatX(groundX, groundY, surface.Points(idx).X, depths(idx), 0)
            depths(idx) = depths(idx) - surface.Points(idx).Y
        Next
        ' When scanning backwards, a last point that sits a rounding error above ground is counted
        ' as on the ground, so the scan can still start there.
        If direction = 1 AndAlso depths(lastPoint) < 0 Then
            If Math.Round(depths(lastPoint), BinaryResources.GetInt(17)) = 0 Then
                depths(lastPoint) = 0
            End If
        End If

        ' firstIn becomes the first point at or below ground in scan order, or stays -1 if there
        ' is none.
        firstIn = -1
        lastIn = -1
        For idx = pos To mark Step stepDir
            If depths(idx) >= 0 Then
                firstIn = idx
                Exit For
            End If
        Next

        ' lastIn defaults to the scan end; it moves to the first point after firstIn that rises
        ' above ground, where the surface leaves the soil.
        lastIn = mark
        For idx = firstIn + stepDir To mark Step stepDir
            If depths(idx) < 0 Then
                lastIn = idx
                Exit For
            End If
        Next
        If firstIn >= 0 Or lastIn >= 0 Then
            fromAbove = True
            ' Both loops below run with ascending indices, so the pair is put in increasing order
            ' whichever way the scan ran.
            If firstIn > lastIn Then
                Call GeometryHelpers.SwapValues(firstIn, lastIn)
            End If
            sliceWidth = settings.SliceWidth
            ' top is the last filled index of slipX/slipY (-1 means empty), and mark is the index
            ' where the next segment's points start.
            top = -1
            mark = 0
            ' If a point comes before the first buried one, the line through that point with the
            ' slope of the entering segment is cut with the ground. This makes the slip begin
            ' exactly at the ground surface instead of at a vertex.
            If firstIn > 0 Then
                idx = firstIn - 1
                If surface.Points(idx + 1).X <> surface.Points(idx).X Then
                    slope = (surface.Points(idx + 1).Y - surface.Points(idx).Y) / (surface.Points(idx + 1).X - surface.Points(idx).X)
                    If StageArrayUtils.Find_Line_SurfaceIntersection(surface.Points(idx).X, surface.Points(idx).Y, slope, crossX, crossY, groundX, groundY, fromAbove) Then
                        mark = top + 1
                        ' The number of divisions is the horizontal run over the slice width,
                        ' rounded by CInt (banker's rounding) and at least 1. For example, a run
                        ' of 2.5 with width 1 gives 2 and a run of 0.3 gives 1.
                        divisions = CInt((surface.Points(idx + 1).X - crossX) / sliceWidth)
                        divisions = Math.Max(divisions, 1)

                        top = mark + divisions
                        ReDim Preserve slipX(top)
                        ReDim Preserve slipY(top)

                        ReDim slipX(top)
                        ReDim slipY(top)
                        slipX(0) = crossX
                        slipY(0) = crossY
                        For pos = 1 To divisions - 1
                            ' mark is 0 here, so the fraction is pos/divisions; the points are
                            ' spaced evenly along the chord from the ground crossing to the
                            ' vertex.
                            slipX(pos) = crossX + (surface.Points(idx + 1).X - crossX) * (pos - mark) / (top - mark)
                            slipY(pos) = crossY + (surface.Points(idx + 1).Y - crossY) * (pos - mark) / (top - mark)
                        Next
                        slipX(top) = surface.Points(idx + 1).X
                        slipY(top) = surface.Points(idx + 1).Y
                        mark = top
                    End If
                End If
            End If


            ' Each buried segment is appended. Vertical segments (equal X) are skipped because
            ' they give no horizontal run to divide.
            For idx = firstIn To lastIn - 1

                If surface.Points(idx).X <> surface.Points(idx + 1).X Then
                    If top = 0 Then
                        mark = top + 1
                    End If
                    ' For example, a segment from X=0 to X=3 with slice width 1 gives 3 divisions:
                    ' indices mark..mark+3 at X=0,1,2,3.
                    divisions = CInt((surface.Points(idx + 1).X - surface.Points(idx).X) / sliceWidth)
                    divisions = Math.Max(divisions, 1)

                    top = mark + divisions
                    ReDim Preserve slipX(top)
                    ReDim Preserve slipY(top)
                    ' The start vertex is written only for the very first segment. Later segments
                    ' start at mark, which is the previous segment's end vertex, so shared
                    ' vertices are not duplicated.
                    If mark = 0 Then
                        slipX(mark) = surface.Points(idx).X
                        slipY(mark) = surface.Points(idx).Y
                    End If
                    For pos = mark + 1 To top - 1

                        slipX(pos) = surface.Points(idx).X + (surface.Points(idx + 1).X - surface.Points(idx).X) * (pos - mark) / (top - mark)
                        slipY(pos) = surface.Points(idx).Y + (surface.Points(idx + 1).Y - surface.Points(idx).Y) * (pos - mark) / (top - mark)

                    Next
                    slipX(top) = surface.Points(idx + 1).X
                    slipY(top) = surface.Points(idx + 1).Y
                    mark = top
                End If
            Next

            ' If the last point in the range is above ground, the exit segment is cut with the
            ' ground. The polyline is cut back to the slice holding that crossing, and its last
            ' point becomes the crossing itself.
            If depths(lastIn) < 0 Then

                idx = lastIn - 1
                If surface.Points(idx + 1).X <> surface.Points(idx).X Then
                    slope = (surface.Points(idx + 1).Y - surface.Points(idx).Y) / (surface.Points(idx + 1).X - surface.Points(idx).X)
                    If StageArrayUtils.Find_Line_SurfaceIntersection(surface.Points(idx).X, surface.Points(idx).Y, slope, crossX, crossY, groundX, groundY, False) Then
                        ' Walking back from the last filled index finds the first i where
                        ' slipX(i-1) < crossX <= slipX(i). The arrays are shortened to end at i.
                        For idx = mark To 1 Step -1

                            If slipX(idx) >= crossX And slipX(idx - 1) < crossX Then
                                'trovato punto
                                ReDim Preserve slipX(idx)
                                ReDim Preserve slipY(idx)

                                slipX(idx) = crossX
                                slipY(idx) = crossY
                                Exit For

                            End If
                        Next idx
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a circular slip (lower arc of the circle) between where the circle meets the stage
    ''' ground surface on its left and right. It also fills slipData with one zero per point. The
    ''' result is False if an endpoint could not be found by intersection.
    ''' </summary>
    Public Function GenerateSimpleCircleSlip(ByRef stage As Integer, ByRef slipX() As Double, ByRef slipY() As Double, ByRef slipData() As Double, ByRef settings As SlopeSearchSettings, ByRef stageSettings As StageListHelpers.StageSettings, ByVal centerX As Double, ByVal centerY As Double, ByVal radius As Double, ByVal mode As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel) As Boolean
        Dim leftTag, rightTag, leftX, leftY, rightX, rightY As Double
        Dim xLeft, xRight, groundLevel As Double

        Dim found As Boolean = True
        Dim count, n As Integer
        Dim stepX As Double
        Dim stx As String = ""

        ' xLeft and xRight are the circle's horizontal extremes at the height of the center.
        xLeft = centerX - radius
        xRight = centerX + radius

        groundLevel = SurfaceCalculations.Y_SurfaceGeneral(stage, xLeft, section, project)
        ' If the center is at or below the ground at the left extreme, that extreme becomes the
        ' left end with tag 1000 and no intersection is searched. found is set to False, but the
        ' right-side result below overwrites it.
        If centerY <= groundLevel Then
            leftTag = 1000
            leftX = xLeft
            found = False
        Else
            found = SurfaceCircleInter(False, stageSettings, centerX, centerY, radius, leftX, leftY, leftTag)
            If Not found Then
                stx = stx & "m3" & vbTab & "m3"
                ' On a failed intersection the method returns False at once, before slipX, slipY
                ' and slipData are rebuilt.
                GoTo i_fault_0
            End If
        End If

        groundLevel = SurfaceCalculations.Y_SurfaceGeneral(stage, xRight, section, project)
        If centerY <= groundLevel Then
            rightTag = -1000
            rightX = xRight
            found = False
        Else
            ' The right end is searched first with True; if that fails it is tried again with
            ' False before giving up.
            found = SurfaceCircleInter(True, stageSettings, centerX, centerY, radius, rightX, rightY, rightTag)
            If Not found Then
                found = SurfaceCircleInter(False, stageSettings, centerX, centerY, radius, rightX, rightY, rightTag)
                If Not found Then
                    stx = stx & "m1" & vbTab & "m1"
                    GoTo i_fault_0
                End If
            End If
        End If

        count = CInt((rightX - leftX) / settings.SliceWidth)
        ' At least 19 divisions (20 points) are used, however short the chord is.
        count = Math.Max(count, 19)

        stepX = (rightX - leftX) / count
        ReDim slipX(count)
        ReDim slipY(count)

        slipX(0) = leftX
        ' y = centerY - sqrt(r^2 - dx^2) gives the lower half of the circle. For example, r=10 and
        ' dx=6 gives centerY-8. The Max(...,0) keeps a point just outside the circle from giving
        ' NaN by setting it to centerY.
        slipY(0) = -Math.Sqrt(Math.Max(radius ^ 2 - (slipX(0) - centerX) ^ 2, 0)) + centerY

        For n = 1 To count
            slipX(n) = slipX(n - 1) + stepX
            slipY(n) = -Math.Sqrt(Math.Max(radius ^ 2 - (slipX(n) - centerX) ^ 2, 0)) + centerY
        Next n

        'Safety Check
        count = slipX.GetUpperBound(0)
        ' slipData gets one zero per slip point so the three arrays stay the same length.
        ReDim slipData(count)

        For n = 0 To count
            slipData(n) = 0
        Next

i_fault_0:
        Return found

    End Function

    ''' <summary>
    ''' Variant that cuts the circle against the ground polyline groundX/groundY. It collects up to
    ''' two lower-arc crossings, or synthetic edge points where the ground at an extreme is above
    ''' the center. It then fills the arc between the first two collected points. mode &lt;= 0 scans
    ''' ground segments left to right and mode &gt; 0 scans right to left.
    ''' </summary>
    Public Function GenerateSimpleCircleSlip(ByRef stage As Integer, ByRef slipX() As Double, ByRef slipY() As Double, ByRef slipData() As Double, ByRef settings As SlopeSearchSettings, ByVal centerX As Double, ByVal centerY As Double, ByVal radius As Double, ByVal mode As Integer, ByRef groundX() As Double, ByRef groundY() As Double, ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel) As Boolean
        Dim found As Boolean = True
        Dim hit As Boolean
        Dim hitX() As Double
        Dim hitY() As Double
        Dim hitTag() As Double
        Dim xStart, xEnd As Double
        Dim n, count As Integer
        Dim pointX() As Double
        Dim pointY() As Double
        Dim pointTag() As Double
        Dim top As Integer = -1
        Dim stepX As Double

        Dim xa As Double = centerX - radius
        Dim xb As Double = centerX + radius

        Dim seg As Integer
        Dim first As Integer
        Dim lastHit As Integer
        Dim h As Integer
        ' Collected points go into pointX/pointY/pointTag, and top is their last index.
        If mode <= 0 Then
            ' Where the ground at the circle's left extreme is higher than the center, the arc
            ' cannot cross the ground on that side. A point at (xa, centerY) with tag 1000 stands
            ' in for that end.
            If SurfaceCalculations.Y_SurfaceGeneral(stage, xa, section, project) > centerY Then
                'generate a point manually
                top = 0
                ReDim Preserve pointX(top)
                ReDim Preserve pointY(top)
                ReDim Preserve pointTag(top)

                pointX(top) = xa
                pointY(top) = centerY
                pointTag(top) = 1000
            End If

            For seg = 0 To groundX.GetUpperBound(0) - 1
                hit = GeometryHelpers.Circle_InterLine(groundX(seg), groundY(seg), groundX(seg + 1), groundY(seg + 1), centerX, centerY, radius, hitX, hitY, hitTag, True)
                ' A crossing above centerY lies on the upper half of the circle and is dropped. If
                ' that leaves no crossing, the segment counts as a miss.
                If hit AndAlso hitY(0) > centerY Then
                    GeometryHelpers.Array_RemoveItem(hitY, 0)
                    GeometryHelpers.Array_RemoveItem(hitX, 0)
                    GeometryHelpers.Array_RemoveItem(hitTag, 0)
                    If hitX Is Nothing Then hit = False
                End If
                If hit Then
                    lastHit = hitX.GetUpperBound(0)
                    first = top + 1
                    top = top + (1 + lastHit)
                    ReDim Preserve pointX(top)
                    ReDim Preserve pointY(top)
                    ReDim Preserve pointTag(top)
                    For h = 0 To lastHit
                        pointX(first + h) = hitX(h)
                        pointY(first + h) = hitY(h)
                        pointTag(first + h) = hitTag(h)
                    Next h
                    ' The search stops as soon as two points (indices 0 and 1) are collected.
                    If top = 1 Then GoTo points_done_0
                End If
            Next seg

            If SurfaceCalculations.Y_SurfaceGeneral(stage, xb, section, project) > centerY Then
                'generate a point manually
                top = top + 1
                ReDim Preserve pointX(top)
                ReDim Preserve pointY(top)
                ReDim Preserve pointTag(top)

                pointX(top) = xb
                pointY(top) = centerY
                pointTag(top) = 0
            End If

points_done_0:
            xStart = pointX(0)
            xEnd = pointX(pointX.GetUpperBound(0))
        End If

        If mode > 0 Then
            If SurfaceCalculations.Y_SurfaceGeneral(stage, xa, section, project) > centerY Then
                'generate a point manually
                top = 0
                ReDim Preserve pointX(top)
                ReDim Preserve pointY(top)
                ReDim Preserve pointTag(top)

                pointX(top) = xa
                pointY(top) = centerY
                pointTag(top) = 1000
            End If

            For seg = groundX.GetUpperBound(0) - 1 To 0 Step -1
                hit = GeometryHelpers.Circle_InterLine(groundX(seg), groundY(seg), groundX(seg + 1), groundY(seg + 1), centerX, centerY, radius, hitX, hitY, hitTag, True)
                If hit AndAlso hitY(0) > centerY Then
                    GeometryHelpers.Array_RemoveItem(hitY, 0)
                    GeometryHelpers.Array_RemoveItem(hitX, 0)
                    GeometryHelpers.Array_RemoveItem(hitTag, 0)
                    If hitX Is Nothing Then hit = False
                End If
                If hit Then
                    ' Scanning backwards, neighbouring segments share a vertex, so a crossing
                    ' exactly at that vertex would be found twice. A hit equal to the last
                    ' collected point is skipped.
                    If pointX IsNot Nothing Then
                        lastHit = pointX.GetUpperBound(0)
                        If hitX(0) = pointX(lastHit) And hitY(0) = pointY(lastHit) Then
                            Continue For
                        End If
                    End If

                    lastHit = hitX.GetUpperBound(0)
                    first = top + 1
                    top = top + (1 + lastHit)
                    ReDim Preserve pointX(top)
                    ReDim Preserve pointY(top)
                    ReDim Preserve pointTag(top)
                    For h = 0 To lastHit
                        pointX(first + h) = hitX(h)
                        pointY(first + h) = hitY(h)
                        pointTag(first + h) = hitTag(h)
                    Next h
                    If top = 1 Then GoTo points_done_1
                End If
            Next seg

            If SurfaceCalculations.Y_SurfaceGeneral(stage, xb, section, project) > centerY Then
                'generate a point manually
                top = top + 1
                ReDim Preserve pointX(top)
                ReDim Preserve pointY(top)
                ReDim Preserve pointTag(top)

                pointX(top) = xb
                pointY(top) = centerY
                pointTag(top) = 0
            End If

points_done_1:
            xStart = pointX(0)
            xEnd = pointX(pointX.GetUpperBound(0))
        End If

        'order the points
        If mode > 0 Then
            ' The reverse scan can collect the right end first. The first two points are swapped
            ' so the arc always runs from lower to higher X.
            If xStart > xEnd Then
                Call GeometryHelpers.SwapValues(xStart, xEnd)
                Call GeometryHelpers.SwapValues(pointY(0), pointY(1))
                Call GeometryHelpers.SwapValues(pointX(0), pointX(1))
            End If
        End If

        ' The number of divisions is span/slice width, with at least 19 and at least
        ' settings.nMIN.
        count = CInt((xEnd - xStart) / settings.SliceWidth)
        count = Math.Max(count, 19)
        count = CInt(Math.Max(count, settings.nMIN))

        stepX = (xEnd - xStart) / count
        ReDim slipX(count)
        ReDim slipY(count)

        slipX(0) = xStart
        ' Unlike the first overload, the square root is not clamped here, so an X slightly beyond
        ' the circle gives NaN. The check below replaces it with centerY when the overshoot is
        ' under the two-decimal rounding.
        slipY(0) = -Math.Sqrt(radius ^ 2 - (slipX(0) - centerX) ^ 2) + centerY

        If Math.Abs(slipX(0) - centerX) > radius Then
            If Math.Round(Math.Abs(slipX(0) - centerX), 2) = Math.Round(radius, 2) Then
                'the point is positioned to the edge
                slipY(0) = centerY
            End If
        End If

        'init
        For n = 1 To count
            slipX(n) = slipX(n - 1) + stepX
            slipY(n) = -Math.Sqrt(radius ^ 2 - (slipX(n) - centerX) ^ 2) + centerY
        Next n

        If Math.Abs(slipX(count) - centerX) > radius Then
            If Math.Round(Math.Abs(slipX(count) - centerX), 2) = Math.Round(radius, 2) Then
                'the point is positioned to the edge
                slipY(count) = centerY
            End If
        End If

        ' The end points are reset to the exact collected crossings, so rounding from adding stepX
        ' does not move the arc's ends off the ground.
        count = slipX.GetUpperBound(0)
        slipY(0) = pointY(0)
        slipY(count) = pointY(1)
        slipX(0) = pointX(0)
        slipX(count) = pointX(1)


        'Safety Check
        ReDim slipData(count)

        For n = 0 To count
            slipData(n) = 0
        Next
        Return found

    End Function

    ''' <summary>
    ''' Makes sure the slip polyline has a vertex at each face of every wall it fully spans,
    ''' skipping walls of one excluded type. It then removes one vertex lying strictly inside each
    ''' such wall (except wall 0) and resizes slipData to match. The result is True if any wall was
    ''' spanned.
    ''' </summary>
    Public Function InsertWall_PointsForWalls(ByRef slipX() As Double, ByRef slipY() As Double, ByRef slipData() As Double, ByRef settings As SlopeSearchSettings, ByVal centerX As Double, ByVal centerY As Double, ByVal radius As Double, ByVal mode As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal skipCheck As Boolean, ByRef limitLeft As Boolean, ByRef limitRight As Boolean, ByRef leftLimit As Double, ByRef rightLimit As Double) As Boolean
        Dim inserted As Boolean
        Dim n, lastPoint As Integer
        Dim xMin As Double = slipX(0)
        lastPoint = slipX.GetUpperBound(0)
        Dim xMax As Double = slipX(lastPoint)
        Dim wallCount As Integer = section.GetNumberOfWalls()
        ' crossed(w) marks walls whose whole width, from X to X+WallWidth, lies within the slip's
        ' X range.
        Dim crossed(wallCount) As Boolean
        Dim w As Integer = 0
        Dim wallLeft, wallRight As Double
        Dim addLeft, addRight As Boolean
        Dim leftPos, rightPos As Integer
        Dim distNext As Double

        For w = 0 To wallCount
            If section.Walls(w).MyWall.WallType() <> BinaryResources.GetInt(18) AndAlso (section.Walls(w).MyWall.X >= xMin And section.Walls(w).MyWall.X + section.Walls(w).MyWall.WallWidth() <= xMax) Then
                crossed(w) = True
            End If
        Next

        For w = 0 To wallCount
            If crossed(w) Then
                inserted = True
                wallLeft = Math.Round(section.Walls(w).MyWall.X, 2)
                wallRight = Math.Round(section.Walls(w).MyWall.X + section.Walls(w).MyWall.WallWidth(), 2)
                addLeft = True
                addRight = True
                leftPos = -1
                rightPos = -1
                ' A face that already has a vertex (compared at two decimals) is not inserted
                ' again. A vertex matching the right face is snapped to its rounded X.
                For n = 1 To lastPoint
                    If Math.Round(slipX(n), 2) = wallLeft Then
                        addLeft = False
                    End If
                    If Math.Round(slipX(n), 2) = Math.Round(wallRight, 2) Then
                        addRight = False
                        slipX(n) = Math.Round(wallRight, 2)
                    End If
                Next

                If addLeft Then
                    ' Array_InsertSequenceValue gives the index where the X was put into slipX.
                    ' slipY gets a slot at the same index so the two arrays stay aligned.
                    leftPos = GeometryHelpers.Array_InsertSequenceValue(slipX, wallLeft)
                    If leftPos >= 0 Then
                        If leftPos > slipY.GetUpperBound(0) Then
                            ReDim Preserve slipY(leftPos)
                        End If
                        If leftPos = 0 Then
                            GeometryHelpers.Array_InsertPoint(slipY, 0, 0)
                        End If
                        If leftPos > 0 And leftPos <= slipY.GetUpperBound(0) Then
                            GeometryHelpers.Array_InsertPoint(slipY, 0, leftPos)
                        End If
                        ' The new Y is taken on the circle's lower arc. If that is NaN (X outside
                        ' the circle) or radius is 0, linear interpolation between the
                        ' neighbouring vertices is used instead.
                        slipY(leftPos) = -Math.Sqrt(radius ^ 2 - (slipX(leftPos) - centerX) ^ 2) + centerY
                        If Double.IsNaN(slipY(leftPos)) Or radius = 0 Then
                            slipY(leftPos) = GeometryHelpers.Find_VALinBetweenX(slipX(leftPos), slipX(leftPos - 1), slipY(leftPos - 1), slipX(leftPos + 1), slipY(leftPos + 1))
                        End If
                    End If
                    ' The check runs unless skipCheck is set and the face lies within the enabled
                    ' left/right limits.
                    If Not skipCheck OrElse (limitLeft AndAlso wallLeft < leftLimit) OrElse (limitRight AndAlso wallLeft > rightLimit) Then
                        If leftPos >= 1 Then
                            ' The neighbours' distances are measured from (centerX, 0). If they
                            ' differ at two decimals, the inserted Y is replaced by linear
                            ' interpolation between those neighbours.
                            Dim distPrev As Double = Math.Sqrt((slipX(leftPos - 1) - centerX) ^ 2 + slipY(leftPos - 1) ^ 2)
                            distNext = Math.Sqrt((slipX(leftPos + 1) - centerX) ^ 2 + slipY(leftPos + 1) ^ 2)
                            If Math.Round(distPrev, 2) <> Math.Round(distNext, 2) Then
                                slipY(leftPos) = GeometryHelpers.Find_VALinBetweenX(slipX(leftPos), slipX(leftPos - 1), slipY(leftPos - 1), slipX(leftPos + 1), slipY(leftPos + 1))
                            End If
                        End If
                    End If
                End If

                If addRight Then
                    ' The right face is handled the same way as the left one: insert, keep slipY
                    ' aligned, take Y on the arc, then the same neighbour-distance check.
                    rightPos = GeometryHelpers.Array_InsertSequenceValue(slipX, wallRight)
                    If rightPos >= 0 Then
                        If rightPos > slipY.GetUpperBound(0) Then
                            ReDim Preserve slipY(rightPos)
                        End If
                        If rightPos = 0 Then
                            GeometryHelpers.Array_InsertPoint(slipY, 0, 0)
                        End If
                        If rightPos > 0 And rightPos <= slipY.GetUpperBound(0) Then
                            GeometryHelpers.Array_InsertPoint(slipY, 0, rightPos)
                        End If
                        slipY(rightPos) = -Math.Sqrt(radius ^ 2 - (slipX(rightPos) - centerX) ^ 2) + centerY
                        If Double.IsNaN(slipY(rightPos)) Or radius = 0 Then
                            slipY(rightPos) = GeometryHelpers.Find_VALinBetweenX(slipX(rightPos), slipX(rightPos - 1), slipY(rightPos - 1), slipX(rightPos + 1), slipY(rightPos + 1))
                        End If
                    End If
                    If Not skipCheck OrElse (limitLeft AndAlso wallRight < leftLimit) OrElse (limitRight AndAlso wallRight > rightLimit) Then
                        If rightPos >= 1 Then
                            Dim distPrev As Double = Math.Sqrt((slipX(rightPos - 1) - centerX) ^ 2 + slipY(rightPos - 1) ^ 2)
                            distNext = Math.Sqrt((slipX(rightPos + 1) - centerX) ^ 2 + slipY(rightPos + 1) ^ 2)
                            If Math.Round(distPrev, 2) <> Math.Round(distNext, 2) Then
                                slipY(rightPos) = GeometryHelpers.Find_VALinBetweenX(slipX(rightPos), slipX(rightPos - 1), slipY(rightPos - 1), slipX(rightPos + 1), slipY(rightPos + 1))
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' For each spanned wall from index 1 on, the highest-index vertex strictly between its
        ' rounded faces is removed. Only one vertex is removed per wall.
        If wallCount > 0 Then
            For w = 1 To wallCount
                If crossed(w) Then
                    wallLeft = Math.Round(section.Walls(w).MyWall.X, 2)
                    wallRight = Math.Round(section.Walls(w).MyWall.X + section.Walls(w).MyWall.WallWidth(), 2)
                    For n = slipX.GetUpperBound(0) To 0 Step -1
                        If Math.Round(slipX(n), 2) > wallLeft And Math.Round(slipX(n), 2) < wallRight Then
                            GeometryHelpers.Array_RemoveItem(slipX, n)
                            GeometryHelpers.Array_RemoveItem(slipY, n)
                            Exit For
                        End If
                    Next
                End If
            Next
        End If

        lastPoint = slipX.GetUpperBound(0)
        ' slipData is resized to the final point count. The loop writes 0 to indices 1 through
        ' lastPoint.
        ReDim Preserve slipData(lastPoint)
        For n = 1 To lastPoint
            slipData(n) = 0
        Next
        Return inserted
    End Function

#End Region

End Module
