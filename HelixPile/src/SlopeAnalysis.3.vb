' Builds, recombines and perturbs candidate slip surfaces (point lists in a SurfaceLine), ranks
' candidates by fitness and lays out trial surfaces that sag below a chord between two ground
' points. New candidates first come from GenerateReasonableCustomSurfaceNew, then from the older
' GenerateReasonableCustomSurface; if both fail, a copy call and a random jitter of the points
' stand in. Intensification copies the leading nests into eliteNests, perturbs them, and refills
' the rest by crossover of elites, then sets intensificationState to 0 (enhanced) or 1
' (constrained). All randomness goes through the shared VB Rnd generator, and the tuning constants
' come from BinaryResources.
Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis
        ''' <summary>
        ''' Fills target from two distinct elite parents and then mutates it; with too few elites it
        ''' builds a fresh constrained random nest from eliteNests(0) instead.
        ''' </summary>
        Private Sub PerformEliteCrossover(ByRef target As SurfaceLineModule.SurfaceLine, ByRef eliteNests As SurfaceLineModule.SurfaceLine(), ByRef parameters As SlopeSearchSettings, ByRef section As SummaryTableBuilder.DesignSection, frame As Integer, surfaceMode As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef model As CountryLookup.ProjectModel, ByRef profileX As Double(), ByRef profileY As Double())
            ' Crossover needs two different parents, so below the resource minimum it falls back
            ' rather than risk the distinct-index loop below never ending.
            If eliteNests.Length < BinaryResources.GetInt(3) Then
                GenerateConstrainedRandomNest(target, eliteNests(0), parameters, section, frame, surfaceMode, codeSet, boring, layers, model, profileX, profileY)
                Return
            End If

            ' Select parent indices
            Dim parentIndex1 As Integer = CType(Rnd() * (eliteNests.Length - 1), Integer)
            ' CType rounds Rnd()*(Length-1) to the nearest integer, so indices span 0 to Length-1
            ' and both end indices come up about half as often as inner ones.
            Dim parentIndex2 As Integer = CType(Rnd() * (eliteNests.Length - 1), Integer)
            ' Redraws until the second parent differs from the first; this relies on eliteNests
            ' holding at least two entries, which the guard above ensures.
            While parentIndex2 = parentIndex1
                parentIndex2 = CType(Rnd() * (eliteNests.Length - 1), Integer)
            End While

            ' Perform standard crossover
            PerformSurfaceCrossover(eliteNests(parentIndex1), eliteNests(parentIndex2), target)

            ' Apply additional elite mutation
            For I = 0 To target.Points.GetUpperBound(0) - 1
                ' Each point except the last gets, with the resource probability, a random Y shift
                ' from AUTO_ReturnNormalDelta on top of what the crossover produced.
                If Rnd() < BinaryResources.GetDouble(5) Then
                    target.Points(I).Y += AUTO_ReturnNormalDelta(BinaryResources.GetDouble(83))
                End If
            Next
        End Sub
        ''' <summary>
        ''' Replaces current with a new surface between random entry and exit abscissas, optionally
        ''' reshapes it for deeper exploration, and falls back to jittering when no valid surface
        ''' results.
        ''' </summary>
        Private Sub GenerateDeepSearchNest(
    ByRef current As SurfaceLineModule.SurfaceLine, ByRef best As SurfaceLineModule.SurfaceLine,
    ByRef parameters As SlopeSearchSettings, ByRef section As SummaryTableBuilder.DesignSection, frame As Integer, surfaceMode As Integer,
    ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef model As CountryLookup.ProjectModel,
    ByRef profileX As Double(), ByRef profileY As Double(), forceDeepSearch As Boolean)

            Dim XL As Double, XR As Double
            Dim success As Boolean

            ' Generate new center points
            XL = parameters.AUTO_XLmin + Rnd() * (parameters.AUTO_XLmax - parameters.AUTO_XLmin)
            ' XR is drawn between AUTO_XRmax and AUTO_XRmin, just as XL is drawn between its own
            ' bounds.
            XR = parameters.AUTO_XRmax + Rnd() * (parameters.AUTO_XRmin - parameters.AUTO_XRmax)

            ' Try primary method
            success = SlopeStability2.GenerateReasonableCustomSurfaceNew(frame, section, XL, XR, current, parameters.AUTO_nP, surfaceMode, codeSet, boring, layers, parameters, model)

            ' The older generator gets the same XL and XR, so only the construction method changes
            ' between the attempts.
            If Not success Then
                success = SlopeStability2.GenerateReasonableCustomSurface(frame, section, XL, XR, current, parameters.AUTO_nP, surfaceMode, codeSet, boring, layers, parameters, model)
            End If

            If success Then
                ' Additional slope modification for deep exploration
                If forceDeepSearch Then
                    ' The last point is excluded from the loop, so the exit end keeps its
                    ' generated height.
                    Dim maxIndex As Integer = current.Points.GetUpperBound(0)
                    For I = 0 To maxIndex - 1
                        Dim groundY As Double = InterpolateGroundElevation(current.Points(I).X, profileX, profileY)

                        ' Slope modification for Lévy flights
                        Dim progressRatio As Double = CType(I, Double) / CType(maxIndex, Double)

                        ' The depth factor varies along the surface with the sine of
                        ' progressRatio, which runs from 0 at the first point toward 1 near the
                        ' last.
                        Dim targetUnsaturatedWeightSlope As Double = BinaryResources.GetDouble(102) + BinaryResources.GetDouble(5) * Math.Sin(BinaryResources.GetDouble(10) * progressRatio)

                        ' Depth below ground is scaled rather than the elevation itself; for
                        ' ground at 10 and a point at 6 the thickness is 4, and a factor of 1.2
                        ' gives 4.8, so the point moves to 5.2.
                        Dim localLayerThickness As Double = groundY - current.Points(I).Y
                        Dim adjustedThickness As Double = localLayerThickness * targetUnsaturatedWeightSlope

                        current.Points(I).Y = groundY - adjustedThickness

                        ' Apply limits for very deep exploration
                        If current.Points(I).Y < groundY - BinaryResources.GetDouble(324) Then
                            ' Clamps the point to the resource maximum depth below the local
                            ' ground, whatever the factor produced.
                            current.Points(I).Y = groundY - BinaryResources.GetDouble(324)
                        End If
                    Next

                    ' Check angle criteria for deep exploration
                    If Not SlopeSurfaceMeetsAngleLimitCriteria(current, profileX, profileY, parameters) Then
                        ' If failed, try again with primary method
                        success = SlopeStability2.GenerateReasonableCustomSurface(frame, section, XL, XR, current, parameters.AUTO_nP, surfaceMode, codeSet, boring, layers, parameters, model)
                    End If
                End If
            End If

            ' Reached when both generators failed, or when the reshaped surface failed the angle
            ' check and the retry with the older generator also failed.
            If Not success Then
                ' Fallback to random small modifications
                best.Copy(best, current)
                For I = 0 To current.Points.GetUpperBound(0) - 1
                    current.Points(I).Y += AUTO_ReturnNormalDelta(BinaryResources.GetDouble(11))
                Next
            End If
        End Sub
        ''' <summary>
        ''' Linear scan of the first eliteCount entries of eliteIndices, capped at the array length;
        ''' an eliteCount of 0 or an empty array returns False.
        ''' </summary>
        Private Function IsEliteNest(nestIndex As Integer, ByRef eliteIndices() As Integer,
                          eliteCount As Integer) As Boolean
            For I = 0 To Math.Min(eliteCount - 1, eliteIndices.Length - 1)
                If eliteIndices(I) = nestIndex Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Enhanced intensification with multiple elite local searches
        ''' </summary>
        Private Sub ApplyEnhancedIntensification(
    ByRef workNest As SurfaceLineModule.SurfaceLine, ByRef eliteNests As SurfaceLineModule.SurfaceLine(), ByRef nests As SurfaceLineModule.SurfaceLine(),
    ByRef fitness As Double(), frame As Integer, ByRef section As SummaryTableBuilder.DesignSection,
    ByRef codeSet As SoilCodeDefaults.SoilCodeSet, surfaceMode As Integer, ByRef boring As BoringHelpers.Boring,
    ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef parameters As SlopeSearchSettings, ByRef profileX As Double(),
    ByRef profileY As Double(), ByRef pointsAboveGround As Integer(), ByRef pointsBelowGround As Integer(),
    ByRef model As CountryLookup.ProjectModel, ByRef bestFitness As Double, ByRef intensificationState As Integer, allowImplicitOverride As Boolean)

            ' nestCount and the elite range below are integer divisions of nests.Length by the
            ' resource integer, so remainders are dropped.
            Dim nestCount As Integer = nests.Length \ BinaryResources.GetInt(3)

            ' Perform enhanced local search on top performers
            For I = 0 To Math.Min(nestCount \ BinaryResources.GetInt(3), eliteNests.Length - 1)
                eliteNests(I).Copy(eliteNests(I), nests(I))

                ' Enhanced the perturbations with multiple strategies
                ApplySystematicPerturbation(nests(I), section, frame, parameters, pointsAboveGround, pointsBelowGround, model, profileX, profileY, allowImplicitOverride)
            Next

            ' Use the remaining nests for additional diversity via crossover
            Dim bottomStart As Integer = nestCount \ BinaryResources.GetInt(3)
            ' Nests from bottomStart to nestCount-1 are rebuilt by crossover, and only when there
            ' are enough elites; otherwise they are left unchanged.
            For I = bottomStart To nestCount - 1
                If eliteNests.Length >= BinaryResources.GetInt(3) Then
                    PerformEliteCrossover(nests(I), eliteNests, parameters, section, frame, surfaceMode, codeSet, boring, layers, model, profileX, profileY)
                End If
            Next

            ' Marks that the last intensification was the enhanced kind;
            ' ApplyConstrainedIntensification sets 1 instead.
            intensificationState = 0
        End Sub

        ''' <summary>
        ''' Systematic perturbation strategy
        ''' </summary>
        Private Sub ApplySystematicPerturbation(
    ByRef nest As SurfaceLineModule.SurfaceLine, ByRef section As SummaryTableBuilder.DesignSection, frame As Integer,
    ByRef parameters As SlopeSearchSettings, ByRef pointsAboveGround() As Integer,
    ByRef pointsBelowGround() As Integer, ByRef model As CountryLookup.ProjectModel,
    ByRef botData() As Double, ByRef topData() As Double, allowImplicitOverride As Boolean)

            ' Only a narrow band of interior points is touched: for maxIndex 30 the loop runs from
            ' 2 to 4; for maxIndex 20 it runs from 1 (1.33 rounded) to 3 (2.67 rounded).
            Dim maxIndex As Integer = nest.Points.GetUpperBound(0)

            ' Modify points with systematic variations
            For I = CType(maxIndex / 15, Integer) To CType(2 * maxIndex / 15, Integer)
                ' The first and last points are never moved, so the surface keeps its ends.
                If I <> 0 AndAlso I <> maxIndex Then
                    ' Generate systematic perturbations with different standard deviations
                    Dim delta_y As Double = AUTO_ReturnNormalDelta(1.5)      ' Moderate y-movement
                    Dim delta_R As Double = AUTO_ReturnNormalDelta(10)      ' Standard resistance factor

                    ' Optional: Add small bias toward lower resistances for quality filtering
                    If allowImplicitOverride Then
                        ' Shrinks positive deltas and deepens negative ones: 10 becomes 8.5 and
                        ' -10 becomes -11.5, which biases the step downward.
                        delta_R = delta_R - Math.Abs(delta_R) * 0.15
                    End If

                    Dim targetPoint As GraphDrawing2.DataPoint = nest.Points(I)
                    Dim overrideImplicitMovement As Boolean = True
                    ' Gives AUTO_MovePoints a mode value from 1 to 19 that is fixed by the point
                    ' index rather than drawn at random.
                    Dim randomizer As Integer = I Mod 19 + 1

                    ' botData and topData are passed in the slots where the other callers pass the
                    ' ground profile arrays.
                    AUTO_MovePoints(nest, section, frame, I, delta_y, CSng(delta_R),
                   parameters, pointsAboveGround, pointsBelowGround,
                   randomizer, overrideImplicitMovement, botData, topData,
                   targetPoint, section.ProjectInfo, model)

                    ' When the flag is still True after the move call, targetPoint as it stands
                    ' then is written back into the nest.
                    If overrideImplicitMovement Then
                        nest.Points(I) = targetPoint
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Replaces current either by a generated surface (with the resource probability) or by a
        ''' copy call followed by a random jitter, so some new nests stay close to existing ones.
        ''' </summary>
        Private Sub GenerateConstrainedRandomNest(
    ByRef current As SurfaceLineModule.SurfaceLine, ByRef best As SurfaceLineModule.SurfaceLine,
    ByRef parameters As SlopeSearchSettings, ByRef section As SummaryTableBuilder.DesignSection, frame As Integer, surfaceMode As Integer,
    ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef model As CountryLookup.ProjectModel,
    ByRef profileX As Double(), ByRef profileY As Double())

            Dim XL As Double, XR As Double
            Dim success As Boolean

            ' Mixed initialization (random + constrained)
            If Rnd() < BinaryResources.GetDouble(2) Then
                ' Generate new center points with constrained range
                XL = parameters.AUTO_XLmin + Rnd() * (parameters.AUTO_XLmax - parameters.AUTO_XLmin)
                ' XR lies between AUTO_XRmax and AUTO_XRmin, matching the draw in
                ' GenerateDeepSearchNest.
                XR = parameters.AUTO_XRmax + Rnd() * (parameters.AUTO_XRmin - parameters.AUTO_XRmax)

                ' Try primary method first
                success = SlopeStability2.GenerateReasonableCustomSurfaceNew(frame, section, XL, XR, current, parameters.AUTO_nP, surfaceMode, codeSet, boring, layers, parameters, model)

                If Not success Then
                    success = SlopeStability2.GenerateReasonableCustomSurface(frame, section, XL, XR, current, parameters.AUTO_nP, surfaceMode, codeSet, boring, layers, parameters, model)
                End If

                ' The fallback after failed generation uses a different resource spread for the
                ' jitter than the plain random branch below.
                If Not success Then
                    ' Fallback with controlled randomness
                    best.Copy(best, current)
                    For I = 0 To current.Points.GetUpperBound(0) - 1
                        current.Points(I).Y += AUTO_ReturnNormalDelta(BinaryResources.GetDouble(43))
                    Next
                End If
            Else
                ' Original random approach
                best.Copy(best, current)
                For I = 0 To current.Points.GetUpperBound(0) - 1
                    current.Points(I).Y += AUTO_ReturnNormalDelta(BinaryResources.GetDouble(11))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Constrained intensification
        ''' </summary>
        Private Sub ApplyConstrainedIntensification(
    ByRef workNest As SurfaceLineModule.SurfaceLine, ByRef nests As SurfaceLineModule.SurfaceLine(),
    ByRef fitness As Double(), frameIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection,
    ByRef codeSet As SoilCodeDefaults.SoilCodeSet, surfaceMode As Integer, ByRef boring As BoringHelpers.Boring,
    ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef parameters As SlopeSearchSettings, ByRef profileX As Double(),
    ByRef profileY As Double(), ByRef pointsAboveGround As Integer(), ByRef pointsBelowGround As Integer(),
    ByRef model As CountryLookup.ProjectModel, ByRef bestFitness As Double, ByRef intensificationState As Integer)

            ' Apply constrained local search
            For I = 0 To nests.Length \ 3 - 1
                ' Works on the first third of nests (integer division, so 10 nests gives 3) and
                ' calls Copy on workNest with that nest first.
                workNest.Copy(workNest, nests(I))

                ' frame here is the point index within the nest; the stage is carried separately
                ' in frameIndex.
                For frame = 0 To nests(I).Points.GetUpperBound(0) - 1
                    Dim yPerturbation As Double = AUTO_ReturnNormalDelta(17)
                    Dim rPerturbation As Double = AUTO_ReturnNormalDelta(17)

                    Dim targetPoint As GraphDrawing2.DataPoint = nests(I).Points(frame)
                    Dim overrideImplicitMovement As Boolean = True
                    ' CType rounds, so randomizer takes values 0 to 5, with 0 and 5 drawn about
                    ' half as often as the others.
                    Dim randomizer As Integer = CType(Rnd() * 5, Integer)

                    AUTO_MovePoints(nests(I), section, frameIndex, frame, yPerturbation, rPerturbation,
                   parameters, pointsAboveGround, pointsBelowGround, randomizer, overrideImplicitMovement, profileX, profileY,
                   targetPoint, section.ProjectInfo, model)

                    ' Keeps the move only when the flag is still True after the call, as in
                    ' ApplySystematicPerturbation.
                    If overrideImplicitMovement Then
                        nests(I).Points(frame) = targetPoint
                    End If
                Next
            Next

            ' Records that the constrained kind ran last.
            intensificationState = 1
        End Sub
        ''' <summary>The gamma function, for the Lévy step below.</summary>
        Private Shared Function Gamma(ByVal x As Double) As Double
            ' Delegates to the Math.NET Numerics gamma function.
            Return MathNet.Numerics.SpecialFunctions.Gamma(x)
        End Function
        ''' <summary>
        ''' Builds sigma from gamma values and a sine of alpha with stored constants, draws u with
        ''' spread sigma and v with a stored spread, and returns u divided by |v| raised to a stored
        ''' power over alpha.
        ''' </summary>
        Private Function GenerateLevyStep(alpha As Double) As Double
            ' Generate Lévy stable distribution step using Mantegna's algorithm
            Dim sigma As Double =
    (Gamma(BinaryResources.GetDouble(9) + alpha) * Math.Sin(BinaryResources.GetDouble(10) * alpha / BinaryResources.GetDouble(11)) /
     (Gamma((BinaryResources.GetDouble(9) + alpha) / BinaryResources.GetDouble(11)) * alpha * BinaryResources.GetDouble(11) ^ ((alpha - BinaryResources.GetDouble(9)) / BinaryResources.GetDouble(11)))) ^ (BinaryResources.GetDouble(9) / alpha)

            Dim u As Double = AUTO_ReturnNormalDelta(sigma)
            Dim v As Double = AUTO_ReturnNormalDelta(BinaryResources.GetDouble(9))

            ' Dividing by a power of |v| makes very small v give very large steps, so most steps
            ' are short and a few are long.
            Return u / Math.Abs(v) ^ (BinaryResources.GetDouble(9) / alpha)
        End Function
        ''' <summary>
        ''' Returns nest indices ordered by ascending fitness without reordering fitness itself; an
        ''' empty array gives an empty result.
        ''' </summary>
        Private Function GetSortedIndicesByFitness(ByRef fitness As Double()) As Integer()
            ' Create indices array
            Dim indices(fitness.Length - 1) As Integer
            For I = 0 To fitness.Length - 1
                indices(I) = I
            Next

            ' Simple bubble sort by fitness (ascending)
            For I = 0 To fitness.Length - BinaryResources.GetInt(3)
                For j = I + 1 To fitness.Length - 1
                    If fitness(indices(I)) > fitness(indices(j)) Then
                        Dim temp As Integer = indices(I)
                        indices(I) = indices(j)
                        indices(j) = temp
                    End If
                Next
            Next

            Return indices
        End Function

        ''' <summary>
        ''' A trial slip surface from the entry node to the exit node (taken in X order) with
        ''' numPoints segments, sagging below the chord between them as the older generator does.
        ''' With checkBelowGround the interior points must lie below the stage's ground; the
        ''' surface is then checked against the ground profile (groundX, groundY) the caller holds.
        ''' </summary>
        Public Function GenerateReasonableCustomSurfaceFromNodes(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef startNode As NodeTools.Node, ByRef endNode As NodeTools.Node, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeSearchSettings, ByRef project As CountryLookup.ProjectModel, ByRef groundX() As Double, ByRef groundY() As Double, ByVal checkBelowGround As Boolean) As Boolean
            ' The nodes are ordered by X so the sag routine always receives a left-to-right span.
            Dim a As NodeTools.Node = startNode, b As NodeTools.Node = endNode
            If b.X < a.X Then a = endNode : b = startNode
            If Not SagSurfaceBetween(stage, section, project, a.X, a.Y, b.X, b.Y, numPoints, surface, checkBelowGround) Then Return False
            ' With no ground arrays the sagged surface is accepted without the crossing check.
            If groundX Is Nothing OrElse groundY Is Nothing Then Return True
            Return CheckSurfaceIsReasonable(surface, groundX, groundY)
        End Function
    End Class

    ''' <summary>
    ''' The older trial surface generator: from the ground at xStart to the ground at xEnd with
    ''' numPoints segments, sagging below the chord by a random share of its length (a parabola
    ''' through both ends), valid when its interior lies below the stage's ground and it passes
    ''' the ground crossing check.
    ''' </summary>
    Public Function GenerateReasonableCustomSurface(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal xStart As Double, ByVal xEnd As Double, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal numPoints As Integer, ByRef side As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boringData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeSearchSettings, ByRef project As CountryLookup.ProjectModel) As Boolean
        ' Swapping the ends lets callers pass them in either order; equal X values still fail in
        ' SagSurfaceBetween.
        If xEnd < xStart Then
            Dim t As Double = xStart : xStart = xEnd : xEnd = t
        End If
        ' Both ends sit on the stage's ground surface, so the trial surface enters and exits at
        ' ground level.
        Dim yStart As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, xStart, section, project)
        Dim yEnd As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, xEnd, section, project)
        If Not SagSurfaceBetween(stage, section, project, xStart, yStart, xEnd, yEnd, numPoints, surface, True) Then Return False
        Dim groundX() As Double = Nothing
        Dim groundY() As Double = Nothing
        ' The ground profile is rebuilt here on each call and checked through a new SlopeAnalysis
        ' instance, since this module function has none of its own.
        SlopeAnalysis.SetGroundSurfaceArray(stage, section, groundX, groundY, True)
        Return New SlopeAnalysis().CheckSurfaceIsReasonable(surface, groundX, groundY)
    End Function

    ' Lays numPoints segments from (x0, y0) to (x1, y1), sagging below the chord by 10 to 50 % of
    ' its length at mid-span; False when the ends do not rise in X or, with checkBelowGround, an
    ' interior point is not below the ground.
    Private Function SagSurfaceBetween(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel, ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal numPoints As Integer, ByRef surface As SurfaceLineModule.SurfaceLine, ByVal checkBelowGround As Boolean) As Boolean
        ' Rejects spans with fewer than two segments or with no positive extent in X.
        If numPoints < 2 OrElse x1 <= x0 Then Return False
        Dim chord As Double = Math.Sqrt((x1 - x0) ^ 2 + (y1 - y0) ^ 2)
        ' Rnd lies in [0,1), so sag ranges from 10 % to just under 50 % of the chord length.
        Dim sag As Double = chord * (0.1 + 0.4 * Rnd())
        ' Holds numPoints+1 points, indices 0 to numPoints, so both ends are included.
        Dim pts(numPoints) As GraphDrawing2.DataPoint
        For i As Integer = 0 To numPoints
            Dim t As Double = i / numPoints
            pts(i).X = x0 + (x1 - x0) * t
            ' The sag term is 0 at both ends and equals sag at mid-span: from (0,10) to (20,0) the
            ' chord is 22.36, and Rnd 0.5 gives sag 6.71, so the mid point is at 5-6.71 = -1.71.
            pts(i).Y = y0 + (y1 - y0) * t - 4 * sag * t * (1 - t)
            If checkBelowGround AndAlso i > 0 AndAlso i < numPoints Then
                ' A single interior point on or above the ground rejects the whole surface.
                If pts(i).Y >= SurfaceCalculations.Y_SurfaceGeneral(stage, pts(i).X, section, project) Then Return False
            End If
        Next
        ' Points are assigned only after every point has passed, so a rejected attempt leaves
        ' surface unchanged.
        surface.Points = pts
        Return True
    End Function
End Module
