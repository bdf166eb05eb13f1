Imports System.Drawing
Imports System.Math

Partial Module SlopeStability2

    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Performs fast pre-analysis validation of a candidate slope surface.
        ''' </summary>
        ''' <remarks>
        ''' This is a lightweight check executed before submitting the surface to LEM analysis.
        ''' It only ensures that the point array exists and that horizontal coordinates
        ''' increase by at least the slice tolerance (no reversed vertices). Surfaces
        ''' failing this test can be rejected immediately.
        ''' Returns True when the surface fails the check.
        ''' </remarks>
        Private Function PreAnalysisSliceValidation(ByRef a_SL As SurfaceLineModule.SurfaceLine) As Boolean

            ' Note the inverted sense: True means the surface is rejected.
            If (a_SL.Points Is Nothing) Then
                Return True
            Else
                ' An empty or single-point array skips the loop and passes. Only gaps in X below
                ' the tolerance fail.
                For i = 1 To a_SL.Points.GetUpperBound(0)
                    If (a_SL.Points(i).X - a_SL.Points(i - 1).X < BinaryResources.GetDouble(111)) Then Return True ' FAIL
                Next
                Return False ' PASS
            End If
        End Function

        ''' <summary>
        ''' Performs geometry sanity checks to ensure the surface is physically reasonable.
        ''' </summary>
        ''' <remarks>
        ''' These checks are stricter than PreAnalysisSliceValidation(). They enforce:
        ''' 1) A minimum horizontal width for each segment.
        ''' 2) A limited ratio of vertical to horizontal variation for each segment.
        ''' 3) Each segment slope angle must be within the allowed range; the upper angle
        '''    limit depends on the side and on the position of the segment along the surface.
        ''' This function does not compute Fs or generate graphs.
        ''' </remarks>
        Private Function IsSurfaceGeometryReasonable(ByRef a_SL As SurfaceLineModule.SurfaceLine, Optional ByRef a_side As Integer = 0) As Boolean
            If (a_SL.Points Is Nothing) Then Return False

            Dim N As Integer = a_SL.Points.GetUpperBound(0)
            ' N is the upper bound, so this rejects surfaces with fewer than three points.
            If (N < 2) Then Return False ' too few points to define a meaningful surface

            For i As Integer = 1 To N
                Dim dx As Double = a_SL.Points(i).X - a_SL.Points(i - 1).X
                Dim dy As Double = a_SL.Points(i).Y - a_SL.Points(i - 1).Y

                ' This also guarantees dx is positive, so the division in the angle calculation
                ' below cannot be by zero.
                If (dx < BinaryResources.GetDouble(234)) Then Return False

                If (Abs(dy) > dx * BinaryResources.GetDouble(93)) Then Return False

                ' Segments whose width does not exceed this threshold skip the angle check but
                ' have already passed the width and ratio checks.
                If (dx > BinaryResources.GetDouble(8)) Then

                    ' Atan returns radians; the constant ratio converts the angle to the unit the
                    ' limits use.
                    Dim slopeDeg As Double = Atan(dy / dx) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    Dim MAXANGLE_UPSTREAM As Double = BinaryResources.GetDouble(3245)
                    Dim MINANGLE_UPSTREAM As Double = BinaryResources.GetDouble(3246)
                    ' Side <= 0 applies the alternative upper limit to segments past the split
                    ' index; a positive side applies it to segments up to the split index.
                    If (a_side <= 0) Then
                        If (i > N / BinaryResources.GetDouble(11)) Then
                            MAXANGLE_UPSTREAM = BinaryResources.GetDouble(1018)
                        End If
                    Else
                        If (i <= N / BinaryResources.GetDouble(11)) Then
                            MAXANGLE_UPSTREAM = BinaryResources.GetDouble(1018)
                        End If
                    End If

                    If ((slopeDeg > MAXANGLE_UPSTREAM OrElse slopeDeg < MINANGLE_UPSTREAM)) Then Return False
                End If
            Next

            Return True

        End Function


        ''' <summary>
        ''' Initialises the swarm parameters and working objects from the search settings.
        ''' </summary>
        Private Sub InitializePSOParameters(ByRef a_SI As SlopeSearchSettings)
            ' Swarm size is derived from the iteration budget by integer division and clamped
            ' between two bounds.
            Me.CurrentForces.Index2 = Max(BinaryResources.GetInt(42), Min(BinaryResources.GetInt(54), a_SI.AUTO_MaxIter \ BinaryResources.GetInt(19)))
            Me.CurrentForces.Offset = a_SI.AUTO_MaxIter
            Me.CurrentForces.Start = BinaryResources.GetDouble(2)
            Me.CurrentForces.End = BinaryResources.GetDouble(101)
            Me.CurrentForces.Lower = BinaryResources.GetDouble(83)
            Me.CurrentForces.Upper = BinaryResources.GetDouble(43)
            Me.CurrentForces.Value = BinaryResources.GetDouble(240)
            Me.CurrentForces.IsSet = True
            ' Count is at least 2, whatever the swarm size.
            Me.CurrentForces.Count = Max(2, Me.CurrentForces.Index2 \ BinaryResources.GetInt(21))

            Me._random = New Random()
            ' Starting value for the best factor of safety, which later iterations are compared
            ' against.
            Me.LastFactorOfSafety = BinaryResources.GetDouble(320)
            Me._activeSurface = New SurfaceLineModule.SurfaceLine()
            ' The child starts without a result, so FinalizePSOResults ignores it until a result
            ' is set.
            Me.ChildAnalysis = New SlopeAnalysis()
            Me.ChildAnalysis.HasResult = False
        End Sub

        Private Sub InitializeParticleSearchSet(ByRef aSE As Particle, ByRef a_CI As Integer, ByRef a_DS As SummaryTableBuilder.DesignSection, ByRef SI As SoilCodeDefaults.SoilCodeSet, ByRef DR_Side As Integer, ByRef DS As BoringHelpers.Boring, ByRef SoftLayerSearchDepthRanges_CHL As List(Of EarthPressure.SoilLayer2), ByRef SS As SlopeSearchSettings,
                                                 ByRef a_Windex As Integer, ByRef aParallelIteration As Integer, ByRef UseRandomSearch As Boolean, ByRef a_initslices() As Double, ByRef a_minSlices() As Double, ByRef FS_Correct_Centers_Left As Boolean,
                                                 ByRef CenterCorrectX As Double, ByRef CenterCorrectY As Double)
            ' Any failure marks the particle invalid and clears its Profile; the swarm loops skip
            ' invalid particles.
            Try
                aSE.Profile = New NailAnalysisContext()
                aSE.Profile.MyN = a_CI
                aSE.Profile.DR_Side = DR_Side
                aSE.Profile.Windex = a_Windex
                aSE.Profile.GroupIndex = aParallelIteration

                aSE.Profile.UseFlag = FS_Correct_Centers_Left
                aSE.Profile.MinFactor = CenterCorrectX
                aSE.Profile.MaxFactor = CenterCorrectY

                aSE.Profile.Stage = aSE.StartIndex

                aSE.Profile.IncludeWater = False

                aSE.Profile.DesignSet = a_DS.Clone(CountryLookup.Project3D)

                aSE.Profile.ProjectOptions = SI
                aSE.Profile.Geometry = DS

                aSE.Profile.Obstructions = New List(Of EarthPressure.SoilLayer2)
                For Each layer As EarthPressure.SoilLayer2 In SoftLayerSearchDepthRanges_CHL
                    aSE.Profile.Obstructions.Add(layer.Clone(False, False))
                Next

                aSE.Profile.Options = SS

                If (Not a_initslices Is Nothing) Then
                    ' The slice arrays are copied element by element, so a particle can change its
                    ' arrays without touching the caller's.
                    ReDim aSE.Profile.Strengths(a_initslices.GetUpperBound(0))
                    Array.Copy(a_initslices, aSE.Profile.Strengths, a_initslices.Length)
                End If

                If (Not a_minSlices Is Nothing) Then
                    ReDim aSE.Profile.Weights(a_minSlices.GetUpperBound(0))
                    Array.Copy(a_minSlices, aSE.Profile.Weights, a_minSlices.Length)
                End If

                aSE.Profile.GroundSurface = New SurfaceLineModule.SurfaceLine()
                aSE.Profile.WaterSurface = New SurfaceLineModule.SurfaceLine()

                ' Ground and water surfaces both start as copies of the particle's own surface.
                aSE.Surface.Copy(aSE.Surface, aSE.Profile.GroundSurface)
                aSE.Surface.Copy(aSE.Surface, aSE.Profile.WaterSurface)

                aSE.Profile.RightSlipData = New SlopeAnalysis()
                aSE.Profile.LeftSlipData = New SlopeAnalysis()
                aSE.Profile.SlipPoints = New SlipPoint(0, 0) {}
                aSE.Profile.MainForm = Nothing
            Catch ex As Exception
                aSE.IsValid = False
                aSE.Profile = Nothing
            End Try
        End Sub

        Private Function GenerateInitialSurfaces(ByRef a_PA As List(Of SurfaceLineModule.SurfaceLine), ByRef a_CI As Integer, ByRef a_DS As SummaryTableBuilder.DesignSection, ByRef AUTO As SlopeSearchSettings, ByRef DR_Side As Integer, ByRef SI As SoilCodeDefaults.SoilCodeSet, ByRef DS As BoringHelpers.Boring, ByRef SoftLayerSearchDepthRanges_CHL As List(Of EarthPressure.SoilLayer2),
                                                 ByRef DSS As CountryLookup.ProjectModel, ByRef a_initslices() As Double, ByRef a_minSlices() As Double) As Boolean
            ' On an exception the function returns False, and a_PA may already hold some surfaces.
            Try

                ' Clear existing particle array before populating with valid initial surfaces
                a_PA.Clear()

                ' SWARM SIZE LIMIT: Use a moderate, consistent number of ranking evaluations
                ' This controls performance without arbitrarily limiting search diversity
                Dim MaxRankingEval As Integer = Min(BinaryResources.GetInt(42), Me.CurrentForces.Index2)
                Dim MaxSurfacesPerSearch As Integer = MaxRankingEval * BinaryResources.GetInt(2)

                Dim LeftRange As Double = Abs(AUTO.AUTO_XLmax - AUTO.AUTO_XLmin)
                Dim RightRange As Double = Abs(AUTO.AUTO_XRmax - AUTO.AUTO_XRmin)

                ' Each search window is widened on both sides by a fraction of its own width, so
                ' some candidates start outside the configured limits. A zero-width range is not
                ' widened.
                Dim ExpandedLeftMin As Double = AUTO.AUTO_XLmin - BinaryResources.GetDouble(16) * LeftRange
                Dim ExpandedLeftMax As Double = AUTO.AUTO_XLmax + BinaryResources.GetDouble(16) * LeftRange
                Dim ExpandedRightMin As Double = AUTO.AUTO_XRmin - BinaryResources.GetDouble(16) * RightRange
                Dim ExpandedRightMax As Double = AUTO.AUTO_XRmax + BinaryResources.GetDouble(16) * RightRange

                Dim SF As Integer = 0

                ' PHASE 1: Generate diverse initial surface samples for particle array
                While (a_PA.Count < MaxRankingEval) AndAlso (SF < MaxSurfacesPerSearch)
                    ' T runs from 0 toward 1 without reaching it. LeftX sweeps its expanded range
                    ' upward while RightX sweeps downward, so the first surfaces span widest. For
                    ' example, with 10 attempts and SF = 5, both ends sit at the midpoints of
                    ' their expanded ranges.
                    Dim T As Double = CDbl(SF) / CDbl(MaxSurfacesPerSearch)
                    Dim LeftX As Double = ExpandedLeftMin + T * (ExpandedLeftMax - ExpandedLeftMin)
                    Dim RightX As Double = ExpandedRightMax - T * (ExpandedRightMax - ExpandedRightMin)

                    Dim SL As New SurfaceLineModule.SurfaceLine()

                    ' Use strict validation for initial surfaces
                    If SlopeStability2.GenerateReasonableCustomSurfaceNew(a_CI, a_DS, LeftX, RightX, SL, AUTO.AUTO_nP, DR_Side, SI, DS, SoftLayerSearchDepthRanges_CHL, AUTO, DSS) _
                        AndAlso SL.Points IsNot Nothing AndAlso SL.Points.GetUpperBound(0) > 2 _
                        AndAlso SlopeSurfaceMeetsAngleLimitCriteria(SL, a_initslices, a_minSlices, AUTO) Then

                        a_PA.Add(SL)
                    End If

                    SF += 1
                End While

                Dim ValidCount As Integer = a_PA.Count

                ' PHASE 2: If insufficient valid surfaces, fill particle array with perturbed versions
                SF = 0
                Dim MaxAttempts As Integer = Me.CurrentForces.Index2 * 2

                ' Phase 2 fills up to the smaller of a raised target and the swarm size. The
                ' attempt cap stops this loop even when most perturbed surfaces fail the angle
                ' check.
                While (a_PA.Count < Min(MaxRankingEval + BinaryResources.GetInt(21), Me.CurrentForces.Index2)) AndAlso (SF < MaxAttempts)
                    ' If phase 1 found no surface, this loop only spends attempts and the function
                    ' returns False.
                    If a_PA.Count > 0 Then
                        ' Perturb a copy of an existing valid surface to fill the particle array
                        Dim PI As Integer = SF Mod a_PA.Count
                        Dim OriginalSurface As New SurfaceLineModule.SurfaceLine()
                        ' Perturbs a copy, so the source surface in the list stays unchanged.
                        a_PA(PI).Copy(a_PA(PI), OriginalSurface)

                        Dim PerturbAmount As Double = BinaryResources.GetDouble(16) + Me._random.NextDouble() * BinaryResources.GetDouble(82)
                        PerturbSurface(OriginalSurface, AUTO, a_initslices, a_minSlices, PerturbAmount)

                        ' Add the perturbed surface if it meets criteria
                        If SlopeSurfaceMeetsAngleLimitCriteria(OriginalSurface, a_initslices, a_minSlices, AUTO) Then
                            a_PA.Add(OriginalSurface)
                        End If
                    End If

                    SF += 1
                End While

                ' Return success if we have at least some surfaces for optimization
                Return (a_PA.Count > 0)

            Catch ex As Exception
                ' If initialization fails completely, return failure
                Return False
            End Try

        End Function

        Private Sub UpdateSwarmVelocitiesAndPositions(ByRef DR_Side As Integer, ByRef a_initslices As Double(), ByRef a_minSlices As Double(), ByRef SI As SlopeSearchSettings)

            For A = 0 To Me.CurrentForces.Index2 - 1
                ' Invalid particles keep their surfaces and velocities unchanged.
                If Not (Me._particles(A).IsValid) Then Continue For

                If (Me._particles(A).IsClosed) Then
                    ' Closed particle: update its scale only
                    UpdateScaleParticle(Me._particles(A), DR_Side, a_initslices, a_minSlices)
                Else ' Other particles: update velocity and position
                    UpdateParticleVelocity(Me._particles(A), DR_Side)
                    UpdateParticlePosition(Me._particles(A), a_initslices, a_minSlices, SI)
                End If

            Next
        End Sub

        ''' <summary>
        ''' Updates the scale of a closed particle.
        ''' </summary>
        ''' <remarks>
        ''' The scale velocity combines the inertia term, a pull towards the upper scale bound and
        ''' a pull towards the first closed particle whose value lies below the best factor of safety.
        ''' The velocity and the scale are limited, and the scale is then applied to the particle's surface.
        ''' </remarks>
        Private Sub UpdateScaleParticle(ByRef aSE As Particle, ByRef a_Side As Integer, ByRef a_initslices As Double(), ByRef a_minSlices As Double())
            Dim n0 As Double = Me.CurrentForces.Start * aSE.ScaleVelocity ' inertial weight method approach
            Dim UpperBoundScale As Double = BinaryResources.GetDouble(9)
            Dim c2 As Double = Me.CurrentForces.End * Me._random.NextDouble * (UpperBoundScale - aSE.ScaleFactor) * BinaryResources.GetDouble(16)
            Dim c1 As Double = BinaryResources.GetDouble(8)
            For A = 0 To Me.CurrentForces.Index2 - 1
                ' Takes the first closed particle in index order that meets the condition, not the
                ' lowest one. If none qualifies, c1 keeps its initial value from the line above.
                If (Me._particles(A).IsClosed) AndAlso (Me._particles(A).FactorOfSafety < Me.LastFactorOfSafety * BinaryResources.GetDouble(1689)) Then
                    c1 = Me.CurrentForces.Lower * Me._random.NextDouble * (Me._particles(A).ScaleFactor - aSE.ScaleFactor) * BinaryResources.GetDouble(69)
                    Exit For
                End If
            Next
            ' ScaleVelocity holds the scale velocity and ScaleFactor the scale itself. The velocity is clamped
            ' before it is added, then the scale is clamped to its own range before it is applied
            ' to the surface.
            aSE.ScaleVelocity = n0 + c2 + c1 ' update equation of scale subsurface
            If (Abs(aSE.ScaleVelocity) > BinaryResources.GetDouble(241)) Then aSE.ScaleVelocity = Sign(aSE.ScaleVelocity) * BinaryResources.GetDouble(241) ' limit velocity
            aSE.ScaleFactor += aSE.ScaleVelocity
            If (aSE.ScaleFactor < BinaryResources.GetDouble(670)) Then aSE.ScaleFactor = BinaryResources.GetDouble(670)
            If (aSE.ScaleFactor > BinaryResources.GetDouble(3179)) Then aSE.ScaleFactor = BinaryResources.GetDouble(3179)
            ' Passes the class field DR_Side, not the a_Side argument, so the side used here is
            ' whatever the field currently holds.
            ApplyScaleTransformation(aSE.Reference, aSE.Surface, aSE.ScaleFactor, DR_Side, a_initslices, a_minSlices)
        End Sub

        Private Sub ClampVelocity(ByRef v As GraphDrawing2.DataPoint)
            ' Scales the vector down to the limit while keeping its direction. For example, v =
            ' (3, 4) with a limit of 2.5 gives s = 0.5 and v = (1.5, 2).
            Dim vm As Double = Sqrt(v.X * v.X + v.Y * v.Y)
            If vm > Me.CurrentForces.Upper Then
                Dim s As Double = Me.CurrentForces.Upper / vm
                v.X *= s
                v.Y *= s
            End If
        End Sub

        Private Sub UpdateParticlePosition(ByRef aSE As Particle, ByRef a_initslices() As Double, ByRef a_minSlices() As Double, ByRef SI As SlopeSearchSettings)

            ' Work on a working copy
            Dim xFallBack As New SurfaceLineModule.SurfaceLine()
            aSE.Surface.Copy(aSE.Surface, xFallBack)

            ' Translate the working surface points
            Dim LC As Integer = aSE.Surface.Points.GetUpperBound(0)
            ' The repair call below uses the class field DR_Side, not an argument.
            For N2 As Integer = 0 To LC
                ' Velocity holds the per-point velocity, so it must have at least as many
                ' points as Surface. UpdateParticleVelocity has to run first so this step uses the
                ' current velocity.
                aSE.Surface.Points(N2).X += aSE.Velocity.Points(N2).X
                aSE.Surface.Points(N2).Y += aSE.Velocity.Points(N2).Y
            Next

            ' Safeguard the updated surface by ensuring boundary points are located at the ends
            ValidateAndRepairSurface(aSE.Surface, a_initslices, a_minSlices, DR_Side)

            ' BOUND TO SLOPE ANGLE
            If Not SlopeSurfaceMeetsAngleLimitCriteria(aSE.Surface, a_initslices, a_minSlices, SI) Then
                ' A rejected move restores the surface from the backup and scales the velocity by
                ' a fixed factor. The particle stays put this iteration and retries with the
                ' scaled step next time.
                xFallBack.Copy(xFallBack, aSE.Surface)
                For N2 As Integer = 0 To LC
                    aSE.Velocity.Points(N2).X *= BinaryResources.GetDouble(17)
                    aSE.Velocity.Points(N2).Y *= BinaryResources.GetDouble(17)
                Next
                Exit Sub
            End If

            ' End Bound to Slope angle

        End Sub


        ''' <summary>
        ''' Evaluates the central swarm using parallel processing to improve performance.
        ''' </summary>
        ''' <remarks>
        ''' This function partitions the central swarm processing across multiple threads, running
        '''  each particle evaluation simultaneously through a worker that holds the search inputs.
        ''' </remarks>
        Private Sub EvaluateSwarmParallel(ByRef a_CI As Integer, ByRef a_DS As SummaryTableBuilder.DesignSection, ByRef SI As SoilCodeDefaults.SoilCodeSet, ByRef DR_Side As Integer, ByRef DS As BoringHelpers.Boring, ByRef SoftLayerSearchDepthRanges_CHL As List(Of EarthPressure.SoilLayer2),
                                          ByRef SS As SlopeSearchSettings, ByRef a_Windex As Integer, ByRef aParallelIteration As Integer, ByRef UseRandomSearch As Boolean, ByRef a_initslices As Double(), ByRef a_minSlices As Double(),
                                          ByRef FS_Correct_Centers_Left As Boolean, ByRef FS_Correct_Centers_X As Double, ByRef FS_Correct_Centers_Y As Double, ByRef aLog As FileUtilities.LogFile, ByRef FS_Correct_Centers_Bottom As Boolean, ByRef DSS As CountryLookup.ProjectModel)

            ' The worker carries every search input because Parallel.For passes only the particle
            ' index to the delegate.
            Dim worker As New ParallelSwarmWorker()
            worker.Solver = Me
            worker.ParticleIndex = a_CI
            worker.Geometry = a_DS
            worker.Material = SI
            worker.[Step] = DR_Side
            worker.Boundary = DS
            worker.Contacts = SoftLayerSearchDepthRanges_CHL
            worker.Config = SS
            worker.RowIndex = a_Windex
            worker.ColumnIndex = aParallelIteration
            worker.IsConverged = UseRandomSearch
            worker.Residuals = a_initslices
            worker.Corrections = a_minSlices
            worker.IsBroken = FS_Correct_Centers_Left
            worker.Tolerance = FS_Correct_Centers_X
            worker.Damping = FS_Correct_Centers_Y
            worker.Soil = aLog
            worker.IsDrained = FS_Correct_Centers_Bottom
            worker.Support = DSS

            ' Parallel.For returns only after every index has been evaluated. One worker instance
            ' and its field values are shared by all iterations. The ByRef arguments are copied
            ' into worker fields, so reassigning a field inside the worker does not change the
            ' caller's variables.
            Parallel.For(0, Me.CurrentForces.Index2, New Action(Of Integer)(AddressOf worker.EvaluateParticleAt))

        End Sub

        ''' <summary>
        ''' Calculates the diversity of the swarm based on distances between surfaces.
        ''' </summary>
        ''' <remarks>
        ''' This function computes the average pairwise distance between the surfaces of all valid
        '''  swarm particles, using CalculateSurfaceDistance() for each unique pair, and divides the
        '''  accumulated distance by the number of valid pairs.
        ''' </remarks>
        Private Function CalculateSwarmDiversity() As Double
            ' With fewer than two particles, or no valid pair, a constant is returned instead of
            ' dividing by zero.
            If (Me.CurrentForces.Index2 < 2) Then Return BinaryResources.GetDouble(8)
            Dim TD As Double = BinaryResources.GetDouble(8)
            Dim NP As Integer = 0
            ' Every unique pair is compared once, so the cost grows with the square of the swarm
            ' size.
            For I As Integer = 0 To Me.CurrentForces.Index2 - 2
                For J As Integer = I + 1 To Me.CurrentForces.Index2 - 1
                    ' And evaluates both operands; both are plain flags, so the result is
                    ' unaffected.
                    If (Me._particles(I).IsValid And Me._particles(J).IsValid) Then
                        TD += CalculateSurfaceDistance(Me._particles(I).Surface, Me._particles(J).Surface)
                        NP += 1
                    End If
                Next
            Next
            Return If(NP > 0, TD / NP, BinaryResources.GetDouble(8))
        End Function

        Private Function CalculateSurfaceDistance(ByRef s1 As SurfaceLineModule.SurfaceLine, ByRef s2 As SurfaceLineModule.SurfaceLine) As Double
            If (s1.Points Is Nothing Or s2.Points Is Nothing) Then Return BinaryResources.GetDouble(8)
            ' Points are matched by index up to the shorter surface. For example, two three-point
            ' surfaces offset by (3, 4) at every point give a distance of 5.
            Dim MIN_LC As Integer = Min(s1.Points.GetUpperBound(0), s2.Points.GetUpperBound(0))
            Dim D As Double = BinaryResources.GetDouble(8)
            For I As Integer = 0 To MIN_LC
                Dim DX As Double = s1.Points(I).X - s2.Points(I).X
                Dim DY As Double = s1.Points(I).Y - s2.Points(I).Y
                D += Sqrt(DX * DX + DY * DY)
            Next
            Return D / (MIN_LC + 1)
        End Function

        Private Sub UpdateAdaptiveParameters(ByRef II As Integer)
            ' D is the fraction of the iteration budget used. Offset is AUTO_MaxIter, and VB's /
            ' yields a Double even for integer operands. For example, II = 30 with Offset = 100
            ' gives D = 0.3.
            Dim D As Double = II / Me.CurrentForces.Offset
            If (D < BinaryResources.GetDouble(5)) Then ' Early phase: encourage exploration
                Me.CurrentForces.Start = BinaryResources.GetDouble(247) - BinaryResources.GetDouble(82) * (D / BinaryResources.GetDouble(5))
                Me.CurrentForces.End = BinaryResources.GetDouble(101)
                Me.CurrentForces.Lower = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(17) * (D / BinaryResources.GetDouble(5))
            ElseIf (D < BinaryResources.GetDouble(2)) Then ' Middle portion
                Dim T As Double = (D - BinaryResources.GetDouble(5)) / BinaryResources.GetDouble(22)
                Me.CurrentForces.Start = BinaryResources.GetDouble(2) - BinaryResources.GetDouble(82) * T
                Me.CurrentForces.End = BinaryResources.GetDouble(101) - BinaryResources.GetDouble(17) * T
                Me.CurrentForces.Lower = BinaryResources.GetDouble(83) + BinaryResources.GetDouble(17) * T
            Else ' Final: exploit/refine
                Dim T As Double = (D - BinaryResources.GetDouble(2)) / BinaryResources.GetDouble(5)
                Me.CurrentForces.Start = BinaryResources.GetDouble(17) - BinaryResources.GetDouble(16) * T
                Me.CurrentForces.End = BinaryResources.GetDouble(11)
                Me.CurrentForces.Lower = BinaryResources.GetDouble(11) + BinaryResources.GetDouble(17) * T
            End If

            ' Adjust inertia, velocity limit or social coefficient when the swarm statistics leave their band
            If (Me.CurrentLoads.Minimum < BinaryResources.GetDouble(69)) Then
                Me.CurrentForces.Start = Min(BinaryResources.GetDouble(155), Me.CurrentForces.Start + BinaryResources.GetDouble(16))
                Me.CurrentForces.Upper = Min(BinaryResources.GetDouble(60), Me.CurrentForces.Upper + BinaryResources.GetDouble(17))
            ElseIf (Me.CurrentLoads.Minimum > BinaryResources.GetDouble(43)) Then
                Me.CurrentForces.Lower = Min(BinaryResources.GetDouble(43), Me.CurrentForces.Lower + BinaryResources.GetDouble(82))
            End If
        End Sub

        Private Function CheckConvergence() As Boolean
            ' Static locals in an instance method persist between calls on the same instance.
            ' InitializePSOParameters does not reset them, so a second search on this instance
            ' starts with the previous counter and reference.
            Static LGBC As Double = BinaryResources.GetDouble(320)
            Static CC As Integer = 0

            ' In a single-line If, both statements after Else belong to the Else branch. So CC
            ' resets and the reference LGBC moves only when the best factor changes by at least
            ' the tolerance; smaller drifts keep counting against the old reference.
            If Abs(Me.LastFactorOfSafety - LGBC) < Me.CurrentForces.Value Then CC += 1 Else CC = 0 : LGBC = Me.LastFactorOfSafety

            ' Or evaluates both sides. The search also stops when the hit ratio over the swarm
            ' size passes its threshold, even if the best factor is still moving.
            Return CC > BinaryResources.GetInt(42) Or (Me.CurrentLoads.Hits / Me.CurrentForces.Index2) > BinaryResources.GetDouble(155)
        End Function

        Private Sub MaintainSwarmDiversity()
            Dim JC As Integer = 0 ' How many particles have stagnated? Stagnated particles are perturbed to increase diversity

            For I As Integer = 0 To Me.CurrentForces.Index2 - 1
                If (Me._particles(I).StagnationCount > BinaryResources.GetInt(23)) Then
                    JC += 1
                    ' Particles 0 to 2 are counted as stagnant but are never perturbed or reset,
                    ' so their StagnationCount stays high and they are counted again on every later call.
                    If I > 2 Then
                        ' The settings and slice arrays are passed as Nothing, so this
                        ' perturbation runs without the angle-limit inputs used elsewhere.
                        PerturbSurface(Me._particles(I).Surface, Nothing, Nothing, Nothing, BinaryResources.GetDouble(5))
                        InitializeParticleVelocity(Me._particles(I), Nothing)
                        Me._particles(I).StagnationCount = 0
                    End If
                End If
            Next

            ' When many particles have stagnated, jitter the velocities of the upper half of the swarm
            If JC > Me.CurrentForces.Index2 * BinaryResources.GetDouble(111) Then
                ' Integer division selects the upper half by index. With 7 particles, LC = 3 and
                ' particles 3 to 6 are jittered.
                Dim LC As Integer = Me.CurrentForces.Index2 \ 2
                For I As Integer = LC To Me.CurrentForces.Index2 - 1
                    For J As Integer = 0 To Me._particles(I).Surface.Points.GetUpperBound(0)
                        Me._particles(I).Velocity.Points(J).X += (Me._random.NextDouble - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(17)
                        Me._particles(I).Velocity.Points(J).Y += (Me._random.NextDouble - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(17)
                    Next
                Next
            End If
        End Sub

        Private Sub FinalizePSOResults(ByRef GBP As SlopeAnalysis, ByRef a_CI As Integer, ByRef a_DS As SummaryTableBuilder.DesignSection, ByRef SI As SlopeSearchSettings)

            ' Mark the stage as having no result yet
            a_DS.Stages(a_CI).HasResult = False

            ' Use the parent analysis result when it is available
            If (Not Me.ParentAnalysis Is Nothing) AndAlso (Me.ParentAnalysis.HasResult) Then
                Me.ParentAnalysis.CopyTo(GBP)
                Me.ParentAnalysis.CopySlicesTo(GBP)
                GBP.FactorOfSafety = Me.LastFactorOfSafety
                GBP.HasResult = True
                a_DS.Stages(a_CI).HasResult = True ' Mark the stage as having a result
                SetSlopeStabilityResultsForDS(a_DS, a_CI, SI, GBP) ' Set all results
            Else
                ' Look for the best available surface from all available valid particles
                Dim BI As Integer = -1
                For I As Integer = 0 To Me.CurrentForces.Index2 - 1
                    ' Takes the first particle whose BestFactorOfSafety lies within tolerance of the best
                    ' factor, not necessarily the lowest one. The stored factor is then
                    ' overwritten with LastFactorOfSafety.
                    If (Not Me._particles(I).OwnerSolver Is Nothing) AndAlso (Me._particles(I).BestFactorOfSafety < BinaryResources.GetDouble(314)) AndAlso (Abs(Me._particles(I).BestFactorOfSafety - Me.LastFactorOfSafety) < BinaryResources.GetDouble(426)) Then
                        BI = I
                        Exit For
                    End If
                Next
                If BI >= 0 AndAlso Me._particles(BI).Profile IsNot Nothing Then
                    Me._particles(BI).Profile.LeftSlipData.CopyTo(GBP)
                    Me._particles(BI).Profile.LeftSlipData.CopySlicesTo(GBP)
                    GBP.FactorOfSafety = Me.LastFactorOfSafety
                    GBP.HasResult = True
                    a_DS.Stages(a_CI).HasResult = True ' Mark the stage as having a result
                    SetSlopeStabilityResultsForDS(a_DS, a_CI, SI, GBP) ' Set all results
                ElseIf (Not Me.ChildAnalysis Is Nothing) AndAlso (Me.ChildAnalysis.HasResult) Then
                    Me.ChildAnalysis.CopyTo(GBP)
                    Me.ChildAnalysis.CopySlicesTo(GBP)
                    GBP.FactorOfSafety = Me.LastFactorOfSafety
                    GBP.HasResult = True
                    a_DS.Stages(a_CI).HasResult = True ' Mark the stage as having a result
                    SetSlopeStabilityResultsForDS(a_DS, a_CI, SI, GBP) ' Use the child analysis as reference
                End If
            End If

        End Sub

        Private Sub DisplayBestSolution(ByRef FormMain As HelixPile.FormMainNew)
            ' All exceptions are swallowed, so a display problem never interrupts the search.
            Try
                If FormMain IsNot Nothing Then

                    Dim VG As Particle = Nothing
                    For I As Integer = 0 To Me.CurrentForces.Index2 - 1
                        If (Me._particles(I).IsValid) AndAlso (Abs(Me._particles(I).FactorOfSafety - Me.LastFactorOfSafety) < BinaryResources.GetDouble(426)) Then
                            VG = Me._particles(I)
                            Exit For
                        End If
                    Next

                    ' Display the best surface found
                    If VG.Profile IsNot Nothing AndAlso VG.Profile.LeftSlipData IsNot Nothing AndAlso VG.Profile.LeftSlipData.HasResult Then
                        FormMain.SetTemporarySurfaceForAutoIteration(VG.Profile.LeftSlipData)
                    ElseIf VG.Profile IsNot Nothing AndAlso VG.Profile.RightSlipData IsNot Nothing AndAlso VG.Profile.RightSlipData.HasResult Then
                        FormMain.SetTemporarySurfaceForAutoIteration(VG.Profile.RightSlipData)
                    End If

                End If
            Catch ex As Exception
                ' Safe exception handler.
            End Try
        End Sub

        Public Function IsParticleValid(ByRef aSE As Particle) As Boolean
            If Not aSE.OwnerSolver Is Nothing Then
                ' Validity here depends on the owner's result flag, not on the particle's IsValid
                ' field.
                Return aSE.OwnerSolver.HasResult
            End If
            Return False
        End Function


        ''' <summary>
        ''' Identifies soft depth ranges and generates exploration surfaces that target weak
        ''' strata. These surfaces are appended to the surface list for subsequent evaluation
        ''' by the main search.
        ''' </summary>
        Public Shared Sub GenerateSoftLayerExplorationSurfaces(ByRef a_InitSS As SlopeSearchSettings, ByRef a_DS As SummaryTableBuilder.DesignSection,
            ByVal a_CI As Integer, ByRef a_Rounding As Integer, ByRef SI As SoilCodeDefaults.SoilCodeSet,
            ByRef FormMain As BoringHelpers.Boring, ByRef SoftLayerSearchDepthRanges_CHL As List(Of EarthPressure.SoilLayer2),
            ByRef DSS As CountryLookup.ProjectModel, Windex As Integer, ByRef grid As List(Of SurfaceLineModule.SurfaceLine), ByRef a_initslices() As Double, ByRef a_minSlices() As Double)

            Try
                ' Identify soft depth ranges
                Dim S_StrataPixelIntervals As New List(Of Double())
                IdentifySoftDepthRangesDepthAware(FormMain, DSS, a_DS, a_CI, SI, a_InitSS, SoftLayerSearchDepthRanges_CHL, S_StrataPixelIntervals)

                ' Exit if no soft layers identified rather than create a default one.
                If S_StrataPixelIntervals.Count = 0 Then Exit Sub

                ' Assumes a_initslices holds at least one element; an exception here is caught by
                ' the outer handler and ends the exploration.
                Dim minGEL As Double = a_initslices(0)
                Dim maxGEL As Double = a_initslices(a_initslices.GetUpperBound(0))
                Dim maxSWL As Double = GetMaxGroundElevation(a_initslices, a_minSlices)

                ' --- Iterate over pre-identified soft layers and generate exploration surfaces ---
                For Each PixelRange In S_StrataPixelIntervals
                    ' A failure on one range is isolated so the remaining ranges are still
                    ' explored.
                    Try
                        ' Get depth float range values from PixelRange
                        Dim SoftSurface_MinY As Double = PixelRange(0)
                        Dim SoftSurface_MaxY As Double = PixelRange(1)
                        Dim SoftSurface_Extra As Double = PixelRange(2)
                        Dim SoftSurface_CenterY As Double = (SoftSurface_MinY + SoftSurface_MaxY) / BinaryResources.GetDouble(11)

                        GenerateSurfacesTargetingDepthRange(SoftSurface_MinY, SoftSurface_MaxY, SoftSurface_CenterY,
                            SoftSurface_Extra, a_InitSS, a_DS, a_CI, a_Rounding, SI, FormMain,
                            SoftLayerSearchDepthRanges_CHL, DSS, Windex, grid, minGEL, maxGEL, maxSWL, a_initslices, a_minSlices)

                    Catch ex As Exception
                        ' Continue with next PixelRange
                    End Try
                Next

                ' Generate multi-depth range combination surfaces targeting more than one soft layer
                If S_StrataPixelIntervals.Count > 1 Then
                    Try
                        GenerateMultiDepthRangeSurfaces(S_StrataPixelIntervals, a_InitSS, a_DS, a_CI, a_Rounding, SI,
                            FormMain, SoftLayerSearchDepthRanges_CHL, DSS, Windex, grid, minGEL, maxGEL, maxSWL, a_initslices, a_minSlices)
                    Catch ex As Exception
                        ' Continue gracefully
                    End Try
                End If

            Catch ex As Exception
                ' Silently fail - soft layer exploration is optional
            End Try

        End Sub

    End Class

End Module
