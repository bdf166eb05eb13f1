' Converts the units of a stage list in place and finds where a straight line, given by a point
' and a slope, meets a polyline surface. ModifyUnits_Stage and ModifyUnits_Stage_OLD walk the
' stages, multiply coordinates and numeric settings by factors read from a UnitConversion, round
' them when asked, and let nested settings objects run their own ModifyUnits. The intersection
' functions take a start point (x0, y0), a slope and either parallel xs/ys arrays or a stage's
' left or right surface. They test the surface ends and each segment, mostly through
' GeometryHelpers.LinesIntersect, and write the hit into the ByRef xFound/yFound only when they
' return True. In the array-based functions, a slope of exactly zero takes its own interpolation
' path instead of the shared helper.
Partial Friend Module StageArrayUtils
    Public Const ModeTwo As Integer = 2
    Public Const ModeFour As Integer = 4

    ''' <summary>
    ''' Edits each stage in the list in place; an empty list makes N equal -1, so every loop is
    ''' skipped. LeftSurface must exist, while RightSurface, CustomSurface and several optional
    ''' settings objects below are checked for Nothing first. Surface points, bl, Zcut, WaterData.Z
    ''' and aq are rounded to two decimals when round is True; other values use digit counts taken
    ''' from rtran.
    ''' </summary>
    Public Sub ModifyUnits_Stage(ByRef stages As List(Of StageListHelpers.StageSettings), rtran As UnitConversions.UnitConversion, round As Boolean)
        Dim i, j As Integer

        Dim N = stages.Count - 1
        For i = 0 To N
            For j = 0 To stages(i).LeftSurface.GetUpperBound(0)
                ' Each point is scaled first and rounded afterwards, so rounding applies to the
                ' converted value: X = 1.2345 with rtran.L = 2 becomes 2.469 and then 2.47.
                stages(i).LeftSurface(j).X = stages(i).LeftSurface(j).X * rtran.L
                stages(i).LeftSurface(j).Y = stages(i).LeftSurface(j).Y * rtran.L
                If round Then
                    stages(i).LeftSurface(j).X = Math.Round(stages(i).LeftSurface(j).X, 2)
                    stages(i).LeftSurface(j).Y = Math.Round(stages(i).LeftSurface(j).Y, 2)
                End If
            Next
            ' RightSurface is optional; a stage with only a left surface skips this block.
            If stages(i).RightSurface IsNot Nothing Then
                For j = 0 To stages(i).RightSurface.GetUpperBound(0)
                    stages(i).RightSurface(j).X = stages(i).RightSurface(j).X * rtran.L
                    stages(i).RightSurface(j).Y = stages(i).RightSurface(j).Y * rtran.L
                    If round Then
                        stages(i).RightSurface(j).X = Math.Round(stages(i).RightSurface(j).X, 2)
                        stages(i).RightSurface(j).Y = Math.Round(stages(i).RightSurface(j).Y, 2)
                    End If
                Next
            End If
            stages(i).bl = stages(i).bl * rtran.L
            stages(i).Zcut = stages(i).Zcut * rtran.L
            ' PrimaryValue is scaled like Z but, unlike Z, is not rounded here.
            stages(i).WaterData.Z = stages(i).WaterData.Z * rtran.L
            stages(i).WaterData.PrimaryValue = stages(i).WaterData.PrimaryValue * rtran.L
            ' The custom surface converts itself with the same rtran and round flag.
            If stages(i).WaterData.CustomSurface IsNot Nothing Then stages(i).WaterData.CustomSurface.ModifyUnits(rtran, round)

            If round Then stages(i).bl = Math.Round(stages(i).bl, 2)
            If round Then stages(i).Zcut = Math.Round(stages(i).Zcut, 2)
            If round Then stages(i).WaterData.Z = Math.Round(stages(i).WaterData.Z, 2)
        Next

        ' GeneralInfo gets the whole conversion object in its own pass, after all surfaces and
        ' water data have been scaled.
        For i = 0 To N
            stages(i).GeneralInfo.ModifyUnits(rtran, round)
        Next

        For i = 0 To N
            ' The three pressure records receive only rtran.L and rtran.SectionModulus, not the
            ' conversion object or the round flag, so nothing rounds them here.
            stages(i).PressureRecord.ModifyUnits(rtran.L, rtran.SectionModulus)
            stages(i).UPRESSL.ModifyUnits(rtran.L, rtran.SectionModulus)
            stages(i).LowerPressure.ModifyUnits(rtran.L, rtran.SectionModulus)

            ' These two values scale by the ratio SectionModulus / L; SectionModulus = 10 and L =
            ' 2 multiply them by 5. When rounding, 15 decimals are kept.
            stages(i).Drive_TwoStep_RM1 = stages(i).Drive_TwoStep_RM1 * (rtran.SectionModulus / rtran.L)
            stages(i).Drive_TwoStep_RM2 = stages(i).Drive_TwoStep_RM2 * (rtran.SectionModulus / rtran.L)
            If round Then stages(i).Drive_TwoStep_RM1 = Math.Round(stages(i).Drive_TwoStep_RM1, 15)
            If round Then stages(i).Drive_TwoStep_RM2 = Math.Round(stages(i).Drive_TwoStep_RM2, 15)

            ' The U values scale by SectionModulus, the Z, aMax and vMax values by L, and
            ' EQ_DXallowDes by rtran.Dx. Only EQ_DXallowDes, EQ_aMax and EQ_vMax are rounded
            ' afterwards.
            stages(i).EQ_Ubot = stages(i).EQ_Ubot * rtran.SectionModulus
            stages(i).EQ_Utop = stages(i).EQ_Utop * rtran.SectionModulus
            stages(i).EQ_Zbot = stages(i).EQ_Zbot * rtran.L
            stages(i).EQ_Ztop = stages(i).EQ_Ztop * rtran.L
            stages(i).EQ_DXallowDes = stages(i).EQ_DXallowDes * rtran.Dx
            stages(i).EQ_aMax = stages(i).EQ_aMax * rtran.L
            stages(i).EQ_vMax = stages(i).EQ_vMax * rtran.L
            ' rtran.j and rtran.h are passed as the decimal-place argument of Math.Round.
            If round Then stages(i).EQ_DXallowDes = Math.Round(stages(i).EQ_DXallowDes, rtran.j)
            If round Then stages(i).EQ_aMax = Math.Round(stages(i).EQ_aMax, rtran.h)
            If round Then stages(i).EQ_vMax = Math.Round(stages(i).EQ_vMax, rtran.h)

            stages(i).PassiveMaxPressure = stages(i).PassiveMaxPressure * rtran.SectionModulus
            If round Then stages(i).PassiveMaxPressure = Math.Round(stages(i).PassiveMaxPressure, rtran.o)
            stages(i).aq = stages(i).aq * rtran.L
            If round Then stages(i).aq = Math.Round(stages(i).aq, 2)

            ' Members of [as] and aj each take one of three factors: SectionModulus, L, or
            ' SectionModulus / L. After scaling, the ratio-scaled members are rounded to rtran.o +
            ' 3 decimals, three finer than the members scaled by SectionModulus alone.
            stages(i).[as].b = stages(i).[as].b * rtran.SectionModulus
            stages(i).[as].nof = stages(i).[as].nof * rtran.L
            stages(i).[as].c = stages(i).[as].c * (rtran.SectionModulus / rtran.L)
            stages(i).[as].d = stages(i).[as].d * (rtran.SectionModulus / rtran.L)

            stages(i).aj.a = stages(i).aj.a * rtran.SectionModulus
            stages(i).aj.nog = stages(i).aj.nog * (rtran.SectionModulus / rtran.L)
            stages(i).aj.c = stages(i).aj.c * (rtran.SectionModulus / rtran.L)
            stages(i).aj.e = stages(i).aj.e * (rtran.SectionModulus / rtran.L)
            If round Then stages(i).[as].b = Math.Round(stages(i).[as].b, rtran.o)
            If round Then stages(i).[as].nof = Math.Round(stages(i).[as].nof, rtran.h)
            If round Then stages(i).[as].c = Math.Round(stages(i).[as].c, rtran.o + 3)
            If round Then stages(i).[as].d = Math.Round(stages(i).[as].d, rtran.o + 3)
            If round Then stages(i).aj.a = Math.Round(stages(i).aj.a, rtran.o)
            If round Then stages(i).aj.nog = Math.Round(stages(i).aj.nog, rtran.o + 3)
            If round Then stages(i).aj.c = Math.Round(stages(i).aj.c, rtran.o + 3)
            If round Then stages(i).aj.e = Math.Round(stages(i).aj.e, rtran.o + 3)

            'p2-------------------------------------------------------------------
            If stages(i).FactorSettingsLeft IsNot Nothing Then stages(i).FactorSettingsLeft.ModifyUnits(rtran, round)
            ' Left and right factor settings are each optional and convert independently.
            If stages(i).FactorSettingsRight IsNot Nothing Then stages(i).FactorSettingsRight.ModifyUnits(rtran, round)

            'p4------------------------------------------------------------ -------
            If stages(i).ShearSettings IsNot Nothing Then stages(i).ShearSettings.ModifyUnits(rtran, round)
            ' EquationSettings is not checked for Nothing and receives rtran without the round
            ' flag.
            stages(i).EquationSettings.ModifyUnits(rtran)

            ' ai and ah scale by rtran.PoissonRatio / rtran.L and are not rounded.
            stages(i).ai = stages(i).ai * (rtran.PoissonRatio / rtran.L)
            stages(i).ah = stages(i).ah * (rtran.PoissonRatio / rtran.L)

            'p5-------------------------------------------------------------------
            For Each lay_i In stages(i).LayerCodeList
                ' Null entries in LayerCodeList are skipped, but the list itself must exist.
                If lay_i IsNot Nothing Then lay_i.ModifyUnits(rtran, round)
            Next

            'p6-------------------------------------------------------------------
            If stages(i).PileLayerSettings IsNot Nothing Then stages(i).PileLayerSettings.ModifyUnits(rtran, round)

        Next

        For i = 0 To N
            ' da uses the Dx factor, like EQ_DXallowDes, and is not rounded.
            stages(i).da = stages(i).da * rtran.Dx
            ' WaveSettings and FloodSettings are called without a Nothing check, unlike
            ' SupportSettings.
            stages(i).WaveSettings.ModifyUnits(rtran, round)

            stages(i).FloodSettings.ModifyUnits(rtran, round)
            If stages(i).SupportSettings IsNot Nothing Then stages(i).SupportSettings.ModifyUnits(rtran, round)
        Next

        For i = 0 To N
            ' The three curve settings objects convert last, each with the same rtran and round
            ' flag.
            stages(i).CurveSettingsA.ModifyUnits(rtran, round)
            stages(i).CurveSettingsB.ModifyUnits(rtran, round)
            stages(i).CurveSettingsC.ModifyUnits(rtran, round)
        Next
    End Sub
    ''' <summary>
    ''' Converts a smaller set of stage values with the same factors: left surface, water data, bl,
    ''' Zcut, the two-step and EQ values, PassiveMaxPressure, da and GeneralInfo. RightSurface and
    ''' the nested settings objects are left untouched. Unlike ModifyUnits_Stage, it rounds
    ''' WaterData.PrimaryValue to two decimals, and GeneralInfo is converted last rather than in the
    ''' second pass.
    ''' </summary>
    Public Sub ModifyUnits_Stage_OLD(ByRef stages As List(Of StageListHelpers.StageSettings), rtran As UnitConversions.UnitConversion, round As Boolean)
        Dim i, j As Integer

        Dim N = stages.Count - 1
        For i = 0 To N
            For j = 0 To stages(i).LeftSurface.GetUpperBound(0)
                stages(i).LeftSurface(j).X = stages(i).LeftSurface(j).X * rtran.L
                stages(i).LeftSurface(j).Y = stages(i).LeftSurface(j).Y * rtran.L
                If round Then
                    stages(i).LeftSurface(j).X = Math.Round(stages(i).LeftSurface(j).X, 2)
                    stages(i).LeftSurface(j).Y = Math.Round(stages(i).LeftSurface(j).Y, 2)
                End If
            Next
            stages(i).WaterData.Z = stages(i).WaterData.Z * rtran.L
            stages(i).WaterData.PrimaryValue = stages(i).WaterData.PrimaryValue * rtran.L
            stages(i).bl = stages(i).bl * rtran.L
            stages(i).Zcut = stages(i).Zcut * rtran.L

            If round Then stages(i).bl = Math.Round(stages(i).bl, 2)
            If round Then stages(i).Zcut = Math.Round(stages(i).Zcut, 2)
            If round Then stages(i).WaterData.Z = Math.Round(stages(i).WaterData.Z, 2)
            If round Then stages(i).WaterData.PrimaryValue = Math.Round(stages(i).WaterData.PrimaryValue, 2)
        Next

        ' Scaling and rounding here match the same members in ModifyUnits_Stage, so these values
        ' come out alike from either method.
        For i = 0 To N
            stages(i).Drive_TwoStep_RM1 = stages(i).Drive_TwoStep_RM1 * (rtran.SectionModulus / rtran.L)
            stages(i).Drive_TwoStep_RM2 = stages(i).Drive_TwoStep_RM2 * (rtran.SectionModulus / rtran.L)
            If round Then stages(i).Drive_TwoStep_RM1 = Math.Round(stages(i).Drive_TwoStep_RM1, 15)
            If round Then stages(i).Drive_TwoStep_RM2 = Math.Round(stages(i).Drive_TwoStep_RM2, 15)

            stages(i).EQ_Ubot = stages(i).EQ_Ubot * rtran.SectionModulus
            stages(i).EQ_Utop = stages(i).EQ_Utop * rtran.SectionModulus
            stages(i).EQ_Zbot = stages(i).EQ_Zbot * rtran.L
            stages(i).EQ_Ztop = stages(i).EQ_Ztop * rtran.L
            stages(i).EQ_DXallowDes = stages(i).EQ_DXallowDes * rtran.Dx
            stages(i).EQ_aMax = stages(i).EQ_aMax * rtran.L
            stages(i).EQ_vMax = stages(i).EQ_vMax * rtran.L
            If round Then stages(i).EQ_DXallowDes = Math.Round(stages(i).EQ_DXallowDes, rtran.j)
            If round Then stages(i).EQ_aMax = Math.Round(stages(i).EQ_aMax, rtran.h)
            If round Then stages(i).EQ_vMax = Math.Round(stages(i).EQ_vMax, rtran.h)

            stages(i).PassiveMaxPressure = stages(i).PassiveMaxPressure * rtran.SectionModulus
            If round Then stages(i).PassiveMaxPressure = Math.Round(stages(i).PassiveMaxPressure, rtran.o)
        Next

        ' da is converted in its own pass before GeneralInfo.
        For i = 0 To N
            stages(i).da = stages(i).da * rtran.Dx
        Next

        For i = 0 To N
            stages(i).GeneralInfo.ModifyUnits(rtran, round)
        Next

    End Sub

    ''' <summary>
    ''' Finds, among all crossings of the line with the polyline xs/ys, the one horizontally nearest
    ''' x0. It keeps only crossings at or above y0 that lie at or left of x0 when forward is True,
    ''' and at or right of x0 otherwise. Unlike Find_Line_SurfaceIntersection, which stops at the
    ''' first crossing in walk order, it checks every segment. With a single point, only the end
    ''' checks below can match.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersection_Closest(ByRef x0 As Double, ByRef y0 As Double, ByRef slope As Double, ByRef xFound As Double, ByRef yFound As Double, ByRef xs() As Double, ByRef ys() As Double, forward As Boolean) As Boolean
        Dim i, last As Integer
        Dim found As Boolean = False
        Dim xi, yi, x1, y1, x2, y2, tmp, yLow, xBest, yBest As Double
        ' minDist starts at a bound read from BinaryResources. A crossing counts only if its
        ' distance is strictly below the current minimum, so among equally distant crossings the
        ' first one found is kept.
        Dim minDist As Double = BinaryResources.GetDouble(202)
        Dim dist As Double
        last = xs.GetUpperBound(0)
        ' A horizontal line is solved directly: any segment whose y-range contains y0 is crossed
        ' at y0, and x comes from interpolation along the segment.
        If slope = 0 Then
            For i = 0 To last - 1
                tmp = Math.Max(ys(i), ys(i + 1))
                yLow = Math.Min(ys(i), ys(i + 1))
                If yLow <= y0 And y0 <= tmp Then
                    ' A vertical segment is crossed at its own x, and a sloped one is
                    ' interpolated: segment (0, 0) to (4, 2) with y0 = 1 gives tmp = 4 / 2 = 2 and
                    ' xi = 0 + 2 * 1 = 2. A flat segment lying at y0 is taken at its first point.
                    If xs(i) = xs(i + 1) Then
                        xi = xs(i)
                        yi = y0
                    ElseIf tmp <> yLow Then
                        tmp = (xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i))
                        xi = xs(i) + tmp * (y0 - ys(i))
                        yi = y0
                    Else
                        xi = xs(i)
                        yi = y0
                    End If
                    ' yi equals y0 in all three branches above, so the height test passes and only
                    ' the side of x0 and the distance decide.
                    If yi >= y0 AndAlso (forward And xi <= x0 Or Not forward And xi >= x0) Then
                        dist = Math.Abs(xi - x0)
                        If dist < minDist Then
                            minDist = dist
                            xBest = xi
                            yBest = yi
                            found = True
                        End If
                    End If
                End If
            Next
        Else
            ' For a sloped line, each segment goes to GeometryHelpers.LinesIntersect with its
            ' endpoints in array order, and each end point becomes the next start point.
            x1 = xs(0)
            y1 = ys(0)
            For i = 1 To last
                x2 = xs(i)
                y2 = ys(i)
                If GeometryHelpers.LinesIntersect(x0, y0, slope, x1, y1, x2, y2, xi, yi) AndAlso yi >= y0 AndAlso (forward And xi <= x0 Or Not forward And xi >= x0) Then
                    dist = Math.Abs(xi - x0)
                    If dist < minDist Then
                        minDist = dist
                        xBest = xi
                        yBest = yi
                        found = True
                    End If
                End If
                x1 = x2
                y1 = y2
            Next
            If forward Then
                ' When forward, the first point can also be a hit if three things hold: the line's
                ' height at xs(0) is at or above y0, the point is at or above the line, and xs(0)
                ' is not right of x0. For x0 = 5, y0 = 0, slope = -1 and first point (2, 4), the
                ' line is at 3 there; 3 >= 0 and 4 >= 3, so (2, 4) is a candidate at distance 3.
                tmp = y0 + slope * (xs(0) - x0)
                If tmp >= y0 And ys(0) >= tmp And xs(0) <= x0 Then
                    xi = xs(0)
                    yi = ys(0)
                    dist = Math.Abs(xi - x0)
                    If dist < minDist Then
                        minDist = dist
                        xBest = xi
                        yBest = yi
                        found = True
                    End If
                End If
            End If
            If Not forward Then
                ' The mirror check for the last point applies when forward is False and needs
                ' xs(last) at or right of x0.
                tmp = y0 + slope * (xs(last) - x0)
                If tmp >= y0 And ys(last) >= tmp And xs(last) >= x0 Then
                    xi = xs(last)
                    yi = ys(last)
                    dist = Math.Abs(xi - x0)
                    If dist < minDist Then
                        minDist = dist
                        xBest = xi
                        yBest = yi
                        found = True
                    End If
                End If
            End If
        End If
        ' xFound and yFound keep their incoming values when no candidate is found.
        If found Then
            xFound = xBest
            yFound = yBest
        End If
        Return found
    End Function

    ''' <summary>
    ''' Finds the first crossing of the line through (x0, y0) with one surface of a stage, walking
    ''' its segments from the first point. The left surface is used when useLeft is True or the
    ''' stage has no right surface; otherwise the right surface is used. A horizontal line gets no
    ''' separate handling here and goes through GeometryHelpers.LinesIntersect like any other.
    ''' </summary>
    Public Function Find_Line_StageIntersection(useLeft As Boolean, ByRef x0 As Double, ByRef y0 As Double, ByRef slope As Double, ByRef stage As StageListHelpers.StageSettings, ByRef xFound As Double, ByRef yFound As Double) As Boolean
        Dim found As Boolean
        Dim xi, yi As Double
        Dim i, last As Integer
        Dim x1, y1, x2, y2, yLine As Double
        Dim finished As Boolean = False
        If useLeft Or stage.RightSurface Is Nothing Then
            last = stage.LeftSurface.GetUpperBound(0)
            yLine = y0 + slope * (stage.LeftSurface(0).X - x0)
            ' The surface begins above the line. A rising or level line then misses it; otherwise
            ' the hit is placed at the first point's height, with x found by inverting the line.
            If stage.LeftSurface(0).Y > yLine Then
                If slope >= 0 Then
                    found = False
                Else
                    found = True
                    yi = stage.LeftSurface(0).Y
                    xi = (yi - y0) / slope + x0
                End If
                finished = True
            Else
                ' The first segment that LinesIntersect accepts wins, even if a later segment lies
                ' closer to x0.
                x1 = stage.LeftSurface(0).X
                y1 = stage.LeftSurface(0).Y
                For i = 1 To last
                    x2 = stage.LeftSurface(i).X
                    y2 = stage.LeftSurface(i).Y
                    found = GeometryHelpers.LinesIntersect(x0, y0, slope, x1, y1, x2, y2, xi, yi)
                    If found Then Exit For
                    x1 = x2
                    y1 = y2
                Next
                ' The two surfaces are never both searched: the block below needs useLeft False
                ' and a right surface, which is exactly the case the left block excludes.
                finished = found
            End If
        End If
        If Not finished AndAlso Not useLeft AndAlso stage.RightSurface IsNot Nothing Then
            last = stage.RightSurface.GetUpperBound(0)
            yLine = y0 + slope * (stage.RightSurface(last).X - x0)
            ' Mirror test at the right surface's last point: a falling or level line misses, a rising one
            ' is met at that point's height. For example, x0 = 0, y0 = 0, slope = 0.5 and last
            ' point (10, 8) put the line at 5 there, below 8, so the hit is y = 8, x = 16.
            If stage.RightSurface(last).Y > yLine Then
                If slope <= 0 Then
                    found = False
                Else
                    found = True
                    yi = stage.RightSurface(last).Y
                    xi = (yi - y0) / slope + x0
                End If
            Else
                ' When the last point does not rise above the line, the right surface is walked
                ' from its first point, as on the left, and the first accepted segment wins.
                x1 = stage.RightSurface(0).X
                y1 = stage.RightSurface(0).Y
                For i = 1 To last
                    x2 = stage.RightSurface(i).X
                    y2 = stage.RightSurface(i).Y
                    found = GeometryHelpers.LinesIntersect(x0, y0, slope, x1, y1, x2, y2, xi, yi)
                    If found Then Exit For
                    x1 = x2
                    y1 = y2
                Next
            End If
        End If
        If found Then
            xFound = xi
            yFound = yi
        End If
        Return found
    End Function

    ''' <summary>
    ''' Returns the first crossing met while walking xs/ys, not the nearest one. For a horizontal
    ''' line, the walk runs forward from the start or backward from the end, depending on forward.
    ''' For a sloped line, forward is ignored and the ends and segments are tested from the first
    ''' point to the last.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersection(ByRef x0 As Double, ByRef y0 As Double, ByRef slope As Double, ByRef xFound As Double, ByRef yFound As Double, ByRef xs() As Double, ByRef ys() As Double, forward As Boolean) As Boolean
        Dim found As Boolean
        Dim xi, yi As Double
        Dim i As Integer
        Dim last As Integer = xs.GetUpperBound(0)
        Dim x1, y1, x2, y2, tmp As Double
        If slope = 0 Then
            Dim yLow As Double
            If forward Then
                For i = 0 To last - 1
                    ' Going forward, the first segment starting at or right of x0 whose y-range
                    ' holds y0 is taken. For a flat segment at y0, the interpolation term is zero
                    ' because y0 equals ys(i), so xi is xs(i).
                    If xs(i) >= x0 Then
                        tmp = Math.Max(ys(i), ys(i + 1))
                        yLow = Math.Min(ys(i), ys(i + 1))
                        If Not (yLow <= y0 And y0 <= tmp) Then Continue For
                        yi = y0
                        If xs(i) = xs(i + 1) Then
                            xi = xs(i)
                        ElseIf tmp <> yLow Then
                            tmp = (xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i))
                            xi = xs(i) + tmp * (y0 - ys(i))
                        Else
                            xi = xs(i) + tmp * (y0 - ys(i))
                        End If
                        found = True
                        Exit For
                    End If
                    ' A segment that starts left of x0 still counts if x0 falls strictly inside
                    ' its x-range and the segment is not flat. For (0, 0) to (10, 5) with x0 = 4
                    ' and y0 = 2, tmp = 2 and xi = 0 + 2 * 2 = 4.
                    If (xs(i) < x0 And x0 < xs(i + 1) And ys(i + 1) <> ys(i)) AndAlso (y0 <= Math.Max(ys(i + 1), ys(i)) And y0 >= Math.Min(ys(i + 1), ys(i))) Then
                        tmp = (xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i))
                        xi = xs(i) + tmp * (y0 - ys(i))
                        yi = y0
                        found = True
                        Exit For
                    End If
                Next
            Else
                ' Going backward, segments are tried from the last one down, and only those
                ' starting at or left of x0. Since slope is zero throughout this branch, the extra
                ' test skips a flat segment lying exactly at y0.
                For i = last - 1 To 0 Step -1
                    If xs(i) <= x0 Then
                        tmp = Math.Max(ys(i), ys(i + 1))
                        yLow = Math.Min(ys(i), ys(i + 1))
                        If (yLow <= y0 And y0 <= tmp) AndAlso Not (tmp = yLow And slope = 0) Then
                            yi = y0
                            If xs(i) = xs(i + 1) Then
                                xi = xs(i)
                            ElseIf tmp <> yLow Then
                                tmp = (xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i))
                                xi = xs(i) + tmp * (y0 - ys(i))
                            Else
                                xi = xs(i) + tmp * (y0 - ys(i))
                            End If
                            found = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            ' If the first point lies above the line, a falling line is taken to meet it at that
            ' point's height, and a rising line misses there. For x0 = 0, y0 = 10, slope = -2 and
            ' first point (1, 9), the line is at 8, so the hit is y = 9 and x = (9 - 10) / -2 =
            ' 0.5.
            tmp = y0 + slope * (xs(0) - x0)
            If ys(0) > tmp Then
                If slope > 0 Then
                    found = False
                Else
                    found = True
                    yi = ys(0)
                    xi = (yi - y0) / slope + x0
                End If
            End If
            If Not found Then
                x1 = xs(0)
                y1 = ys(0)
                For i = 1 To last
                    x2 = xs(i)
                    y2 = ys(i)
                    found = GeometryHelpers.LinesIntersect(x0, y0, slope, x1, y1, x2, y2, xi, yi)
                    If found Then Exit For
                    x1 = x2
                    y1 = y2
                Next
                ' If no segment is crossed, a last point above the line counts as a hit at its
                ' height when the line rises; a falling line misses.
                If Not found Then
                    tmp = y0 + slope * (xs(last) - x0)
                    If ys(last) > tmp Then
                        If slope < 0 Then
                            found = False
                        Else
                            found = True
                            yi = ys(last)
                            xi = (yi - y0) / slope + x0
                        End If
                    End If
                End If
            End If
        End If
        If found Then
            xFound = xi
            yFound = yi
        End If
        Return found
    End Function

    ''' <summary>
    ''' Runs the same search as the other Find_Line_SurfaceIntersection overload but also reports
    ''' the crossed segment through segStart and segEnd. For a sloped line with forward False, it
    ''' walks from the last point backward. Horizontal backward hits report the higher index first,
    ''' while sloped hits report the lower index first. A forward sloped hit taken at the last point
    ''' leaves segStart and segEnd as passed in.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersection(ByRef x0 As Double, ByRef y0 As Double, ByRef slope As Double, ByRef xFound As Double, ByRef yFound As Double, ByRef xs() As Double, ByRef ys() As Double, forward As Boolean, ByRef segStart As Integer, ByRef segEnd As Integer) As Boolean
        Dim found As Boolean
        Dim xi, yi As Double
        Dim i As Integer
        Dim last As Integer = xs.GetUpperBound(0)
        Dim x1, y1, x2, y2, tmp As Double
        If slope = 0 Then
            Dim yLow As Double
            If forward Then
                For i = 0 To last - 1
                    If xs(i) >= x0 Then
                        tmp = Math.Max(ys(i), ys(i + 1))
                        yLow = Math.Min(ys(i), ys(i + 1))
                        If Not (yLow <= y0 And y0 <= tmp) Then Continue For
                        yi = y0
                        If xs(i) = xs(i + 1) Then
                            xi = xs(i)
                        ElseIf tmp <> yLow Then
                            tmp = (xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i))
                            xi = xs(i) + tmp * (y0 - ys(i))
                        Else
                            xi = xs(i) + tmp * (y0 - ys(i))
                        End If
                        found = True
                        segStart = i
                        segEnd = i + 1
                        Exit For
                    End If
                    If (xs(i) < x0 And x0 < xs(i + 1) And ys(i + 1) <> ys(i)) AndAlso (y0 <= Math.Max(ys(i + 1), ys(i)) And y0 >= Math.Min(ys(i + 1), ys(i))) Then
                        tmp = (xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i))
                        xi = xs(i) + tmp * (y0 - ys(i))
                        yi = y0
                        found = True
                        segStart = i
                        segEnd = i + 1
                        Exit For
                    End If
                Next
            Else
                For i = last - 1 To 0 Step -1
                    If xs(i) <= x0 Then
                        tmp = Math.Max(ys(i), ys(i + 1))
                        yLow = Math.Min(ys(i), ys(i + 1))
                        ' Unlike the other overload, a flat segment lying exactly at y0 is
                        ' accepted here, at xs(i).
                        If yLow <= y0 And y0 <= tmp Then
                            yi = y0
                            If xs(i) = xs(i + 1) Then
                                xi = xs(i)
                            ElseIf tmp <> yLow Then
                                tmp = (xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i))
                                xi = xs(i) + tmp * (y0 - ys(i))
                            Else
                                xi = xs(i) + tmp * (y0 - ys(i))
                            End If
                            ' Indices are reported from i + 1 to i, the order in which the
                            ' backward walk meets the segment.
                            segStart = i + 1
                            segEnd = i
                            found = True
                            Exit For
                        End If
                    End If
                Next
            End If
        ElseIf forward Then
            ' The forward sloped search mirrors the other overload and also records the indices of
            ' the segment it accepts.
            tmp = y0 + slope * (xs(0) - x0)
            If ys(0) > tmp Then
                If slope > 0 Then
                    found = False
                Else
                    found = True
                    yi = ys(0)
                    xi = (yi - y0) / slope + x0
                    segStart = 0
                    segEnd = 1
                End If
            End If
            If Not found Then
                x1 = xs(0)
                y1 = ys(0)
                For i = 1 To last
                    x2 = xs(i)
                    y2 = ys(i)
                    found = GeometryHelpers.LinesIntersect(x0, y0, slope, x1, y1, x2, y2, xi, yi)
                    If found Then
                        segStart = i - 1
                        segEnd = i
                        Exit For
                    End If
                    x1 = x2
                    y1 = y2
                Next
                If Not found Then
                    tmp = y0 + slope * (xs(last) - x0)
                    If ys(last) > tmp Then
                        If slope < 0 Then
                            found = False
                        Else
                            found = True
                            yi = ys(last)
                            xi = (yi - y0) / slope + x0
                        End If
                    End If
                End If
            End If
        Else
            ' The backward sloped search starts at the last point. If the line is above that
            ' point, a rising line misses, and a falling one is taken to meet the last point's
            ' height, reported as segment lastIdx - 1 to lastIdx. For x0 = 0, y0 = 0, slope = -1
            ' and last point (4, -6), the line is at -4, above -6, so the hit is y = -6 and x = 6.
            Dim lastIdx As Integer = xs.GetUpperBound(0)
            tmp = y0 + slope * (xs(lastIdx) - x0)
            If tmp > ys(lastIdx) Then
                If slope > 0 Then
                    found = False
                Else
                    found = True
                    yi = ys(lastIdx)
                    xi = (yi - y0) / slope + x0
                    segStart = lastIdx - 1
                    segEnd = lastIdx
                End If
            Else
                ' Otherwise, segments are walked from the end toward the start, and each is handed
                ' to LinesIntersect with its lower index first so its endpoint order matches the
                ' forward walk.
                x1 = xs(lastIdx)
                y1 = ys(lastIdx)
                For i = lastIdx - 1 To 0 Step -1
                    x2 = xs(i)
                    y2 = ys(i)
                    found = GeometryHelpers.LinesIntersect(x0, y0, slope, x2, y2, x1, y1, xi, yi)
                    If found Then
                        segStart = i
                        segEnd = i + 1
                        Exit For
                    End If
                    x1 = x2
                    y1 = y2
                Next
            End If
        End If
        ' As in the other search functions, xFound and yFound change only on a hit.
        If found Then
            xFound = xi
            yFound = yi
        End If
        Return found
    End Function
End Module
