Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Searches for the critical slip surface with a cuckoo-search loop. It builds a population
        ''' of nests, which are trial surfaces, and scores each one with AnalyzeSlopeStabilityCase.
        ''' Each generation moves the nests with Levy-flight or crossover steps, replaces part of
        ''' the lower-ranked nests, and stops on stagnation or at AUTO_INum generations. The best
        ''' surface is then re-analysed and its results are copied into SlopeStabilityResults and
        ''' Design. Every evaluation reports through Me's HasResult, FactorOfSafety and Slices, so
        ''' those reads must stay directly after the call they belong to.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityCuckooSearch(ByRef CURRENT_SRF_ID As Integer, ByRef Design As SummaryTableBuilder.DesignSection, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef DR_SIDE_ID As Integer, ByRef BL As BoringHelpers.Boring, ByRef DsSliceList As List(Of EarthPressure.SoilLayer2), ByRef AUTO_PARAMETERS As SlopeSearchSettings, ByRef intTotIterations As Integer, ByRef bSliceArray(,) As SlipPoint, ByRef SlopeStabilityResults As SlopeAnalysis, ByRef txtbox As TextBox, ByRef INTN_NUM As Integer, ByRef TIME_TO_STOP As Boolean, ByRef XDist() As Double, ByRef YDist() As Double, ByRef SLICELAYERS_EXIST As Boolean, ByRef XL As Double, ByRef XR As Double, ByRef frmMAIN As HelixPile.FormMainNew, ByRef LogData As FileUtilities.LogFile, ByRef b_UpdateTXT As Boolean, ByRef Project As CountryLookup.ProjectModel)

            Dim ENFORCE_QSC As Boolean

            Dim Fsec As Double

            Me.StatusText = TextDecoder.Decode("", 63027)

            ' Passed to BaseSliceChecksAreProper at every scoring step, so it controls how strict
            ' the slice acceptance test is for the whole search.
            Dim SLICE_CHECK_FLAG As Boolean = CBool(BinaryResources.GetInt(0))

            Dim MSG As String

            Dim AUTO_CS As New SurfaceLineModule.SurfaceLine

            ' AUTO_HS_Fs and AUTO_HS_Fp are read once from the settings and handed unchanged to
            ' every AnalyzeSlopeStabilityCase call below.
            Dim AUTO_HS_Fs As Double = AUTO_PARAMETERS.A_act

            Dim AUTO_HS_Fp As Double = AUTO_PARAMETERS.PassiveArea

            Dim AUTO_UP_PT As New GraphDrawing2.DataPoint

            Dim AUTO_UP_ENTRY As Boolean = CBool(BinaryResources.GetInt(1))

            Dim AUTO_0_SRF As SlipPoint = Nothing

            Dim AUTO_TL_PT1 As New GraphDrawing2.DataPoint

            Dim AUTO_TL_PT2 As New GraphDrawing2.DataPoint

            'Population Size
            Dim AUTO_nh As Integer = BinaryResources.GetInt(80)
            'Iterations
            Dim AUTO_INum As Integer = CInt(Math.Max(BinaryResources.GetDouble(137), AUTO_PARAMETERS.AUTO_MaxIter * BinaryResources.GetDouble(83)))

            'Switching Probability (Pa)
            Dim AUTO_SProb As Double = BinaryResources.GetDouble(1)

            'Initial Step Size - Levy Flight
            Dim lambda As Double = BinaryResources.GetDouble(17)
            'Minimum Step Size
            Dim AUTO_MIN_LEVY_STEP As Double = BinaryResources.GetDouble(241)
            'Step Reduction Factor
            Dim AUTO_STEP_REDUCTION As Double = BinaryResources.GetDouble(51)
            'Number of Deep Search Flight Iterations

            Dim AUTO_DS_ITER As Integer = BinaryResources.GetInt(2)

            ' kx and ky are direction tables filled by AUTO_SetDirectionVectors. They are passed
            ' to every AUTO_MovePoints call, where ITMP-style random indices choose an entry.
            Dim kx(BinaryResources.GetInt(20) - 1) As Integer

            Dim ky(BinaryResources.GetInt(20) - 1) As Integer

            AUTO_SetDirectionVectors(kx, ky)

            ' The slice-check tolerance is the configured ForceTolerance divided by a resource
            ' divisor, but never below a resource floor, so a very small setting cannot make every
            ' slice check fail.
            Dim AUTO_FS_TOL As Double = Math.Max(AUTO_PARAMETERS.ForceTolerance / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))

            ' AUTO_CS_n holds the current nests and AUTO_FSCS_n their scores; the two arrays are
            ' kept aligned by index.
            Dim AUTO_CS_n() As SurfaceLineModule.SurfaceLine

            Dim AUTO_FSCS_n() As Double

            ' AUTO_nSurfaces and AUTO_FScs hold the per-generation trial surfaces and their scores
            ' before the greedy comparison against the matching nest.
            Dim AUTO_nSurfaces() As SurfaceLineModule.SurfaceLine

            Dim AUTO_FScs() As Double

            ' LuckyNest and LuckyNestFS form the elite pool, sized by AUTO_DS_ITER and refilled by
            ' UpdateElitePopulation from the best-ranked nests.
            Dim LuckyNest() As SurfaceLineModule.SurfaceLine

            Dim LuckyNestFS() As Double

            ' Counts generations with negligible improvement. It is fed to
            ' UpdateAdaptiveParameters as num_deep_search_iterations and reset whenever the best
            ' FS moves.
            Dim AUTO_DR_ITER As Integer = BinaryResources.GetInt(1)

            ' Toggled by UpdateAdaptiveParameters. It switches on the downward Y bias in
            ' PerformHybridCrossoverFlight and the ground-pull adjustment in
            ' PerformEnhancedConstrainedLevyFlight.
            Dim AUTO_ADAPTIVE_SEARCH As Boolean = CBool(BinaryResources.GetInt(1))

            ' Running global best FS. It starts at the resource-320 value, which the code also
            ' writes for every failed or rejected evaluation and tests against at the end to
            ' decide whether any valid surface was found.
            Dim AUTO_FScs_DR As Double = BinaryResources.GetDouble(320)

            ' Running global best surface; it is updated together with AUTO_FScs_DR.
            Dim AUTO_CS_DR As New SurfaceLineModule.SurfaceLine

            Dim AUTO_DR_APPLIED As Boolean = CBool(BinaryResources.GetInt(1))

            ' UP_PT and TL_PT1 take the block start and end points, ordered so UP_PT has the
            ' smaller X; e.g. start (40,10) and end (5,2) give UP_PT (5,2) and TL_PT1 (40,10).
            AUTO_UP_PT.X = AUTO_PARAMETERS.BlockPointStart.X

            AUTO_UP_PT.Y = AUTO_PARAMETERS.BlockPointStart.Y

            AUTO_TL_PT1.X = AUTO_PARAMETERS.BlockPointEnd.X

            AUTO_TL_PT1.Y = AUTO_PARAMETERS.BlockPointEnd.Y

            If AUTO_PARAMETERS.BlockPointEnd.X < AUTO_PARAMETERS.BlockPointStart.X Then

                AUTO_TL_PT1.X = AUTO_PARAMETERS.BlockPointStart.X

                AUTO_TL_PT1.Y = AUTO_PARAMETERS.BlockPointStart.Y

                AUTO_UP_PT.X = AUTO_PARAMETERS.BlockPointEnd.X

                AUTO_UP_PT.Y = AUTO_PARAMETERS.BlockPointEnd.Y

            End If

            ' The two GetInt(0) terms cancel, so each population array gets upper bound AUTO_nh -
            ' 1, i.e. AUTO_nh entries.
            ReDim AUTO_CS_n(AUTO_nh - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

            ReDim AUTO_FSCS_n(AUTO_nh - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

            ReDim AUTO_nSurfaces(AUTO_nh - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

            ReDim AUTO_FScs(AUTO_nh - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

            ' The elite arrays likewise get AUTO_DS_ITER entries.
            ReDim LuckyNest(AUTO_DS_ITER - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

            ReDim LuckyNestFS(AUTO_DS_ITER - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

            ' When the stage is flagged for deep search, a surface derived from its stored
            ' MainSurfaceLine is scored first so it can seed the population and set the initial
            ' best.
            If Design.Walls(BinaryResources.GetInt(1)).Stages(CURRENT_SRF_ID).DEEP_SEARCH Then

                'Update elite population with deep search solution

                Dim DS_SURFACE As SurfaceLineModule.SurfaceLine = GenerateSlidingSurfaceFromInitialLine(Design.Walls(BinaryResources.GetInt(1)).Stages(CURRENT_SRF_ID).MainSurfaceLine, Design, CURRENT_SRF_ID, DR_SIDE_ID)

                If DS_SURFACE IsNot Nothing Then

                    ' Unlike the population evaluations, this result is accepted without
                    ' BaseSliceChecksAreProper.
                    AnalyzeSlopeStabilityCase(CURRENT_SRF_ID, Design, CodeSet, DR_SIDE_ID, BL, DsSliceList, AUTO_PARAMETERS, AUTO_0_SRF, Fsec, intTotIterations, INTN_NUM, XDist, YDist, TIME_TO_STOP, AUTO_UP_PT, AUTO_TL_PT1, AUTO_HS_Fs, AUTO_HS_Fp, DS_SURFACE, SLICELAYERS_EXIST, XL, XR, BinaryResources.GetDouble(9), ENFORCE_QSC, AUTO_TL_PT2, AUTO_UP_ENTRY, CBool(BinaryResources.GetInt(0)), LogData, b_UpdateTXT, Project.Walls, Project)

                    If Me.HasResult Then

                        AUTO_FScs_DR = Me.FactorOfSafety

                        ' Copy(source, destination): stores the deep-search surface as the running
                        ' best so later nests must beat its FS.
                        DS_SURFACE.Copy(DS_SURFACE, AUTO_CS_DR)

                        ' Setting this flag makes the initialisation loop place the stored surface
                        ' in nest 0 instead of generating a random one.
                        AUTO_DR_APPLIED = CBool(BinaryResources.GetInt(0))
                        MSG = "    Iteration:  " & CStr(System.Math.Round(AUTO_FScs_DR, BinaryResources.GetInt(2))) & " = Factor of Safety (Deep Search)"

                        UnitConversions.ProjectName = MSG

                        UnitConversions.Update_TXTbox(txtbox, MSG)

                    End If

                End If

            End If

            'initiate population (generate nests)
            Dim i As Integer

            ' Initialisation pass: each nest is either the seeded deep-search surface or a newly
            ' generated random surface, scored once.
            For i = BinaryResources.GetInt(1) To AUTO_nh - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                AUTO_CS_n(i) = New SurfaceLineModule.SurfaceLine

                ' Nest 0 reuses the stored best surface and its FS without re-analysis.
                If i = 0 AndAlso AUTO_DR_APPLIED Then

                    ' this is for a previously saved surface that we will will put in the inilial population
                    AUTO_CS_DR.Copy(AUTO_CS_DR, AUTO_CS_n(i))

                    AUTO_FSCS_n(i) = AUTO_FScs_DR

                Else

                    ' MinX is drawn uniformly between AUTO_XLmin and AUTO_XLmax, since Rnd returns
                    ' values in [0,1); e.g. 2, 6 and Rnd 0.5 give 4. MaxX is drawn the same way
                    ' between AUTO_XRmax and AUTO_XRmin.
                    Dim MinX As Double = AUTO_PARAMETERS.AUTO_XLmin + Rnd() * (AUTO_PARAMETERS.AUTO_XLmax - AUTO_PARAMETERS.AUTO_XLmin)

                    Dim MaxX As Double = AUTO_PARAMETERS.AUTO_XRmax + Rnd() * (AUTO_PARAMETERS.AUTO_XRmin - AUTO_PARAMETERS.AUTO_XRmax)

                    ' The newer generator is tried first; if it reports failure, the older
                    ' GenerateReasonableCustomSurface gets a second attempt with the same X
                    ' limits.
                    Dim SurfaceGenerated As Boolean = GenerateReasonableCustomSurfaceNew(CURRENT_SRF_ID, Design, MinX, MaxX, AUTO_CS_n(i), AUTO_PARAMETERS.AUTO_nP, DR_SIDE_ID, CodeSet, BL, DsSliceList, AUTO_PARAMETERS, Project)

                    If SurfaceGenerated = CBool(False) Then

                        'Try to generate the random surface again

                        SurfaceGenerated = GenerateReasonableCustomSurface(CURRENT_SRF_ID, Design, MinX, MaxX, AUTO_CS_n(i), AUTO_PARAMETERS.AUTO_nP, DR_SIDE_ID, CodeSet, BL, DsSliceList, AUTO_PARAMETERS, Project)

                    End If

                    ' A surface that could not be generated or breaks the angle limits is not
                    ' analysed and gets the sentinel score.
                    If SurfaceGenerated AndAlso SlopeSurfaceMeetsAngleLimitCriteria(AUTO_CS_n(i), XDist, YDist, AUTO_PARAMETERS) Then

                        'Now evaluate initial surfaces for nests

                        AnalyzeSlopeStabilityCase(CURRENT_SRF_ID, Design, CodeSet, DR_SIDE_ID, BL, DsSliceList, AUTO_PARAMETERS, AUTO_0_SRF, Fsec, intTotIterations, INTN_NUM, XDist, YDist, TIME_TO_STOP, AUTO_UP_PT, AUTO_TL_PT1, AUTO_HS_Fs, AUTO_HS_Fp, AUTO_CS_n(i), SLICELAYERS_EXIST, XL, XR, BinaryResources.GetDouble(9), ENFORCE_QSC, AUTO_TL_PT2, AUTO_UP_ENTRY, CBool(BinaryResources.GetInt(0)), LogData, b_UpdateTXT, Project.Walls, Project)

                        ' An FS is kept only when the analysis produced a result and the slices
                        ' pass the tolerance check; otherwise the nest gets the sentinel score.
                        If (Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, AUTO_FS_TOL, Design.ProjectInfo, SLICE_CHECK_FLAG)) Then

                            AUTO_FSCS_n(i) = Me.FactorOfSafety

                            ' The initial best is tracked here too, but SlopeStabilityResults is
                            ' not written until an improvement inside the generation loop or the
                            ' final block.
                            If AUTO_FSCS_n(i) < AUTO_FScs_DR Then

                                AUTO_FScs_DR = AUTO_FSCS_n(i)

                                AUTO_CS_n(i).Copy(AUTO_CS_n(i), AUTO_CS_DR)

                            End If

                        Else

                            ' Because the best-tracking comparisons are strict, a sentinel score
                            ' can never replace a running best.
                            AUTO_FSCS_n(i) = BinaryResources.GetDouble(320)

                        End If

                    Else

                        AUTO_FSCS_n(i) = BinaryResources.GetDouble(320)

                    End If

                End If


            Next

            'Update Elite Population
            UpdateElitePopulation(AUTO_CS_n, AUTO_FSCS_n, LuckyNest, LuckyNestFS, AUTO_DS_ITER)

            ' Generations since the last global improvement. It is reset to the resource start
            ' value on improvement and drives both the intensification trigger and the stop test.
            Dim iter_counter_outer As Integer
            ' Best FS recorded when the last significant change happened; the convergence test
            ' measures movement against it.
            Dim LastFsLev As Double
            ' Number of consecutive generations whose best-FS change stayed under the convergence
            ' tolerance.
            Dim GLOB_COUNT As Integer
            ' Start time of the search. It is never refreshed, so once TimeLimit has passed, every
            ' later improvement triggers a form refresh.
            Dim CurTime As Date
            Dim TimeLimit As Integer

            'First Outer Loop begins,generation of new solutions randomly within search domain one by one for the first outer loop
            iter_counter_outer = BinaryResources.GetInt(1)
            ' The stagnation reference starts from the best FS found during initialisation.
            LastFsLev = AUTO_FScs_DR
            GLOB_COUNT = BinaryResources.GetInt(1)
            TimeLimit = BinaryResources.GetInt(65)
            CurTime = Now

            For AUTO_IGEN As Integer = BinaryResources.GetInt(0) To AUTO_INum Step BinaryResources.GetInt(0)

                'Update adaptive parameters
                UpdateAdaptiveParameters(iter_counter_outer, AUTO_FScs_DR, AUTO_SProb, lambda, AUTO_MIN_LEVY_STEP, AUTO_ADAPTIVE_SEARCH, AUTO_DR_ITER)

                'Second Inner Loop
                Dim InnerLoopIndex As Integer

                For InnerLoopIndex = BinaryResources.GetInt(1) To AUTO_nh - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    ' A fresh trial object is created per nest so the trial never aliases the nest
                    ' it may later be copied into.
                    AUTO_nSurfaces(InnerLoopIndex) = New SurfaceLineModule.SurfaceLine

                    Dim ran_val As Double = Rnd()

                    ' A random draw below the resource threshold chooses crossover between two
                    ' elite surfaces, when the elite array's length passes the bound; otherwise
                    ' the current nest is mutated by a Levy flight.
                    If (ran_val < BinaryResources.GetDouble(5) AndAlso LuckyNest.Length > BinaryResources.GetInt(0)) Then

                        ' Type 1: Hybrid Crossover + Levy Flight
                        PerformHybridCrossoverFlight(AUTO_CS_n(InnerLoopIndex), AUTO_nSurfaces(InnerLoopIndex), LuckyNest, AUTO_MIN_LEVY_STEP, AUTO_STEP_REDUCTION, XDist, YDist, AUTO_PARAMETERS, Design, CURRENT_SRF_ID, kx, ky, Project, AUTO_ADAPTIVE_SEARCH)


                    Else

                        ' Type 2: Levy Flight Mutation
                        PerformEnhancedConstrainedLevyFlight(AUTO_CS_n(InnerLoopIndex), AUTO_nSurfaces(InnerLoopIndex), AUTO_CS_DR, AUTO_MIN_LEVY_STEP, AUTO_STEP_REDUCTION, XDist, YDist, AUTO_PARAMETERS, Design, CURRENT_SRF_ID, kx, ky, Project, AUTO_ADAPTIVE_SEARCH)

                    End If


                    'Check slope stability
                    AnalyzeSlopeStabilityCase(CURRENT_SRF_ID, Design, CodeSet, DR_SIDE_ID, BL, DsSliceList, AUTO_PARAMETERS, AUTO_0_SRF, Fsec, intTotIterations, INTN_NUM, XDist, YDist, TIME_TO_STOP, AUTO_UP_PT, AUTO_TL_PT1, AUTO_HS_Fs, AUTO_HS_Fp, AUTO_nSurfaces(InnerLoopIndex), SLICELAYERS_EXIST, XL, XR, BinaryResources.GetDouble(9), ENFORCE_QSC, AUTO_TL_PT2, AUTO_UP_ENTRY, CBool(BinaryResources.GetInt(0)), LogData, b_UpdateTXT, Project.Walls, Project)

                    ' The trial's score is taken from Me immediately, before any other evaluation
                    ' overwrites it; failures get the sentinel.
                    If Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, AUTO_FS_TOL, Design.ProjectInfo, SLICE_CHECK_FLAG) Then

                        AUTO_FScs(InnerLoopIndex) = Me.FactorOfSafety

                    Else

                        AUTO_FScs(InnerLoopIndex) = BinaryResources.GetDouble(320)

                    End If


                    ' Greedy replacement: the trial replaces its nest only if strictly better, so
                    ' a nest's score never gets worse in this loop.
                    If AUTO_FScs(InnerLoopIndex) < AUTO_FSCS_n(InnerLoopIndex) Then

                        AUTO_nSurfaces(InnerLoopIndex).Copy(AUTO_nSurfaces(InnerLoopIndex), AUTO_CS_n(InnerLoopIndex))

                        AUTO_FSCS_n(InnerLoopIndex) = AUTO_FScs(InnerLoopIndex)

                        ' A new global best resets the stall counter and is published at once, so
                        ' SlopeStabilityResults reflects the best surface even if the search stops
                        ' early.
                        If AUTO_FSCS_n(InnerLoopIndex) < AUTO_FScs_DR Then

                            'If this is the global minimum then store this surface for return 

                            AUTO_FScs_DR = AUTO_FSCS_n(InnerLoopIndex)

                            AUTO_CS_n(InnerLoopIndex).Copy(AUTO_CS_n(InnerLoopIndex), AUTO_CS_DR)

                            iter_counter_outer = BinaryResources.GetInt(1)

                            ' This ordering matters: Me still holds this trial's analysis here, so
                            ' the copies must come before the next AnalyzeSlopeStabilityCase call.
                            Copy(Me, SlopeStabilityResults)

                            CopySlices(Me, SlopeStabilityResults)

                            CopySoilNailForceToSoilNails(CURRENT_SRF_ID, Me, Design)

                            SlopeStabilityResults.DR_Side = DR_SIDE_ID

                            ' Marks the stage's computation flag with the resource value as soon
                            ' as a valid best surface exists.
                            Design.Walls(BinaryResources.GetInt(1)).Stages(CURRENT_SRF_ID).DONE_COMPUT = CBool(BinaryResources.GetInt(0))

                            MSG = "Improvement for Surface " & CStr(CURRENT_SRF_ID) & " (" & CStr(AUTO_IGEN) & ")" & " new min FS=  " & CStr(System.Math.Round(AUTO_FScs_DR, BinaryResources.GetInt(15))) & TextDecoder.Decode("", 58107)

                            UnitConversions.ProjectName = MSG

                            UnitConversions.Update_TXTbox(txtbox, MSG)

                            ' The form gets a temporary preview of the improved surface; repaints
                            ' wait until TimeLimit has elapsed since the search started.
                            If Not frmMAIN Is Nothing Then

                                frmMAIN.SetTemporarySurfaceForAutoIteration(Me)

                                If GeometryHelpers.TimeFromStartExceedsLimit(CurTime, TimeLimit) Then
                                    frmMAIN.Refresh()
                                End If
                            End If

                        End If
                    End If

                Next


                'Update Elite Population After Each Iteration.
                UpdateElitePopulation(AUTO_CS_n, AUTO_FSCS_n, LuckyNest, LuckyNestFS, AUTO_DS_ITER)

                ' Number of nests to abandon: the population size times AUTO_SProb, rounded by
                ' CInt with banker's rounding; e.g. 20 × 0.125 = 2.5 gives 2.
                Dim ADJ_AUTO_nP As Integer = CInt(AUTO_nh * AUTO_SProb)

                ' A fraction, Pa, of worst nests are replaced at the end of each generation
                ' Get current performance ranking
                Dim SortedGenIndices() As Integer = GetSortedIndicesByFitness(AUTO_FSCS_n)

                ' WorstNestIndex is where the tail of the fitness ordering starts. A larger
                ' AUTO_SProb moves it earlier and abandons more nests.
                Dim WorstNestIndex As Integer = AUTO_nh - ADJ_AUTO_nP

                For ii As Integer = WorstNestIndex To AUTO_nh - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    ' ii walks ranks in the sorted order; NestIdx maps a rank back to the nest's
                    ' position in AUTO_CS_n.
                    Dim NestIdx As Integer = SortedGenIndices(ii)

                    ' Nests that IsEliteNest places within the top AUTO_DS_ITER ranks are kept,
                    ' even when they fall in the replacement range.
                    If IsEliteNest(NestIdx, SortedGenIndices, AUTO_DS_ITER) = False Then

                        ' Strategy A is chosen with the first threshold. B uses a second,
                        ' independent draw, so its overall chance is (1 - pA) × pB; e.g. pA 0.3
                        ' and pB 0.5 give A 0.3, B 0.35, C 0.35.
                        Dim ran_val As Double = Rnd()

                        If ran_val < BinaryResources.GetDouble(22) Then

                            ' Strategy A: Use elite crossover + current best neighborhood
                            PerformEliteCrossover(AUTO_CS_n(NestIdx), LuckyNest, AUTO_PARAMETERS, Design, CURRENT_SRF_ID, DR_SIDE_ID, CodeSet, BL, DsSliceList, Project, XDist, YDist)

                        ElseIf Rnd() < BinaryResources.GetDouble(2) Then

                            'Strategy B: Deep search within the basin - search local area more densely
                            'Randomly sample many points within basin near the current best solution
                            GenerateDeepSearchNest(AUTO_CS_n(NestIdx), AUTO_CS_DR, AUTO_PARAMETERS, Design, CURRENT_SRF_ID, DR_SIDE_ID, CodeSet, BL, DsSliceList, Project, XDist, YDist, AUTO_ADAPTIVE_SEARCH)

                        Else

                            ' Strategy C: Constrained random modification
                            GenerateConstrainedRandomNest(AUTO_CS_n(NestIdx), AUTO_CS_DR, AUTO_PARAMETERS, Design, CURRENT_SRF_ID, DR_SIDE_ID, CodeSet, BL, DsSliceList, Project, XDist, YDist)

                        End If

                        ' The rebuilt nest replaces the old one unconditionally, even if it scores
                        ' worse, unlike the greedy rule in the inner loop.
                        AnalyzeSlopeStabilityCase(CURRENT_SRF_ID, Design, CodeSet, DR_SIDE_ID, BL, DsSliceList, AUTO_PARAMETERS, AUTO_0_SRF, Fsec, intTotIterations, INTN_NUM, XDist, YDist, TIME_TO_STOP, AUTO_UP_PT, AUTO_TL_PT1, AUTO_HS_Fs, AUTO_HS_Fp, AUTO_CS_n(NestIdx), SLICELAYERS_EXIST, XL, XR, BinaryResources.GetDouble(9), ENFORCE_QSC, AUTO_TL_PT2, AUTO_UP_ENTRY, CBool(BinaryResources.GetInt(0)), LogData, b_UpdateTXT, Project.Walls, Project)

                        If (Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, AUTO_FS_TOL, Design.ProjectInfo, SLICE_CHECK_FLAG)) Then

                            AUTO_FSCS_n(NestIdx) = Me.FactorOfSafety

                            ' A new best found here updates the best surface and resets the stall
                            ' counter, but results are not copied out until the final block.
                            If AUTO_FSCS_n(NestIdx) < AUTO_FScs_DR Then

                                'If this is the global minimum then store this surface for return 
                                AUTO_FScs_DR = AUTO_FSCS_n(NestIdx)

                                AUTO_CS_n(NestIdx).Copy(AUTO_CS_n(NestIdx), AUTO_CS_DR)

                                iter_counter_outer = BinaryResources.GetInt(1)

                            End If

                        Else

                            AUTO_FSCS_n(NestIdx) = BinaryResources.GetDouble(320)

                        End If


                    End If
                Next

                ' Convergence is measured as the change in the best FS since LastFsLev, not per
                ' generation; small gains accumulate until they pass the tolerance.
                If Math.Abs(LastFsLev - AUTO_FScs_DR) < BinaryResources.GetDouble(426) Then

                    ' AUTO_DR_ITER rises in step with GLOB_COUNT, so UpdateAdaptiveParameters can
                    ' widen the search after prolonged stagnation.
                    GLOB_COUNT = GLOB_COUNT + BinaryResources.GetInt(0)

                    AUTO_DR_ITER = AUTO_DR_ITER + BinaryResources.GetInt(0)

                    ' Stopping needs both enough near-static generations and a stall counter past
                    ' its own threshold; an improvement that resets the stall counter delays the
                    ' exit.
                    If GLOB_COUNT >= BinaryResources.GetInt(71) AndAlso iter_counter_outer > BinaryResources.GetInt(37) Then

                        MSG = "Surface Number " & CStr(CURRENT_SRF_ID) & " (" & CStr(AUTO_IGEN) & ")" & " Minimum FS at 0.001 convergence=  " & CStr(System.Math.Round(AUTO_FScs_DR, BinaryResources.GetInt(15))) & TextDecoder.Decode("", 58107)

                        UnitConversions.ProjectName = MSG

                        UnitConversions.Update_TXTbox(txtbox, MSG)

                        ' Leaves the generation loop and falls through to the final re-analysis of
                        ' the best surface.
                        Exit For

                    End If

                Else

                    'reset GLOB_COUNT
                    GLOB_COUNT = BinaryResources.GetInt(1)

                    'reset AUTO_DR_ITER
                    AUTO_DR_ITER = BinaryResources.GetInt(1)

                    'record new best fitness value
                    LastFsLev = AUTO_FScs_DR

                End If

                ' The stall counter grows each generation and is reset only by global
                ' improvements.
                iter_counter_outer = iter_counter_outer + BinaryResources.GetInt(0)

                ' After a long stall, ApplyEnhancedIntensification works on the best surface, the
                ' elite pool and the population, with the running best FS and stall counter passed
                ' in.
                If iter_counter_outer > BinaryResources.GetInt(71) Then

                    MSG = "Surface Number " & CStr(CURRENT_SRF_ID) & " (" & CStr(AUTO_IGEN) & ")" & " Intensification"

                    UnitConversions.Update_TXTbox(txtbox, MSG)

                    ApplyEnhancedIntensification(AUTO_CS_DR, LuckyNest, AUTO_CS_n, AUTO_FSCS_n, CURRENT_SRF_ID, Design, CodeSet, DR_SIDE_ID, BL, DsSliceList, AUTO_PARAMETERS, XDist, YDist, kx, ky, Project, AUTO_FScs_DR, iter_counter_outer, AUTO_ADAPTIVE_SEARCH)

                End If


            Next AUTO_IGEN

            'Return the best surface

            If AUTO_FScs_DR < BinaryResources.GetDouble(320) Then

                ' The best surface is analysed again because Me currently holds whatever candidate
                ' was evaluated last; this restores the best surface's slices and forces before
                ' anything is copied.
                AnalyzeSlopeStabilityCase(CURRENT_SRF_ID, Design, CodeSet, DR_SIDE_ID, BL, DsSliceList, AUTO_PARAMETERS, AUTO_0_SRF, Fsec, intTotIterations, INTN_NUM, XDist, YDist, TIME_TO_STOP, AUTO_UP_PT, AUTO_TL_PT1, AUTO_HS_Fs, AUTO_HS_Fp, AUTO_CS_DR, SLICELAYERS_EXIST, XL, XR, BinaryResources.GetDouble(9), ENFORCE_QSC, AUTO_TL_PT2, AUTO_UP_ENTRY, CBool(BinaryResources.GetInt(0)), LogData, b_UpdateTXT, Project.Walls, Project)

                ' Soil nail mobilisation runs after the re-analysis, so the Copy calls that follow
                ' take its effect on Me.
                CallSoilNailMobilization(CURRENT_SRF_ID, Design, CodeSet, DR_SIDE_ID, BL, DsSliceList, AUTO_PARAMETERS, AUTO_0_SRF, Fsec, intTotIterations, INTN_NUM, XDist, YDist, TIME_TO_STOP, AUTO_UP_PT, AUTO_TL_PT1, AUTO_HS_Fs, AUTO_HS_Fp, AUTO_CS, SLICELAYERS_EXIST, XL, XR, ENFORCE_QSC, AUTO_TL_PT2, AUTO_UP_ENTRY, LogData, b_UpdateTXT, Project)

                ' Publishes the final results, nail forces and the DR side. If no valid surface
                ' beat the sentinel, this block is skipped and SlopeStabilityResults keeps any
                ' earlier content.
                Copy(Me, SlopeStabilityResults)

                CopySlices(Me, SlopeStabilityResults)

                CopySoilNailForceToSoilNails(CURRENT_SRF_ID, Me, Design)

                SlopeStabilityResults.DR_Side = DR_SIDE_ID

                Design.Walls(BinaryResources.GetInt(1)).Stages(CURRENT_SRF_ID).DONE_COMPUT = CBool(BinaryResources.GetInt(0))

                ' Hands the final results to SetSlopeStabilityResultsForDS for this stage.
                SetSlopeStabilityResultsForDS(Design, CURRENT_SRF_ID, AUTO_PARAMETERS, SlopeStabilityResults)

                MSG = "Surface Number " & CStr(CURRENT_SRF_ID) & " Minimum FS=  " & CStr(System.Math.Round(AUTO_FScs_DR, BinaryResources.GetInt(15))) & TextDecoder.Decode("", 58107)

                UnitConversions.ProjectName = MSG

                UnitConversions.Update_TXTbox(txtbox, MSG)

                If Not frmMAIN Is Nothing Then
                    frmMAIN.Refresh()
                End If

            End If

        End Sub

        ''' <summary>
        ''' Adapts search settings between generations. A long stall multiplies current_sp by a
        ''' resource factor, capped at lamda_global_max; a recent improvement multiplies it by
        ''' another factor with a resource floor. A large best FS with enough stagnant generations
        ''' sets ADAPTIVE_SEARCH and raises STEP_REDUCTION_RATE; a small best FS sets the other flag
        ''' value and lowers it. The caller passes its abandon fraction as current_sp and its
        ''' minimum Levy step as STEP_REDUCTION_RATE, so those two values change.
        ''' </summary>
        Private Sub UpdateAdaptiveParameters(ByVal iter_counter_outer As Integer, ByVal fscs_dr_min As Double, ByRef current_sp As Double, ByVal lamda_global_max As Double, ByRef STEP_REDUCTION_RATE As Double, ByRef ADAPTIVE_SEARCH As Boolean, ByVal num_deep_search_iterations As Integer)

            ' Description: Update adaptive and global search parameters

            ' Adjust current_sp based on iteration counter (iter_counter_outer)
            If iter_counter_outer > BinaryResources.GetInt(26) Then

                ' Large number of consecutive iterations not improving the minimum Fs gradually increase search parameter (i.e. step size) to avoid getting caught in local minimum
                current_sp = Math.Min(lamda_global_max, current_sp * BinaryResources.GetDouble(51))

            ElseIf iter_counter_outer < BinaryResources.GetInt(16) Then

                ' Improvement happened in the last few iterations: We can begin to be more aggressive in our search
                current_sp = Math.Max(BinaryResources.GetDouble(286), current_sp * BinaryResources.GetDouble(247))
            End If

            ' Adapt STEP_REDUCTION_RATE based on fscs_dr_min the minimum factor of safety for Deep Search

            If fscs_dr_min > BinaryResources.GetDouble(52) AndAlso num_deep_search_iterations > BinaryResources.GetInt(21) Then

                ' Large fscs_min: Conduct a wider search to find potential basin of attractions
                ADAPTIVE_SEARCH = CBool(BinaryResources.GetInt(0))

                ' The rate grows by a factor but is capped at a resource ceiling, so repeated
                ' calls converge to that ceiling.
                STEP_REDUCTION_RATE = Math.Min(STEP_REDUCTION_RATE * BinaryResources.GetDouble(83), BinaryResources.GetDouble(69))

            ElseIf fscs_dr_min < BinaryResources.GetDouble(1006) Then

                ' Small FScs_DR_min : Increase local search Intensity to refine promising stable surfaces nearby
                ADAPTIVE_SEARCH = CBool(BinaryResources.GetInt(1))

                ' The rate shrinks by a factor but is held at a resource floor.
                STEP_REDUCTION_RATE = Math.Max(STEP_REDUCTION_RATE * BinaryResources.GetDouble(155), BinaryResources.GetDouble(249))

            End If

        End Sub

        ''' <summary>
        ''' Rebuilds the elite pool from the ranking returned by GetSortedIndicesByFitness. It
        ''' copies surfaces and scores rank by rank, bounded by both the requested count and the
        ''' population length, so a small population cannot index past its end.
        ''' </summary>
        Private Sub UpdateElitePopulation(ByRef current_population() As SurfaceLineModule.SurfaceLine,
                                  ByRef current_fitness() As Double,
                                  ByRef elite_population() As SurfaceLineModule.SurfaceLine,
                                  ByRef elite_fitness() As Double,
                                  ByVal count_selected_nests As Integer)

            ' Description: Update Luckynest by ranking the nests and selecting the best ones

            ' Step 4.1: Sort and place the best nests into the luck nest
            Dim sortedIndices() As Integer = GetSortedIndicesByFitness(current_fitness)

            ' Step 4.2: Place the best nests into the luck nest and initialize if LuckyNest(i) is not instantiated
            For i As Integer = BinaryResources.GetInt(1) To Math.Min(count_selected_nests - BinaryResources.GetInt(0), current_population.Length - BinaryResources.GetInt(0)) Step BinaryResources.GetInt(0)
                ' Elite slots are allocated lazily so Copy always has a destination object.
                If elite_population(i) Is Nothing Then
                    elite_population(i) = New SurfaceLineModule.SurfaceLine()
                End If
                ' Maps a rank to the population index; the elite slot at position i receives the
                ' nest ranked i.
                Dim originalIndex As Integer = sortedIndices(i)
                current_population(originalIndex).Copy(current_population(originalIndex), elite_population(i))
                elite_fitness(i) = current_fitness(originalIndex)
            Next

        End Sub

        ''' <summary>
        ''' Builds a trial by blending two distinct elite surfaces and then moving each point by a
        ''' Levy-scaled random step through AUTO_MovePoints. If the result breaks the angle limits,
        ''' the trial is overwritten with the current nest CS_O. In the call from the main method,
        ''' the arguments in the AUTO_lambda and AUTO_MIN_LEVY_STEP positions are the caller's
        ''' minimum step and step-reduction values.
        ''' </summary>
        Private Sub PerformHybridCrossoverFlight(ByRef CS_O As SurfaceLineModule.SurfaceLine, ByRef TEMP_SRF_LINE As SurfaceLineModule.SurfaceLine, ByRef LuckyNest() As SurfaceLineModule.SurfaceLine,
                                               ByVal AUTO_lambda As Double, ByVal AUTO_MIN_LEVY_STEP As Double, ByRef XL() As Double, ByRef YL() As Double,
                                               ByRef AUTO_PARAMETERS As SlopeSearchSettings, ByRef Section As SummaryTableBuilder.DesignSection, ByVal AL_ID As Integer,
                                               ByRef kx() As Integer, ByRef ky() As Integer, ByRef Project As CountryLookup.ProjectModel, ByVal ADAPTIVE_SEARCH As Boolean)

            ' Hybrid Crossover and Levy Flight Operation
            Dim RND1 As Integer = CInt(Rnd() * (LuckyNest.Length - BinaryResources.GetInt(0)))

            ' Both indices come from CInt(Rnd × span), and CInt's rounding gives the end values
            ' half the chance of the inner ones.
            Dim RND2 As Integer = CInt(Rnd() * (LuckyNest.Length - BinaryResources.GetInt(0)))

            ' The second parent is redrawn until it differs from the first, so the crossover never
            ' blends a surface with itself.
            If RND2 = RND1 Then

                Do While RND2 = RND1 AndAlso LuckyNest.Length > BinaryResources.GetInt(0)

                    RND2 = CInt(Rnd() * (LuckyNest.Length - BinaryResources.GetInt(0)))

                Loop

            End If

            ' The blended child is written into TEMP_SRF_LINE, replacing its points.
            PerformSurfaceCrossover(LuckyNest(RND1), LuckyNest(RND2), TEMP_SRF_LINE)

            For jj As Integer = BinaryResources.GetInt(0) To TEMP_SRF_LINE.Points.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)

                ' Step length is a Levy-distributed length times the scale and a resource factor;
                ' occasional long steps let the search jump between basins.
                Dim Temp_Length As Double = GenerateLevyStep(AUTO_MIN_LEVY_STEP) * AUTO_lambda * BinaryResources.GetDouble(17)

                Dim DX_tmp As Double = Temp_Length * AUTO_ReturnNormalDelta(BinaryResources.GetDouble(9))

                Dim DY_tmp As Double = Temp_Length * AUTO_ReturnNormalDelta(BinaryResources.GetDouble(9))

                If ADAPTIVE_SEARCH Then
                    ' Adaptive mode lowers DY by |DY| × c whatever its sign; e.g. DY 2 becomes 2 -
                    ' 2c and DY -2 becomes -2 - 2c, biasing the search towards deeper surfaces.
                    DY_tmp = DY_tmp - Math.Abs(DY_tmp) * BinaryResources.GetDouble(5)
                End If

                ' ptTMP starts as the current point and receives the moved position from
                ' AUTO_MovePoints.
                Dim ptTMP As GraphDrawing2.DataPoint = TEMP_SRF_LINE.Points(jj)

                Dim MOV As Boolean = CBool(BinaryResources.GetInt(1))

                ' ITMP is a random direction index into the kx/ky tables.
                Dim ITMP As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)

                AUTO_MovePoints(TEMP_SRF_LINE, Section, AL_ID, jj, DX_tmp, DY_tmp, AUTO_PARAMETERS, kx, ky, ITMP, MOV, XL, YL, ptTMP, Section.ProjectInfo, Project)

                ' The point changes only when AUTO_MovePoints reports that a move happened, so a
                ' rejected move leaves it in place.
                If MOV Then

                    TEMP_SRF_LINE.Points(jj) = ptTMP

                End If

            Next

            ' Angle limit check
            If Not SlopeSurfaceMeetsAngleLimitCriteria(TEMP_SRF_LINE, XL, YL, AUTO_PARAMETERS) Then
                ' On failure, Copy(source, destination) overwrites the whole trial with the
                ' current nest, discarding both crossover and flight.
                CS_O.Copy(CS_O, TEMP_SRF_LINE)
            End If

        End Sub

        ''' <summary>
        ''' Blends parents P1 and P2 point by point. Y values are mixed with a fresh random weight
        ''' per point. Each X is mixed as a fraction of its parent's span and mapped onto P1's
        ''' end-point span, so the child keeps P1's anchors while inner points take a position
        ''' between the parents.
        ''' </summary>
        Private Sub PerformSurfaceCrossover(ByRef P1 As SurfaceLineModule.SurfaceLine, ByRef P2 As SurfaceLineModule.SurfaceLine, ByRef SL As SurfaceLineModule.SurfaceLine)

            ' AUTO_NUM_PTS is P1's upper index; P2 is indexed with the same bounds, so both
            ' parents must have at least as many points.
            Dim AUTO_NUM_PTS As Integer = P1.Points.GetUpperBound(BinaryResources.GetInt(1))

            ReDim SL.Points(AUTO_NUM_PTS + BinaryResources.GetInt(0) - 1)

            SL.Points(BinaryResources.GetInt(1)) = P1.Points(BinaryResources.GetInt(1))

            SL.Points(AUTO_NUM_PTS) = P1.Points(AUTO_NUM_PTS)

            For K As Integer = BinaryResources.GetInt(0) To AUTO_NUM_PTS - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                ' A separate weight per point means the child is not a single global interpolation
                ' of the parents.
                Dim AUTO_WT_R As Double = Rnd()

                SL.Points(K).Y = AUTO_WT_R * P1.Points(K).Y + (BinaryResources.GetDouble(9) - AUTO_WT_R) * P2.Points(K).Y

                ' Normalised X position within P1's span; e.g. ends at 10 and 30 with the point at
                ' 15 give 0.25. The formula divides by the span, so coincident end X values cannot
                ' be handled.
                Dim AUTO_MXR As Double = (P1.Points(K).X - P1.Points(BinaryResources.GetInt(1)).X) / (P1.Points(AUTO_NUM_PTS).X - P1.Points(BinaryResources.GetInt(1)).X)

                Dim AUTO_MXL As Double = (P2.Points(K).X - P2.Points(BinaryResources.GetInt(1)).X) / (P2.Points(AUTO_NUM_PTS).X - P2.Points(BinaryResources.GetInt(1)).X)

                ' The same random weight blends the normalised positions, so a point's X and Y
                ' lean towards the same parent.
                Dim AUTO_MX As Double = AUTO_WT_R * AUTO_MXR + (BinaryResources.GetDouble(9) - AUTO_WT_R) * AUTO_MXL

                ' Maps the blended fraction back onto the child's span; e.g. span 10 to 30 with
                ' fraction 0.4 gives 18.
                SL.Points(K).X = SL.Points(BinaryResources.GetInt(1)).X + (AUTO_MX * (SL.Points(AUTO_NUM_PTS).X - SL.Points(BinaryResources.GetInt(1)).X))

            Next

            ' Ensure monotonicity and enforce strict inequality
            For m As Integer = BinaryResources.GetInt(0) To AUTO_NUM_PTS Step BinaryResources.GetInt(0)
                ' Pushes any X that does not exceed its predecessor to predecessor plus a resource
                ' delta; e.g. X 17 after 18 becomes 18 plus the delta. This keeps X strictly
                ' increasing, and a pushed point can cascade to the ones after it.
                If SL.Points(m).X <= SL.Points(m - BinaryResources.GetInt(0)).X Then
                    Dim Delta_tmp As Double = BinaryResources.GetDouble(16)
                    SL.Points(m).X = SL.Points(m - BinaryResources.GetInt(0)).X + Delta_tmp
                End If
            Next

        End Sub

        ''' <summary>
        ''' Mutates a nest by Levy flight, then in adaptive mode pulls each point's Y towards the
        ''' ground line. If the adjusted surface breaks the angle limits, the trial is reset to
        ''' CS_O, discarding both stages.
        ''' </summary>
        Private Sub PerformEnhancedConstrainedLevyFlight(ByRef CS_O As SurfaceLineModule.SurfaceLine, ByRef TEMP_SRF_LINE As SurfaceLineModule.SurfaceLine, ByRef DR_Surface As SurfaceLineModule.SurfaceLine,
                                                 ByVal AUTO_lambda As Double, ByVal AUTO_MIN_LEVY_STEP As Double, ByRef XL() As Double, ByRef YL() As Double,
                                                 ByRef AUTO_PARAMETERS As SlopeSearchSettings, ByRef Section As SummaryTableBuilder.DesignSection, ByVal AL_ID As Integer, ByRef kx() As Integer, ByRef ky() As Integer, ByRef Project As CountryLookup.ProjectModel, ByVal ADAPTIVE_SEARCH As Boolean)

            ' Description: Constrained Levy flight followed by a force equilibrium adjustment
            PerformConstrainedLevyFlight(CS_O, TEMP_SRF_LINE, DR_Surface, AUTO_lambda, AUTO_MIN_LEVY_STEP, XL, YL, AUTO_PARAMETERS, Section, AL_ID, kx, ky, Project)

            ' Enhanced Force Equilibrium Adjustment
            If ADAPTIVE_SEARCH Then

                ' Ground adjustment applies only when ADAPTIVE_SEARCH is set.
                For i As Integer = BinaryResources.GetInt(0) To TEMP_SRF_LINE.Points.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)

                    ' Linear interpolation of ground elevation between XL(j) and XL(j+1) for crest point kk
                    Dim crestY As Double = InterpolateGroundElevation(TEMP_SRF_LINE.Points(i).X, XL, YL)

                    ' Calculate the force imbalance
                    Dim forceImbalance As Double = (crestY - TEMP_SRF_LINE.Points(i).Y) * BinaryResources.GetDouble(502)

                    ' Adjust the position to prioritize force equilibrium
                    TEMP_SRF_LINE.Points(i).Y = BinaryResources.GetDouble(2) * TEMP_SRF_LINE.Points(i).Y + BinaryResources.GetDouble(5) * (crestY - forceImbalance)

                    ' Ensure the crest point does not go significantly below the ground surface
                    If TEMP_SRF_LINE.Points(i).Y < crestY - BinaryResources.GetDouble(88) Then
                        ' Clamps each point so it sits no lower than the ground elevation minus a
                        ' resource margin, limiting how deep the adjustment can leave it.
                        TEMP_SRF_LINE.Points(i).Y = crestY - BinaryResources.GetDouble(88)   ' The crest should not drop significantly below the ground point
                    End If
                Next

                ' Angle limit check
                If Not SlopeSurfaceMeetsAngleLimitCriteria(TEMP_SRF_LINE, XL, YL, AUTO_PARAMETERS) Then
                    ' The reset copies the original nest, not the flight-only result, so a failed
                    ' adjustment also discards the Levy move.
                    CS_O.Copy(CS_O, TEMP_SRF_LINE)
                End If

            End If

        End Sub

        ''' <summary>
        ''' Copies CS_O into TEMP_SRF_LINE, then moves each point by a random direction and
        ''' Levy-scaled length. Every successful move gets a second, scaled move in a rotated
        ''' direction. If the result breaks the angle limits, the original nest is copied back.
        ''' </summary>
        Private Sub PerformConstrainedLevyFlight(
                                     ByRef CS_O As SurfaceLineModule.SurfaceLine,
                                     ByRef TEMP_SRF_LINE As SurfaceLineModule.SurfaceLine,
                                     ByRef DR_Surface As SurfaceLineModule.SurfaceLine,
                                     ByVal AUTO_lambda As Double,
                                     ByVal AUTO_MIN_LEVY_STEP As Double,
                                     ByRef XL() As Double,
                                     ByRef YL() As Double,
                                     ByRef AUTO_PARAMETERS As SlopeSearchSettings,
                                     ByRef Section As SummaryTableBuilder.DesignSection,
                                     ByVal AL_ID As Integer,
                                     ByRef kx() As Integer,
                                     ByRef ky() As Integer,
                                     ByRef Project As CountryLookup.ProjectModel)

            ' Description: Generates a mutated nest using a Levy flight strategy.

            Dim NUM_PTS As Integer = CS_O.Points.GetUpperBound(BinaryResources.GetInt(1))

            ' Starting from a copy keeps CS_O unchanged; the caller decides later whether the
            ' trial replaces it.
            CS_O.Copy(CS_O, TEMP_SRF_LINE)

            For JJ As Integer = BinaryResources.GetInt(1) To NUM_PTS Step BinaryResources.GetInt(0)

                ' One Levy length per point is shared by the first move and, scaled, by the
                ' second.
                Dim TEMP_DELTA As Double = GenerateLevyStep(AUTO_MIN_LEVY_STEP) * AUTO_lambda

                Dim ITMP As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)

                Dim DX_tmp As Double = TEMP_DELTA * AUTO_ReturnNormalDelta(BinaryResources.GetDouble(9))

                Dim DY_tmp As Double = TEMP_DELTA * AUTO_ReturnNormalDelta(BinaryResources.GetDouble(9))

                Dim ptTMP As GraphDrawing2.DataPoint = TEMP_SRF_LINE.Points(JJ)

                Dim MOV As Boolean = CBool(BinaryResources.GetInt(1))

                ' ITMP is passed in parentheses, so AUTO_MovePoints receives a copy of the value
                ' and cannot change it.
                AUTO_MovePoints(TEMP_SRF_LINE, Section, AL_ID, JJ, DX_tmp, DY_tmp, AUTO_PARAMETERS, kx, ky, (ITMP), MOV, XL, YL, ptTMP, Section.ProjectInfo, Project)

                ' Only a successful first move is committed and followed by a second move; a
                ' rejected move leaves the point as copied.
                If MOV Then

                    TEMP_SRF_LINE.Points(JJ) = ptTMP

                    ' The second direction index is the first one rotated by an offset and wrapped
                    ' modulo the table size. With an offset of 4 and a modulus of 8, ITMP 6 would
                    ' give 2 before the final offset is added.
                    Dim ITMP_2 As Integer = (ITMP + BinaryResources.GetInt(15)) Mod BinaryResources.GetInt(19) + BinaryResources.GetInt(0)

                    ' The second move uses the same Levy length scaled by a resource factor with
                    ' new normal deltas, refining around the first move.
                    DX_tmp = (TEMP_DELTA * BinaryResources.GetDouble(17)) * AUTO_ReturnNormalDelta(BinaryResources.GetDouble(9))

                    DY_tmp = (TEMP_DELTA * BinaryResources.GetDouble(17)) * AUTO_ReturnNormalDelta(BinaryResources.GetDouble(9))

                    AUTO_MovePoints(TEMP_SRF_LINE, Section, AL_ID, JJ, DX_tmp, DY_tmp, AUTO_PARAMETERS, kx, ky, (ITMP_2), MOV, XL, YL, ptTMP, Section.ProjectInfo, Project)

                    ' The second move is committed only if AUTO_MovePoints accepts it; otherwise
                    ' the first move's position stays.
                    If MOV Then

                        TEMP_SRF_LINE.Points(JJ) = ptTMP

                    End If

                End If

            Next

            ' Angle limit check
            If Not SlopeSurfaceMeetsAngleLimitCriteria(TEMP_SRF_LINE, XL, YL, AUTO_PARAMETERS) Then
                ' On failure the whole trial is replaced by the original nest, so an invalid
                ' mutation falls back to the unchanged surface.
                CS_O.Copy(CS_O, TEMP_SRF_LINE)
            End If

        End Sub

    End Class

End Module
