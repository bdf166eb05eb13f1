Partial Module SlopeStability2


    Partial Public Class SlopeAnalysis


        ''' <summary>
        ''' Initializes the particle swarm optimization swarm. Part of the particles are scaled copies of the
        ''' initial surfaces, the others are copies of the initial or detected surfaces with optional perturbation.
        ''' </summary>
        Private Function InitializePSOSwarm(ByRef method As Integer,
                                           ByRef lem As SummaryTableBuilder.DesignSection,
                                           ByRef sm As SoilCodeDefaults.SoilCodeSet,
                                           ByRef sd As Integer,
                                           ByRef gen As BoringHelpers.Boring,
                                           ByRef ng As List(Of EarthPressure.SoilLayer2),
                                           ByRef ui As SlopeSearchSettings,
                                           ByRef errMsg As Integer,
                                           ByRef nSides As Integer,
                                           ByRef fsOption_FindCritical As Boolean,
                                           ByRef Xi() As Double,
                                           ByRef Yi() As Double,
                                           ByRef hasWaterTable As Boolean,
                                           ByRef ZW_U As Double,
                                           ByRef ZW_d As Double,
                                           ByRef slmthd As FileUtilities.LogFile,
                                           ByRef SoilProfileGenerator As Boolean,
                                           ByRef siteconds As CountryLookup.ProjectModel,
                                           Optional ByRef detectedSurface As SurfaceLineModule.SurfaceLine = Nothing) As Boolean


            Try
                ReDim _particles(CurrentForces.Index2 - 1)


                Dim validParticles As Integer = 0

                'Check for vertical/steep surface first
                Dim vertSurfaceExists As Boolean = HasVerticalOrSteepSurface(Xi, Yi, ui.AUTO_XLmin, ui.AUTO_XRmax, BinaryResources.GetDouble(373))

                'For multiple passes, generate different initial surfaces
                Dim surList As New List(Of SurfaceLineModule.SurfaceLine)


                If Not vertSurfaceExists Then

                    If Not GenerateInitialSurfaces(surList, method, lem, ui, sd, sm, gen, ng, siteconds, Xi, Yi) Then
                        Return False
                    End If
                Else
                    'Generate multiple initial surfaces for steep terrain to set as exploration surfaces
                    Dim n_expl_surf_point As Integer = 10   'We don't generate too many points per surface
                    GenerateExplorationSurfacesForSteepTerrain(ui, lem, method, sd, sm, gen, ng, siteconds, ui.AUTO_nP, surList, n_expl_surf_point, Xi, Yi)

                End If


                If detectedSurface IsNot Nothing Then   'This is the detailed surface obtained in previous pass from the solver
                    Dim sl As New SurfaceLineModule.SurfaceLine
                    detectedSurface.Copy(detectedSurface, sl)
                    surList.Insert(0, sl)
                End If


                Dim n_iter_initial As Integer = CurrentForces.Index2 * BinaryResources.GetDouble(1)  'Specifies number of scaled particles
                Dim remaining_i As Integer = CurrentForces.Index2 - n_iter_initial 'Represents number of particles copied from the initial surfaces

                'Initialize population
                For i As Integer = 0 To CurrentForces.Index2 - 1

                    'Initialize particle of the swarm
                    _particles(i) = New Particle
                    _particles(i).StartIndex = i
                    _particles(i).BestFactorOfSafety = BinaryResources.GetDouble(320)
                    _particles(i).FactorOfSafety = BinaryResources.GetDouble(320)
                    _particles(i).IsValid = False
                    _particles(i).StagnationCount = 0
                    _particles(i).OwnerSolver = New SlopeAnalysis()   'Each particle of the swarm is assigned sub-classes of current and local solution!
                    _particles(i).BestSolver = New SlopeAnalysis()
                    _particles(i).OwnerSolver.HasResult = False
                    _particles(i).BestSolver.HasResult = False

                    'Create initial surface for each particle
                    If i >= remaining_i Then 'This part generates particles by scale transformation of the initial surfaces

                        _particles(i).IsClosed = True

                        Dim r As Double = (i - remaining_i) / (n_iter_initial - 1)
                        _particles(i).ScaleFactor = BinaryResources.GetDouble(248) + r * BinaryResources.GetDouble(16)

                        _particles(i).ScaleVelocity = (_random.NextDouble - BinaryResources.GetDouble(17)) * BinaryResources.GetDouble(456)

                        Dim ssf As Integer = i Mod surList.Count
                        _particles(i).Reference = New SurfaceLineModule.SurfaceLine

                        surList(ssf).Copy(surList(ssf), _particles(i).Reference)

                        _particles(i).Surface = New SurfaceLineModule.SurfaceLine
                        ApplyScaleTransformation(_particles(i).Reference, _particles(i).Surface,
                                                 _particles(i).ScaleFactor, sd, Xi, Yi)
                    Else 'This part copies the detected or initial surfaces, with optional perturbation
                        _particles(i).IsClosed = False
                        _particles(i).ScaleFactor = BinaryResources.GetDouble(9)

                        Dim useDetected As Boolean = False  'To copy the detected surface instead of an initial one
                        Dim pert_ins As Double = BinaryResources.GetDouble(16)  'To control the level of perturbation


                        If detectedSurface IsNot Nothing Then

                            If i = 0 Then
                                useDetected = True
                                pert_ins = BinaryResources.GetDouble(8)
                            ElseIf i <= 2 Then
                                useDetected = True
                                pert_ins = BinaryResources.GetDouble(69) + (i - 1) * BinaryResources.GetDouble(134)
                            Else
                                useDetected = False
                                pert_ins = BinaryResources.GetDouble(16) + ((i Mod 3) * BinaryResources.GetDouble(69))
                            End If

                        End If


                        _particles(i).Surface = New SurfaceLineModule.SurfaceLine


                        If useDetected Then

                            detectedSurface.Copy(detectedSurface, _particles(i).Surface)

                        Else

                            surList(i Mod surList.Count).Copy(surList(i Mod surList.Count), _particles(i).Surface)

                        End If

                        If pert_ins > BinaryResources.GetDouble(8) Then
                            ApplyMicroPerturbation(_particles(i).Surface, ui, Xi, Yi, pert_ins, sd)
                        End If

                    End If

                    InitializeParticleVelocity(_particles(i), ui)

                    _particles(i).BestSurface = New SurfaceLineModule.SurfaceLine()
                    _particles(i).Surface.Copy(_particles(i).Surface, _particles(i).BestSurface)

                    InitializeParticleSearchSet(_particles(i), method, lem, sm, sd, gen, ng, ui, errMsg, nSides,
                                                fsOption_FindCritical, Xi, Yi, hasWaterTable, ZW_U, ZW_d)

                    'Evaluate the fitness of the particle
                    EvaluateParticle(_particles(i), method, lem, sm, sd, gen, ng, ui, errMsg, nSides, fsOption_FindCritical,
                                     Xi, Yi, hasWaterTable, ZW_U, ZW_d, slmthd, SoilProfileGenerator, siteconds)

                    If _particles(i).IsValid Then
                        validParticles += 1
                        'For initial particles, we need to put the current surface as his best surface to be consistent

                        _particles(i).BestFactorOfSafety = _particles(i).FactorOfSafety
                        _particles(i).BestSolver = CType(_particles(i).OwnerSolver.MemberwiseClone(), SlopeAnalysis)
                    End If

                Next

                Return validParticles >= Math.Max(1, CurrentForces.Index2 \ 10)

            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Scales a surface line about its first or last point (depending on the slip direction) and repairs the result.
        ''' </summary>
        Public Sub ApplyScaleTransformation(ByRef source As SurfaceLineModule.SurfaceLine,
                                            ByRef target As SurfaceLineModule.SurfaceLine,
                                            ByRef scaleFactor As Double,
                                            ByRef sd As Integer,
                                            ByRef Xi() As Double,
                                            ByRef Yi() As Double)

            If source.Points IsNot Nothing Then

                Dim jg As Integer = source.Points.GetUpperBound(0)
                target = New SurfaceLineModule.SurfaceLine
                target.Points = New GraphDrawing2.DataPoint(jg) {}

                Dim pivotIndex As Integer
                Dim pivotX, pivotY As Double

                If sd <= 0 Then
                    pivotIndex = 0
                    pivotX = source.Points(0).X
                    pivotY = source.Points(0).Y
                Else
                    pivotIndex = jg
                    pivotX = source.Points(jg).X
                    pivotY = source.Points(jg).Y
                End If

                For i As Integer = 0 To jg
                    target.Points(i) = New GraphDrawing2.DataPoint
                    If i = pivotIndex Then
                        target.Points(i).X = source.Points(i).X
                        target.Points(i).Y = source.Points(i).Y
                    Else
                        Dim dx As Double = source.Points(i).X - pivotX
                        Dim dy As Double = source.Points(i).Y - pivotY
                        target.Points(i).X = pivotX + dx * scaleFactor
                        target.Points(i).Y = pivotY + dy * scaleFactor
                    End If
                Next

                ValidateAndRepairSurface(target, Xi, Yi, sd)

            End If

        End Sub

        ''' <summary>
        ''' Analyzes slope stability using a Particle Swarm Optimization (PSO) approach,
        ''' evaluating the particles of the swarm in parallel. PSO is a population-based
        ''' stochastic optimization technique inspired by social behavior patterns like bird flocking
        ''' (Kennedy and Eberhart 1995; Poli et al. 2007).
        ''' 
        ''' An initial slip surface is first located from the slope limits. If this initial surface is valid,
        ''' the particle swarm is initialized with it. In each iteration, particles update their velocity and
        ''' position, the swarm is evaluated and the best solutions are updated. The process continues
        ''' until convergence or until the maximum number of epochs is reached, followed by a local refinement search.
        ''' </summary>
        ''' <param name="method">Analysis method (integer code), also shown as the phase number</param>
        ''' <param name="lem">Design section</param>
        ''' <param name="sm">Soil code set</param>
        ''' <param name="sd">Slip direction</param>
        ''' <param name="gen">General analysis settings</param>
        ''' <param name="ng">Soil layers</param>
        ''' <param name="ui">Slope search settings</param>
        ''' <param name="errMsg">Error message reference</param>
        ''' <param name="zz">Slip point grid</param>
        ''' <param name="minSc">Analysis that receives the final results</param>
        ''' <param name="txtBox">Text box for outputting status messages</param>
        ''' <param name="nSides">Number of sides to analyze</param>
        ''' <param name="check1Pass">Whether to perform first pass check</param>
        ''' <param name="Xi">Array of X coordinates of the slope surface</param>
        ''' <param name="Yi">Array of Y coordinates of the slope surface</param>
        ''' <param name="hasWaterTable">Whether water table is present</param>
        ''' <param name="ZW_U">Upper water elevation</param>
        ''' <param name="ZW_d">Lower water elevation</param>
        ''' <param name="linkedForm">Form that shows the best solution</param>
        ''' <param name="slmthd">Log file</param>
        ''' <param name="SoilProfileGenerator">Soil profile generator flag</param>
        ''' <param name="siteconds">Project model</param>
        Public Sub AnalyzeSlopeStabilityPSO_Enhanced(
            ByRef method As Integer,
            ByRef lem As SummaryTableBuilder.DesignSection,
            ByRef sm As SoilCodeDefaults.SoilCodeSet,
            ByRef sd As Integer,
            ByRef gen As BoringHelpers.Boring,
            ByRef ng As List(Of EarthPressure.SoilLayer2),
            ByRef ui As SlopeSearchSettings,
            ByRef errMsg As Integer,
            ByRef zz(,) As SlipPoint,
            ByRef minSc As SlopeAnalysis,
            ByRef txtBox As TextBox,
            ByRef nSides As Integer,
            ByRef check1Pass As Boolean,
            ByRef Xi() As Double,
            ByRef Yi() As Double,
            ByRef hasWaterTable As Boolean,
            ByRef ZW_U As Double,
            ByRef ZW_d As Double,
            ByRef linkedForm As HelixPile.FormMainNew,
            ByRef slmthd As FileUtilities.LogFile,
            ByRef SoilProfileGenerator As Boolean,
            ByRef siteconds As CountryLookup.ProjectModel)


            StatusText = ""
            Dim _beginTime As DateTime = Now
            DR_Side = sd
            Dim txt As String

            Try

                'First we Initialize the parameters of the swarm search process:
                InitializePSOParameters(ui)


                txt = "Phase #" & method & ") Encountered with non-circular surface sliding! Finding the combination of critical sub-surfaces..."
                UnitConversions.Update_TXTbox(txtBox, txt)


                Dim vertSurfaceExists As Boolean = HasVerticalOrSteepSurface(Xi, Yi, ui.AUTO_XLmin, ui.AUTO_XRmax, BinaryResources.GetDouble(373))


                Dim surf As SurfaceLineModule.SurfaceLine = FindInitialSlopeSurfaceFromLimits(method, lem, sm, sd, gen, ng, ui, errMsg, nSides,
                    check1Pass, Xi, Yi, hasWaterTable, ZW_U, ZW_d, slmthd, SoilProfileGenerator, siteconds, txtBox, vertSurfaceExists)


                If surf IsNot Nothing Then

                    _activeSurface = New SurfaceLineModule.SurfaceLine
                    surf.Copy(surf, _activeSurface)

                    'Evaluate the initial surface
                    Dim TempSolution As New SlopeAnalysis()
                    Dim gridPoint As SlipPoint = Nothing
                    Dim depthLimit As Double = BinaryResources.GetDouble(8)
                    Dim entryPoint As GraphDrawing2.DataPoint = Nothing
                    Dim exitPoint As GraphDrawing2.DataPoint = Nothing
                    Dim areaActive As Double = ui.A_act
                    Dim areaPassive As Double = ui.PassiveArea
                    Dim Bishop_FND As Boolean = False
                    Dim refPoint As GraphDrawing2.DataPoint = Nothing
                    Dim useFixedExit As Boolean = False

                    If TempSolution.AnalyzeSlopeStabilityCase(method, lem, sm, sd, gen, ng, ui, gridPoint, depthLimit, errMsg, nSides,
                                                              Xi, Yi, check1Pass, entryPoint, exitPoint, areaActive, areaPassive, surf,
                                                              hasWaterTable, ZW_U, ZW_d, BinaryResources.GetDouble(9), Bishop_FND, refPoint, useFixedExit, True,
                                                              slmthd, SoilProfileGenerator, siteconds.Walls, siteconds) >= 0 AndAlso TempSolution.HasResult Then

                        LastFactorOfSafety = TempSolution.FactorOfSafety
                        ChildAnalysis = CType(TempSolution.MemberwiseClone(), SlopeAnalysis)

                        txt = "Surface is found with initial FOS = " & Math.Round(LastFactorOfSafety, 4).ToString
                        UnitConversions.Update_TXTbox(txtBox, txt)

                    Else

                        surf = Nothing

                    End If

                End If


                'Initialize the PSO swarm
                If Not InitializePSOSwarm(method, lem, sm, sd, gen, ng, ui, errMsg, nSides,
                                          check1Pass, Xi, Yi, hasWaterTable, ZW_U, ZW_d, slmthd, SoilProfileGenerator, siteconds, surf) Then

                    txt = "Phase #" & method & ") Failed to initialize valid PSO swarm."
                    UnitConversions.Update_TXTbox(txtBox, txt)
                    Exit Sub

                End If

                txt = "Phase #" & method & ") PSO initialization complete. Swarm size: " & CurrentForces.Index2

                If surf IsNot Nothing Then
                    txt = txt & " Critical surface sliding! Using PSO algorithm, FOS = " & Math.Round(LastFactorOfSafety, 4).ToString & ")"
                End If

                UnitConversions.Update_TXTbox(txtBox, txt)

                'Evaluate the initial swarm in parallel
                EvaluateSwarmParallel(method, lem, sm, sd, gen, ng, ui, errMsg, nSides,
                                      check1Pass, Xi, Yi, hasWaterTable, ZW_U, ZW_d, slmthd, SoilProfileGenerator, siteconds)


                ' Update the global best solution
                UpdateBestSolutions()

                ' Calculate statistics
                CalculatePSOStatistics()

                If CurrentLoads.Misses = 0 Then

                    txt = "Phase #" & method & ") Error escaping from NaN error values of FOS during detection of the potential critical post-sliding systems!"
                    UnitConversions.Update_TXTbox(txtBox, txt)

                    Exit Sub

                End If


                ' Main PSO loop
                For i As Integer = 1 To CurrentForces.Offset

                    CurrentLoads.Sequence = i

                    ' Update particles (skip the first iteration as we've already evaluated the initial population)
                    If i > 1 Then
                        UpdateSwarmVelocitiesAndPositions(i, Xi, Yi, ui)
                    End If


                    ' Evaluate swarm in parallel
                    EvaluateSwarmParallel(method, lem, sm, sd, gen, ng, ui, errMsg, nSides,
                                          check1Pass, Xi, Yi, hasWaterTable, ZW_U, ZW_d, slmthd, SoilProfileGenerator, siteconds)


                    ' Update the global best solution
                    UpdateBestSolutions()

                    ' Calculate statistics
                    CalculatePSOStatistics()

                    ' Update UI every 5 iterations
                    If i Mod 5 = 0 Or i = 1 Then

                        txt = "Iteration: " & i & " of " & CurrentForces.Offset &
                            ", Best FOS: " & Math.Round(CurrentLoads.Elapsed, 4) &
                            Math.Round(CurrentLoads.Average, 4) &
                            ", Valid particles: " & CurrentLoads.Misses & " of " & CurrentForces.Index2

                        UnitConversions.Update_TXTbox(txtBox, txt)

                        ' Update linked form if available
                        If linkedForm IsNot Nothing Then
                            DisplayBestSolution(linkedForm)
                            linkedForm.Refresh()

                        End If

                    End If


                    If CurrentForces.IsSet Then UpdateAdaptiveParameters(i)


                    If CheckConvergence() Then
                        txt = "Converged after " & i
                        UnitConversions.Update_TXTbox(txtBox, txt)
                        Exit For
                    End If

                    If i Mod 10 = 0 Then
                        MaintainSwarmDiversity()
                    End If

                Next

                'The best FOS from the PSO to compare with the local refined search
                Dim bestIniFOS As Double = LastFactorOfSafety

                txt = "Starting local refinement search process..."
                UnitConversions.Update_TXTbox(txtBox, txt)

                Dim fos_local As Double = LocalRefinementSearch(method, lem, sm, sd, gen, ng, ui, errMsg, nSides,
                     check1Pass, Xi, Yi, hasWaterTable, ZW_U, ZW_d, slmthd, SoilProfileGenerator, siteconds)


                'Check if local search found a better solution
                If fos_local < bestIniFOS Then
                    Dim improvement As Double = bestIniFOS - fos_local
                    txt = "Local refinement improved FOS from " & Math.Round(bestIniFOS, 4).ToString &
                         " to " & Math.Round(fos_local, 4).ToString &
                         " (improvement: " & Math.Round(improvement, 4).ToString & ")"
                    UnitConversions.Update_TXTbox(txtBox, txt)

                Else
                    txt = "Local refinement did not improve the initial FOS: " & Math.Round(bestIniFOS, 4).ToString
                    UnitConversions.Update_TXTbox(txtBox, txt)

                End If


                ' Finalize results with best surface found
                FinalizePSOResults(minSc, method, lem, ui)


                ' Record analysis time
                CurrentLoads.Duration = Now - _beginTime

                ' Show final results
                txt = "Analysis completed with Final FOS: " & Math.Round(LastFactorOfSafety, 4) &
                   ", in " & Math.Round(CurrentLoads.Duration.TotalSeconds, 1) & " seconds. "
                UnitConversions.Update_TXTbox(txtBox, txt)



            Catch ex As Exception

                txt = "Error in PSO analysis: " & ex.Message
                UnitConversions.Update_TXTbox(txtBox, txt)

            End Try

        End Sub

        ''' <summary>
        ''' Evaluates a single candidate surface during PSO search
        ''' </summary>

        ''' <summary>
        ''' After an evaluation: a particle whose factor (FactorOfSafety) is below its own best (BestFactorOfSafety) takes
        ''' it as its best, with its surface (BestSurface) and solver (BestSolver), and its
        ''' stagnation count (StagnationCount) restarts; otherwise the count grows. The lowest best of the
        ''' swarm becomes the global one (LastFactorOfSafety, _activeSurface, ParentAnalysis).
        ''' </summary>
        Private Sub UpdateBestSolutions()
            For i As Integer = 0 To CurrentForces.Index2 - 1
                If Not _particles(i).IsValid Then Continue For
                If _particles(i).FactorOfSafety < _particles(i).BestFactorOfSafety Then
                    _particles(i).BestFactorOfSafety = _particles(i).FactorOfSafety
                    _particles(i).BestSurface = New SurfaceLineModule.SurfaceLine()
                    _particles(i).Surface.Copy(_particles(i).Surface, _particles(i).BestSurface)
                    If _particles(i).OwnerSolver IsNot Nothing Then _particles(i).BestSolver = CType(_particles(i).OwnerSolver.MemberwiseClone(), SlopeAnalysis)
                    _particles(i).StagnationCount = 0
                Else
                    _particles(i).StagnationCount += 1
                End If
                If _particles(i).BestFactorOfSafety < LastFactorOfSafety Then
                    LastFactorOfSafety = _particles(i).BestFactorOfSafety
                    _activeSurface = New SurfaceLineModule.SurfaceLine()
                    _particles(i).BestSurface.Copy(_particles(i).BestSurface, _activeSurface)
                    If _particles(i).BestSolver IsNot Nothing AndAlso _particles(i).BestSolver.HasResult Then ParentAnalysis = CType(_particles(i).BestSolver.MemberwiseClone(), SlopeAnalysis)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Swarm statistics of the last evaluation: valid particles (Misses), the best factor
        ''' (Elapsed), the mean factor of the valid ones (Average), the diversity (Minimum) and the
        ''' particles within the convergence tolerance of the best (Hits).
        ''' </summary>
        Private Sub CalculatePSOStatistics()
            Dim valid As Integer = 0, hits As Integer = 0
            Dim sum As Double = 0
            For i As Integer = 0 To CurrentForces.Index2 - 1
                If Not _particles(i).IsValid Then Continue For
                valid += 1
                sum += _particles(i).FactorOfSafety
                If Math.Abs(_particles(i).FactorOfSafety - LastFactorOfSafety) < CurrentForces.Value Then hits += 1
            Next
            CurrentLoads.Misses = valid
            CurrentLoads.Hits = hits
            CurrentLoads.Elapsed = LastFactorOfSafety
            CurrentLoads.Average = If(valid > 0, sum / valid, 0)
            CurrentLoads.Minimum = CalculateSwarmDiversity()
        End Sub

        ''' <summary>
        ''' Pattern search around the global best surface: each node in turn is moved up and down
        ''' (the end nodes along X) by a step, a move kept when the surface still meets the angle
        ''' limits and gives a lower factor; the step starts at 2 % of the surface's width and is
        ''' halved after a pass without improvement, four times. Returns the best factor found.
        ''' </summary>
        Private Function LocalRefinementSearch(ByRef method As Integer, ByRef lem As SummaryTableBuilder.DesignSection, ByRef sm As SoilCodeDefaults.SoilCodeSet, ByRef sd As Integer,
                                               ByRef gen As BoringHelpers.Boring, ByRef ng As List(Of EarthPressure.SoilLayer2), ByRef ui As SlopeSearchSettings, ByRef errMsg As Integer,
                                               ByRef nSides As Integer, ByRef check1Pass As Boolean, ByRef Xi() As Double, ByRef Yi() As Double, ByRef hasWaterTable As Boolean,
                                               ByRef ZW_U As Double, ByRef ZW_d As Double, ByRef slmthd As FileUtilities.LogFile, ByRef SoilProfileGenerator As Boolean,
                                               ByRef siteconds As CountryLookup.ProjectModel) As Double
            If _activeSurface Is Nothing OrElse _activeSurface.Points Is Nothing Then Return LastFactorOfSafety
            Dim best As New SurfaceLineModule.SurfaceLine()
            _activeSurface.Copy(_activeSurface, best)
            Dim n As Integer = best.Points.GetUpperBound(0)
            Dim stepSize As Double = 0.02 * Math.Abs(best.Points(n).X - best.Points(0).X)
            For pass As Integer = 1 To 4
                Dim improved As Boolean = True
                Do While improved
                    improved = False
                    For j As Integer = 0 To n
                        For Each dirSign As Integer In New Integer() {1, -1}
                            Dim trial As New SurfaceLineModule.SurfaceLine()
                            best.Copy(best, trial)
                            If j = 0 Or j = n Then
                                trial.Points(j).X += dirSign * stepSize
                            Else
                                trial.Points(j).Y += dirSign * stepSize
                            End If
                            If Not SlopeSurfaceMeetsAngleLimitCriteria(trial, Xi, Yi, ui) Then Continue For
                            Dim fos As Double = EvaluateSingleSurface(trial, method, lem, sm, sd, gen, ng, ui, errMsg, nSides, check1Pass, Xi, Yi, hasWaterTable, ZW_U, ZW_d, slmthd, SoilProfileGenerator, siteconds)
                            If fos < LastFactorOfSafety Then
                                LastFactorOfSafety = fos
                                best = trial
                                improved = True
                                Exit For
                            End If
                        Next
                    Next
                Loop
                stepSize /= 2
            Next
            _activeSurface = best
            Return LastFactorOfSafety
        End Function

        ''' <summary>
        ''' Holds the search inputs for Parallel.For, which hands the delegate only the particle
        ''' index: each index evaluates that particle of the solver's swarm.
        ''' </summary>
        Private Class ParallelSwarmWorker
            Public Solver As SlopeAnalysis
            Public ParticleIndex As Integer
            Public Geometry As SummaryTableBuilder.DesignSection
            Public Material As SoilCodeDefaults.SoilCodeSet
            Public [Step] As Integer
            Public Boundary As BoringHelpers.Boring
            Public Contacts As List(Of EarthPressure.SoilLayer2)
            Public Config As SlopeSearchSettings
            Public RowIndex As Integer
            Public ColumnIndex As Integer
            Public IsConverged As Boolean
            Public Residuals As Double()
            Public Corrections As Double()
            Public IsBroken As Boolean
            Public Tolerance As Double
            Public Damping As Double
            Public Soil As FileUtilities.LogFile
            Public IsDrained As Boolean
            Public Support As CountryLookup.ProjectModel

            Public Sub EvaluateParticleAt(ByVal i As Integer)
                Solver.EvaluateParticle(Solver._particles(i), ParticleIndex, Geometry, Material, [Step], Boundary, Contacts, Config, RowIndex, ColumnIndex, IsConverged,
                                        Residuals, Corrections, IsBroken, Tolerance, Damping, Soil, IsDrained, Support)
            End Sub
        End Class

        Private Function EvaluateSingleSurface(ByRef surf As SurfaceLineModule.SurfaceLine,
                                               ByRef method As Integer,
                                               ByRef lem As SummaryTableBuilder.DesignSection,
                                               ByRef sm As SoilCodeDefaults.SoilCodeSet,
                                               ByRef sd As Integer,
                                               ByRef gen As BoringHelpers.Boring,
                                               ByRef ng As List(Of EarthPressure.SoilLayer2),
                                               ByRef ui As SlopeSearchSettings,
                                               ByRef errMsg As Integer,
                                               ByRef nSides As Integer,
                                               ByRef check1Pass As Boolean,
                                               ByRef Xi() As Double,
                                               ByRef Yi() As Double,
                                               ByRef hasWaterTable As Boolean,
                                               ByRef ZW_U As Double,
                                               ByRef ZW_d As Double,
                                               ByRef slmthd As FileUtilities.LogFile,
                                               ByRef SoilProfileGenerator As Boolean,
                                               ByRef siteconds As CountryLookup.ProjectModel) As Double
            Try

                ' Evaluate the surface
                Dim TempSolution As New SlopeAnalysis()
                Dim gridPoint As SlipPoint = Nothing
                Dim depthLimit As Double = BinaryResources.GetDouble(8)
                Dim entryPoint As GraphDrawing2.DataPoint = Nothing
                Dim exitPoint As GraphDrawing2.DataPoint = Nothing
                Dim areaActive As Double = ui.A_act
                Dim areaPassive As Double = ui.PassiveArea
                Dim Bishop_FND As Boolean = False
                Dim refPoint As GraphDrawing2.DataPoint = Nothing
                Dim useFixedExit As Boolean = False

                If TempSolution.AnalyzeSlopeStabilityCase(method, lem, sm, sd, gen, ng, ui, gridPoint, depthLimit, errMsg, nSides,
                                                          Xi, Yi, check1Pass, entryPoint, exitPoint, areaActive, areaPassive, surf,
                                                          hasWaterTable, ZW_U, ZW_d, BinaryResources.GetDouble(9), Bishop_FND, refPoint, useFixedExit, True,
                                                          slmthd, SoilProfileGenerator, siteconds.Walls, siteconds) >= 0 AndAlso TempSolution.HasResult AndAlso
                   TempSolution.FactorOfSafety > BinaryResources.GetDouble(17) AndAlso TempSolution.FactorOfSafety < BinaryResources.GetDouble(85) Then
                    ' Update critical surface if better
                    If TempSolution.FactorOfSafety < LastFactorOfSafety Then
                        ParentAnalysis = CType(TempSolution.MemberwiseClone, SlopeAnalysis)
                        ChildAnalysis = CType(TempSolution.MemberwiseClone, SlopeAnalysis)
                    End If
                    Return TempSolution.FactorOfSafety
                Else
                    Return BinaryResources.GetDouble(3)
                End If

            Catch ex As Exception
                Return BinaryResources.GetDouble(3)
            End Try
        End Function


        ''' <summary>
        ''' Applies random micro-perturbation to the inner points of a surface line
        ''' </summary>
        ''' <param name="sl">Surface line to perturb</param>
        ''' <param name="ui">Settings object containing parameters</param>
        ''' <param name="perturbationScale">Scale factor for perturbation</param>

        Public Sub ApplyMicroPerturbation(ByRef sl As SurfaceLineModule.SurfaceLine,
                                          ByRef ui As SlopeSearchSettings,
                                          ByRef Xi() As Double,
                                          ByRef Yi() As Double,
                                          ByRef perturbationScale As Double,
                                          Optional ByRef it As Integer = 0)

            If sl.Points Is Nothing Then Return

            Dim rnd As New Random()

            'temporary storage for the original surface line
            Dim tmp_sl As New SurfaceLineModule.SurfaceLine

            sl.Copy(sl, tmp_sl)



            ' Apply micro-perturbation to the surface
            Dim jg As Integer = sl.Points.GetUpperBound(0)
            Dim perturbMetricScale As Double = If(ui.AUTO_DXi <> BinaryResources.GetDouble(8), ui.AUTO_DXi * perturbationScale, BinaryResources.GetDouble(17) * perturbationScale)

            ' Horizontal spacing of the points
            Dim layerPts(jg) As Double
            Dim i, jg_1 As Integer
            Dim perturbIntensity, _DX_i, _DX_j, fr_x, fr_y, sl_factor, sr_factor As Double

            For i = 1 To jg
                layerPts(i) = sl.Points(i).X - sl.Points(i - 1).X
            Next

            jg_1 = jg - 1

            For i = 1 To jg_1

                ' Determine the perturbation intensity for the part of the surface
                perturbIntensity = BinaryResources.GetDouble(9)

                If it <= 0 Then
                    If i > jg / BinaryResources.GetDouble(11) Then
                        perturbIntensity = BinaryResources.GetDouble(239)
                    ElseIf i >= jg / BinaryResources.GetDouble(43) AndAlso i <= 2 * jg / BinaryResources.GetDouble(43) Then
                        perturbIntensity = BinaryResources.GetDouble(4)
                    End If

                Else
                    If i <= jg / BinaryResources.GetDouble(11) Then
                        perturbIntensity = BinaryResources.GetDouble(239)
                    ElseIf i >= jg / BinaryResources.GetDouble(43) AndAlso i <= 2 * jg / BinaryResources.GetDouble(43) Then
                        perturbIntensity = BinaryResources.GetDouble(4)
                    End If

                End If

                _DX_i = perturbMetricScale * perturbIntensity * BinaryResources.GetDouble(828)
                _DX_j = perturbMetricScale * perturbIntensity * BinaryResources.GetDouble(247)
                'perturbation in the x and y direction
                fr_x = (rnd.NextDouble - BinaryResources.GetDouble(17)) * _DX_i

                sl_factor = layerPts(i) + fr_x

                sr_factor = If(i < jg, layerPts(i + 1) - fr_x, BinaryResources.GetDouble(9))

                If sl_factor >= BinaryResources.GetDouble(9) AndAlso sr_factor >= BinaryResources.GetDouble(9) Then

                    ' Apply the horizontal perturbation only if the point order is kept
                    sl.Points(i).X += fr_x

                End If

                fr_y = (rnd.NextDouble - BinaryResources.GetDouble(17)) * _DX_j


                sl.Points(i).Y += fr_y

            Next

            ' Ensure surface remains within valid bounds
            ValidateAndRepairSurface(sl, Xi, Yi, it)

            If Not IsSurfaceGeometryReasonable(sl, it) Then
                tmp_sl.Copy(tmp_sl, sl)
            End If

        End Sub


    End Class


End Module
