' Spreads vertical strip loads down through the soil to the elevations along a wall. Spreading
' lines leave the strip edges with a slope of minus the tangent of a distribution angle. At a
' point, the stress is the strip's total load (intensity times width) divided by the width of the
' spread at that depth, with the spread bounds clamped to xMin and xMax. Per-spring stresses go
' from StripSurcharge_ApplyToVerticalStress through DistributeSurchargeAtXZ and
' DistributeVerticalSurchageAtXZspecial to EffectiveBaseLengthAtElevation. The integrating path
' instead cuts a strip at stage surface points into short pieces and sums each one through
' DistributeVerticalSurchargeAtXZ, and line loads are first turned into narrow strips.
Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' A strip whose right end lies at or left of the wall loads the left side; otherwise it
        ''' loads the right side, so a strip straddling the wall counts as right-side load. Each
        ''' side also requires the strip to reach into the window between xLeftLimit and
        ''' xRightLimit.
        ''' </summary>
        Public Shared Sub StripSurcharge_ApplyToVerticalStress(ByRef surcharge As SurchargeCalculations.Surcharge, ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByRef xLeftLimit As Double, ByRef xRightLimit As Double, _
                                                        ByRef leftStress() As Double, ByRef rightStress() As Double, ByRef distributionAngle As Double, ByRef loadFactor As Double)

            Dim idx As Integer
            Dim dblAngle As Double = distributionAngle
            Dim dblXmin As Double = xLeftLimit
            Dim dblXmax As Double = xRightLimit
            ' Both values are rounded to a resource-defined number of digits, so a right end that
            ' matches the wall position within that precision is treated as left-side.
            If Math.Round(surcharge.GetX(1), BinaryResources.GetInt(15)) <= Math.Round(solver.RES.x, BinaryResources.GetInt(15)) Then
                If surcharge.GetX(1) >= xLeftLimit Then
                    ' On the left, the spread is bounded by the wall and by whichever lies further
                    ' left, the left limit or the strip's left edge, so the strip's own width is
                    ' never clipped.
                    dblXmax = solver.RES.x
                    dblXmin = Math.Min(dblXmin, surcharge.GetX(0))
                    For idx = 0 To solver.RES.EL.GetUpperBound(0)
                        ' Only springs active in this stage receive stress; every other entry
                        ' keeps its previous value.
                        If solver.ActiveSpringsB(idx).IsActive(stageIndex) Then
                            Dim dblQ As Double = DistributeSurchargeAtXZ(surcharge, stageIndex, solver.RES.x, solver.RES.EL(idx), stage, section, dblXmin, dblXmax, dblAngle, loadFactor)
                            leftStress(idx) += dblQ
                        End If
                    Next
                    Exit Sub
                End If
            Else
                If surcharge.GetX(0) <= xRightLimit Then
                    ' This mirrors the left case: the wall bounds the spread on its left, and the
                    ' larger of the right limit and the strip's right edge bounds it on its right.
                    dblXmin = solver.RES.x
                    dblXmax = Math.Max(dblXmax, surcharge.GetX(1))
                    For idx = 0 To solver.RES.EL.GetUpperBound(0)
                        If solver.PassiveSpringsB(idx).IsActive(stageIndex) Then
                            Dim dblQ As Double = DistributeSurchargeAtXZ(surcharge, stageIndex, solver.XCoordinate(), solver.RES.EL(idx), stage, section, dblXmin, dblXmax, dblAngle, loadFactor)
                            rightStress(idx) += dblQ
                        End If
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns 0 when the load factor is 0, the surcharge is inactive in this stage or it sits
        ''' on the wall; otherwise it returns the spread stress at (x, z) times the load factor.
        ''' </summary>
        Public Shared Function DistributeSurchargeAtXZ(ByRef surcharge As SurchargeCalculations.Surcharge, ByRef stageIndex As Integer, ByRef x As Double, ByRef z As Double, ByRef stage As StageListHelpers.StageSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef xMin As Double, ByRef xMax As Double, ByRef angle As Double, ByRef loadFactor As Double) As Double
            DistributeSurchargeAtXZ = 0
            If loadFactor = 0 Then Exit Function
            If surcharge.IsActive(stageIndex) = False Then Exit Function
            If surcharge.IsOnWall = True Then Exit Function

            DistributeSurchargeAtXZ = DistributeVerticalSurchageAtXZspecial(surcharge, stageIndex, x, z, angle, xMin, xMax)
            DistributeSurchargeAtXZ *= loadFactor

        End Function
        ''' <summary>
        ''' Returns True unless some point with X inside [xStart, xEnd] has a rounded Y that differs
        ''' from the rounded z. Points outside the range are ignored, and an empty array also gives
        ''' True.
        ''' </summary>
        Public Shared Function StageSurfacePointsAreHorizontal(ByRef points() As GraphDrawing2.DataPoint, ByRef xStart As Double, ByRef xEnd As Double, ByRef z As Double) As Boolean
            StageSurfacePointsAreHorizontal = True
            Dim ubPoints As Integer = points.GetUpperBound(0)
            Dim i As Integer = 0
            Do While i <= ubPoints
                If PointIsWithin(points(i).X, xStart, xEnd) AndAlso Math.Round(points(i).Y, BinaryResources.GetInt(15)) <> Math.Round(z, BinaryResources.GetInt(15)) Then
                    StageSurfacePointsAreHorizontal = False
                End If
                i = i + 1
            Loop
        End Function
        Public Shared Function PointIsWithin(ByVal x As Double, ByRef xStart As Double, ByRef xEnd As Double) As Boolean
            PointIsWithin = True
            ' Both bounds are inclusive, so a point exactly at xStart or xEnd counts as within.
            If x < xStart Or x > xEnd Then Return False
        End Function
        ''' <summary>
        ''' Spreads the strip's total load, q × width, over the effective length at the point's
        ''' depth, so the stress falls as the spread widens. A zero-width strip, or a point outside
        ''' the spread where the length is 0, gives 0. Example: q 100 from x1 2 to x2 4 with
        ''' effective length 4 gives 100 × 2 / 4 = 50.
        ''' </summary>
        Public Shared Function DistributeVerticalSurchargeAtXZ(ByRef q As Double, ByRef x1 As Double, ByRef x2 As Double, ByRef zStrip As Double, ByRef xPoint As Double, ByRef zPoint As Double, ByRef xMin As Double, ByRef xMax As Double, ByRef angle As Double) As Double
            DistributeVerticalSurchargeAtXZ = 0
            If Math.Abs(x1 - x2) = 0 Then Exit Function
            Dim dbl_LS As Double = EffectiveLengthAtElevationRestricted(x1, x2, zStrip, xPoint, zPoint, xMin, xMax, angle)

            If dbl_LS = 0 Then Exit Function
            DistributeVerticalSurchargeAtXZ = q * Math.Abs(x2 - x1) / dbl_LS
        End Function

        Public Shared Function DistributeVerticalSurchageAtXZspecial(ByRef surcharge As SurchargeCalculations.Surcharge, ByRef stageIndex As Integer, ByRef x As Double, ByRef z As Double, ByRef angle As Double, ByRef xMin As Double, ByRef xMax As Double) As Double

            DistributeVerticalSurchageAtXZspecial = 0
            If Math.Abs(surcharge.GetX(1) - surcharge.GetX(0)) = 0 Then Exit Function

            Dim dbl_LS As Double
            Dim dbl_WallPos As Double
            dbl_LS = EffectiveBaseLengthAtElevation(surcharge, stageIndex, x, z, angle, xMin, xMax, True, dbl_WallPos)
            If dbl_LS = 0 Then Exit Function

            ' Interpolates the intensity linearly between the two stage values read by GetStageZ,
            ' using the ratio returned by EffectiveBaseLengthAtElevation. It then spreads that
            ' intensity times the strip width over the effective length. Example: both values 100,
            ' width 2, length 4 and ratio 0.5 give 100 × 2 / 4 = 50.
            DistributeVerticalSurchageAtXZspecial = (dbl_WallPos * (surcharge.GetStageZ(1, stageIndex) - surcharge.GetStageZ(0, stageIndex)) + surcharge.GetStageZ(0, stageIndex)) * (surcharge.GetX(1) - surcharge.GetX(0)) / dbl_LS

        End Function

        ''' <summary>
        ''' Numerical counterpart of the closed form. The strip is cut at its ends, and also at any
        ''' stage surface points in between when it is not a surface load. Each segment is split
        ''' into pieces, and every piece is spread as its own small strip at its own elevation, with
        ''' the results summed.
        ''' </summary>
        Public Shared Function IntegrateStripSurchargeDistribution(ByRef surcharge As SurchargeCalculations.Surcharge, ByRef stageIndex As Integer, ByRef xPoint As Double, ByRef zPoint As Double, ByRef xMin As Double, ByRef xMax As Double, ByRef angle As Double, ByRef stage As StageListHelpers.StageSettings, ByRef section As SummaryTableBuilder.DesignSection) As Double

            Dim dblTotal As Double = 0
            Dim dblPart As Double = 0

            Dim dblEqX(BinaryResources.GetInt(3) - 1) As Double : Dim dblEqZ(BinaryResources.GetInt(3) - 1) As Double
            dblEqX(0) = surcharge.GetX(0) : dblEqZ(0) = surcharge.GetZ(0, stageIndex)
            dblEqX(1) = surcharge.GetX(1) : dblEqZ(1) = surcharge.GetZ(1, stageIndex)

            If surcharge.IsSurface = False Then
                InsertStageSurfacePoints(dblEqX, dblEqZ, stage, surcharge.GetX(0), surcharge.GetX(1), surcharge.GetZ(0, stageIndex), surcharge.GetZ(1, stageIndex))
            End If

            If surcharge.GetX(0) <> surcharge.GetX(1) Then

                Dim dblSlopeZnx As Double = (surcharge.GetStageZ(1, stageIndex) - surcharge.GetStageZ(0, stageIndex)) / (surcharge.GetX(1) - surcharge.GetX(0))
                Dim dblDXtotal As Double = BinaryResources.GetDouble(9)
                ' The target piece length depends on the project's unit system.
                If section.ProjectInfo.UnitSystem > 1 Then dblDXtotal = BinaryResources.GetDouble(17)
                Dim dblMinSubdivisions As Double = BinaryResources.GetDouble(85)
                Dim dblSubdivisions As Integer

                For k As Integer = 0 To dblEqX.GetUpperBound(0) - 1

                    ' Assigning to an Integer rounds the piece count to a whole number, and the
                    ' Max enforces a minimum count so that short segments are still subdivided.
                    dblSubdivisions = (dblEqX(k + 1) - dblEqX(k)) / dblDXtotal
                    dblSubdivisions = Math.Max(dblSubdivisions, dblMinSubdivisions)

                    Dim dblDX As Double = (dblEqX(k + 1) - dblEqX(k)) / dblSubdivisions
                    Dim dblDZ As Double = (dblEqZ(k + 1) - dblEqZ(k)) / dblSubdivisions

                    For il As Integer = 0 To dblSubdivisions - 1

                        Dim dblXnow As Double = dblEqX(k) + dblDX * il
                        ' The piece's elevation is offset from its start by a multiple of the
                        ' piece's rise, so a sloping segment is sampled along its slope rather
                        ' than only at each start point.
                        Dim dblZnow As Double = dblEqZ(k) + dblDZ * il + dblDZ * BinaryResources.GetDouble(17)

                        ' The intensity follows the straight line between the two stage values
                        ' across the full strip width and is evaluated at a point shifted into the
                        ' piece.
                        Dim dblQz As Double = surcharge.GetStageZ(0, stageIndex) + dblSlopeZnx * (dblXnow + dblDX / BinaryResources.GetDouble(11) - surcharge.GetX(0))

                        dblPart = DistributeVerticalSurchargeAtXZ(dblQz, dblXnow, dblXnow + dblDX, dblZnow, xPoint, zPoint, xMin, xMax, angle)
                        dblTotal += dblPart
                    Next
                Next
            End If
            IntegrateStripSurchargeDistribution = dblTotal
        End Function
        ''' <summary>
        ''' Rebuilds xs and zs, starting with (x1, z1) and ending with (x2, z2). When x2 lies within
        ''' the left surface's extent, the surface points strictly between them are inserted. A
        ''' point is taken only if its X exceeds the last X kept, so the inserted points stay
        ''' increasing even if the surface is not ordered.
        ''' </summary>
        Public Shared Sub InsertStageSurfacePoints(ByRef xs() As Double, ByRef zs() As Double, ByRef stage As StageListHelpers.StageSettings, ByRef x1 As Double, ByRef x2 As Double, ByRef z1 As Double, ByRef z2 As Double)

            ' The previous contents of both arrays are discarded, including any size the caller
            ' gave them.
            ReDim xs(0) : ReDim zs(0)

            Dim count As Integer = 0
            xs(0) = x1 : zs(0) = z1

            ' Rounding before the comparison lets an x2 that equals the surface's last X within
            ' the rounding precision still count as inside.
            If Math.Round(x2, BinaryResources.GetInt(15)) <= Math.Round(stage.LeftSurface(stage.LeftSurface.GetUpperBound(0)).X, BinaryResources.GetInt(15)) Then

                For i As Integer = 0 To stage.LeftSurface.GetUpperBound(0)
                    If stage.LeftSurface(i).X > xs(count) And stage.LeftSurface(i).X < x2 Then
                        count += 1
                        ReDim Preserve xs(count)
                        ReDim Preserve zs(count)
                        xs(count) = stage.LeftSurface(i).X
                        zs(count) = stage.LeftSurface(i).Y
                    End If
                Next
            End If
            count += 1
            ReDim Preserve xs(count)
            ReDim Preserve zs(count)
            xs(count) = x2 : zs(count) = z2
        End Sub
        ''' <summary>
        ''' Computes the width of the spread at depth zPoint under a strip from x1 to x2 at
        ''' elevation zStrip, with angle in radians as Math.Tan expects. Points above the strip give
        ''' 0. A point right of the strip must lie below the spreading line from x2, and the width
        ''' then runs from the left spreading line, clamped to xMin, to the point. Example: x1 2, x2
        ''' 4, zStrip 10, angle π/4, point (5, 7): the line is at 9, the left bound is 2 − 3 = −1,
        ''' and the width is 6.
        ''' </summary>
        Public Shared Function EffectiveLengthAtElevation(ByRef x1 As Double, ByRef x2 As Double, ByRef zStrip As Double, ByRef xPoint As Double, ByRef zPoint As Double, ByRef xMin As Double, ByRef xMax As Double, ByRef angle As Double) As Double
            EffectiveLengthAtElevation = 0
            If zPoint > zStrip Then Exit Function

            Dim dbl_Slope As Double = -Math.Tan(angle)
            Dim dbl_crSurface As Double
            Dim dbl_restrictedWall As Double
            If xPoint >= x2 Then
                dbl_crSurface = zStrip + dbl_Slope * (xPoint - x2)
                If zPoint <= dbl_crSurface Then
                    dbl_restrictedWall = x1 + (zStrip - zPoint) / dbl_Slope
                    dbl_restrictedWall = Math.Max(dbl_restrictedWall, xMin)

                    EffectiveLengthAtElevation = xPoint - dbl_restrictedWall
                End If

            ElseIf xPoint <= x1 Then
                ' Left of the strip, the spreading line from x1 descends away from the strip, and
                ' the width runs from the point to the right spreading line, clamped to xMax.
                dbl_crSurface = zStrip - dbl_Slope * (xPoint - x1)
                If zPoint <= dbl_crSurface Then
                    dbl_restrictedWall = x2 - (zStrip - zPoint) / dbl_Slope
                    dbl_restrictedWall = Math.Min(dbl_restrictedWall, xMax)

                    EffectiveLengthAtElevation = dbl_restrictedWall - xPoint
                End If

            Else
                ' Directly under the strip, both edges spread outward by depth / tan(angle), each
                ' side is clamped to its limit, and Abs keeps the width positive.
                Dim dbl_xmin As Double = Math.Max(x1 + (zStrip - zPoint) / dbl_Slope, xMin)
                Dim dbl_xmax As Double = x2 - (zStrip - zPoint) / dbl_Slope
                dbl_xmax = Math.Min(dbl_xmax, xMax)

                EffectiveLengthAtElevation = Math.Abs(dbl_xmin - dbl_xmax)
            End If
        End Function

        ''' <summary>
        ''' Works like EffectiveLengthAtElevation, except for points beside the strip: there the far
        ''' bound is the strip's far edge moved outward by the point's horizontal distance from the
        ''' near edge, not by its depth. Example: x1 2, x2 4, point (5, 7) gives a bound of 2 − 1 =
        ''' 1 and a width of 4, so intensity q gives q × 2 / 4 = 0.5q.
        ''' </summary>
        Public Shared Function EffectiveLengthAtElevationRestricted(ByRef x1 As Double, ByRef x2 As Double, ByRef zStrip As Double, ByRef xPoint As Double, ByRef zPoint As Double, ByRef xMin As Double, ByRef xMax As Double, ByRef angle As Double) As Double
            EffectiveLengthAtElevationRestricted = 0
            If zPoint > zStrip Then Exit Function

            Dim dbl_Slope As Double = -Math.Tan(angle)
            Dim dbl_crSurface As Double
            Dim dbl_restrictedWall As Double
            If xPoint >= x2 Then
                dbl_crSurface = zStrip + dbl_Slope * (xPoint - x2)
                If zPoint <= dbl_crSurface Then
                    dbl_restrictedWall = x1 - (xPoint - x2)
                    dbl_restrictedWall = Math.Max(dbl_restrictedWall, xMin)

                    EffectiveLengthAtElevationRestricted = xPoint - dbl_restrictedWall
                End If

            ElseIf xPoint <= x1 Then
                dbl_crSurface = zStrip - dbl_Slope * (xPoint - x1)
                If zPoint <= dbl_crSurface Then
                    dbl_restrictedWall = x2 + (x1 - xPoint)
                    dbl_restrictedWall = Math.Min(dbl_restrictedWall, xMax)

                    EffectiveLengthAtElevationRestricted = dbl_restrictedWall - xPoint
                End If

            Else
                Dim dbl_xmin As Double = Math.Max(x1 + (zStrip - zPoint) / dbl_Slope, xMin)
                Dim dbl_xmax As Double = x2 - (zStrip - zPoint) / dbl_Slope
                dbl_xmax = Math.Min(dbl_xmax, xMax)

                EffectiveLengthAtElevationRestricted = Math.Abs(dbl_xmin - dbl_xmax)
            End If
        End Function

        ''' <summary>
        ''' Closed-form counterpart for a whole surcharge. It returns the spread width at (x, z)
        ''' and, through ratio, where the point lies. Beside the strip, ratio places the point
        ''' between the base line and the surface line; under the strip, it places the point along
        ''' the strip's width. Callers use ratio to interpolate the intensity, and beside the strip
        ''' the far bound is clamped to xMin or xMax.
        ''' </summary>
        Public Shared Function EffectiveBaseLengthAtElevation(ByRef surcharge As SurchargeCalculations.Surcharge, ByRef stageIndex As Integer, ByRef x As Double, ByRef z As Double, ByRef angle As Double, ByRef xMin As Double, ByRef xMax As Double, ByVal checkBaseLine As Boolean, ByRef ratio As Double) As Double

            EffectiveBaseLengthAtElevation = 0
            Dim dblSlope As Double = -Math.Tan(angle)
            Dim dblXBase As Double
            Dim dblZBase As Double
            If x >= surcharge.GetX(1) Then
                If z > surcharge.GetZ(1, stageIndex) Then Exit Function

                ' This is the elevation of the spreading line from the right edge at x; points
                ' above it lie outside the spread.
                Dim dblZSurface As Double = surcharge.GetZ(1, stageIndex) + dblSlope * (x - surcharge.GetX(1))
                If z > dblZSurface Then Exit Function

                dblXBase = surcharge.GetX(0) - (dblZSurface - surcharge.GetZ(0, stageIndex)) / dblSlope
                dblXBase = Math.Max(dblXBase, xMin)

                If checkBaseLine Then
                    dblZBase = dblZSurface + dblSlope * (x - dblXBase)
                    If z < dblZBase Then Exit Function
                End If
                ratio = (z - dblZBase) / (dblZSurface - dblZBase)
                EffectiveBaseLengthAtElevation = x - dblXBase
            ElseIf x <= surcharge.GetX(0) Then
                If z > surcharge.GetZ(0, stageIndex) Then Exit Function

                Dim dblZSurface As Double = surcharge.GetZ(0, stageIndex) - dblSlope * (x - surcharge.GetX(0))
                If z > dblZSurface Then Exit Function

                dblXBase = surcharge.GetX(1) + (dblZSurface - surcharge.GetZ(1, stageIndex)) / dblSlope
                dblXBase = Math.Min(dblXBase, xMax)

                If checkBaseLine Then
                    dblZBase = dblZSurface - dblSlope * (x - dblXBase)
                    If z < dblZBase Then Exit Function
                End If
                ratio = (z - dblZBase) / (dblZSurface - dblZBase)
                EffectiveBaseLengthAtElevation = dblXBase - x
            Else 'between the 2 points
                ' Under the strip, only the left end's elevation is checked. The width grows with
                ' depth by a resource-scaled depth / tan(angle), and ratio is the point's
                ' fractional position from X(0) to X(1).
                If z > surcharge.GetZ(0, stageIndex) Then Exit Function

                EffectiveBaseLengthAtElevation = (surcharge.GetX(1) - surcharge.GetX(0)) + Math.Abs(BinaryResources.GetDouble(11) * (z - surcharge.GetZ(0, stageIndex)) / dblSlope)
                ratio = (x - surcharge.GetX(0)) / (surcharge.GetX(1) - surcharge.GetX(0))
            End If
        End Function
        ''' <summary>
        ''' Turns a line load into a narrow uniform strip so it can follow the strip-surcharge path.
        ''' The strip width depends on the unit system, and its intensity is the stage's vertical
        ''' load divided by that width, so the strip carries the same total force as the line load.
        ''' </summary>
        Public Shared Sub LineLoad_ApplyToWallWithDistributionAngle(ByRef load As LineLoads.LineLoad, ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByVal loadFactor As Double, ByRef stressFactor As Double, ByRef angleValue As Double, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef applyOption As Boolean, ByRef boring As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef modeIndex As Integer, ByRef wall As WallAnalysis.RetainingWall, ByRef project As CountryLookup.ProjectModel)
            Dim dblSurcharge As SurchargeCalculations.Surcharge = New SurchargeCalculations.Surcharge
            Dim dblSpread As Double = BinaryResources.GetDouble(17)

            If project.GeneralInfo.UnitSystem > 1 Then dblSpread = BinaryResources.GetDouble(82)

            ' Stage storage is prepared for stageIndex before Stages(stageIndex) is written below.
            dblSurcharge.RedimPreserveStages(stageIndex)

            ' The same offset is subtracted and added, so the strip is centred on the load
            ' position.
            dblSurcharge.X1 = load.XPosition - dblSpread / BinaryResources.GetDouble(11)
            dblSurcharge.X2 = load.XPosition + dblSpread / BinaryResources.GetDouble(11)

            dblSurcharge.Stages(stageIndex).IsActive = True
            ' A centred strip that would cross the wall is shifted so that it ends at the wall on
            ' the load's side while keeping its full width. A load exactly at the wall keeps the
            ' centred strip.
            If load.XPosition < solver.RES.x Then
                If dblSurcharge.GetX(1) > solver.RES.x Then
                    dblSurcharge.X2 = solver.RES.x
                    dblSurcharge.X1 = solver.RES.x - dblSpread
                End If
            ElseIf load.XPosition > solver.RES.x Then
                If dblSurcharge.GetX(0) < solver.RES.x Then
                    dblSurcharge.X1 = solver.RES.x
                    dblSurcharge.X2 = solver.RES.x + dblSpread
                End If
            End If

            dblSurcharge.Stages(stageIndex).qZ1 = load.PzLoads(stageIndex) / dblSpread
            ' The second intensity copies the first, which makes the strip uniform.
            dblSurcharge.Stages(stageIndex).qZ2 = dblSurcharge.GetStageZ(0, stageIndex)

            StripSurcharges_ApplyFromVerticalStressAndKa(dblSurcharge, solver, stage, section, stageIndex, loadFactor, stressFactor, True, angleValue, codeSet, applyOption, layers, boring, modeIndex, project)

        End Sub
        ''' <summary>
        ''' Adds one strip's spread stress to the A and B arrays on its side of the wall. The sign
        ''' is −1 for a strip ending at or left of xWall and +1 otherwise. A level, uniform strip
        ''' over level ground takes the direct route through DetermineSurchargeProjections and
        ''' ApplyToSV; every other case is integrated numerically.
        ''' </summary>
        Public Shared Sub StripSurcharge_ApplyToVerticalOneDirection(ByRef surcharge As SurchargeCalculations.Surcharge, ByRef stageIndex As Integer, ByRef xWall As Double, ByRef stage As StageListHelpers.StageSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef xMin As Double, ByRef xMax As Double, ByRef angle As Double, ByRef elevations() As Double, ByRef leftA() As Double, ByRef leftB() As Double, ByRef rightA() As Double, ByRef rightB() As Double, ByRef loadFactor As Double, ByRef angleOption As Double, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef project As CountryLookup.ProjectModel)

            Dim dblAngle As Double = angle
            Dim dbl_Slope As Double = -Math.Tan(dblAngle)
            Dim dblProjections(BinaryResources.GetInt(3) - 1) As Double
            Dim idxStart As Integer
            Dim idxEnd As Integer
            Dim idxLast As Integer = elevations.GetUpperBound(0)

            Dim sign As Integer = 1
            If surcharge.GetX(1) <= xWall Then sign = -1

            ' When angleOption is nonzero, the angle is replaced by a value built from the
            ' friction angle of the soil just below the strip edge nearest the wall. This happens
            ' only when that point lies below the ground surface there.
            If angleOption <> 0 Then
                If sign <= 0 Then
                    Dim dblSurfaceY = SurfaceCalculations.Y_SurfaceGeneral(stageIndex, surcharge.GetX(1), section, project)
                    If surcharge.GetZ(1, stageIndex) - BinaryResources.GetDouble(16) < dblSurfaceY Then
                        Dim soilPoint As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(stageIndex, surcharge.GetX(1), surcharge.GetZ(1, stageIndex) - BinaryResources.GetDouble(16), section, project.Borings(section.BoringIndex), project.Sleeves, codeSet, False, section.UseCustomLineMode, True, True, project)
                        dblAngle = BinaryResources.GetDouble(231) + soilPoint.FrictionAngle / BinaryResources.GetDouble(11)
                    End If
                Else
                    Dim dblSurfaceY = SurfaceCalculations.Y_SurfaceGeneral(stageIndex, surcharge.GetX(0), section, project)
                    If surcharge.GetZ(0, stageIndex) - BinaryResources.GetDouble(16) < dblSurfaceY Then
                        Dim soilPoint As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(stageIndex, surcharge.GetX(0), surcharge.GetZ(0, stageIndex) - BinaryResources.GetDouble(16), section, project.Borings(section.BoringIndex), project.Sleeves, codeSet, False, section.UseCustomLineMode, True, True, project)
                        dblAngle = BinaryResources.GetDouble(231) + soilPoint.FrictionAngle / BinaryResources.GetDouble(11)
                    End If
                End If
            End If

            ' A zero-width strip that is not a surface load skips the level-strip shortcut and is
            ' integrated.
            If Not surcharge.IsSurface Then
                If surcharge.GetX(0) = surcharge.GetX(1) Then GoTo DistributetoSurfacePoints
            End If

            If surcharge.GetZ(0, stageIndex) = surcharge.GetZ(1, stageIndex) Then
                If surcharge.GetStageZ(0, stageIndex) = surcharge.GetStageZ(1, stageIndex) Then

                    Dim dblZ As Double
                    ' This is the elevation where the spreading line from the strip's near edge
                    ' reaches the wall. Example: a left strip ending at X 4 at elevation 10, with
                    ' the wall at 5 and angle π/4, gives 10 − 1 = 9.
                    If sign <= 0 Then
                        dblZ = surcharge.GetZ(1, stageIndex) + dbl_Slope * (xWall - surcharge.GetX(1))
                    Else
                        dblZ = surcharge.GetZ(0, stageIndex) - dbl_Slope * (xWall - surcharge.GetX(0))
                    End If

                    ' If that elevation lies below elevations(idxLast), the strip adds nothing.
                    If dblZ < elevations(idxLast) Then Exit Sub

                    ' The double negation reduces to this: take the branch only when the stage
                    ' surface is level at the strip's elevation across the strip's width.
                    If Not StageSurfacePointsAreHorizontal(stage.LeftSurface, surcharge.GetX(0), surcharge.GetX(1), surcharge.GetZ(0, stageIndex)) = False Then

                        DetermineSurchargeProjections(surcharge, stageIndex, xWall, dblAngle, xMin, xMax, dblProjections, elevations, idxStart, idxEnd)

                        If sign <= 0 Then
                            ' A uniform strip applies its intensity times the load factor
                            ' unchanged between the projected indices idxStart and idxEnd.
                            ApplyToSV(idxStart, idxEnd, leftA, leftB, surcharge.GetStageZ(0, stageIndex) * loadFactor)
                            Exit Sub
                        Else
                            ApplyToSV(idxStart, idxEnd, rightA, rightB, surcharge.GetStageZ(0, stageIndex) * loadFactor)
                            Exit Sub
                        End If
                    End If
                End If
            End If

' Sloping, non-uniform or uneven-ground cases end here and integrate the distribution onto the
' arrays of the strip's side.
DistributetoSurfacePoints:
            If sign <= 0 Then
                IntegrateStripSurchargeDistributionOneDIR(surcharge, stageIndex, xWall, xMin, xMax, dblAngle, stage, section, elevations, leftA, leftB, sign, loadFactor)
            Else
                IntegrateStripSurchargeDistributionOneDIR(surcharge, stageIndex, xWall, xMin, xMax, dblAngle, stage, section, elevations, rightA, rightB, sign, loadFactor)
            End If

        End Sub
    End Class
End Module
