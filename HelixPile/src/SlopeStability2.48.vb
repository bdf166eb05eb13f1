' Searches for trial slip surfaces in the style of a genetic algorithm, with each candidate stored
' as a SurfaceLine whose Points array is changed in place. GenerateAdvancedInitialSurface builds a
' starting surface in four steps: it looks up ground elevations, uses IdentifyPotentialWeakLayer
' and EstimateSoilStrength to find the weakest depth, jitters the points with RandomizePoints, and
' checks the result with ValidateSurface. SortPopulationByFitness, TournamentSelection and
' CrossoverSurfaces rank, pick and combine candidates, and in all three a lower factor of safety
' counts as better. EnhancedExtrapolateSurface pushes a surface further along the direction of
' change and repairs it with CheckAndAdjustSurface. Interpolated ground arrays gsX/gsY are passed
' through these calls, and all randomness comes from VB's shared Rnd generator.
Partial Friend Module SlopeStability2
    Partial Public Class SlopeAnalysis
        ''' <summary>
        ''' Bubble sort into ascending FoS order, so the lowest factor of safety ends up at index 0.
        ''' Both arrays must have the same length, because an index refers to the same candidate in
        ''' each.
        ''' </summary>
        Private Sub SortPopulationByFitness(ByRef population As SurfaceLineModule.SurfaceLine(), ByRef FoS As Double())
            Dim n As Integer = population.Length

            For i As Integer = 0 To n - BinaryResources.GetInt(3)
                For j As Integer = 0 To n - BinaryResources.GetInt(3) - i
                    ' Strict > leaves equal FoS values where they are, so candidates with equal
                    ' fitness keep their relative order.
                    If FoS(j) > FoS(j + 1) Then
                        Dim tempFoS As Double = FoS(j)
                        FoS(j) = FoS(j + 1)
                        FoS(j + 1) = tempFoS

                        ' Swaps the surface together with its FoS so the two arrays stay aligned.
                        Dim tempSurface As SurfaceLineModule.SurfaceLine = population(j)
                        population(j) = population(j + 1)
                        population(j + 1) = tempSurface
                    End If
                Next
            Next
        End Sub
        ''' <summary>
        ''' Tournament selection with replacement: it draws tournamentSize random indices and
        ''' returns the one with the smallest FoS. When tournamentSize is 1 or less, the loop does
        ''' not run and the first random draw is returned.
        ''' </summary>
        Private Function TournamentSelection(ByRef FoS As Double(), ByVal tournamentSize As Integer) As Integer
            ' Rnd returns a value in [0,1), so Floor(Rnd*Length) always falls in 0..Length-1.
            Dim bestIndex As Integer = CInt(Math.Floor(CDbl(Rnd()) * FoS.Length))
            Dim bestFoS As Double = FoS(bestIndex)

            For i As Integer = 1 To tournamentSize - 1
                Dim candidateIndex As Integer = CInt(Math.Floor(CDbl(Rnd()) * FoS.Length))
                ' Strict < means that on a tie the earlier draw wins.
                If FoS(candidateIndex) < bestFoS Then
                    bestIndex = candidateIndex
                    bestFoS = FoS(candidateIndex)
                End If
            Next

            Return bestIndex
        End Function
        ''' <summary>
        ''' Builds a new Points array for offspring from two parents. The parents must have at least
        ''' as many points as parent1's upper bound, because parent2 is indexed up to numPoints-1.
        ''' The endpoints always come from parent1, and only interior points are mixed.
        ''' </summary>
        Private Sub CrossoverSurfaces(ByRef parent1 As SurfaceLineModule.SurfaceLine, ByRef parent2 As SurfaceLineModule.SurfaceLine, ByRef offspring As SurfaceLineModule.SurfaceLine)
            ' GetUpperBound gives the last index, so the arrays hold numPoints+1 points and
            ' numPoints segments.
            Dim numPoints As Integer = parent1.Points.GetUpperBound(0)

            ' Keep the end points of the first parent
            offspring.Points = New GraphDrawing2.DataPoint(numPoints) {}
            offspring.Points(0) = parent1.Points(0)
            offspring.Points(numPoints) = parent1.Points(numPoints)

            ' CInt rounds to the nearest integer instead of truncating, so each method's chance
            ' depends on how the rounding falls within the scaled range.
            Dim crossoverMethod As Integer = CInt(Rnd() * BinaryResources.GetFloat(1))

            Select Case crossoverMethod
                Case 0 ' Single-point crossover
                    ' Interior points up to crossoverPoint come from parent1 and the rest come
                    ' from parent2.
                    Dim crossoverPoint As Integer = CInt(Rnd() * (numPoints - BinaryResources.GetInt(3))) + 1

                    For i As Integer = 1 To numPoints - 1
                        If i <= crossoverPoint Then
                            offspring.Points(i) = parent1.Points(i)
                        Else
                            offspring.Points(i) = parent2.Points(i)
                        End If
                    Next

                Case 1 ' Uniform crossover
                    For i As Integer = 1 To numPoints - 1
                        ' Each interior point independently takes its parent1 or parent2 copy,
                        ' depending on a fresh random draw.
                        If Rnd() < BinaryResources.GetDouble(17) Then
                            offspring.Points(i) = parent1.Points(i)
                        Else
                            offspring.Points(i) = parent2.Points(i)
                        End If
                    Next

                Case 2 ' Blend crossover (BLX-alpha)
                    For i As Integer = 1 To numPoints - 1
                        ' A new alpha is drawn for every point, so the mixing weight changes along
                        ' the surface.
                        Dim alpha As Double = Rnd()

                        ' Blend Y-coordinates
                        offspring.Points(i).Y = alpha * parent1.Points(i).Y + (BinaryResources.GetDouble(9) - alpha) * parent2.Points(i).Y

                        ' Blend X-coordinates, but maintain roughly equal spacing
                        Dim normalizedParent1X As Double = (parent1.Points(i).X - parent1.Points(0).X) / (parent1.Points(numPoints).X - parent1.Points(0).X)
                        ' Each parent's X is expressed as a fraction of that parent's own span, so
                        ' parents with different end positions blend by relative position rather
                        ' than by absolute coordinate.
                        Dim normalizedParent2X As Double = (parent2.Points(i).X - parent2.Points(0).X) / (parent2.Points(numPoints).X - parent2.Points(0).X)
                        Dim blendedNormalizedX As Double = alpha * normalizedParent1X + (BinaryResources.GetDouble(9) - alpha) * normalizedParent2X

                        ' The blended fraction is mapped back onto the offspring's span, which is
                        ' parent1's endpoints.
                        offspring.Points(i).X = offspring.Points(0).X + blendedNormalizedX * (offspring.Points(numPoints).X - offspring.Points(0).X)
                    Next
            End Select

            ' Ensure X-coordinates are strictly increasing
            For i As Integer = 1 To numPoints
                ' Repair pass, which covers the last point too: any X not greater than its
                ' predecessor is moved right. Fixes carry forward, because each check uses the
                ' point before it after that point may have been moved.
                If offspring.Points(i).X <= offspring.Points(i - 1).X Then
                    Dim minIncrement As Double = BinaryResources.GetDouble(16)
                    ' The step is the span divided by numPoints times a constant, and it never
                    ' falls below minIncrement.
                    Dim averageIncrement As Double = Math.Max((offspring.Points(numPoints).X - offspring.Points(0).X) / (numPoints * BinaryResources.GetInt(3)), minIncrement)
                    offspring.Points(i).X = offspring.Points(i - 1).X + averageIncrement
                End If
            Next
        End Sub
        ''' <summary>
        ''' Repairs a surface in place, in this order: widen segments, restore the horizontal span,
        ''' clamp depth below the interpolated ground, soften sharp bends, then limit steep
        ''' segments. Later steps change points after the depth clamp, and the clamp is not run
        ''' again here.
        ''' </summary>
        Private Sub CheckAndAdjustSurface(ByRef surf As SurfaceLineModule.SurfaceLine, ByRef gsX As Double(), ByRef gsY As Double())
            Dim numPoints As Integer = surf.Points.GetUpperBound(0)
            Dim totalWidth As Double = surf.Points(numPoints).X - surf.Points(0).X
            Dim avgSegmentWidth As Double = totalWidth / numPoints
            ' The minimum segment width is a fixed floor or a fraction of the average segment
            ' width, whichever is larger.
            Dim minWidth As Double = Math.Max(BinaryResources.GetDouble(16), avgSegmentWidth * BinaryResources.GetDouble(1))

            ' Ensure initial points increase
            For i As Integer = 1 To BinaryResources.GetInt(2)
                ' Only the first few segments get this treatment. The i-scaled extra term makes
                ' each one wider than the one before, and the i <= numPoints guard stops the loop
                ' on short surfaces.
                If i <= numPoints AndAlso surf.Points(i).X - surf.Points(i - 1).X < minWidth Then
                    surf.Points(i).X = surf.Points(i - 1).X + minWidth + i * BinaryResources.GetDouble(69) * minWidth
                End If
            Next

            ' Check for non-increasing X-coordinates
            For i As Integer = 1 To numPoints
                ' Any segment that does not increase or is narrower than minWidth is set to
                ' minWidth times a factor that grows with i/numPoints. Because each point is
                ' placed relative to the one before it after any shift, moves push the rest of the
                ' surface to the right.
                If surf.Points(i).X <= surf.Points(i - 1).X OrElse surf.Points(i).X - surf.Points(i - 1).X < minWidth Then
                    Dim progression As Double = BinaryResources.GetDouble(9) + (CDbl(i) / numPoints) * BinaryResources.GetDouble(17)
                    Dim increment As Double = minWidth * progression
                    surf.Points(i).X = surf.Points(i - 1).X + increment
                End If
            Next

            ' Ensure adequate horizontal projection
            If surf.Points(numPoints).X - surf.Points(0).X < totalWidth * BinaryResources.GetDouble(247) Then
                ' totalWidth was measured before any edits. If widening or shifting shrank the
                ' span below the required fraction, the interior points are spaced evenly from the
                ' start point, while the last point keeps its adjusted X.
                Dim startX As Double = surf.Points(0).X
                For i As Integer = 1 To numPoints - 1
                    Dim ratio As Double = CDbl(i) / numPoints
                    surf.Points(i).X = startX + totalWidth * ratio
                Next
            End If

            ' Constrain points within reasonable depth below the ground surface
            For i As Integer = 0 To numPoints
                ' The ground is looked up at the point's X after all the horizontal edits above,
                ' so the depth band follows the final positions.
                Dim groundY As Double = InterpolateGroundElevation(surf.Points(i).X, gsX, gsY)
                Dim minCover As Double = BinaryResources.GetDouble(17)

                ' The minCover limit is applied first and maxCover second, so if the two limits
                ' cross, the maxCover limit wins.
                If surf.Points(i).Y >= groundY - minCover Then
                    surf.Points(i).Y = groundY - minCover
                End If

                Dim maxCover As Double = BinaryResources.GetDouble(88)
                If surf.Points(i).Y < groundY - maxCover Then
                    surf.Points(i).Y = groundY - maxCover
                End If
            Next

            ' Smoothing step to avoid sharp V shapes
            For i As Integer = 1 To numPoints - 1
                ' Compares the slope directions of the segments on either side of point i in
                ' radians, where atan2 keeps the sign of uphill or downhill.
                Dim angleBefore As Double = Math.Atan2(surf.Points(i).Y - surf.Points(i - 1).Y, surf.Points(i).X - surf.Points(i - 1).X)
                Dim angleAfter As Double = Math.Atan2(surf.Points(i + 1).Y - surf.Points(i).Y, surf.Points(i + 1).X - surf.Points(i).X)

                ' If the angle change is too sharp, adjust the point
                If Math.Abs(angleBefore - angleAfter) > BinaryResources.GetDouble(3242) Then
                    ' adjustY is the Y on the straight chord between the neighbouring points at
                    ' this point's X. The new Y combines it with the current Y to flatten the
                    ' kink.
                    Dim adjustY As Double = surf.Points(i - 1).Y + (surf.Points(i).X - surf.Points(i - 1).X) / (surf.Points(i + 1).X - surf.Points(i - 1).X) * (surf.Points(i + 1).Y - surf.Points(i - 1).Y)
                    surf.Points(i).Y = (surf.Points(i).Y + adjustY) / BinaryResources.GetDouble(11)
                End If
            Next
            ' Final pass over every segment. Any segment steeper than the threshold gets at least
            ' a minimum horizontal run, and its vertical drop is scaled.
            For i As Integer = 1 To numPoints
                Dim dx As Double = surf.Points(i).X - surf.Points(i - 1).X
                Dim dy As Double = surf.Points(i).Y - surf.Points(i - 1).Y

                ' Check the angle relative to the horizontal
                If Math.Abs(Math.Atan2(dy, dx)) > BinaryResources.GetDouble(3242) Then
                    ' If dx is already larger than the floor, X stays where it was.
                    surf.Points(i).X = surf.Points(i - 1).X + Math.Max(dx, minWidth * BinaryResources.GetDouble(11)) ' Ensure minimal horizontal progression
                    surf.Points(i).Y = surf.Points(i - 1).Y + dy * BinaryResources.GetDouble(2) ' Prevent steep dips
                End If
            Next
        End Sub
        ''' <summary>
        ''' Piecewise-linear ground elevation at x. gsX must be ascending, because the first
        ''' interval that brackets x is used. Outside the data range, the end elevations are held
        ''' flat.
        ''' </summary>
        Private Function InterpolateGroundElevation(ByVal x As Double, ByRef gsX As Double(), ByRef gsY As Double()) As Double
            ' Missing or empty ground data gives a fixed constant instead of an exception.
            If gsX Is Nothing OrElse gsY Is Nothing OrElse gsX.Length = 0 OrElse gsY.Length = 0 Then
                Return BinaryResources.GetDouble(8)
            End If

            ' The comparison includes equality, so an x exactly at either end returns that end's Y
            ' directly.
            If x <= gsX(0) Then
                Return gsY(0)
            ElseIf x >= gsX(gsX.Length - 1) Then
                Return gsY(gsY.Length - 1)
            End If

            For i As Integer = 0 To gsX.Length - BinaryResources.GetInt(3)
                If x >= gsX(i) AndAlso x <= gsX(i + 1) Then
                    ' Example: gsX={0,10} and gsY={5,7} with x=5 give t=0.5 and return 6, provided
                    ' the loop reaches that interval.
                    Dim t As Double = (x - gsX(i)) / (gsX(i + 1) - gsX(i))
                    Return gsY(i) + t * (gsY(i + 1) - gsY(i))
                End If
            Next

            ' Reached only if the loop finds no bracketing interval.
            Return gsY(0)
        End Function
        ''' <summary>
        ''' Builds extrapolatedSurf point by point as base + (base − surf) × factor, which continues
        ''' the move from surf to baseSurf. baseSurf must have at least as many points as surf. The
        ''' result comes from CheckSurfaceIsReasonable after the repair.
        ''' </summary>
        Public Function EnhancedExtrapolateSurface(ByRef surf As SurfaceLineModule.SurfaceLine, ByRef baseSurf As SurfaceLineModule.SurfaceLine, ByRef extrapolatedSurf As SurfaceLineModule.SurfaceLine, ByRef gsX As Double(), ByRef gsY As Double()) As Boolean
            Dim numPoints As Integer = surf.Points.GetUpperBound(0)
            extrapolatedSurf.Points = New GraphDrawing2.DataPoint(numPoints) {}

            For i As Integer = 0 To numPoints
                ' A positive factor moves the point further in the direction that leads from surf
                ' to baseSurf.
                Dim deltaX As Double = baseSurf.Points(i).X - surf.Points(i).X
                Dim deltaY As Double = baseSurf.Points(i).Y - surf.Points(i).Y
                Dim depthFactor As Double = BinaryResources.GetDouble(9)

                ' The endpoints and their immediate neighbours use fixed factors, while interior
                ' points get a factor that varies with position.
                If i = 0 OrElse i = numPoints Then
                    depthFactor = BinaryResources.GetDouble(17) ' Reduce wiggle at the extremes
                ElseIf i = 1 OrElse i = numPoints - 1 Then
                    depthFactor = BinaryResources.GetDouble(234) ' Small wiggle next to the extremes
                Else
                    Dim t As Double = CDbl(i) / numPoints
                    ' t runs over (0,1), so the sine term changes the factor smoothly along the
                    ' surface.
                    depthFactor = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(17) * Math.Sin(BinaryResources.GetDouble(10) * t) ' Introduce sinusoidal wiggle
                End If

                extrapolatedSurf.Points(i).X = baseSurf.Points(i).X + deltaX * depthFactor
                extrapolatedSurf.Points(i).Y = baseSurf.Points(i).Y + deltaY * depthFactor
            Next

            ' Ensure the surface does not lead to intersections with the ground surface
            CheckAndAdjustSurface(extrapolatedSurf, gsX, gsY)

            ' The extrapolated surface has already been repaired in place, so the caller gets both
            ' the changed surface and the validity flag.
            Return CheckSurfaceIsReasonable(extrapolatedSurf, gsX, gsY)
        End Function
        ''' <summary>
        ''' Turns two uniform Rnd draws into a deviation using a square root of a scaled log times a
        ''' sine, which is the Box–Muller shape. The result is then scaled by stdDev and shifted by
        ''' mean.
        ''' </summary>
        Public Function EnhancedNormalDelta(ByVal mean As Double, ByVal stdDev As Double) As Double
            Dim u1 As Double = BinaryResources.GetDouble(9) - Rnd()
            Dim u2 As Double = Rnd()

            ' The log is taken of u1, which is built from a constant minus Rnd and not from Rnd
            ' directly.
            Dim normalDelta As Double = Math.Sqrt(BinaryResources.GetDouble(192) * Math.Log(u1)) * Math.Sin(BinaryResources.GetDouble(397) * u2)

            Return mean + stdDev * normalDelta
        End Function

        ''' <summary>
        ''' Builds numPoints+1 points from xStart to xEnd. The interior points sit below the ground
        ''' by an amount shaped like a sine and scaled by the depth of the weakest soil found. The
        ''' points are then jittered, and the surface is returned with ValidateSurface's verdict. IW
        ''' is the stage passed to every ground lookup.
        ''' </summary>
        Public Function GenerateAdvancedInitialSurface(ByRef IW As Integer, ByRef SoilP As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef InitialSurface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef Pw As Integer, ByRef Cal As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef Msoils As List(Of EarthPressure.SoilLayer2), ByRef ParaSandG As SlopeSearchSettings, ByRef Xsec As CountryLookup.ProjectModel, ByRef gsX As Double(), ByRef gsY As Double()) As Boolean
            ' The new array replaces any existing points, and numPoints must be at least 1 for the
            ' endpoints to be distinct.
            Dim IP As GraphDrawing2.DataPoint() = New GraphDrawing2.DataPoint(numPoints) {}
            InitialSurface.Points = IP
            InitialSurface.Points(0).X = xStart
            InitialSurface.Points(numPoints).X = xEnd

            ' The ground comes from SurfaceCalculations here, while gsX/gsY are used only in the
            ' final intersection check.
            Dim startYGround As Double = SurfaceCalculations.Y_SurfaceGeneral(IW, xStart, SoilP, Xsec)
            Dim endYGround As Double = SurfaceCalculations.Y_SurfaceGeneral(IW, xEnd, SoilP, Xsec)
            InitialSurface.Points(0).Y = startYGround - BinaryResources.GetDouble(16)
            InitialSurface.Points(numPoints).Y = endYGround - BinaryResources.GetDouble(16)

            ' The result is a depth below the ground at the midpoint. When the search fails it is
            ' a fixed default.
            Dim potentialWeakLayerY As Double = IdentifyPotentialWeakLayer(SoilP, boringData, Msoils, xStart, xEnd, IW, Xsec)

            For i As Integer = 1 To numPoints - 1
                Dim t As Double = CDbl(i) / numPoints
                ' Interior X positions follow a cosine of t, not an even step, so the spacing
                ' varies along the span.
                Dim x As Double = BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(9) - Math.Cos(BinaryResources.GetDouble(10) * t))
                InitialSurface.Points(i).X = xStart + (xEnd - xStart) * x

                Dim surfaceY As Double = SurfaceCalculations.Y_SurfaceGeneral(IW, InitialSurface.Points(i).X, SoilP, Xsec)
                Dim sinFactor As Double = Math.Sin(BinaryResources.GetDouble(10) * t)
                ' The dip is largest where the sine peaks and tapers toward the ends, scaled by
                ' the weak-layer depth.
                Dim yOffset As Double = potentialWeakLayerY * BinaryResources.GetDouble(83) * sinFactor
                InitialSurface.Points(i).Y = surfaceY - yOffset
            Next

            ' Only interior points are jittered, and this can make X values non-increasing, which
            ' ValidateSurface then rejects.
            RandomizePoints(InitialSurface, BinaryResources.GetDouble(16))

            ' The endpoints end up exactly on the ground. ValidateSurface checks depth below
            ' ground only for interior points, so this placement passes.
            InitialSurface.Points(0).Y = startYGround
            InitialSurface.Points(numPoints).Y = endYGround

            ' Returns False and leaves the built points in InitialSurface when any check fails.
            Return ValidateSurface(InitialSurface, SoilP, ParaSandG, IW, Xsec, gsX, gsY)
        End Function
        ''' <summary>
        ''' Scans downward from just below the ground at the midpoint to the project bottom and
        ''' returns the depth below ground (YSoil1 − ysearch) of the lowest estimated strength. Any
        ''' exception gives the default depth.
        ''' </summary>
        Private Function IdentifyPotentialWeakLayer(ByRef SoilP As SummaryTableBuilder.DesignSection, ByRef boringData As BoringHelpers.Boring, ByRef Msoils As List(Of EarthPressure.SoilLayer2), ByVal xStart As Double, ByVal xEnd As Double, ByRef IW As Integer, ByRef Xsec As CountryLookup.ProjectModel) As Double
            Dim defaultReturnTag As Double = BinaryResources.GetDouble(96)
            Try
                Dim YSoil1, Strength, MinStrength, MinTag, increment As Double
                Dim xMid As Double = BinaryResources.GetDouble(17) * (xStart + xEnd)
                YSoil1 = SurfaceCalculations.Y_SurfaceGeneral(IW, xMid, SoilP, Xsec)
                MinStrength = BinaryResources.GetDouble(202)
                MinTag = defaultReturnTag
                increment = BinaryResources.GetDouble(43)
                ' The step size depends on the unit system, so the scan covers similar physical
                ' intervals in either system.
                If SoilP.ProjectInfo.UnitSystem > 1 Then increment = BinaryResources.GetDouble(9)
                ' The step is negative, so the loop runs downward. If the start is already below
                ' Bottom, the body does not run and the default is returned.
                For ysearch As Double = YSoil1 - increment * BinaryResources.GetDouble(43) To SoilP.ProjectInfo.Bottom Step -increment
                    Dim sv As Double = BinaryResources.GetDouble(8)
                    Strength = EstimateSoilStrength(SoilP, boringData, Msoils, (xStart + xEnd) / BinaryResources.GetDouble(11), ysearch, IW, Xsec, sv)
                    ' Strict < keeps the shallowest level when strengths are equal. A level wins
                    ' only if it falls below the starting MinStrength.
                    If Strength < MinStrength Then
                        MinStrength = Strength
                        MinTag = YSoil1 - ysearch
                    End If
                Next
                Return MinTag
            Catch ex As Exception
                Return defaultReturnTag
            End Try
        End Function

        ''' <summary>
        ''' Estimates shear strength as σv·tan(φ) + c·w at (x, y), using the soil found there and
        ''' its quick vertical stress, and returns the stress through SvR.
        ''' </summary>
        Private Function EstimateSoilStrength(ByRef SoilP As SummaryTableBuilder.DesignSection, ByRef boringData As BoringHelpers.Boring, ByRef Msoils As List(Of EarthPressure.SoilLayer2), ByVal x As Double, ByVal y As Double, ByRef IW As Integer, ByRef Xsec As CountryLookup.ProjectModel, ByRef SvR As Double) As Double
            Dim defaultReturnZ As Double = BinaryResources.GetDouble(236)
            Try
                Dim depth As Double = SurfaceCalculations.Y_SurfaceGeneral(IW, x, SoilP, Xsec) - y
                Dim XS As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(IW, x, y, SoilP, boringData, Msoils, SoilCodeDefaults.Columns(0), True, SoilP.UseCustomLineMode, False, False, Xsec.Slabs, Xsec, BinaryResources.GetDouble(8))
                Dim sv As Double = SurfaceCalculations.SVE_QUICK(IW, x, y, boringData, Msoils, SoilP, False, SoilCodeDefaults.Columns(0), Xsec)
                ' Math.Tan works in radians, so FrictionAngle must already be in radians.
                Dim Strength As Double = sv * Math.Tan(XS.FrictionAngle) + XS.Cohesion * SoilP.ProjectInfo.w
                ' SvR is set only on success. If an exception occurs, the caller's value is left
                ' unchanged.
                SvR = sv
                ' Strength is scaled only inside one depth band, which makes that band more likely
                ' to be picked as the weakest.
                If depth > BinaryResources.GetDouble(85) AndAlso depth < BinaryResources.GetDouble(96) Then Strength *= BinaryResources.GetDouble(17)

                Return Strength
            Catch ex As Exception
                ' The failure value goes into the minimum search as if it were a real strength.
                Return defaultReturnZ
            End Try
        End Function

        ''' <summary>
        ''' Adds independent random offsets to the X and Y of interior points, with size set by
        ''' depthScale. The endpoints are never moved.
        ''' </summary>
        Private Sub RandomizePoints(ByRef surface As SurfaceLineModule.SurfaceLine, ByVal depthScale As Double)
            For i As Integer = 1 To surface.Points.GetUpperBound(0) - 1
                ' The offset is Rnd times a constant minus another constant, then scaled by
                ' depthScale.
                surface.Points(i).X += (Rnd() * BinaryResources.GetFloat(2) - BinaryResources.GetFloat(0)) * depthScale
                surface.Points(i).Y += (Rnd() * BinaryResources.GetFloat(2) - BinaryResources.GetFloat(0)) * depthScale
            Next
        End Sub
        ''' <summary>
        ''' Runs the checks in order and returns False at the first failure: strictly increasing X,
        ''' interior points below ground, minimum cover, optional segment-angle limits, limited
        ''' bend, and no crossing of the gsX/gsY ground line.
        ''' </summary>
        Private Function ValidateSurface(ByRef surface As SurfaceLineModule.SurfaceLine, ByRef SoilP As SummaryTableBuilder.DesignSection, ByRef ParaSandG As SlopeSearchSettings, ByRef IW As Integer, ByRef Xsec As CountryLookup.ProjectModel, ByRef gsX As Double(), ByRef gsY As Double()) As Boolean
            Dim numPoints As Integer = surface.Points.GetUpperBound(0)

            ' Equal X values fail the check just as decreasing ones do.
            For i As Integer = 1 To numPoints
                If surface.Points(i).X <= surface.Points(i - 1).X Then
                    Return False
                End If
            Next

            ' Only interior points are checked here, so endpoints lying on the ground are
            ' accepted.
            For i As Integer = 1 To numPoints - 1
                Dim groundY As Double = SurfaceCalculations.Y_SurfaceGeneral(IW, surface.Points(i).X, SoilP, Xsec)
                If surface.Points(i).Y >= groundY Then
                    Return False
                End If
            Next

            ' A second pass with the same ground lookup requires at least a constant depth of
            ' cover, which is stricter than just being below ground.
            For i As Integer = 1 To numPoints - 1
                Dim groundY As Double = SurfaceCalculations.Y_SurfaceGeneral(IW, surface.Points(i).X, SoilP, Xsec)
                If groundY - surface.Points(i).Y < BinaryResources.GetDouble(17) Then
                    Return False
                End If
            Next

            ' Only applies when enabled in the settings. MinAngle and MaxAngle must be in the
            ' units produced by the scaling below.
            If ParaSandG.AngleConstraintsEnabled Then
                For i As Integer = 1 To numPoints
                    Dim segmentLength As Double = surface.Points(i).X - surface.Points(i - 1).X
                    ' The signed atan2 angle is scaled by a constant ratio, and segments going
                    ' down to the right are negative.
                    Dim segmentAngle As Double = Math.Atan2(surface.Points(i).Y - surface.Points(i - 1).Y, segmentLength) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)

                    If segmentAngle < ParaSandG.MinAngle OrElse segmentAngle > ParaSandG.MaxAngle Then
                        Return False
                    End If
                Next
            End If

            ' Bend limit: the change in direction between adjacent segments, in radians, must stay
            ' within a constant.
            For i As Integer = 1 To numPoints - 1
                Dim angle1 As Double = Math.Atan2(surface.Points(i).Y - surface.Points(i - 1).Y, surface.Points(i).X - surface.Points(i - 1).X)
                Dim angle2 As Double = Math.Atan2(surface.Points(i + 1).Y - surface.Points(i).Y, surface.Points(i + 1).X - surface.Points(i).X)
                If Math.Abs(angle1 - angle2) > BinaryResources.GetDouble(12) Then
                    Return False
                End If
            Next

            ' Uses the interpolated ground arrays, unlike the earlier checks, which call
            ' SurfaceCalculations.
            If SlidingSurfaceIntersectedByGround(surface, gsX, gsY) Then
                Return False
            Else
                Return True
            End If
        End Function
    End Class

    ''' <summary>
    ''' Makes a trial slip surface of numPoints segments from xStart to xEnd for the stage, with
    ''' SlopeAnalysis.GenerateAdvancedInitialSurface, checked against the stage's ground line.
    ''' Returns False when the surface it makes is not valid.
    ''' </summary>
    Public Function GenerateReasonableCustomSurfaceNew(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeSearchSettings, ByRef project As CountryLookup.ProjectModel) As Boolean
        ' The ground arrays start as Nothing and are passed ByRef so SetGroundSurfaceArray can
        ' fill them.
        Dim groundX() As Double = Nothing
        Dim groundY() As Double = Nothing
        ' The arrays are filled once for the stage and then passed to the generator for its
        ' intersection check.
        SlopeAnalysis.SetGroundSurfaceArray(stage, section, groundX, groundY, True)
        ' A new SlopeAnalysis is created for each call. The arguments map stage→IW, side→Pw and
        ' codeSet→Cal in the generator's parameter order.
        Return New SlopeAnalysis().GenerateAdvancedInitialSurface(stage, section, xStart, xEnd, surface, numPoints, side, codeSet, boringData, layers, settings, project, groundX, groundY)
    End Function
End Module
