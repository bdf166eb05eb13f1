' Runs a particle swarm search over candidate sliding surfaces behind a wall: the active mode
' keeps the surface with the largest force and the passive mode the smallest, and both modes track
' the winner in BestActiveForce and BestSurface. Each particle is a LayerSlice whose surface is
' scored and then compared with its personal best and the global best. It is then moved either
' point by point or, for scale particles, by rescaling a template about the wall end. The
' statistics methods fill SwarmStatistics3 with diversity and stagnant counts; the convergence
' checks read those counts and write ChangeInBest, which the adaptive methods read to retune
' _swarmSettings in place. Stagnant particles are regenerated, and the finalize methods copy the
' analyzer into a target only when the best value beats the mode's penalty value.
Imports System.Drawing.Drawing2D
Imports DeepExCloud
Imports DeepExLinkCsharp
Imports System.Math
Imports Clipper2Lib

Partial Module WallAnalysis2
    Partial Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis

        ' Particle swarm parameters
        ' Particle swarm statistics
        ' Swarm particles
        ' Global best solution

        Private Sub EvaluateActiveForceSwarm(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef firstIndex As Integer, ByRef secondIndex As Integer, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef firstFlag As Boolean, ByRef firstValue As Double, ByRef secondValue As Double, ByRef secondFlag As Boolean, ByRef logFile As FileUtilities.LogFile, ByRef thirdFlag As Boolean, ByRef project As CountryLookup.ProjectModel)
            ' Calculate fitness for all particles in the swarm
            For index = 0 To _swarmSettings.ParticleCount - 1
                ' Each particle is scored on its own, and a failure in the force calculation is
                ' caught here, so one bad surface never stops the rest of the swarm from being
                ' evaluated.
                Try
                    ' Check angle constraints first (matching sliding surface method)
                    If Not IsNothing(Particles(index).Surface) AndAlso SlopeSurfaceMeetsAngleLimitCriteria(Particles(index).Surface, lowerLimits, upperLimits, settings) Then
                        ' Calculate active force
                        Particles(index).CurrentValue = EvaluateActiveForce(stage, section, codeSet, boring, soilLayers, settings, Particles(index).Surface, firstIndex, secondIndex, lowerLimits, upperLimits, firstFlag, firstValue, secondValue, secondFlag, Not (DR_Side > 0), BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - RC_Side, project)
                        ' A NaN force is treated as an invalid surface. IsValid is the only gate
                        ' the best-solution and statistics routines check, so a NaN stays in
                        ' CurrentValue but never becomes a best and never enters the mean.
                        Particles(index).IsValid = Not Double.IsNaN(Particles(index).CurrentValue)
                    Else
                        ' Assign penalty for angle violations
                        Particles(index).IsValid = False
                        ' Invalid active particles get resource 676. The same value seeds active
                        ' personal bests in ReinitializeParticle, the active convergence memory
                        ' and the acceptance test in FinalizeActiveForcePSOResults, so these uses
                        ' must stay in step.
                        Particles(index).CurrentValue = BinaryResources.GetDouble(676)
                    End If
                Catch ex As Exception
                    ' If exception, mark as invalid
                    Particles(index).IsValid = False
                    ' An exception is treated like an angle violation, so the particle simply
                    ' scores as invalid for this iteration.
                    Particles(index).CurrentValue = BinaryResources.GetDouble(676)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Mirrors EvaluateActiveForceSwarm for the passive case. The differences are that the
        ''' direction flag comes from SideIndex instead of DR_Side and that the penalty value is
        ''' resource 320.
        ''' </summary>
        Private Sub EvaluatePassiveForceSwarm(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef firstIndex As Integer, ByRef secondIndex As Integer, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef firstFlag As Boolean, ByRef firstValue As Double, ByRef secondValue As Double, ByRef secondFlag As Boolean, ByRef logFile As FileUtilities.LogFile, ByRef thirdFlag As Boolean, ByRef project As CountryLookup.ProjectModel)
            ' Calculate fitness for all particles in the swarm
            Dim reverseDirection As Boolean = False
            ' reverseDirection is set once before the loop, so every particle in this pass is
            ' evaluated with the same direction.
            If SideIndex > 0 Then
                reverseDirection = True
            End If
            For index = 0 To _swarmSettings.ParticleCount - 1
                Try
                    ' Check angle constraints first (matching sliding surface method)
                    If Not IsNothing(Particles(index).Surface) AndAlso SlopeSurfaceMeetsAngleLimitCriteria(Particles(index).Surface, lowerLimits, upperLimits, settings) Then
                        ' Calculate passive force
                        Particles(index).CurrentValue = EvaluatePassiveForce(stage, section, codeSet, boring, soilLayers, settings, Particles(index).Surface, firstIndex, secondIndex, lowerLimits, upperLimits, firstFlag, firstValue, secondValue, secondFlag, reverseDirection, BinaryResources.GetDouble(8), True, BinaryResources.GetDouble(9) - RC_Side, project)
                        ' As in the active pass, NaN marks the particle invalid while the raw
                        ' value is kept.
                        Particles(index).IsValid = Not Double.IsNaN(Particles(index).CurrentValue)
                    Else
                        ' Assign penalty for angle violations
                        Particles(index).IsValid = False
                        ' Resource 320 is the passive penalty. It also seeds passive personal
                        ' bests, the passive convergence memory and the acceptance test in
                        ' FinalizePassiveForcePSOResults.
                        Particles(index).CurrentValue = BinaryResources.GetDouble(320)
                    End If
                Catch ex As Exception
                    ' If exception, mark as invalid
                    Particles(index).IsValid = False
                    Particles(index).CurrentValue = BinaryResources.GetDouble(320)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' The active search maximizes, so a larger CurrentValue is better for both the personal
        ''' and the global best. BestActiveForce and BestSurface form the global best that every
        ''' particle's social term pulls toward during the position update.
        ''' </summary>
        Private Sub UpdateActiveForceBestSolutions()
            ' Update personal and global best solutions
            For index = 0 To _swarmSettings.ParticleCount - 1
                ' Update personal best
                If Particles(index).IsValid AndAlso Particles(index).CurrentValue > Particles(index).PersonalBestValue Then
                    ' A personal best needs a valid value that is strictly greater than the stored
                    ' one. After ReinitializeParticle resets PersonalBestValue to the penalty, the
                    ' first valid value above that penalty qualifies.
                    Particles(index).PersonalBestValue = Particles(index).CurrentValue
                    ' PersonalBest is filled through Surface.Copy instead of being pointed at
                    ' particle.Surface, because later moves edit particle.Surface in place.
                    Particles(index).Surface.Copy(Particles(index).Surface, Particles(index).PersonalBest)
                    Particles(index).NoImprovementCount = 0 ' Reset no improvement counter
                Else
                    ' Any pass without a strict improvement increments the counter, including
                    ' passes where the particle was invalid. The statistics compare this counter
                    ' with resource 21, and diversity maintenance compares it with resource 26.
                    Particles(index).NoImprovementCount += 1
                End If
                ' Update global best
                If Particles(index).IsValid AndAlso Particles(index).CurrentValue > BestActiveForce Then
                    ' Valid particles are tested in index order against a strict inequality. When
                    ' several particles beat the old best in the same pass, the highest value
                    ' wins, and on a tie the lower index keeps the title.
                    BestActiveForce = Particles(index).CurrentValue
                    ' BestSurface is created only on the first valid improvement and stays Nothing
                    ' until then. The position update, the display methods and reinitialization
                    ' all check it or pass it on in that state.
                    If BestSurface Is Nothing Then BestSurface = New SurfaceLineModule.SurfaceLine
                    Particles(index).Surface.Copy(Particles(index).Surface, BestSurface)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The passive search minimizes with the same fields: BestActiveForce and BestSurface hold
        ''' the smallest force found, and every comparison is reversed.
        ''' </summary>
        Private Sub UpdatePassiveForceBestSolutions()
            ' Update personal and global best solutions
            For index = 0 To _swarmSettings.ParticleCount - 1
                ' Update personal best
                If Particles(index).IsValid AndAlso Particles(index).CurrentValue < Particles(index).PersonalBestValue Then
                    ' Here a personal best needs a strictly smaller valid value, and after
                    ' reinitialization the stored value is the passive penalty at 320.
                    Particles(index).PersonalBestValue = Particles(index).CurrentValue
                    Particles(index).Surface.Copy(Particles(index).Surface, Particles(index).PersonalBest)
                    Particles(index).NoImprovementCount = 0 ' Reset no improvement counter
                Else
                    Particles(index).NoImprovementCount += 1
                End If
                ' Update global best
                If Particles(index).IsValid AndAlso Particles(index).CurrentValue < BestActiveForce Then
                    ' Strict less-than means that on ties the particle with the lower index keeps
                    ' the global best.
                    BestActiveForce = Particles(index).CurrentValue
                    If BestSurface Is Nothing Then BestSurface = New SurfaceLineModule.SurfaceLine
                    Particles(index).Surface.Copy(Particles(index).Surface, BestSurface)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds the snapshot that CheckActiveForceConvergence reads: the global best, the valid
        ''' and stagnant counts, the mean of the valid values and the diversity. The two counts are
        ''' zeroed first because the loop below adds to them.
        ''' </summary>
        Private Sub CalculateActiveForcePSOStatistics()
            ' Calculate convergence metrics for active force PSO
            SwarmStatistics3.GlobalBest = BestActiveForce
            SwarmStatistics3.ValidCount = 0
            SwarmStatistics3.StagnantCount = 0
            ' total and count cover valid particles only, so penalty values from invalid particles
            ' never enter the mean.
            Dim total As Double = BinaryResources.GetDouble(8)
            Dim count As Integer = 0
            For index = 0 To _swarmSettings.ParticleCount - 1
                If Particles(index).IsValid Then
                    SwarmStatistics3.ValidCount += 1
                    total += Particles(index).CurrentValue
                    count += 1
                    ' A particle counts as stagnant here after more than resource 21 passes
                    ' without a personal-best improvement. This count feeds the stagnant test in
                    ' the convergence check.
                    If Particles(index).NoImprovementCount > BinaryResources.GetInt(21) Then SwarmStatistics3.StagnantCount += 1
                End If
            Next
            ' When no particle is valid, the mean falls back to resource 8 instead of dividing by
            ' zero.
            SwarmStatistics3.MeanValue = If(count > 0, total / count, BinaryResources.GetDouble(8))
            ' Diversity is computed last. It loops over every pair of particles, so it costs more
            ' than the loop above.
            SwarmStatistics3.Diversity = CalculateSwarmDiversity()
        End Sub

        ''' <summary>
        ''' Computes the same snapshot as the active version. Here GlobalBest holds the smallest
        ''' force found, because the passive update stores its minimum in BestActiveForce.
        ''' </summary>
        Private Sub CalculatePassiveForcePSOStatistics()
            ' Calculate convergence metrics for passive force PSO
            SwarmStatistics3.GlobalBest = BestActiveForce
            SwarmStatistics3.ValidCount = 0
            SwarmStatistics3.StagnantCount = 0
            Dim total As Double = BinaryResources.GetDouble(8)
            Dim count As Integer = 0
            For index = 0 To _swarmSettings.ParticleCount - 1
                If Particles(index).IsValid Then
                    SwarmStatistics3.ValidCount += 1
                    total += Particles(index).CurrentValue
                    count += 1
                    If Particles(index).NoImprovementCount > BinaryResources.GetInt(21) Then SwarmStatistics3.StagnantCount += 1
                End If
            Next
            SwarmStatistics3.MeanValue = If(count > 0, total / count, BinaryResources.GetDouble(8))
            SwarmStatistics3.Diversity = CalculateSwarmDiversity()
        End Sub

        ''' <summary>
        ''' Diversity is the mean surface distance over pairs in which both particles are valid.
        ''' With n valid particles there are n(n−1)/2 pairs; for example, 4 valid particles out of 6
        ''' give 6 pairs.
        ''' </summary>
        Private Function CalculateSwarmDiversity() As Double
            ' Calculate swarm diversity based on average distance between particles
            If _swarmSettings.ParticleCount < 2 Then Return BinaryResources.GetDouble(8)
            Dim total As Double = BinaryResources.GetDouble(8)
            Dim count As Integer = 0
            ' The inner loop starts at first + 1, so each unordered pair is visited once and no
            ' particle is compared with itself.
            For first = 0 To _swarmSettings.ParticleCount - 2
                For second As Integer = first + 1 To _swarmSettings.ParticleCount - 1
                    If Particles(first).IsValid AndAlso Particles(second).IsValid Then
                        Dim distance As Double = CalculateSurfaceDistance(Particles(first).Surface, Particles(second).Surface)
                        total += distance
                        count += 1
                    End If
                Next
            Next
            ' If fewer than two particles are valid, count stays 0 and the fallback value is
            ' returned.
            Return If(count > 0, total / count, BinaryResources.GetDouble(8))
        End Function

        ''' <summary>
        ''' The distance is the mean Euclidean distance between points with the same index. For
        ''' surfaces (0,0),(3,4),(6,0) and (0,0),(0,0),(6,0) the gaps are 0, 5 and 0, so the result
        ''' is 5/3 ≈ 1.67.
        ''' </summary>
        Private Function CalculateSurfaceDistance(ByRef first As SurfaceLineModule.SurfaceLine, ByRef second As SurfaceLineModule.SurfaceLine) As Double
            ' Calculate distance between two surface lines
            If IsNothing(first) OrElse IsNothing(second) Then Return BinaryResources.GetDouble(8)
            Dim firstUpper As Integer = first.Points.GetUpperBound(0)
            Dim secondUpper As Integer = second.Points.GetUpperBound(0)
            ' Matching points by index needs equal point counts. When the counts differ, resource
            ' 86 is returned, and the diversity averages it like any other pair distance.
            If firstUpper <> secondUpper Then Return BinaryResources.GetDouble(86)
            Dim total As Double = BinaryResources.GetDouble(8)
            For index = 0 To firstUpper
                Dim dx As Double = first.Points(index).X - second.Points(index).X
                Dim dy As Double = first.Points(index).Y - second.Points(index).Y
                total += Math.Sqrt(dx * dx + dy * dy)
            Next
            ' GetUpperBound gives the last index, so firstUpper + 1 is the point count.
            Return total / (firstUpper + 1)
        End Function

        ''' <summary>
        ''' Moves each particle once per call. The inertia weight shrinks as iteration/TotalSteps
        ''' grows, and VB's "/" divides as Double here, so the fraction is not truncated. Resource
        ''' 22 is a floor the inertia cannot fall below.
        ''' </summary>
        Private Sub UpdateActiveForceSwarmVelocitiesAndPositionsConstrained(ByRef iteration As Integer, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef project As CountryLookup.ProjectModel)
            ' Dynamic inertia weight (decreases over time)
            Dim inertia As Double = _swarmSettings.InertiaWeight * (BinaryResources.GetDouble(9) - iteration / _swarmSettings.TotalSteps)
            inertia = Math.Max(inertia, BinaryResources.GetDouble(22))
            ' Both direction arrays have resource 20 entries. AUTO_SetDirectionVectors fills them
            ' once, and every normal particle in this pass shares them.
            Dim directionX As Integer() = New Integer(BinaryResources.GetInt(20) - 1) {}
            Dim directionY As Integer() = New Integer(BinaryResources.GetInt(20) - 1) {}
            AUTO_SetDirectionVectors(directionX, directionY)
            For index = 0 To _swarmSettings.ParticleCount - 1
                If Not IsNothing(Particles(index).Surface) Then
                    ' A scale particle moves by a single scale factor applied to its template,
                    ' while a normal particle moves individual surface points. In the active pass
                    ' DR_Side is passed as the side.
                    If Particles(index).IsScaleParticle Then
                        UpdateScaleParticlePositionConstrained(Particles(index), inertia, lowerLimits, upperLimits, settings, section, stage, project, DR_Side)
                    Else
                        UpdateNormalParticlePositionConstrained(Particles(index), inertia, lowerLimits, upperLimits, settings, section, stage, project, DR_Side, directionX, directionY)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same as the active version, except that SideIndex is passed as the side, so the excluded
        ''' wall end and the scale anchor follow SideIndex.
        ''' </summary>
        Private Sub UpdatePassiveForceSwarmVelocitiesAndPositionsConstrained(ByRef iteration As Integer, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef project As CountryLookup.ProjectModel)
            ' Dynamic inertia weight (decreases over time)
            Dim inertia As Double = _swarmSettings.InertiaWeight * (BinaryResources.GetDouble(9) - iteration / _swarmSettings.TotalSteps)
            inertia = Math.Max(inertia, BinaryResources.GetDouble(22))
            Dim directionX As Integer() = New Integer(BinaryResources.GetInt(20) - 1) {}
            Dim directionY As Integer() = New Integer(BinaryResources.GetInt(20) - 1) {}
            AUTO_SetDirectionVectors(directionX, directionY)
            For index = 0 To _swarmSettings.ParticleCount - 1
                If Not IsNothing(Particles(index).Surface) Then
                    If Particles(index).IsScaleParticle Then
                        UpdateScaleParticlePositionConstrained(Particles(index), inertia, lowerLimits, upperLimits, settings, section, stage, project, SideIndex)
                    Else
                        UpdateNormalParticlePositionConstrained(Particles(index), inertia, lowerLimits, upperLimits, settings, section, stage, project, SideIndex, directionX, directionY)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Accepts at most two point moves per call. Each attempt picks a point and builds a PSO
        ''' velocity for it from inertia, the personal best and the global best. It then applies the
        ''' velocity through a move routine and keeps the result only if the move is not cancelled
        ''' and the surface passes the angle check; otherwise the surface is restored from a backup
        ''' taken just before that attempt.
        ''' </summary>
        Private Sub UpdateNormalParticlePositionConstrained(ByRef particle As LayerSlice, ByRef inertia As Double, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef project As CountryLookup.ProjectModel, ByRef side As Integer, ByRef directionX() As Integer, ByRef directionY() As Integer)
            ' Update a single normal particle position with widened selection and expanded regions
            If IsNothing(particle.Surface) Or IsNothing(particle.Velocity) Then Exit Sub
            Dim upper As Integer = particle.Surface.Points.GetUpperBound(0)
            ' Define regions based on side value
            Dim firstPoint As Integer = 0
            ' The movable region leaves out the wall end: point 0 when side > 0, otherwise the
            ' last point. For example, with upper = 5, side > 0 allows points 1..5 and side <= 0
            ' allows points 0..4.
            Dim lastPoint As Integer = upper
            If side > 0 Then
                firstPoint = 1
            End If
            If side <= 0 Then
                lastPoint = upper - 1
            End If
            ' The number of attempts grows with surface size as upper \ resource 2 (integer
            ' division), and it never drops below resource 2.
            Dim attempts As Integer = Math.Max(BinaryResources.GetInt(2), upper \ BinaryResources.GetInt(2))
            Dim moved As Integer = 0
            For attempt = 1 To attempts
                ' moved counts only accepted moves, so rejected attempts do not use up the limit
                ' of two. The loop can still end with fewer than two moves when the attempts run
                ' out.
                If moved >= 2 Then Exit For
                ' Select a point to move (biased sampling)
                Dim pointIndex As Integer
                ' NextDouble is uniform in [0,1), so resource 2 sets the share of attempts that
                ' choose a point by velocity magnitude; the remaining attempts choose uniformly
                ' within the region.
                If _random.NextDouble() < BinaryResources.GetDouble(2) Then
                    ' Biased selection toward points with higher velocity magnitude
                    pointIndex = SelectPointByVelocityMagnitude(particle, firstPoint, lastPoint)
                Else
                    ' Random selection within region
                    If lastPoint > firstPoint Then
                        ' Random.Next excludes its upper bound, so Next(0, last − first + 1)
                        ' covers the whole region. For first = 1 and last = 5 it yields 0..4,
                        ' which maps to points 1..5.
                        pointIndex = firstPoint + _random.Next(0, lastPoint - firstPoint + 1)
                    Else
                        pointIndex = firstPoint
                    End If
                End If
                ' Clamps the index into the region in case the magnitude-based selector returned
                ' something outside it.
                pointIndex = Math.Max(firstPoint, Math.Min(lastPoint, pointIndex))
                ' Calculate displacement with some randomization in the velocity
                Dim velocityX As Double = BinaryResources.GetDouble(8)
                Dim velocityY As Double = BinaryResources.GetDouble(8)
                ' One cognitive and one social random number are drawn per attempt and used for
                ' both X and Y, so both components are scaled alike.
                Dim cognitiveRandom As Double = _random.NextDouble()
                Dim socialRandom As Double = _random.NextDouble()
                ' Each attraction term is skipped when its best surface is Nothing or too short
                ' for pointIndex. The term then stays zero instead of failing on the index.
                If (Not IsNothing(particle.PersonalBest)) AndAlso pointIndex <= particle.PersonalBest.Points.GetUpperBound(0) Then
                    velocityX += _swarmSettings.CognitiveWeight * cognitiveRandom * (particle.PersonalBest.Points(pointIndex).X - particle.Surface.Points(pointIndex).X)
                End If
                If (Not IsNothing(BestSurface)) AndAlso pointIndex <= BestSurface.Points.GetUpperBound(0) Then
                    velocityX += _swarmSettings.SocialWeight * socialRandom * (BestSurface.Points(pointIndex).X - particle.Surface.Points(pointIndex).X)
                End If
                If (Not IsNothing(particle.PersonalBest)) AndAlso pointIndex <= particle.PersonalBest.Points.GetUpperBound(0) Then
                    velocityY += _swarmSettings.CognitiveWeight * cognitiveRandom * (particle.PersonalBest.Points(pointIndex).Y - particle.Surface.Points(pointIndex).Y)
                End If
                If (Not IsNothing(BestSurface)) AndAlso pointIndex <= BestSurface.Points.GetUpperBound(0) Then
                    velocityY += _swarmSettings.SocialWeight * socialRandom * (BestSurface.Points(pointIndex).Y - particle.Surface.Points(pointIndex).Y)
                End If
                ' Update velocity for selected point
                velocityX = inertia * particle.Velocity.Points(pointIndex).X + velocityX
                velocityY = inertia * particle.Velocity.Points(pointIndex).Y + velocityY
                ' Limit velocity
                Dim limit As Double = _swarmSettings.MaxVelocity
                ' The velocity so far is v = inertia·v_old + c1·r1·(pbest − x) + c2·r2·(gbest −
                ' x). For example, inertia 0.5, v_old 2, c1 = c2 = 1, r1 = r2 = 0.5, pbest − x = 4
                ' and gbest − x = −2 give 1 + 2 − 1 = 2. Each component is then clamped on its
                ' own, so with MaxVelocity 1.5 that 2 becomes 1.5.
                velocityX = Math.Max(-limit, Math.Min(limit, velocityX))
                velocityY = Math.Max(-limit, Math.Min(limit, velocityY))
                ' Store original surface
                Dim backup As New SurfaceLineModule.SurfaceLine
                ' The backup covers the whole surface, so a rejected move is undone in full,
                ' including the wall-end pinning done right after the move.
                particle.Surface.Copy(particle.Surface, backup)
                ' DELPOS keeps the point's position before the move. After an accepted move, the
                ' stored velocity becomes the actual displacement from DELPOS rather than the
                ' requested velocity.
                Dim DELPOS As New GraphDrawing2.DataPoint
                DELPOS.X = particle.Surface.Points(pointIndex).X
                DELPOS.Y = particle.Surface.Points(pointIndex).Y
                ' writeErr and blnCalculateFOS are opposite flags derived from side, and both are
                ' passed by reference to the move routine.
                Dim writeErr As Boolean = side > 0
                Dim blnCalculateFOS As Boolean = Not (side > 0)
                Dim CancelProcess As Boolean = False
                ' Update surface point position
                Dim directionIndex As Integer = _random.Next(1, BinaryResources.GetInt(20))
                ' directionIndex is drawn with Random.Next(1, resource 20), which excludes its
                ' upper bound, so it falls in 1 .. resource 20 − 1 and entry 0 of the direction
                ' arrays is never picked here.
                Try
                    ' A non-zero SideIndex selects AUTO_MovePointsFollowSurface; otherwise
                    ' AUTO_MovePoints is used and also receives project. Each branch then pins the
                    ' wall-end X coordinate: the last point to AUTO_XRmax or the first point to
                    ' AUTO_XLmax.
                    If SideIndex <> 0 Then
                        Call AUTO_MovePointsFollowSurface(particle.Surface, section, stage, pointIndex, velocityX, velocityY, settings, directionX, directionY, directionIndex, CancelProcess, lowerLimits, upperLimits, DELPOS, writeErr, ReferencePoint.Y, blnCalculateFOS, ReferencePoint.Y)
                        ' In this branch the pinned end follows the sign of SideIndex, while the
                        ' other branch follows DR_Side.
                        If SideIndex <= 0 Then
                            Dim lastIndex As Integer = particle.Surface.Points.GetUpperBound(0)
                            particle.Surface.Points(lastIndex).X = settings.AUTO_XRmax
                        Else
                            particle.Surface.Points(0).X = settings.AUTO_XLmax
                        End If
                    Else
                        Call AUTO_MovePoints(particle.Surface, section, stage, pointIndex, velocityX, velocityY, settings, directionX, directionY, directionIndex, CancelProcess, lowerLimits, upperLimits, DELPOS, writeErr, ReferencePoint.Y, blnCalculateFOS, ReferencePoint.Y, project)
                        If DR_Side <= 0 Then
                            Dim lastIndex As Integer = particle.Surface.Points.GetUpperBound(0)
                            particle.Surface.Points(lastIndex).X = settings.AUTO_XRmax
                        Else
                            particle.Surface.Points(0).X = settings.AUTO_XLmax
                        End If
                    End If
                    ' CancelProcess is passed by reference, so the move routine can veto the move.
                    ' A vetoed move is rolled back and not counted.
                    If CancelProcess = False Then
                        ' Check angle constraints
                        If SlopeSurfaceMeetsAngleLimitCriteria(particle.Surface, lowerLimits, upperLimits, settings) Then
                            ' Update velocity vector
                            particle.Velocity.Points(pointIndex).X = particle.Surface.Points(pointIndex).X - DELPOS.X
                            ' The velocity is recomputed from where the point actually landed, so
                            ' the next inertia term uses the step the move routine really made.
                            particle.Velocity.Points(pointIndex).Y = particle.Surface.Points(pointIndex).Y - DELPOS.Y
                            ' This is the only place where a move is counted toward the limit of
                            ' two.
                            moved += 1
                        Else
                            ' Reject moves that violate angle constraints
                            backup.Copy(backup, particle.Surface)
                        End If
                    Else
                        ' Reject cancelled moves
                        backup.Copy(backup, particle.Surface)
                    End If
                Catch ex As Exception
                    ' Restore original surface if exception occurs
                    backup.Copy(backup, particle.Surface)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Returns the index in [firstPoint, lastPoint] whose velocity magnitude, plus a random
        ''' jitter of up to resource 16, is largest. Points with recent large steps therefore tend
        ''' to be chosen again, while near ties are broken at random.
        ''' </summary>
        Private Function SelectPointByVelocityMagnitude(ByRef particle As LayerSlice, ByVal firstPoint As Integer, ByVal lastPoint As Integer) As Integer
            ' Select the point with the largest (slightly randomized) velocity magnitude
            Try
                Dim bestMagnitude As Double = BinaryResources.GetDouble(8)
                Dim bestIndex As Integer = firstPoint
                ' Find maximum velocity magnitude
                For index = firstPoint To lastPoint
                    ' Indices beyond the end of the velocity surface are skipped instead of read.
                    If index <= particle.Velocity.Points.GetUpperBound(0) Then
                        Dim magnitude As Double = Math.Sqrt(particle.Velocity.Points(index).X ^ BinaryResources.GetDouble(11) + particle.Velocity.Points(index).Y ^ BinaryResources.GetDouble(11))
                        magnitude += _random.NextDouble() * BinaryResources.GetDouble(16)
                        ' If no jittered magnitude exceeds the starting value, firstPoint is
                        ' returned.
                        If magnitude > bestMagnitude Then
                            bestMagnitude = magnitude
                            bestIndex = index
                        End If
                    End If
                Next
                Return bestIndex
            Catch ex As Exception
                ' Any failure, such as a missing velocity surface, falls back to the same uniform
                ' choice the caller makes.
                If lastPoint > firstPoint Then
                    Return firstPoint + _random.Next(0, lastPoint - firstPoint + 1)
                Else
                    Return firstPoint
                End If
            End Try
        End Function

        ''' <summary>
        ''' A scale particle is described by a single number, ScaleFactor, applied to its fixed
        ''' template ScaleSurface. This method runs the PSO update on that number and then rebuilds
        ''' Surface from the template.
        ''' </summary>
        Private Sub UpdateScaleParticlePositionConstrained(ByRef particle As LayerSlice, ByRef inertia As Double, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef project As CountryLookup.ProjectModel, ByVal side As Integer)
            ' Update a scale-aware particle using the separate template approach
            If particle.ScaleSurface Is Nothing Then Exit Sub
            ' Calculate scale velocity
            Dim cognitiveRandom As Double = _random.NextDouble()
            Dim socialRandom As Double = _random.NextDouble()
            ' The personal and global scale targets default to resource 9 when the matching best
            ' surface is Nothing. Otherwise they come from CalculateOptimalScale applied to that
            ' best surface and the template.
            Dim personalScale As Double = BinaryResources.GetDouble(9)
            If Not IsNothing(particle.PersonalBest) Then
                personalScale = CalculateOptimalScale(particle.PersonalBest, particle.ScaleSurface)
            End If
            Dim globalScale As Double = BinaryResources.GetDouble(9)
            If Not IsNothing(BestSurface) Then
                globalScale = CalculateOptimalScale(BestSurface, particle.ScaleSurface)
            End If
            Dim cognitiveTerm As Double = _swarmSettings.CognitiveWeight * cognitiveRandom * (personalScale - particle.ScaleFactor)
            Dim socialTerm As Double = _swarmSettings.SocialWeight * socialRandom * (globalScale - particle.ScaleFactor)
            ' Both attraction terms are multiplied by the same factor, resource 241, before they
            ' are added to the inertia-weighted previous scale velocity.
            particle.ScaleVelocity = inertia * particle.ScaleVelocity + cognitiveTerm * BinaryResources.GetDouble(241) + socialTerm * BinaryResources.GetDouble(241)
            ' The scale velocity is clamped between resources 680 and 456, and the new factor is
            ' clamped between resources 155 and 51.
            particle.ScaleVelocity = Math.Max(BinaryResources.GetDouble(680), Math.Min(BinaryResources.GetDouble(456), particle.ScaleVelocity))
            ' ScaleFactor is absolute relative to the template, not cumulative. Surface is rebuilt
            ' from ScaleSurface on every call, so earlier scalings never compound.
            particle.ScaleFactor += particle.ScaleVelocity
            particle.ScaleFactor = Math.Max(BinaryResources.GetDouble(155), Math.Min(BinaryResources.GetDouble(51), particle.ScaleFactor))
            ' Apply scale transformation to get the transformed surface from the template
            Call ApplyScaleTransformationConstrained(particle.ScaleSurface, particle.Surface, particle.ScaleFactor, side, lowerLimits, upperLimits, settings)
        End Sub

        ''' <summary>
        ''' Rebuilds target as a copy of template scaled about the wall end. The anchor is point 0
        ''' when side &gt; 0 and the last point otherwise, which is the same end the move routines
        ''' pin.
        ''' </summary>
        Private Sub ApplyScaleTransformationConstrained(ByRef template As SurfaceLineModule.SurfaceLine, ByRef target As SurfaceLineModule.SurfaceLine, ByRef scale As Double, ByRef side As Integer, ByRef lowerLimits() As Double, ByRef upperLimits() As Double, ByRef settings As SlopeStability2.SlopeSearchSettings)
            ' Apply scale transformation to create the transformed surface from the template
            Try
                If template Is Nothing Then Return
                Dim upper As Integer = template.Points.GetUpperBound(0)
                ' Initialize the target surface points
                ReDim target.Points(upper)
                ' ReDim above sized target to the template's point count and dropped its old
                ' points; each entry is then created afresh and filled from the template.
                For index = 0 To upper
                    target.Points(index) = New GraphDrawing2.DataPoint
                    target.Points(index).X = template.Points(index).X
                    target.Points(index).Y = template.Points(index).Y
                Next
                ' Determine reference point based on side
                Dim anchorIndex As Integer = If(side > 0, 0, upper)
                Dim anchorX As Double = target.Points(anchorIndex).X
                Dim anchorY As Double = target.Points(anchorIndex).Y
                ' Apply scaling keeping the reference point at the wall
                For index = 0 To upper
                    If index <> anchorIndex Then ' Don't modify the wall point position
                        ' Scale from the fixed point
                        Dim offsetX As Double = target.Points(index).X - anchorX
                        Dim offsetY As Double = target.Points(index).Y - anchorY
                        ' Each non-anchor point slides along the line from the anchor. For
                        ' example, with anchor (10, 0), point (14, −3) and scale 1.5, the offset
                        ' (4, −3) becomes (6, −4.5), giving (16, −4.5).
                        target.Points(index).X = anchorX + offsetX * scale
                        target.Points(index).Y = anchorY + offsetY * scale
                    End If
                Next
                ' Ensure the wall point stays at the constraint line
                If side > 0 Then
                    ' The anchor keeps its template coordinates, but its X is still overwritten
                    ' with the search limit, so the wall end lies on the constraint line even when
                    ' the template's end did not.
                    target.Points(0).X = settings.AUTO_XLmax
                Else
                    target.Points(upper).X = settings.AUTO_XRmax
                End If
                ' The scaled surface goes through ValidateAndRepairSurface with the search limits
                ' before the particle is next evaluated.
                ValidateAndRepairSurface(target, lowerLimits, upperLimits, 0)
            Catch ex As Exception
                ' If scaling fails, keep the original surface
                If Not IsNothing(template) AndAlso Not IsNothing(target) Then
                    ' On failure, target is left as an unscaled copy of the template.
                    template.Copy(template, target)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Pins the wall-end X coordinate: the last point goes to AUTO_XRmax when SideIndex &lt;=
        ''' 0, and the first point to AUTO_XLmax otherwise. This is the same rule the
        ''' surface-following move branch applies.
        ''' </summary>
        Private Sub ApplyPassiveEndpointConstraints(ByRef surface As SurfaceLineModule.SurfaceLine, ByRef settings As SlopeStability2.SlopeSearchSettings)
            ' Apply passive endpoint constraints - keep the wall point anchored
            If surface Is Nothing Then Return
            Dim upper As Integer = surface.Points.GetUpperBound(0)
            If SideIndex <= 0 Then
                ' Right-side wall is the last point
                surface.Points(upper).X = settings.AUTO_XRmax
            Else
                ' Left-side wall is the first point
                surface.Points(0).X = settings.AUTO_XLmax
            End If
        End Sub

        ''' <summary>
        ''' Reports convergence when the best changed by less than DiversityThreshold since the
        ''' previous call and the swarm is either tightly clustered or mostly stagnant. It must run
        ''' after CalculateActiveForcePSOStatistics, because it reads Diversity and StagnantCount
        ''' from that snapshot. It must also run before UpdateActiveForceAdaptiveParameters, which
        ''' reads the ChangeInBest written here.
        ''' </summary>
        Private Function CheckActiveForceConvergence() As Boolean
            ' Check if active force PSO has converged
            ' Use persistent memory
            Static previousBest As Double = BinaryResources.GetDouble(676)
            ' Calculate improvement since last iteration
            Dim improvement As Double = BestActiveForce - previousBest
            ' previousBest is a Static local, so it persists across calls on this instance, and
            ' the first call measures improvement against the active penalty at 676.
            previousBest = BestActiveForce ' Store for next iteration
            ' For example, a previous best of 100.0 and a new best of 100.0004 give an improvement
            ' of 0.0004, which is below a DiversityThreshold of 0.001 and so counts as a small
            ' change.
            SwarmStatistics3.ChangeInBest = improvement
            ' Check convergence criteria
            Dim smallChange As Boolean = Math.Abs(improvement) < _swarmSettings.DiversityThreshold
            Dim lowDiversity As Boolean = SwarmStatistics3.Diversity < BinaryResources.GetDouble(241)    ' Low diversity
            ' The stagnant test compares against ParticleCount times resource 155, so the
            ' threshold scales with swarm size.
            Dim stagnant As Boolean = SwarmStatistics3.StagnantCount > _swarmSettings.ParticleCount * BinaryResources.GetDouble(155) ' Most particles not improving
            Return smallChange And (lowDiversity Or stagnant)
        End Function

        ''' <summary>
        ''' In the passive version, improvement is previousBest − BestActiveForce, so a falling best
        ''' counts as positive progress. Its Static memory starts at the passive penalty 320 and is
        ''' kept separately from the active version's.
        ''' </summary>
        Private Function CheckPassiveForceConvergence() As Boolean
            ' Check if passive force PSO has converged
            ' Use persistent memory
            Static previousBest As Double = BinaryResources.GetDouble(320)
            ' Calculate improvement since last iteration
            Dim improvement As Double = previousBest - BestActiveForce
            previousBest = BestActiveForce ' Store for next iteration
            SwarmStatistics3.ChangeInBest = improvement
            ' Check convergence criteria
            Dim smallChange As Boolean = Math.Abs(improvement) < _swarmSettings.DiversityThreshold
            Dim lowDiversity As Boolean = SwarmStatistics3.Diversity < BinaryResources.GetDouble(241)    ' Low diversity
            Dim stagnant As Boolean = SwarmStatistics3.StagnantCount > _swarmSettings.ParticleCount * BinaryResources.GetDouble(155) ' Most particles not improving
            Return smallChange And (lowDiversity Or stagnant)
        End Function

        ''' <summary>
        ''' Changes _swarmSettings in place, so every adjustment compounds over the rest of the run.
        ''' If ChangeInBest is below DiversityThreshold divided by resource 85, inertia and
        ''' MaxVelocity are multiplied by resources 102 and 681, capped at 247 and 9. Otherwise, the
        ''' cognitive and social weights are multiplied by 682 and capped at 101. The iteration
        ''' argument is not read.
        ''' </summary>
        Private Sub UpdateActiveForceAdaptiveParameters(ByRef iteration As Integer)
            ' Enhanced adaptive parameter adjustment for active force
            ' Adjust inertia weight based on convergence rate
            If SwarmStatistics3.ChangeInBest < _swarmSettings.DiversityThreshold / BinaryResources.GetDouble(85) Then
                ' Slow improvement - increase exploration
                _swarmSettings.InertiaWeight = Math.Min(BinaryResources.GetDouble(247), _swarmSettings.InertiaWeight * BinaryResources.GetDouble(102))
                ' MaxVelocity is the per-component clamp in
                ' UpdateNormalParticlePositionConstrained, so raising it lets points move farther
                ' per step.
                _swarmSettings.MaxVelocity = Math.Min(BinaryResources.GetDouble(9), _swarmSettings.MaxVelocity * BinaryResources.GetDouble(681))
            Else
                ' Otherwise strengthen the cognitive and social components
                _swarmSettings.CognitiveWeight = Math.Min(BinaryResources.GetDouble(101), _swarmSettings.CognitiveWeight * BinaryResources.GetDouble(682))
                _swarmSettings.SocialWeight = Math.Min(BinaryResources.GetDouble(101), _swarmSettings.SocialWeight * BinaryResources.GetDouble(682))
            End If
        End Sub

        ''' <summary>
        ''' Follows the same rules as the active version. ChangeInBest here was computed with the
        ''' passive sign, so a positive value still means progress.
        ''' </summary>
        Private Sub UpdatePassiveForceAdaptiveParameters(ByRef iteration As Integer)
            ' Enhanced adaptive parameter adjustment for passive force
            ' Adjust inertia weight based on convergence rate
            If SwarmStatistics3.ChangeInBest < _swarmSettings.DiversityThreshold / BinaryResources.GetDouble(85) Then
                ' Slow improvement - increase exploration
                _swarmSettings.InertiaWeight = Math.Min(BinaryResources.GetDouble(247), _swarmSettings.InertiaWeight * BinaryResources.GetDouble(102))
                _swarmSettings.MaxVelocity = Math.Min(BinaryResources.GetDouble(9), _swarmSettings.MaxVelocity * BinaryResources.GetDouble(681))
            Else
                ' Otherwise strengthen the cognitive and social components
                _swarmSettings.CognitiveWeight = Math.Min(BinaryResources.GetDouble(101), _swarmSettings.CognitiveWeight * BinaryResources.GetDouble(682))
                _swarmSettings.SocialWeight = Math.Min(BinaryResources.GetDouble(101), _swarmSettings.SocialWeight * BinaryResources.GetDouble(682))
            End If
        End Sub

        ''' <summary>
        ''' Collects particles with more than resource 26 passes without a personal-best improvement
        ''' and regenerates the leading part of that list as fresh active surfaces. The rest of the
        ''' list keeps its positions.
        ''' </summary>
        Private Sub MaintainActiveForceSwarmDiversity(ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel)
            ' Maintain swarm diversity by reinitializing stagnant particles
            Dim stagnant As New List(Of Integer)
            ' Identify stagnant particles
            For index = 0 To _swarmSettings.ParticleCount - 1
                ' Indices are added once each and in ascending order, so IndexOf in the next loop
                ' returns each index's own position in the list.
                If Particles(index).NoImprovementCount > BinaryResources.GetInt(26) Then
                    stagnant.Add(index)
                End If
            Next
            ' Reinitialize some stagnant particles
            For Each index As Integer In stagnant
                ' The test uses the particle's position in the stagnant list, not its swarm
                ' index, so the first part of the stagnant list is reinitialized.
                If stagnant.IndexOf(index) < stagnant.Count / BinaryResources.GetDouble(11) Then
                    ' False selects the active generator and the active penalty values in
                    ' ReinitializeParticle.
                    ReinitializeParticle(Particles(index), False, section, stage, codeSet, boring, soilLayers, project)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The passive twin of MaintainActiveForceSwarmDiversity. It uses the same stagnation
        ''' threshold and the same selection, but calls ReinitializeParticle with True so that
        ''' passive surfaces and penalties are used.
        ''' </summary>
        Private Sub MaintainPassiveForceSwarmDiversity(ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel)
            ' Maintain swarm diversity by reinitializing stagnant particles
            Dim stagnant As New List(Of Integer)
            ' Identify stagnant particles
            For index = 0 To _swarmSettings.ParticleCount - 1
                If Particles(index).NoImprovementCount > BinaryResources.GetInt(26) Then
                    stagnant.Add(index)
                End If
            Next
            ' Reinitialize some stagnant particles
            For Each index As Integer In stagnant
                If stagnant.IndexOf(index) < stagnant.Count / BinaryResources.GetDouble(11) Then
                    ReinitializeParticle(Particles(index), True, section, stage, codeSet, boring, soilLayers, project)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Gives a particle a freshly generated surface and resets NoImprovementCount, so it leaves
        ''' the stagnant lists until it fails to improve again. Its values are set to the mode's
        ''' penalty, so the next valid evaluation above (or, for passive, below) that penalty
        ''' becomes its personal best. Because LayerSlice is a Structure, the ByRef parameter is
        ''' what carries these changes back to the caller's particle. Velocity is rebuilt from the
        ''' new surface.
        ''' </summary>
        Private Sub ReinitializeParticle(ByRef particle As LayerSlice, ByRef isPassive As Boolean, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef project As CountryLookup.ProjectModel)
            ' Reinitialize a particle with a new random position
            particle.NoImprovementCount = 0
            particle.IsValid = False
            If isPassive Then
                ' Passive force
                particle.CurrentValue = BinaryResources.GetDouble(320)
                particle.PersonalBestValue = BinaryResources.GetDouble(320)
                ' Both generators receive BestSurface and the particle's IsScaleParticle flag, and
                ' the passive generator also receives SideIndex.
                particle.Surface = GenerateRandomPassiveSurface(SearchLimits, Nothing, Nothing, particle.IsScaleParticle, BestSurface, SideIndex, section, stage, codeSet, boring, soilLayers, project)
            Else
                ' Active force
                particle.CurrentValue = BinaryResources.GetDouble(676)
                particle.PersonalBestValue = BinaryResources.GetDouble(676)
                particle.Surface = GenerateRandomActiveSurface(SearchLimits, Nothing, Nothing, particle.IsScaleParticle, BestSurface, section, stage, codeSet, boring, soilLayers, project)
            End If
            ' Initialize velocity and best position
            particle.Velocity = InitializeSurfaceVelocity(particle.Surface, SearchLimits)
            If particle.IsScaleParticle Then
                ' A scale particle's template becomes a copy of the new surface, and its
                ' ScaleFactor starts at resource 248 plus a random share of resource 16.
                particle.ScaleSurface = New SurfaceLineModule.SurfaceLine
                particle.Surface.Copy(particle.Surface, particle.ScaleSurface)
                particle.ScaleFactor = BinaryResources.GetDouble(248) + _random.NextDouble() * BinaryResources.GetDouble(16)
            End If
            ' PersonalBest starts as the new surface, so the cognitive term pulls toward the
            ' starting position until a valid improvement replaces it.
            particle.Surface.Copy(particle.Surface, particle.PersonalBest)
        End Sub

        ''' <summary>
        ''' Hands the analyzer itself to the form, but only once a best surface exists. When the
        ''' form or BestSurface is Nothing, the call does nothing.
        ''' </summary>
        Private Sub DisplayBestActiveForceSolution(ByRef form As FormMainNew)
            ' Display the best active force solution
            If Not IsNothing(form) AndAlso Not IsNothing(BestSurface) Then
                form.SetTemporarySurfaceForAutoIteration(Me)
            End If
        End Sub

        Private Sub DisplayBestPassiveForceSolution(ByRef form As FormMainNew)
            ' Display the best passive force solution
            If Not IsNothing(form) AndAlso Not IsNothing(BestSurface) Then
                ' Set as current surface for visualization
                form.SetTemporarySurfaceForAutoIteration(Me)
            End If
        End Sub

        ''' <summary>
        ''' Accepts a result only if BestActiveForce rose above the active penalty at 676, which
        ''' requires at least one valid evaluation to have beaten it. The analyzer's state is then
        ''' copied into target; otherwise target is left unchanged.
        ''' </summary>
        Private Sub FinalizeActiveForcePSOResults(ByRef target As SlopeStability2.SlopeAnalysis, ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef settings As SlopeStability2.SlopeSearchSettings)
            ' Finalize active force PSO results
            If BestActiveForce > BinaryResources.GetDouble(676) Then ' Valid result found
                BestForce = BestActiveForce
                IsComplete = True
                Dim source As SlopeStability2.SlopeAnalysis = Me
                Copy(source, target)
            End If
        End Sub

        ''' <summary>
        ''' Passive acceptance needs BestActiveForce below the passive penalty at 320. Unlike the
        ''' active finalizer, it also copies the slices and DR_Side into target.
        ''' </summary>
        Private Sub FinalizePassiveForcePSOResults(ByRef target As SlopeStability2.SlopeAnalysis, ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef settings As SlopeStability2.SlopeSearchSettings)
            ' Finalize passive force PSO results
            If BestActiveForce < BinaryResources.GetDouble(320) Then ' Valid result found
                BestForce = BestActiveForce
                IsComplete = True
                Dim source As SlopeStability2.SlopeAnalysis = Me
                Copy(source, target)
                source = Me
                CopySlices(source, target)
                target.DR_Side = DR_Side
            End If
        End Sub

        ''' <summary>
        ''' Represents one swarm particle. Velocity is stored as a SurfaceLine, so each point has
        ''' its own X and Y velocity, indexed like Surface.
        ''' </summary>
        Public Structure LayerSlice
            Dim Surface As SurfaceLineModule.SurfaceLine
            Dim Velocity As SurfaceLineModule.SurfaceLine ' Particle velocity vector
            Dim PersonalBest As SurfaceLineModule.SurfaceLine ' Personal best position
            Dim PersonalBestValue As Double ' Personal best objective value
            Dim CurrentValue As Double ' Current objective value
            Dim IsValid As Boolean ' Flag to indicate if the surface meets constraints
            Dim SurfaceIndex As Integer
            ''' <summary>
            ''' Reset to 0 on every personal-best improvement and on reinitialization, and
            ''' incremented on every other pass.
            ''' </summary>
            Dim NoImprovementCount As Integer ' Number of times particle did not improve
            Dim IsScaleParticle As Boolean ' Flag for scale-aware particle
            ''' <summary>
            ''' ScaleFactor and ScaleVelocity are used only when IsScaleParticle is set, in which
            ''' case Surface is rebuilt from ScaleSurface and ScaleFactor.
            ''' </summary>
            Dim ScaleFactor As Double ' Scale factor (for scale-aware particles)
            Dim ScaleVelocity As Double ' Scale velocity
            Dim ScaleSurface As SurfaceLineModule.SurfaceLine ' Template surface (non-transformed)
            Dim IsFlagged As Boolean
        End Structure

        ''' <summary>
        ''' Holds the tuning values for the swarm. InertiaWeight, MaxVelocity, CognitiveWeight and
        ''' SocialWeight are rewritten by the adaptive parameter methods, so they drift from their
        ''' starting values during a run.
        ''' </summary>
        Public Structure SwarmSettings
            Dim ParticleCount As Integer
            Dim TotalSteps As Integer
            Dim InertiaWeight As Double
            Dim CognitiveWeight As Double
            Dim SocialWeight As Double
            Dim MaxVelocity As Double
            ''' <summary>
            ''' Serves as the tolerance on the change in the best value, both in the convergence
            ''' checks and in the adaptive parameter test; it is not compared with Diversity.
            ''' </summary>
            Dim DiversityThreshold As Double
            Dim UseScaling As Boolean
            Dim ScalingMode As Integer
            Dim ScaleTarget As Double
            Dim ScaleLimit As Double
        End Structure

        ''' <summary>
        ''' Holds the per-iteration snapshot. The statistics methods fill GlobalBest, MeanValue,
        ''' Diversity, StagnantCount and ValidCount, and the convergence checks fill ChangeInBest.
        ''' </summary>
        Public Structure SwarmStatistics2
            Dim Iteration As Integer
            Dim GlobalBest As Double
            Dim MeanValue As Double
            Dim Diversity As Double
            Dim StagnantCount As Integer
            Dim ValidCount As Integer
            Dim Elapsed As TimeSpan
            Dim ChangeInBest As Double
        End Structure
    End Class

    ''' <summary>
    ''' Holds search and analysis options. Several defaults are read from the BinaryResources table
    ''' when an instance is created.
    ''' </summary>
    Public Class AnalysisSettings
        Public nDIV As Integer = 2
        Public ElevationStep As Double = BinaryResources.GetDouble(60)
        Public LayerCount As Integer = BinaryResources.GetInt(15)
        Public DXtol As Double = BinaryResources.GetDouble(16)
        Public DXstart As Double = BinaryResources.GetDouble(9)
        Public mMin As Double = BinaryResources.GetDouble(1)
        Public mMax As Double = BinaryResources.GetDouble(15)
        ''' <summary>
        ''' Has no initializer, so it stays Nothing until an array of analyzers is assigned.
        ''' </summary>
        Public Candidates() As ActiveSurfaceAnalyzer
        Public IsCalculated As Boolean
        Public Is3D As Boolean
        Public Width3D As Double
        Public RC_Side As Double
        Public UseLimitSVE3D As Boolean
        Public UseHwall3D As Boolean
        Public Limit3DHP As Double
        Public SVEmaxLIM3D As Double
        Public IncludeNailsInRes As Boolean
        ' Initial step increment type
        Public InitialIncrementType As Integer = 1
        ' 0 = MN coords
        Public Const IncrementFixed As Integer = 0
        ' 1 = Percentage
        Public Const ActiveStage As Integer = 1
        ' Initial step increment value
        Public StepIncrement As Double = BinaryResources.GetDouble(50)
        ' The step algorithm
        Public SearchAlgorithm As Integer = 0
        Public SmoothingMethod As Integer = 1
    End Class
End Module
