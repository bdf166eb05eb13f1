' Searches for slope failure surfaces by generating trial slip lines, nudging their end nodes
' across search windows, and moving particles whose surfaces are pulled toward their own best
' surface and a shared active surface. Each candidate is checked with
' SlopeSurfaceMeetsAngleLimitCriteria and scored by AnalyzeSlopeStabilityCase, and the resulting
' factor of safety, validity flag and solver copy are stored on the particle. Repair runs in a
' fixed order: ValidateAndRepairSurface keeps X increasing with minimum spacing, snaps one end
' node to the ground profile and limits segment angles, then calls ValidateSliceWidths and
' SmoothSurfaceTransitions. InitializeParticleVelocity must run before UpdateParticleVelocity,
' which reads p.Velocity for every node and shares _activeSurface across particles.
Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Once iteration passes a resource-scaled share of limit, each end node of the surface may
        ''' move in X, each with its own random chance. It moves toward whichever bound of its
        ''' window is farther away, by a random fraction of that distance. Y values are not changed,
        ''' and any exception is swallowed.
        ''' </summary>
        Public Shared Sub ForceExplorationOfBoundaries(ByRef surface As SurfaceLineModule.SurfaceLine, ByRef settings As SlopeSearchSettings, iteration As Integer, limit As Integer)
            Try
                'If the function has been running unsuccessfully for a while, then perhaps boundaries need to be adjusted outwards
                Dim N As Integer = surface.Points.GetUpperBound(0)
                If iteration > limit * BinaryResources.GetDouble(111) Then
                    'So we can force the left side of the trial failure surface outwards
                    If Rnd() < BinaryResources.GetDouble(286) Then
                        Dim f = surface.Points(0)
                        ' adj_L is the distance up to AUTO_XLmax and adj_R the distance down to
                        ' AUTO_XLmin; the node moves toward the larger one. Example: X = 2 in the
                        ' window [0, 10] gives adj_L = 8 > adj_R = 2, so X increases by up to 8
                        ' times the resource factor.
                        Dim adj_L = settings.AUTO_XLmax - f.X
                        Dim adj_R = f.X - settings.AUTO_XLmin
                        If adj_L > adj_R Then
                            surface.Points(0).X = f.X + adj_L * BinaryResources.GetDouble(5) * Rnd()
                        Else
                            surface.Points(0).X = f.X - adj_R * BinaryResources.GetDouble(5) * Rnd()
                        End If
                    End If
                    '
                    If Rnd() < BinaryResources.GetDouble(286) Then
                        Dim f = surface.Points(N)
                        ' The right window is handled with Abs and Sign, so it works whether
                        ' AUTO_XRmin or AUTO_XRmax is the larger. Sign gives the direction from
                        ' the node toward the chosen bound.
                        Dim adj_L = Math.Abs(settings.AUTO_XRmax - f.X)
                        Dim adj_R = Math.Abs(f.X - settings.AUTO_XRmin)
                        If adj_L > adj_R Then
                            surface.Points(N).X = f.X + Math.Sign(settings.AUTO_XRmax - f.X) * (adj_L * BinaryResources.GetDouble(5) * Rnd())
                        Else
                            surface.Points(N).X = f.X + Math.Sign(settings.AUTO_XRmin - f.X) * (adj_R * BinaryResources.GetDouble(5) * Rnd())
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>Given a sliding mass object, function checks to see if approximate position (by nodes) of failure surface is near search boundaries (left or right) - if so, then true is returned, else false is returned to caller.</summary>
        Public Shared Function IsSearchTrappedNearBoundaries(ByRef surface As SurfaceLineModule.SurfaceLine, ByRef settings As SlopeSearchSettings) As Boolean
            ' The result is True when either end node lies within 2% of its window width from the
            ' nearer bound of that window.
            Dim trapped As Boolean
            Try
                Dim N As Integer = surface.Points.GetUpperBound(0)
                Dim adj_L = surface.Points(0).X
                Dim adj_R = surface.Points(N).X
                'test both left and right sides by calculating corresponding relative separations in X direction
                Dim RelativeSepL = settings.AUTO_XLmax - settings.AUTO_XLmin
                Dim RelativerSepR = Math.Abs(settings.AUTO_XRmax - settings.AUTO_XRmin)
                Dim RelDistL = Math.Min(adj_L - settings.AUTO_XLmin, settings.AUTO_XLmax - adj_L) / RelativeSepL
                Dim RelDistR = Math.Min(Math.Abs(adj_R - settings.AUTO_XRmin), Math.Abs(settings.AUTO_XRmax - adj_R)) / RelativerSepR
                'here we check both left and right sides of the search zone
                trapped = If(RelDistL < 0.02, True, If(RelDistR < 0.02, True, False))
            Catch ex As Exception
                ' Any exception, such as a surface with no Points, is reported as trapped.
                trapped = True
            End Try
            Return trapped
        End Function

        Public Shared Sub GenerateExplorationSurfacesAcrossFullRange(ByRef GH As SlopeSearchSettings, ByRef GE As SummaryTableBuilder.DesignSection, NumGenSurf As Integer, ByRef MaxTrialsLimit As Integer, ByRef GD As SoilCodeDefaults.SoilCodeSet, ByRef Bx As BoringHelpers.Boring, ByRef Rx As List(Of EarthPressure.SoilLayer2), ByRef Sx As CountryLookup.ProjectModel, cmet As Integer, ByRef SL As List(Of SurfaceLineModule.SurfaceLine), MaxSurfacesPerCall As Integer, Improved As Boolean, ByRef mKs() As Double, ByRef mcx() As Double)
            '
            '   Call the primary trial surface generator MaxSurfacesPerCall times, then collect the results into SL.
            '       To reduce search bias, we interpolate AUTO_X?min and AUTO_X?max and widen the adjusted search boundaries randomly.
            '
            Try
                ' SL is cleared first, so it holds only the surfaces made by this call. A surface
                ' that fails both generators is left out without any error.
                SL.Clear()
                For i = 0 To MaxSurfacesPerCall - 1
                    Try
                        'Interpolate boundaries and widen the interval to achieve search diversity:
                        Dim alpha As Double = CDbl(i) / CDbl(Math.Max(1, MaxSurfacesPerCall - 1))
                        Dim beta As Double = CDbl((MaxSurfacesPerCall - 1) - i) / CDbl(Math.Max(1, MaxSurfacesPerCall - 1))
                        ' The left start sweeps from AUTO_XLmin toward AUTO_XLmax while the right
                        ' start sweeps from AUTO_XRmax toward AUTO_XRmin. Early trials therefore
                        ' pair a low left start with a far right start.
                        Dim adjXLmin As Double = GH.AUTO_XLmin + (alpha * (GH.AUTO_XLmax - GH.AUTO_XLmin))
                        Dim adjXRmin As Double = GH.AUTO_XRmin + (beta * (GH.AUTO_XRmax - GH.AUTO_XRmin))
                        ' Random jitter is scaled by the width of each window, so narrow windows
                        ' get proportionally small shifts.
                        Dim wadj1 As Double = ((Rnd() - BinaryResources.GetDouble(17)) * (GH.AUTO_XLmax - GH.AUTO_XLmin) * BinaryResources.GetDouble(16))
                        Dim wadj2 As Double = ((Rnd() - BinaryResources.GetDouble(17)) * (GH.AUTO_XRmax - GH.AUTO_XRmin) * BinaryResources.GetDouble(16))
                        adjXLmin += wadj1
                        adjXRmin += wadj2
                        ' Both starts are clamped back into their windows after the jitter. The
                        ' right clamp takes Min and Max of the two right bounds, so it works in
                        ' either order.
                        adjXLmin = Math.Max(GH.AUTO_XLmin, Math.Min(GH.AUTO_XLmax, adjXLmin))
                        adjXRmin = Math.Max(Math.Min(GH.AUTO_XRmin, GH.AUTO_XRmax), Math.Min(Math.Max(GH.AUTO_XRmin, GH.AUTO_XRmax), adjXRmin))
                        '
                        'Generate one trial surface:
                        Dim s2 As New SurfaceLineModule.SurfaceLine
                        ' The newer generator is tried first; the older
                        ' GenerateReasonableCustomSurface runs only when the newer one returns
                        ' False. Both write into s2.
                        Dim sg As Boolean = GenerateReasonableCustomSurfaceNew(NumGenSurf, GE, adjXLmin, adjXRmin, s2, cmet, MaxTrialsLimit, GD, Bx, Rx, GH, Sx)
                        If sg = False Then
                            'Try the other approach.
                            sg = GenerateReasonableCustomSurface(NumGenSurf, GE, adjXLmin, adjXRmin, s2, cmet, MaxTrialsLimit, GD, Bx, Rx, GH, Sx)
                        End If
                        If sg Then
                            SL.Add(s2)
                        End If
                        '
                    Catch ex As Exception
                    End Try
                Next i
            Catch ex As Exception
            End Try
            ' This call sits outside the Try blocks, so soft-layer surfaces are appended to SL
            ' even if the loop above failed.
            If Improved Then
                Call GenerateEnhancedSoftLayerExplorationSurfaces(GH, GE, NumGenSurf, MaxTrialsLimit, GD, Bx, Rx, Sx, cmet, SL, mKs, mcx)
                '
            End If
            '
        End Sub
        '
        '''<summary>Gets the maximum ground surface elevation.</summary>
        Public Shared Function GetMaxGroundElevation(ByRef mo() As Double, ByRef no() As Double) As Double
            '
            GetMaxGroundElevation = BinaryResources.GetDouble(683)
            ' Starts from a resource seed value and scans no over the index range of mo. If no
            ' element of no is higher, the seed is returned; mo only supplies the index range.
            For i = 0 To mo.GetUpperBound(0)
                If no(i) > GetMaxGroundElevation Then
                    GetMaxGroundElevation = no(i)
                End If
            Next i
            '
        End Function
        '
        '''<summary>Gets the minimum ground surface elevation.</summary>
        Private Function GetMinGroundElevation(ByRef mo() As Double, ByRef no() As Double) As Double
            '
            GetMinGroundElevation = BinaryResources.GetDouble(202)
            ' Mirrors GetMaxGroundElevation: starts from a resource seed and keeps the lowest
            ' value of no found over the index range of mo.
            For i = 0 To mo.GetUpperBound(0)
                If no(i) < GetMinGroundElevation Then
                    GetMinGroundElevation = no(i)
                End If
            Next i
            '
        End Function
        '''<summary>Generates trial surfaces for steep terrain by combining entry and exit nodes selected in several sweep patterns.</summary>
        Public Shared Sub GenerateExplorationSurfacesForSteepTerrain(ByRef GH As SlopeSearchSettings, ByRef GE As SummaryTableBuilder.DesignSection, NumGenSurf As Integer, ByRef MaxTrialsLimit As Integer, ByRef GD As SoilCodeDefaults.SoilCodeSet, ByRef Bx As BoringHelpers.Boring, ByRef Rx As List(Of EarthPressure.SoilLayer2), ByRef Sx As CountryLookup.ProjectModel, cmet As Integer, ByRef SL As List(Of SurfaceLineModule.SurfaceLine), MaxSurfacesPerCall As Integer, ByRef mKs() As Double, ByRef mcx() As Double)
            Try
                Dim startNodes As New List(Of NodeTools.Node)
                Dim endNodes As New List(Of NodeTools.Node)
                ' At least a resource-defined number of entry and exit nodes are requested, even
                ' when MaxSurfacesPerCall is smaller.
                Dim targetCount As Integer = Math.Max(MaxSurfacesPerCall, BinaryResources.GetInt(21))
                Dim solver As New SlopeAnalysis
                ' Fills startNodes and endNodes. If this returns False, no surfaces are added to
                ' SL.
                If solver.GenerateEntryExitPointsForSteepSurface(NumGenSurf, GE, GH, MaxTrialsLimit, Sx, mKs, mcx, targetCount, startNodes, endNodes) Then
                    Dim accepted As Integer = 0
                    ' totalTrials caps the number of attempts, and the loop stops early once
                    ' MaxSurfacesPerCall surfaces have been accepted.
                    Dim totalTrials As Integer = MaxSurfacesPerCall * BinaryResources.GetInt(2)
                    Dim startIndex As Integer
                    Dim endIndex As Integer
                    For trial = 0 To totalTrials - 1
                        If accepted >= MaxSurfacesPerCall Then Exit For
                        Try
                            Dim candidate As SurfaceLineModule.SurfaceLine
                            ' The sweep pattern rotates with the trial number. A pattern value
                            ' outside cases 0 to 4 keeps the previous startIndex and endIndex,
                            ' because both are declared outside the loop.
                            Dim pattern As Integer = trial Mod BinaryResources.GetInt(16)
                            Select Case pattern
                                Case 0
                                    ' Pattern 0 sweeps in proportion to progress. Example: trial =
                                    ' 10, totalTrials = 40 and 8 start nodes give 10 * 8 \ 40 = 2.
                                    startIndex = (trial * startNodes.Count) \ totalTrials
                                    endIndex = (trial * endNodes.Count) \ totalTrials
                                Case 1
                                    ' Pattern 1 mirrors pattern 0 from the end of each list, so a
                                    ' late entry node is paired with a late exit node.
                                    startIndex = startNodes.Count - 1 - (trial * startNodes.Count) \ totalTrials
                                    endIndex = endNodes.Count - 1 - (trial * endNodes.Count) \ totalTrials
                                Case 2
                                    startIndex = If(trial Mod BinaryResources.GetInt(3) = 0, trial \ BinaryResources.GetInt(3), startNodes.Count - 1 - trial \ BinaryResources.GetInt(3))
                                    endIndex = If(trial Mod BinaryResources.GetInt(3) = 1, trial \ BinaryResources.GetInt(3), endNodes.Count - 1 - trial \ BinaryResources.GetInt(3))
                                Case 3
                                    startIndex = ((trial \ BinaryResources.GetInt(2)) * BinaryResources.GetInt(3)) Mod startNodes.Count
                                    endIndex = ((trial \ BinaryResources.GetInt(2)) * BinaryResources.GetInt(3)) Mod endNodes.Count
                                Case 4
                                    startIndex = CInt(Rnd() * (startNodes.Count - 1))
                                    endIndex = CInt(Rnd() * (endNodes.Count - 1))
                            End Select
                            ' Patterns 2 and 4 can produce indexes outside the lists, so both
                            ' indexes are clamped. With an empty list, the index access or the Mod
                            ' in pattern 3 throws, and the inner Try skips that trial.
                            startIndex = Math.Max(0, Math.Min(startIndex, startNodes.Count - 1))
                            endIndex = Math.Max(0, Math.Min(endIndex, endNodes.Count - 1))
                            candidate = New SurfaceLineModule.SurfaceLine
                            Dim ok As Boolean = solver.GenerateReasonableCustomSurfaceFromNodes(NumGenSurf, GE, startNodes(startIndex), endNodes(endIndex), candidate, cmet, MaxTrialsLimit, GD, Bx, Rx, GH, Sx, mKs, mcx, True)
                            ' A candidate counts as accepted only if the node generator succeeds
                            ' and it also passes the angle limits.
                            If ok AndAlso SlopeSurfaceMeetsAngleLimitCriteria(candidate, mKs, mcx, GH) Then
                                SL.Add(candidate)
                                accepted += 1
                            End If
                        Catch ex As Exception
                        End Try
                    Next trial
                End If
            Catch ex As Exception
            End Try
        End Sub
        '
        Private Sub SetSurfaceValidity(ByRef SL As SurfaceLineModule.SurfaceLine, ByRef I As Boolean)
            ' Stores the flag in SurfaceLineFlags keyed by the surface, overwriting any existing
            ' entry. A Nothing surface is ignored.
            If SL IsNot Nothing Then
                If Me.SurfaceLineFlags.ContainsKey(SL) Then
                    Me.SurfaceLineFlags(SL) = I
                Else
                    Me.SurfaceLineFlags.Add(SL, I)
                End If
            End If
        End Sub
        '
        '''<summary>Updates the search velocity of a particle.</summary>
        Private Sub UpdateParticleVelocity(ByRef p As Particle, ByRef kW As Integer)
            '
            'Compute the search velocity.
            '
            Dim N As Integer = p.Surface.Points.GetUpperBound(0)
            ' With no _activeSurface and no BestSurface, the velocity is left unchanged.
            If Me._activeSurface Is Nothing OrElse (Me._activeSurface.Points Is Nothing) Then
                ' With no usable shared surface, the particle's own best surface becomes the
                ' shared _activeSurface for later particles too.
                If p.BestSurface Is Nothing OrElse (p.BestSurface.Points Is Nothing) Then Exit Sub
                Me._activeSurface = p.BestSurface
            End If
            ' If the shared surface has a different node count, it is replaced by a copy of this
            ' particle's current points. For this call the pull toward _activeSurface is then
            ' zero, because both surfaces hold the same points.
            If Me._activeSurface.Points.GetUpperBound(0) <> N Then
                Me._activeSurface = New SurfaceLineModule.SurfaceLine
                Me._activeSurface.Points = New GraphDrawing2.DataPoint(N) {}
                For j = 0 To N
                    Me._activeSurface.Points(j) = p.Surface.Points(j)
                Next j
            End If
            For j = 0 To N
                ' CurrentForces.Start weights the old velocity, [End] weights the pull toward
                ' BestSurface, and Lower weights the pull toward _activeSurface.
                Dim rl As Double = Me.CurrentForces.Start * p.Velocity.Points(j).X
                Dim rd As Double = Me.CurrentForces.[End] * Me._random.NextDouble * (p.BestSurface.Points(j).X - p.Surface.Points(j).X)
                Dim rq As Double = Me.CurrentForces.Lower * Me._random.NextDouble * (Me._activeSurface.Points(j).X - p.Surface.Points(j).X)
                ' The velocity is inertia times the old velocity, plus
                ' random pulls toward BestSurface and toward _activeSurface. Each term draws its
                ' own random number per node and per axis.
                p.Velocity.Points(j).X = rl + rd + rq
                ' End nodes get zero Y velocity, so only their X can move. This matches
                ' InitializeParticleVelocity.
                If j > 0 And j < N Then
                    rl = Me.CurrentForces.Start * p.Velocity.Points(j).Y
                    rd = Me.CurrentForces.[End] * Me._random.NextDouble * (p.BestSurface.Points(j).Y - p.Surface.Points(j).Y)
                    rq = Me.CurrentForces.Lower * Me._random.NextDouble * (Me._activeSurface.Points(j).Y - p.Surface.Points(j).Y)
                    p.Velocity.Points(j).Y = rl + rd + rq
                Else
                    p.Velocity.Points(j).Y = 0.0R
                End If
                ' Each node's velocity goes to ClampVelocity only after both axes have been set.
                ClampVelocity(p.Velocity.Points(j))
            Next j
            '
        End Sub
        '
        '''<summary>Randomly perturbs a trial surface to test the robustness of the selected surface.</summary>
        Private Sub PerturbSurface(ByRef s As SurfaceLineModule.SurfaceLine, ByRef ry As SlopeSearchSettings, ByRef mtg() As Double, ByRef mbg() As Double, ByRef sigma As Double)
            '
            If s.Points Is Nothing Then Exit Sub
            '
            Dim backup As New SurfaceLineModule.SurfaceLine
            ' A copy is kept so the surface can be restored if the perturbed version fails the
            ' angle check.
            Call s.Copy(s, backup)
            '
            Dim Nsx As Integer = s.Points.GetUpperBound(0)
            ' The step scale is AUTO_DXi times sigma, or a resource default times sigma when
            ' AUTO_DXi is zero.
            Dim xmx As Double = BinaryResources.GetDouble(9)
            If ry.AUTO_DXi <> 0.0R Then
                xmx = ry.AUTO_DXi * sigma
            Else
                xmx = BinaryResources.GetDouble(9) * sigma
            End If
            ' Only interior nodes are shifted, so the end nodes keep their positions before
            ' repair.
            For j = 1 To Nsx - 1
                Dim dx As Double = (Me._random.NextDouble - BinaryResources.GetDouble(17)) * xmx * BinaryResources.GetDouble(17)
                Dim dy As Double = (Me._random.NextDouble - BinaryResources.GetDouble(17)) * xmx * BinaryResources.GetDouble(17)
                s.Points(j).X += dx
                s.Points(j).Y += dy
            Next j
            '
            Call Me.ValidateAndRepairSurface(s, mtg, mbg, Me.DR_Side)
            If mtg IsNot Nothing AndAlso (mbg IsNot Nothing) Then
                'Check to see if the newly generated surface is potentially invalid.
                If Not SlopeSurfaceMeetsAngleLimitCriteria(s, mtg, mbg, ry) Then
                    'Revert back to the original surface.
                    Call backup.Copy(backup, s)
                End If
            End If
            '
        End Sub
        '
        Private Sub InitializeParticleVelocity(ByRef p As Particle, ByRef ry As SlopeSearchSettings)
            '
            p.Velocity = New SurfaceLineModule.SurfaceLine
            Dim N As Integer = p.Surface.Points.GetUpperBound(0)
            ' The velocity gets one point per surface node, so UpdateParticleVelocity can index
            ' both arrays with the same j.
            ReDim p.Velocity.Points(N)
            Dim xmx As Double = BinaryResources.GetDouble(17)
            ' The random spread is set by AUTO_DXi when it is nonzero, and otherwise by a resource
            ' default.
            If ry.AUTO_DXi <> 0.0R Then xmx = ry.AUTO_DXi
            For j = 0 To N
                p.Velocity.Points(j) = New GraphDrawing2.DataPoint
                p.Velocity.Points(j).X = (Me._random.NextDouble - BinaryResources.GetDouble(17)) * xmx
                p.Velocity.Points(j).Y = (Me._random.NextDouble - BinaryResources.GetDouble(17)) * xmx
                ' End nodes start with zero Y velocity, which keeps the ends moving only in X.
                If j = 0 Or j = N Then p.Velocity.Points(j).Y = 0.0R
            Next j
            '
        End Sub
        '
        '''<summary>This function evaluates the fitness of a particle's location in the design search state.</summary>
        Private Sub EvaluateParticle(ByRef p As Particle, ByRef xlp As Integer, ByRef GE As SummaryTableBuilder.DesignSection, ByRef GD As SoilCodeDefaults.SoilCodeSet, ByRef [mE] As Integer, ByRef Bx As BoringHelpers.Boring, ByRef Rx As List(Of EarthPressure.SoilLayer2), ByRef ry As SlopeSearchSettings, ByRef oro As Integer, ByRef jRx As Integer, ByRef ivel As Boolean, ByRef Mtg() As Double, ByRef mbg() As Double, ByRef mo As Boolean, ByRef jm As Double, ByRef c2 As Double, ByRef ZD As FileUtilities.LogFile, ByRef urs As Boolean, ByRef Sx As CountryLookup.ProjectModel)
            '
            Try
                ' The particle is marked failed before any work, so every exit that does not reach
                ' the success branch leaves it failed.
                p.IsValid = False
                ' FactorOfSafety carries the factor of safety, and this resource value marks a failed or
                ' invalid evaluation.
                p.FactorOfSafety = BinaryResources.GetDouble(320)
                If p.Surface IsNot Nothing Then
                    If p.Surface.Points IsNot Nothing Then
                        If SlopeSurfaceMeetsAngleLimitCriteria(p.Surface, Mtg, mbg, ry) Then
                            '
                            Dim Q As New SlopeAnalysis : Dim KWL As SlipPoint : KWL = New SlipPoint : Dim MLD As Double = 0.0R : Dim fa1 As New GraphDrawing2.DataPoint : Dim fa2 As New GraphDrawing2.DataPoint
                            ' The surface is analysed as a single case, with the project's walls
                            ' passed in. A negative return or HasResult = False counts as failure.
                            Dim cns = Q.AnalyzeSlopeStabilityCase(xlp, GE, GD, [mE], Bx, Rx, ry, KWL, MLD, oro, jRx, Mtg, mbg, ivel, fa1, fa2, ry.A_act, ry.PassiveArea, p.Surface, mo, jm, c2, BinaryResources.GetDouble(9), False, New GraphDrawing2.DataPoint, False, True, ZD, urs, Sx.Walls, Sx)
                            If cns >= 0 AndAlso Q.HasResult = True Then
                                ' A factor of safety is accepted only when it lies strictly
                                ' between two resource bounds. Values outside them fall through to
                                ' the failure reset.
                                If Q.FactorOfSafety > BinaryResources.GetDouble(17) AndAlso Q.FactorOfSafety < BinaryResources.GetDouble(85) Then
                                    'OK; trial achieved; surface meets requirements of geometry, etc
                                    p.FactorOfSafety = Q.FactorOfSafety
                                    p.IsValid = True
                                    ' MemberwiseClone makes a shallow copy, so reference-type
                                    ' fields of the clone are shared with Q.
                                    p.OwnerSolver = Q.MemberwiseClone()
                                    If p.Profile IsNot Nothing Then
                                        ' The profile receives the results and slices, and IsDirty
                                        ' is cleared so the stored result counts as current.
                                        Q.CopyTo(p.Profile.Result)
                                        Q.CopySlicesTo(p.Profile.Result)
                                        p.Profile.Solver = Q.MemberwiseClone()
                                        p.Profile.IsDirty = False
                                    End If
                                    ' Leaving here skips the failure reset below.
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
                p.IsValid = False
                p.FactorOfSafety = BinaryResources.GetDouble(320)
                ' On failure, an owner solver is created if none exists, so callers can always
                ' read HasResult, which is set to False.
                If p.OwnerSolver Is Nothing Then p.OwnerSolver = New SlopeAnalysis
                p.OwnerSolver.HasResult = False
            Catch ex As Exception
                ' Exceptions get the same failure markers as a rejected surface.
                p.IsValid = False
                p.FactorOfSafety = BinaryResources.GetDouble(320)
                If p.OwnerSolver Is Nothing Then p.OwnerSolver = New SlopeAnalysis
                p.OwnerSolver.HasResult = False
            End Try
            '
        End Sub
        '
        '''<summary>Repairs a trial surface: enforces minimum node spacing, fixes the end node on the ground profile and limits segment angles.</summary>
        Public Sub ValidateAndRepairSurface(ByRef s As SurfaceLineModule.SurfaceLine, ByRef mtg() As Double, ByRef mbg() As Double, Optional ByRef DR_Side As Integer = 0)
            If s.Points Is Nothing Then Exit Sub
            Dim Nsx As Integer = s.Points.GetUpperBound(0)
            Dim DXmin As Double = BinaryResources.GetDouble(51)
            ' This forward pass pushes each node right to at least DXmin past the previous node,
            ' and the push cascades. Example: with DXmin = 1, X values 0, 0.5 and 0.6 become 0, 1
            ' and 2.
            For j = 1 To Nsx
                If s.Points(j).X - s.Points(j - 1).X < DXmin Then
                    s.Points(j).X = s.Points(j - 1).X + DXmin
                End If
            Next j
            '
            'repeat until all overlapping node pairs disappear
            Dim dxA As Double
            Dim rrx As Double
            ' A fixed number of passes, the resource count plus one, widens short interior
            ' segments. Node Nsx - 1 is never moved in these passes.
            For i11 = 0 To BinaryResources.GetInt(3)
                For j = 1 To Nsx - 1
                    'make sure that consecutive x values in node sequence always keep going to the right
                    Dim dx As Double = s.Points(j).X - s.Points(j - 1).X
                    dxA = s.Points(j + 1).X - s.Points(j).X
                    'give each segment minimum length
                    If dx < BinaryResources.GetDouble(9) AndAlso j < Nsx - 1 Then
                        ' When the next gap has room, the node shifts right by a bounded amount
                        ' that stays short of the next node. Otherwise it is placed a fixed step
                        ' past the previous node.
                        If dxA > BinaryResources.GetDouble(83) Then
                            rrx = Math.Min(BinaryResources.GetDouble(17), dxA - BinaryResources.GetDouble(9))
                            s.Points(j).X += rrx
                        Else
                            s.Points(j).X = s.Points(j - 1).X + BinaryResources.GetDouble(9)
                        End If
                    End If
                Next j
            Next i11
            '
            For j = 1 To Nsx
                'make sure that consecutive x values in node sequence always keep going to the right
                Dim dx As Double = s.Points(j).X - s.Points(j - 1).X
                ' A final pass guarantees that X strictly increases by at least a resource step
                ' before angles are computed.
                If dx < BinaryResources.GetDouble(247) Then
                    s.Points(j).X = s.Points(j - 1).X + BinaryResources.GetDouble(247)
                End If
            Next j
            '
            If DR_Side <= 0 Then
                Dim yEnd As Double = 0.0R
                If GeometryHelpers.Find_VALatX(mtg, mbg, s.Points(Nsx).X, yEnd, 0) Then
                    s.Points(Nsx).Y = yEnd
                End If
            Else
                Dim yStart As Double = 0.0R
                If GeometryHelpers.Find_VALatX(mtg, mbg, s.Points(0).X, yStart, 0) Then
                    s.Points(0).Y = yStart
                End If
            End If
            'limit the angle of each segment
            For j = 1 To Nsx
                Dim dx As Double = s.Points(j).X - s.Points(j - 1).X
                Dim dy As Double = s.Points(j).Y - s.Points(j - 1).Y
                If dx > 0.0R Then
                    ' theta is the segment angle scaled by the ratio of two resource values.
                    ' tanMax and tanMin undo the same ratio, so the limits and the restored slopes
                    ' use one unit.
                    Dim theta As Double = (Math.Atan(dy / dx) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10))
                    Dim theta_Max As Double = BinaryResources.GetDouble(373)
                    Dim theta_Min As Double = BinaryResources.GetDouble(3244)
                    ' Past a resource fraction of the node count, the upper angle limit changes.
                    ' DR_Side mirrors which part of the surface gets the other limit.
                    If DR_Side <= 0 Then
                        If j > Nsx / BinaryResources.GetDouble(11) Then theta_Max = BinaryResources.GetDouble(89)
                    Else
                        If j <= Nsx / BinaryResources.GetDouble(11) Then theta_Max = BinaryResources.GetDouble(89)
                    End If
                    ' Only node j's Y is changed and X is kept. Because the loop runs forward,
                    ' later segments are measured from the corrected Y.
                    If theta > theta_Max Then
                        Dim tanMax As Double = Math.Tan(theta_Max * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        'restore with adjusted slope
                        s.Points(j).Y = s.Points(j - 1).Y + dx * tanMax
                    ElseIf theta < theta_Min Then
                        Dim tanMin As Double = Math.Tan(theta_Min * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        'restore with adjusted slope
                        s.Points(j).Y = s.Points(j - 1).Y + dx * tanMin
                    End If
                End If
            Next j
            '
            Call Me.ValidateSliceWidths(s)
            Call Me.SmoothSurfaceTransitions(s, DR_Side)
            '
        End Sub
        '
        '''<summary>Restores a minimum slice width between consecutive nodes.</summary>
        Private Sub ValidateSliceWidths(ByRef s As SurfaceLineModule.SurfaceLine)
            If s.Points Is Nothing Then Exit Sub
            Dim Nsx As Integer = s.Points.GetUpperBound(0)
            ' minDX is the smallest slice width this routine restores.
            Dim minDX As Double = BinaryResources.GetDouble(155)
            For j = 1 To Nsx
                Dim DX As Double = s.Points(j).X - s.Points(j - 1).X
                If DX < minDX Then
                    'correct the surface
                    If j = Nsx Then
                        s.Points(j).X = s.Points(j - 1).X + minDX
                    Else
                        'pull node forward
                        Dim DX3 As Double = s.Points(j + 1).X - s.Points(j).X
                        ' An interior node with room ahead moves by a resource multiple of its
                        ' shortfall. Otherwise it is placed exactly minDX past the previous node.
                        If DX3 > BinaryResources.GetDouble(83) Then
                            Dim duX As Double = minDX - DX
                            s.Points(j).X += duX * BinaryResources.GetDouble(2)
                        Else
                            s.Points(j).X = s.Points(j - 1).X + minDX
                        End If
                    End If
                End If
            Next j
            '
            For j = 1 To Nsx
                Dim DX As Double = s.Points(j).X - s.Points(j - 1).X
                If DX < BinaryResources.GetDouble(2) Then
                    s.Points(j).X = s.Points(j - 1).X + BinaryResources.GetDouble(247)
                End If
            Next j
            '
        End Sub
        '
        '''<summary>Smooths notches in a trial surface where adjacent segment slopes differ too much.</summary>
        Private Sub SmoothSurfaceTransitions(ByRef s As SurfaceLineModule.SurfaceLine, Optional ByRef DR_Side As Integer = 0)
            If s.Points Is Nothing Then Exit Sub
            Dim N As Integer = s.Points.GetUpperBound(0)
            ' Surfaces with fewer segments than a resource count are left unsmoothed.
            If N < BinaryResources.GetInt(2) Then Exit Sub
            For j = 1 To N - 1
                If Not (j = 0 Or j = N) Then
                    Dim dx1 As Double = s.Points(j).X - s.Points(j - 1).X
                    Dim dy1 As Double = s.Points(j).Y - s.Points(j - 1).Y
                    Dim dx2 As Double = s.Points(j + 1).X - s.Points(j).X
                    Dim dy2 As Double = s.Points(j + 1).Y - s.Points(j).Y
                    ' A segment with zero or negative width is treated as flat, which avoids
                    ' dividing by zero.
                    Dim z1 As Double = If(dx1 > 0.0R, dy1 / dx1, 0.0R)
                    Dim Z2 As Double = If(dx2 > 0.0R, dy2 / dx2, 0.0R)
                    Dim B As Boolean = False
                    ' The allowed change in slope between adjacent segments depends on which part
                    ' of the surface the node lies in. DR_Side mirrors the two parts.
                    If DR_Side <= 0 Then
                        If j >= N / BinaryResources.GetDouble(11) Then
                            B = Math.Abs(z1 - Z2) > BinaryResources.GetDouble(11)
                        Else
                            B = Math.Abs(z1 - Z2) > BinaryResources.GetDouble(15)
                        End If
                    Else
                        If j <= N / BinaryResources.GetDouble(11) Then
                            B = Math.Abs(z1 - Z2) > BinaryResources.GetDouble(11)
                        Else
                            B = Math.Abs(z1 - Z2) > BinaryResources.GetDouble(15)
                        End If
                    End If
                    If B Then
                        ' ri is the sum of the neighbours' Y values divided by a resource value.
                        ' The new Y blends the old Y and ri with two resource weights. The pass
                        ' runs forward, so each node sees its already smoothed predecessor.
                        Dim ri As Double = (s.Points(j - 1).Y + s.Points(j + 1).Y) / BinaryResources.GetDouble(11)
                        s.Points(j).Y = (BinaryResources.GetDouble(155) * s.Points(j).Y) + (BinaryResources.GetDouble(82) * ri)
                    End If
                End If
            Next j
        End Sub
        '
    End Class
End Module
