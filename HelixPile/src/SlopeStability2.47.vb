Partial Friend Module SlopeStability2

    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Analyzes a slope stability case using a Genetic Algorithm approach.
        ''' This method evolves a population of potential sliding surfaces through selection,
        ''' crossover, and mutation over multiple generations, aiming to find the surface
        ''' with the lowest factor of safety.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityGeneticEvolution(ByRef case_no As Integer,
                                                        ByRef designSection As SummaryTableBuilder.DesignSection,
                                                        ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet,
                                                        ByRef AnalysisNo As Integer,
                                                        ByRef boringData As BoringHelpers.Boring,
                                                        ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                                        ByRef AUTO_Opts As SlopeSearchSettings,
                                                        ByRef SurfVariation As Integer,
                                                        ByRef AUTO_CenterPoints(,) As SlipPoint,
                                                        ByRef Analysis As SlopeAnalysis,
                                                        ByRef tbxSlopeStab As TextBox,
                                                        ByRef total_slices_analyzed As Integer,
                                                        ByRef auto_progress_out As Boolean,
                                                        ByRef slopeX() As Double,
                                                        ByRef slopeY() As Double,
                                                        ByRef DrillingAndGroutingSuccess As Boolean,
                                                        ByRef crit_fs As Double,
                                                        ByRef rand_num_slope As Double,
                                                        ByRef mainForm As HelixPile.FormMainNew,
                                                        ByRef logFile As FileUtilities.LogFile,
                                                        ByRef UnitsFT As Boolean,
                                                        ByRef project As CountryLookup.ProjectModel)

            ' UseDynamicNail, correction, anchor_point and SELECT_VALUE are not assigned in this
            ' method before use. Each is passed ByRef to every AnalyzeSlopeStabilityCase call, so
            ' whatever one call leaves in them is what the next call receives.
            Dim UseDynamicNail As Boolean
            Dim correction As Double
            ' The status text is set once, before any candidate surface is built or analyzed.
            Me.StatusText = TextDecoder.Decode("", 59739)
            ' ForcePostProcess stays fixed for the whole run. It is only passed to
            ' BaseSliceChecksAreProper, which decides whether an analyzed surface's factor of
            ' safety is kept as its fitness.
            Dim ForcePostProcess As Boolean = CBool(BinaryResources.GetInt(0))
            Dim gaTextBoxOutput As String
            ' mobilization_surface is used only at the end, as the surface argument to
            ' CallSoilNailMobilization after the critical surface has been analyzed again.
            Dim mobilization_surface As New SurfaceLineModule.SurfaceLine()
            ' minFS and minFS_reinforced start from the search settings and are passed ByRef to
            ' every analysis call. They therefore carry state from one evaluated surface to the
            ' next and are never reset per candidate.
            Dim minFS As Double = AUTO_Opts.A_act
            Dim minFS_reinforced As Double = AUTO_Opts.PassiveArea
            Dim anchor_point As GraphDrawing2.DataPoint
            Dim no_tension As Boolean = CBool(BinaryResources.GetInt(1))
            Dim SELECT_VALUE As SlipPoint
            Dim terrainpoint_1 As GraphDrawing2.DataPoint
            Dim terrainpoint_2 As GraphDrawing2.DataPoint

            ' The population size sets the length of POPULATION, NEW_POPULATION and
            ' FORCE_NEW_POPULATION. The elite size, tournament size, crossover rate and mutation
            ' settings below all act on indices into these three arrays.
            Dim AUTO_POPULATIONSIZE As Integer = BinaryResources.GetInt(80)   ' The initial generation
            ' The generation limit is the larger of a fixed floor and AUTO_MaxIter scaled by a
            ' factor, rounded by CInt. For example, a scaled value of 150 against a floor of 100
            ' gives 150 generations, while a scaled value of 40 gives the floor.
            Dim AUTO_MAXGENERATIONS As Integer = CInt(Math.Max(BinaryResources.GetDouble(99), AUTO_Opts.AUTO_MaxIter * BinaryResources.GetDouble(51)))   ' The maximum number of generations
            Dim AUTO_ELITESIZE As Integer = BinaryResources.GetInt(2)
            Dim AUTO_CROSSOVERRATE As Double = BinaryResources.GetDouble(155)
            ' AUTO_MUTATIONRATE and AUTO_MUTATIONSTD change during the run through the stall and
            ' improvement rules at the top of each generation, so the values set here are only
            ' starting values.
            Dim AUTO_MUTATIONRATE As Double = BinaryResources.GetDouble(82) ' mutation rate, random percent of surface points changed
            Dim AUTO_MUTATIONSTD As Double = BinaryResources.GetDouble(9)
            Dim AUTO_GENERATION_DECAY As Boolean = CBool(BinaryResources.GetInt(0))  ' determines if generation decay on mutation rate and standard deviation is used
            Dim AUTO_TOURNAMENTSIZE As Integer = BinaryResources.GetInt(2)  ' The tournament size
            ' The two direction arrays have the same length and are filled once by
            ' AUTO_SetDirectionVectors. Every AUTO_MovePoints call receives both, so they must
            ' stay paired and unchanged.
            Dim AUTO_OptDirX(BinaryResources.GetInt(20) - 1) As Integer
            Dim AUTO_OptDirY(BinaryResources.GetInt(20) - 1) As Integer
            AUTO_SetDirectionVectors(AUTO_OptDirX, AUTO_OptDirY)
            ' minForce is the force tolerance divided by a factor, but never below a fixed floor.
            ' It is the threshold given to each BaseSliceChecksAreProper call. For example, a
            ' tolerance of 10 divided by 100 gives 0.1, and a floor of 0.5 would raise it to 0.5.
            Dim minForce As Double = Math.Max(AUTO_Opts.ForceTolerance / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))

            Dim POPULATION(), NEW_POPULATION() As SurfaceLineModule.SurfaceLine
            Dim FORCE_NEW_POPULATION() As Double
            Dim sliding_surface As New SurfaceLineModule.SurfaceLine
            ' minFS_User holds the lowest factor of safety found so far. It starts at the same
            ' value that failed candidates receive as fitness, so only an accepted analysis can
            ' bring it lower.
            Dim minFS_User As Double = BinaryResources.GetDouble(320)
            ' next_crit_surf is the surface that produced minFS_User. Every improvement copies the
            ' winning surface into it, and both population slot 0 and the final analysis start
            ' from it.
            Dim next_crit_surf As New SurfaceLineModule.SurfaceLine
            ' nextSliceCriticalSurface starts as CBool(GetInt(1)) and is set to CBool(GetInt(0))
            ' whenever a start surface lowers minFS_User. The grid search runs only while the flag
            ' is False, and after the grid the method returns unless the flag is True.
            Dim nextSliceCriticalSurface As Boolean = CBool(BinaryResources.GetInt(1))

            ' Set points so that pt1 is the most left and pt2 is the most right
            terrainpoint_1.X = AUTO_Opts.BlockPointStart.X : terrainpoint_1.Y = AUTO_Opts.BlockPointStart.Y
            terrainpoint_2.X = AUTO_Opts.BlockPointEnd.X : terrainpoint_2.Y = AUTO_Opts.BlockPointEnd.Y
            ' Ensures terrainpoint_1 has the smaller X. For example, a start at X 50 and an end at
            ' X 10 put the end's coordinates in terrainpoint_1 and the start's in terrainpoint_2.
            If AUTO_Opts.BlockPointEnd.X < AUTO_Opts.BlockPointStart.X Then
                terrainpoint_2.X = AUTO_Opts.BlockPointStart.X : terrainpoint_2.Y = AUTO_Opts.BlockPointStart.Y
                terrainpoint_1.X = AUTO_Opts.BlockPointEnd.X : terrainpoint_1.Y = AUTO_Opts.BlockPointEnd.Y
            End If

            ' Prepare population arrays for use
            ReDim POPULATION(AUTO_POPULATIONSIZE - 1)
            ' The arrays are indexed in parallel. FORCE_NEW_POPULATION(i) holds the factor of
            ' safety recorded for POPULATION(i), and NEW_POPULATION is where each next generation
            ' is assembled.
            ReDim NEW_POPULATION(AUTO_POPULATIONSIZE - 1)
            ReDim FORCE_NEW_POPULATION(AUTO_POPULATIONSIZE - 1)

            ' When the stage has a user-entered surface, it is turned into a sliding surface and
            ' analyzed before anything else, so its result can seed minFS_User and next_crit_surf.
            If designSection.Walls(BinaryResources.GetInt(1)).Stages(case_no).user_surf_input Then

                sliding_surface = GenerateSlidingSurfaceFromInitialLine(designSection.Walls(BinaryResources.GetInt(1)).Stages(case_no).MainSurfaceLine, designSection, case_no, AnalysisNo)
                ' GenerateSlidingSurfaceFromInitialLine can return Nothing. In that case the user
                ' surface is skipped and the flag keeps its starting value.
                If Not (sliding_surface Is Nothing) Then

                    ' AnalyzeSlopeStabilityCase runs on this object. Each caller reads
                    ' Me.HasResult, Me.FactorOfSafety and Me.Slices right after its call and
                    ' before another surface is analyzed, so these reads must not be moved past a
                    ' later analysis.
                    AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                              SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                              minFS, minFS_reinforced, sliding_surface, DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                              BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                              logFile, UnitsFT, project.Walls, project)

                    If Me.HasResult Then
                        ' This is the first candidate with a result, so minFS_User is taken
                        ' without a comparison and the surface is copied into next_crit_surf.
                        minFS_User = Me.FactorOfSafety
                        sliding_surface.Copy(sliding_surface, next_crit_surf)
                        nextSliceCriticalSurface = CBool(BinaryResources.GetInt(0))
                        gaTextBoxOutput = "User Input Initial Surface Min FS: " & Math.Round(minFS_User, BinaryResources.GetInt(2)) & vbCrLf
                        UnitConversions.ProjectName = gaTextBoxOutput
                        ' Every progress message in this method is stored in
                        ' UnitConversions.ProjectName and then passed to Update_TXTbox with
                        ' tbxSlopeStab, as the same pair of calls.
                        UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
                    End If
                End If
            End If

            Dim rows As Integer
            Dim x_left, x_right As Double
            Dim incr_left_x As Double
            Dim incr_right_x As Double
            Dim new_initial_surface As SurfaceLineModule.SurfaceLine
            Dim new_initial_surface_valid As Boolean
            If Not nextSliceCriticalSurface Then
                rows = BinaryResources.GetInt(16)
                ' The grid moves the left end from AUTO_XLmin toward AUTO_XLmax and the right end
                ' from AUTO_XRmax toward AUTO_XRmin. For example, XLmin 0, XLmax 10 and a row
                ' count of 5 give incr_left_x 2, so x_left is 0 + 2 * col.
                incr_left_x = (AUTO_Opts.AUTO_XLmax - AUTO_Opts.AUTO_XLmin) / rows
                incr_right_x = (AUTO_Opts.AUTO_XRmin - AUTO_Opts.AUTO_XRmax) / rows
                ' Every left end is paired with every right end, so the number of candidate
                ' surfaces is the square of the number of loop steps.
                For col As Integer = BinaryResources.GetInt(1) To rows Step BinaryResources.GetInt(0)
                    For row As Integer = BinaryResources.GetInt(1) To rows Step BinaryResources.GetInt(0)

                        x_left = AUTO_Opts.AUTO_XLmin + (incr_left_x * col)
                        x_right = AUTO_Opts.AUTO_XRmax + (incr_right_x * row)
                        new_initial_surface = New SurfaceLineModule.SurfaceLine
                        ' The newer generator is tried first. The older
                        ' GenerateReasonableCustomSurface is tried on the same new_initial_surface
                        ' object only when the newer one reports failure.
                        new_initial_surface_valid = SlopeStability2.GenerateReasonableCustomSurfaceNew(case_no, designSection, x_left, x_right, new_initial_surface, AUTO_Opts.AUTO_nP, AnalysisNo, SoilCodes, boringData, soilLayers, AUTO_Opts, project)
                        If Not new_initial_surface_valid Then
                            new_initial_surface_valid = SlopeStability2.GenerateReasonableCustomSurface(case_no, designSection, x_left, x_right, new_initial_surface, AUTO_Opts.AUTO_nP, AnalysisNo, SoilCodes, boringData, soilLayers, AUTO_Opts, project)
                        End If
                        If new_initial_surface_valid Then
                            ' A surface that fails the angle limits is never analyzed, so it
                            ' cannot become the critical surface.
                            If SlopeSurfaceMeetsAngleLimitCriteria(new_initial_surface, slopeX, slopeY, AUTO_Opts) Then

                                AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                                          SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                                          minFS, minFS_reinforced, new_initial_surface, DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                                          BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                                          logFile, UnitsFT, project.Walls, project)

                                If Me.HasResult Then
                                    ' Only a strictly lower factor of safety replaces the current
                                    ' best. On a tie, the surface found earlier is kept.
                                    If Me.FactorOfSafety < minFS_User Then
                                        minFS_User = Me.FactorOfSafety
                                        new_initial_surface.Copy(new_initial_surface, next_crit_surf)
                                        nextSliceCriticalSurface = CBool(BinaryResources.GetInt(0))
                                    End If
                                End If
                            End If
                        End If
                    Next row
                Next col
                ' If no start surface lowered minFS_User, the method writes a skip message and
                ' returns before exploration or evolution, without copying any result into
                ' Analysis.
                If nextSliceCriticalSurface Then
                    gaTextBoxOutput = "Entire Slope Initial Surface Min FS: " & Math.Round(minFS_User, BinaryResources.GetInt(2)) & vbCrLf
                    UnitConversions.ProjectName = gaTextBoxOutput
                    UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
                Else
                    gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & " skip nature slope" & vbCrLf
                    UnitConversions.ProjectName = gaTextBoxOutput
                    UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
                    Exit Sub
                End If
            End If

            ' soil_nail_ground_surface_pop receives the exploration surfaces. When enough of them
            ' pass the checks, it is rebuilt to hold only the accepted ones, ordered by their
            ' factors of safety.
            Dim soil_nail_ground_surface_pop As New List(Of SurfaceLineModule.SurfaceLine)
            Dim exploration_success_count As Integer = BinaryResources.GetInt(1)
            ' An exception anywhere in exploration or sorting is caught below and reported. The
            ' run then builds the population from whatever the list holds at that point.
            Try
                gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & TextDecoder.Decode("", 60423)
                UnitConversions.ProjectName = gaTextBoxOutput
                UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
                GenerateEnhancedSoftLayerExplorationSurfaces(AUTO_Opts, designSection, case_no, AnalysisNo,
                                SoilCodes, boringData, soilLayers, project, AUTO_Opts.AUTO_nP, soil_nail_ground_surface_pop,
                                slopeX, slopeY)
                If soil_nail_ground_surface_pop.Count > BinaryResources.GetInt(1) Then

                    gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & " # of Soil Nail Cases: " & soil_nail_ground_surface_pop.Count & " ForceSoilNailingGridDetail!" & vbCrLf
                    UnitConversions.ProjectName = gaTextBoxOutput
                    UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)

                    Dim soil_nail_ground_surface_pop_sort As New List(Of SurfaceLineModule.SurfaceLine)
                    Dim soil_nail_ground_surface_fs_sort As New List(Of Double)
                    ' Each exploration surface is evaluated on its own. An exception from one
                    ' surface is caught inside the loop, so the remaining surfaces are still
                    ' tried.
                    For Each soil_nail_ground_surface As SurfaceLineModule.SurfaceLine In soil_nail_ground_surface_pop
                        Try
                            If SlopeSurfaceMeetsAngleLimitCriteria(soil_nail_ground_surface, slopeX, slopeY, AUTO_Opts) Then
                                AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                                          SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                                          minFS, minFS_reinforced, soil_nail_ground_surface, DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                                          BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                                          logFile, UnitsFT, project.Walls, project)
                                If Me.HasResult Then
                                    ' A surface counts only if it has a result and passes
                                    ' BaseSliceChecksAreProper with minForce. The surface and its
                                    ' factor of safety are added to the two lists at the same
                                    ' position.
                                    If BaseSliceChecksAreProper(Me.Slices, minForce, designSection.ProjectInfo, ForcePostProcess) Then
                                        soil_nail_ground_surface_pop_sort.Add(soil_nail_ground_surface)
                                        soil_nail_ground_surface_fs_sort.Add(Me.FactorOfSafety)

                                        ' An improving exploration surface updates minFS_User and
                                        ' next_crit_surf. It does not set
                                        ' nextSliceCriticalSurface, which is not read after the
                                        ' grid stage.
                                        If Me.FactorOfSafety < minFS_User Then
                                            minFS_User = Me.FactorOfSafety
                                            soil_nail_ground_surface.Copy(soil_nail_ground_surface, next_crit_surf)
                                            gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & " Min FS: " & Math.Round(minFS_User, BinaryResources.GetInt(15)) & vbCrLf
                                            UnitConversions.ProjectName = gaTextBoxOutput
                                            UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
                                        End If

                                    End If
                                End If
                            End If
                        Catch exSurface As Exception
                        End Try
                    Next
                    If soil_nail_ground_surface_pop_sort.Count > BinaryResources.GetInt(1) Then
                        ' Both lists are always swapped at the same two positions, so each surface
                        ' stays paired with its factor of safety. A swap happens when a later
                        ' value is smaller, which moves lower factors of safety toward the front.
                        For i As Integer = BinaryResources.GetInt(1) To soil_nail_ground_surface_pop_sort.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                            For j As Integer = i + BinaryResources.GetInt(0) To soil_nail_ground_surface_pop_sort.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                If soil_nail_ground_surface_fs_sort(j) < soil_nail_ground_surface_fs_sort(i) Then
                                    Dim tempSurf As SurfaceLineModule.SurfaceLine = soil_nail_ground_surface_pop_sort(i)
                                    soil_nail_ground_surface_pop_sort(i) = soil_nail_ground_surface_pop_sort(j)
                                    soil_nail_ground_surface_pop_sort(j) = tempSurf
                                    Dim tempFS As Double = soil_nail_ground_surface_fs_sort(i)
                                    soil_nail_ground_surface_fs_sort(i) = soil_nail_ground_surface_fs_sort(j)
                                    soil_nail_ground_surface_fs_sort(j) = tempFS
                                End If
                            Next
                        Next
                        ' The original list is replaced by the sorted accepted surfaces. Later
                        ' population slots and reseeding take surfaces from the front, where the
                        ' lowest factors of safety now sit.
                        soil_nail_ground_surface_pop.Clear()
                        For Each tempSurf As SurfaceLineModule.SurfaceLine In soil_nail_ground_surface_pop_sort
                            soil_nail_ground_surface_pop.Add(tempSurf)
                        Next
                    End If
                End If
            Catch ex As Exception
                gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & " Catch error!" & vbCrLf
                UnitConversions.ProjectName = gaTextBoxOutput
                UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
            End Try

            ' point_id is reused by the seeding branches to hold the top index of the current
            ' surface's point array.
            Dim point_id As Integer
            ' Slot 0 gets the best surface so far with fitness minFS_User and is not analyzed
            ' again. The following slots take exploration surfaces while any are left, and every
            ' other slot takes a mutated copy of the best surface.
            For p As Integer = BinaryResources.GetInt(1) To AUTO_POPULATIONSIZE - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                POPULATION(p) = New SurfaceLineModule.SurfaceLine
                If p = 0 Then
                    next_crit_surf.Copy(next_crit_surf, POPULATION(p))
                    FORCE_NEW_POPULATION(p) = minFS_User
                ElseIf p <= AUTO_ELITESIZE AndAlso soil_nail_ground_surface_pop.Count > p - BinaryResources.GetInt(0) Then
                    soil_nail_ground_surface_pop(p - BinaryResources.GetInt(0)).Copy(soil_nail_ground_surface_pop(p - BinaryResources.GetInt(0)), POPULATION(p))
                    exploration_success_count += BinaryResources.GetInt(0)
                    AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                              SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                              minFS, minFS_reinforced, POPULATION(p), DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                              BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                              logFile, UnitsFT, project.Walls, project)

                    ' A surface without a result, or one that fails the slice checks, gets the
                    ' same value minFS_User started at, so it can never become the best surface.
                    If Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, minForce, designSection.ProjectInfo, ForcePostProcess) Then
                        FORCE_NEW_POPULATION(p) = Me.FactorOfSafety
                        If FORCE_NEW_POPULATION(p) < minFS_User Then
                            minFS_User = FORCE_NEW_POPULATION(p)
                            POPULATION(p).Copy(POPULATION(p), next_crit_surf)
                        End If
                    Else
                        FORCE_NEW_POPULATION(p) = BinaryResources.GetDouble(320)
                    End If
                ElseIf soil_nail_ground_surface_pop.Count > BinaryResources.GetInt(1) AndAlso p - AUTO_ELITESIZE - BinaryResources.GetInt(0) < soil_nail_ground_surface_pop.Count Then
                    Dim p_index As Integer = (p - AUTO_ELITESIZE - BinaryResources.GetInt(0)) Mod soil_nail_ground_surface_pop.Count
                    soil_nail_ground_surface_pop(p_index).Copy(soil_nail_ground_surface_pop(p_index), POPULATION(p))
                    exploration_success_count += BinaryResources.GetInt(0)
                    point_id = POPULATION(p).Points.GetUpperBound(BinaryResources.GetInt(1))

                    ' The number of moves is a fixed fraction of the point count, and each move's
                    ' standard deviation is AUTO_MUTATIONSTD scaled by a fixed factor.
                    For i As Integer = BinaryResources.GetInt(0) To CInt(point_id * BinaryResources.GetDouble(16)) + BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        ' CInt rounds to nearest, so CInt(Rnd() * n) gives 0 to n, with each end
                        ' drawn about half as often as the inner values. The result is then
                        ' shifted by a fixed offset.
                        Dim randomPntToChoose As Integer = CInt(Rnd() * (point_id - BinaryResources.GetInt(3))) + BinaryResources.GetInt(0)
                        Dim deltaX_l As Double = AUTO_ReturnNormalDelta(AUTO_MUTATIONSTD * BinaryResources.GetDouble(5))
                        Dim deltaY_l As Double = AUTO_ReturnNormalDelta(AUTO_MUTATIONSTD * BinaryResources.GetDouble(5))
                        Dim saved_point As GraphDrawing2.DataPoint = POPULATION(p).Points(randomPntToChoose)
                        Dim SmoothedSurface As Boolean = CBool(BinaryResources.GetInt(1))

                        Dim randsign As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)

                        AUTO_MovePoints(POPULATION(p), designSection, case_no, randomPntToChoose, deltaX_l, deltaY_l,
                                        AUTO_Opts, AUTO_OptDirX, AUTO_OptDirY, randsign, SmoothedSurface,
                                        slopeX, slopeY, saved_point, designSection.ProjectInfo, project)
                        ' When SmoothedSurface is True after AUTO_MovePoints, the point is put
                        ' back to saved_point, which undoes that move. The same rule follows every
                        ' AUTO_MovePoints call below.
                        If SmoothedSurface Then POPULATION(p).Points(randomPntToChoose) = saved_point
                    Next
                    AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                              SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                              minFS, minFS_reinforced, POPULATION(p), DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                              BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                              logFile, UnitsFT, project.Walls, project)

                    If Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, minForce, designSection.ProjectInfo, ForcePostProcess) Then
                        FORCE_NEW_POPULATION(p) = Me.FactorOfSafety
                        If FORCE_NEW_POPULATION(p) < minFS_User Then
                            minFS_User = FORCE_NEW_POPULATION(p)
                            POPULATION(p).Copy(POPULATION(p), next_crit_surf)
                        End If
                    Else
                        FORCE_NEW_POPULATION(p) = BinaryResources.GetDouble(320)
                    End If
                Else

                    ' The remaining slots start from a copy of the best surface. The move count
                    ' and the standard deviation both scale with p / AUTO_POPULATIONSIZE, so later
                    ' slots drift further. For example, with a population of 40, slot 10 uses a
                    ' quarter of the base values and slot 30 uses three quarters.
                    next_crit_surf.Copy(next_crit_surf, POPULATION(p))
                    point_id = POPULATION(p).Points.GetUpperBound(BinaryResources.GetInt(1))

                    For i As Integer = BinaryResources.GetInt(0) To CInt(point_id * BinaryResources.GetDouble(5) * (p / AUTO_POPULATIONSIZE)) + BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        Dim randomPntToChoose As Integer = CInt(Rnd() * (point_id - BinaryResources.GetInt(3))) + BinaryResources.GetInt(0)
                        Dim deltaX_l As Double = AUTO_ReturnNormalDelta(AUTO_MUTATIONSTD * (p / AUTO_POPULATIONSIZE))
                        Dim deltaY_l As Double = AUTO_ReturnNormalDelta(AUTO_MUTATIONSTD * (p / AUTO_POPULATIONSIZE))
                        Dim saved_point As GraphDrawing2.DataPoint = POPULATION(p).Points(randomPntToChoose)
                        ' The rounded random index and the sign draw work the same way as in the
                        ' exploration branch above.
                        Dim SmoothedSurface As Boolean = CBool(BinaryResources.GetInt(1))

                        Dim randsign As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)
                        AUTO_MovePoints(POPULATION(p), designSection,
                                        case_no, randomPntToChoose, deltaX_l, deltaY_l,
                                        AUTO_Opts, AUTO_OptDirX, AUTO_OptDirY, randsign, SmoothedSurface,
                                        slopeX, slopeY, saved_point, designSection.ProjectInfo, project)
                        If SmoothedSurface Then POPULATION(p).Points(randomPntToChoose) = saved_point
                    Next
                    AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                              SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                              minFS, minFS_reinforced, POPULATION(p), DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                              BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                              logFile, UnitsFT, project.Walls, project)

                    If Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, minForce, designSection.ProjectInfo, ForcePostProcess) Then
                        FORCE_NEW_POPULATION(p) = Me.FactorOfSafety
                        If FORCE_NEW_POPULATION(p) < minFS_User Then
                            minFS_User = FORCE_NEW_POPULATION(p)
                            POPULATION(p).Copy(POPULATION(p), next_crit_surf)
                        End If
                    Else
                        FORCE_NEW_POPULATION(p) = BinaryResources.GetDouble(320)
                    End If
                End If
            Next
            ' Reports the exploration seeding count only when the counter has risen above its
            ' starting value.
            If exploration_success_count > BinaryResources.GetInt(1) Then
                gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & TextDecoder.Decode("", 61385) & exploration_success_count & " Soil Nail Success!" & vbCrLf
                UnitConversions.ProjectName = gaTextBoxOutput
                UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
            End If

            ' Sort Population Objects based on force
            SortPopulationByFitness(POPULATION, FORCE_NEW_POPULATION)

            ' local_fs_tracking counts generations since the last improvement. It is reset
            ' whenever minFS_User drops and raised once per generation, and it drives mutation
            ' growth, the convergence test and the restart block.
            Dim local_fs_tracking As Integer = BinaryResources.GetInt(1)
            ' generation_best_previous and generation_count_local measure convergence. The count
            ' grows while the best value stays within a tolerance of the recorded one, and it
            ' restarts when the best value moves.
            Dim generation_best_previous As Double = minFS_User
            Dim generation_count_local As Integer = BinaryResources.GetInt(1)
            ' refresh_limit and refresh_start limit form repaints on improvement to those made
            ' once the time limit has passed since refresh_start.
            Dim refresh_limit As Integer = BinaryResources.GetInt(65)
            Dim refresh_start As Date = Now

            'Continue until max generations reached
            For AUTO_GENERATIONCOUNT As Integer = BinaryResources.GetInt(0) To AUTO_MAXGENERATIONS Step BinaryResources.GetInt(0)

                ' With decay enabled, a long stall scales the mutation rate and standard deviation
                ' by fixed factors, with Math.Min capping them. An improvement since the last
                ' recorded best scales them by another factor, with Math.Max holding them above
                ' floors.
                If AUTO_GENERATION_DECAY Then
                    If local_fs_tracking > BinaryResources.GetInt(21) Then
                        AUTO_MUTATIONRATE = Math.Min(AUTO_MUTATIONRATE * BinaryResources.GetDouble(83), BinaryResources.GetDouble(17))
                        AUTO_MUTATIONSTD = Math.Min(AUTO_MUTATIONSTD * BinaryResources.GetDouble(51), BinaryResources.GetDouble(60))
                    ElseIf minFS_User < generation_best_previous Then
                        AUTO_MUTATIONRATE = Math.Max(AUTO_MUTATIONRATE * BinaryResources.GetDouble(247), BinaryResources.GetDouble(69))
                        AUTO_MUTATIONSTD = Math.Max(AUTO_MUTATIONSTD * BinaryResources.GetDouble(247), BinaryResources.GetDouble(82))
                    End If
                End If

                ' Apart from decay, only the standard deviation is rescaled here. It gets a cap
                ' when the best factor of safety is above one threshold and the search has
                ' stalled, and a floor when the best value is below another threshold.
                If minFS_User > BinaryResources.GetDouble(52) AndAlso local_fs_tracking > BinaryResources.GetInt(21) Then
                    AUTO_MUTATIONSTD = Math.Min(AUTO_MUTATIONSTD * BinaryResources.GetDouble(51), BinaryResources.GetDouble(92))
                ElseIf minFS_User < BinaryResources.GetDouble(1006) Then
                    AUTO_MUTATIONSTD = Math.Max(AUTO_MUTATIONSTD * BinaryResources.GetDouble(247), BinaryResources.GetDouble(17))
                End If

                ' The first AUTO_ELITESIZE surfaces are copied into the next generation unchanged.
                ' Their fitness entries stay as they are, because only slots from AUTO_ELITESIZE
                ' on are analyzed again.
                For p As Integer = BinaryResources.GetInt(1) To AUTO_ELITESIZE - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    POPULATION(p).Copy(POPULATION(p), NEW_POPULATION(p))
                Next

                Dim TRW1, TRW2 As Integer

                ' Every other slot gets a child built from two parents, each chosen by tournament
                ' over the current fitness array.
                For p As Integer = AUTO_ELITESIZE To AUTO_POPULATIONSIZE - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' Select surfaces by tournament approach to prepare for crossover
                    TRW1 = TournamentSelection(FORCE_NEW_POPULATION, AUTO_TOURNAMENTSIZE)
                    TRW2 = TournamentSelection(FORCE_NEW_POPULATION, AUTO_TOURNAMENTSIZE)

                    ' The second parent is drawn again until it differs from the first, so a
                    ' surface is never crossed with itself.
                    Do While TRW2 = TRW1
                        TRW2 = TournamentSelection(FORCE_NEW_POPULATION, AUTO_TOURNAMENTSIZE)
                    Loop
                    ' Each slot starts from a fresh SurfaceLine before crossover or copying fills
                    ' it.
                    NEW_POPULATION(p) = New SurfaceLineModule.SurfaceLine
                    ' Rnd() is below AUTO_CROSSOVERRATE with that probability, in which case the
                    ' child is a crossover of both parents. Otherwise the child is a copy of the
                    ' first parent.
                    If Rnd() < AUTO_CROSSOVERRATE Then
                        CrossoverSurfaces(POPULATION(TRW1), POPULATION(TRW2), NEW_POPULATION(p))
                    Else
                        POPULATION(TRW1).Copy(POPULATION(TRW1), NEW_POPULATION(p))
                    End If
                    Dim Number_of_points As Integer = NEW_POPULATION(p).Points.GetUpperBound(BinaryResources.GetInt(1))

                    ' point_mutated counts the moves that were kept, that is, the ones
                    ' AUTO_MovePoints did not flag for restoring.
                    Dim point_mutated As Integer = BinaryResources.GetInt(1)

                    For pp As Integer = BinaryResources.GetInt(0) To Number_of_points - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        ' Each point moves independently with probability AUTO_MUTATIONRATE, by
                        ' normal deltas in X and Y with standard deviation AUTO_MUTATIONSTD.
                        If Rnd() < AUTO_MUTATIONRATE Then
                            Dim deltaX_l As Double = AUTO_ReturnNormalDelta(AUTO_MUTATIONSTD)
                            Dim deltaY_l As Double = AUTO_ReturnNormalDelta(AUTO_MUTATIONSTD)
                            Dim saved_point As GraphDrawing2.DataPoint = NEW_POPULATION(p).Points(pp)
                            Dim SmoothedSurface As Boolean = CBool(BinaryResources.GetInt(1))
                            Dim randsign As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)
                            AUTO_MovePoints(NEW_POPULATION(p), designSection, case_no, pp, deltaX_l, deltaY_l, AUTO_Opts, AUTO_OptDirX, AUTO_OptDirY, randsign, SmoothedSurface, slopeX, slopeY, saved_point, designSection.ProjectInfo, project)
                            If Not SmoothedSurface Then
                                point_mutated = point_mutated + BinaryResources.GetInt(0)
                            Else
                                NEW_POPULATION(p).Points(pp) = saved_point
                            End If
                        End If
                    Next
                    ' If point_mutated is 0, one randomly chosen point gets a further chance to
                    ' move with the same probability, so a child is less often an unchanged copy.
                    If point_mutated = 0 AndAlso Rnd() < AUTO_MUTATIONRATE Then
                        Dim randompoint As Integer = CInt(Rnd() * (Number_of_points - BinaryResources.GetInt(3))) + BinaryResources.GetInt(0)
                        Dim deltaX_l As Double = AUTO_ReturnNormalDelta(AUTO_MUTATIONSTD)
                        Dim deltaY_l As Double = AUTO_ReturnNormalDelta(AUTO_MUTATIONSTD)
                        Dim saved_point As GraphDrawing2.DataPoint = NEW_POPULATION(p).Points(randompoint)
                        Dim SmoothedSurface As Boolean = CBool(BinaryResources.GetInt(1))
                        Dim randsign As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)
                        AUTO_MovePoints(NEW_POPULATION(p), designSection, case_no, randompoint, deltaX_l, deltaY_l, AUTO_Opts, AUTO_OptDirX, AUTO_OptDirY, randsign, SmoothedSurface, slopeX, slopeY, saved_point, designSection.ProjectInfo, project)
                        If SmoothedSurface Then
                            NEW_POPULATION(p).Points(randompoint) = saved_point
                        End If
                    End If

                    ' A child that breaks the angle limits is replaced by a copy of its first
                    ' parent, so no child that fails this check is kept.
                    If Not SlopeSurfaceMeetsAngleLimitCriteria(NEW_POPULATION(p), slopeX, slopeY, AUTO_Opts) Then
                        POPULATION(TRW1).Copy(POPULATION(TRW1), NEW_POPULATION(p))
                    End If

                Next

                'Swap generations
                Dim swap_surface As SurfaceLineModule.SurfaceLine
                ' Swapping the entries makes the new generation current. The old surfaces stay in
                ' NEW_POPULATION, where the next generation's elite copies and children overwrite
                ' them.
                For q As Integer = BinaryResources.GetInt(1) To AUTO_POPULATIONSIZE - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    swap_surface = POPULATION(q)
                    POPULATION(q) = NEW_POPULATION(q)
                    NEW_POPULATION(q) = swap_surface
                Next

                ' Only children are analyzed. Each child's FORCE_NEW_POPULATION entry is
                ' overwritten with its new factor of safety or with the failure value.
                For q As Integer = BinaryResources.GetInt(1) To AUTO_POPULATIONSIZE - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If q >= AUTO_ELITESIZE Then
                        AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                                  SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                                  minFS, minFS_reinforced, POPULATION(q), DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                                  BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                                  logFile, UnitsFT, project.Walls, project)

                        If Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, minForce, designSection.ProjectInfo, ForcePostProcess) Then
                            FORCE_NEW_POPULATION(q) = Me.FactorOfSafety

                            ' A new best updates minFS_User and next_crit_surf and resets the
                            ' stall counter. It is also published at once: Me and its slices are
                            ' copied into Analysis, soil nail forces go to the design section, and
                            ' results_valid is set on the stage.
                            If FORCE_NEW_POPULATION(q) < minFS_User Then
                                minFS_User = FORCE_NEW_POPULATION(q)
                                POPULATION(q).Copy(POPULATION(q), next_crit_surf)
                                local_fs_tracking = BinaryResources.GetInt(1)
                                Copy(Me, Analysis)
                                CopySlices(Me, Analysis)
                                CopySoilNailForceToSoilNails(case_no, Me, designSection)
                                Analysis.DR_Side = AnalysisNo
                                designSection.Walls(BinaryResources.GetInt(1)).Stages(case_no).results_valid = CBool(BinaryResources.GetInt(0))
                                gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & TextDecoder.Decode("", 62779) & AUTO_GENERATIONCOUNT & TextDecoder.Decode("", 63325) & Math.Round(minFS_User, BinaryResources.GetInt(15)) & vbCrLf
                                UnitConversions.ProjectName = gaTextBoxOutput
                                UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
                                ' When a form is given, it is shown the current surface on every
                                ' improvement, but repainted only after refresh_limit has elapsed
                                ' since refresh_start.
                                If mainForm IsNot Nothing Then
                                    mainForm.SetTemporarySurfaceForAutoIteration(Me)
                                    If GeometryHelpers.TimeFromStartExceedsLimit(refresh_start, refresh_limit) Then
                                        mainForm.Refresh()
                                    End If
                                End If
                            End If

                        Else
                            FORCE_NEW_POPULATION(q) = BinaryResources.GetDouble(320)
                        End If
                    End If
                Next

                'Sort each generation so that each population is of the same but progressively improved
                SortPopulationByFitness(POPULATION, FORCE_NEW_POPULATION)

                ' If the best factor of safety moved by less than the tolerance since the recorded
                ' value, the stall count grows. The loop stops early once both that count and
                ' local_fs_tracking pass their thresholds.
                If Math.Abs(generation_best_previous - minFS_User) < BinaryResources.GetDouble(426) Then
                    generation_count_local = generation_count_local + BinaryResources.GetInt(0)
                    If generation_count_local >= BinaryResources.GetInt(14) AndAlso local_fs_tracking > BinaryResources.GetInt(71) Then
                        gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & " Method Slope Convergence after " & AUTO_GENERATIONCOUNT & " generations.  FSmin Final = " & Math.Round(minFS_User, BinaryResources.GetInt(15)) & vbCrLf
                        UnitConversions.ProjectName = gaTextBoxOutput
                        UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
                        Exit For
                    End If
                Else
                    ' A larger change restarts the count and records the new best as the reference
                    ' for the next comparison.
                    generation_count_local = BinaryResources.GetInt(1)
                    generation_best_previous = minFS_User
                End If

                local_fs_tracking = local_fs_tracking + BinaryResources.GetInt(0)
                ' After enough generations without improvement, the search tries an extrapolated
                ' surface, puts exploration surfaces back, and replaces part of the population
                ' with new random surfaces.
                If local_fs_tracking > BinaryResources.GetInt(42) Then
                    gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & " Method Special Slope Convergence after " & AUTO_GENERATIONCOUNT & vbCrLf
                    UnitConversions.ProjectName = gaTextBoxOutput
                    UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)

                    Dim next_crit_surf_extrap As New SurfaceLineModule.SurfaceLine
                    ' EnhancedExtrapolateSurface builds a surface from next_crit_surf and a
                    ' population member. That surface is analyzed only if the builder succeeds and
                    ' the surface passes the angle limits.
                    If EnhancedExtrapolateSurface(next_crit_surf, POPULATION(BinaryResources.GetInt(1)), next_crit_surf_extrap, slopeX, slopeY) Then

                        If SlopeSurfaceMeetsAngleLimitCriteria(next_crit_surf_extrap, slopeX, slopeY, AUTO_Opts) Then

                            AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                                      SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                                      minFS, minFS_reinforced, next_crit_surf_extrap, DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                                      BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                                      logFile, UnitsFT, project.Walls, project)

                            If Me.HasResult Then
                                If BaseSliceChecksAreProper(Me.Slices, minForce, designSection.ProjectInfo, ForcePostProcess) Then
                                    If Me.FactorOfSafety < minFS_User Then
                                        minFS_User = Me.FactorOfSafety

                                        ' An improving extrapolated surface replaces both
                                        ' next_crit_surf and the chosen population slot. That
                                        ' slot's fitness entry gets the same value, so the two
                                        ' arrays stay in step.
                                        next_crit_surf_extrap.Copy(next_crit_surf_extrap, next_crit_surf)
                                        next_crit_surf_extrap.Copy(next_crit_surf_extrap, POPULATION(BinaryResources.GetInt(1)))
                                        FORCE_NEW_POPULATION(BinaryResources.GetInt(1)) = Me.FactorOfSafety

                                        ' The stall counter is reset, and Me, its slices and the
                                        ' soil nail forces are published to Analysis and the
                                        ' design section, as in the children's improvement path.
                                        local_fs_tracking = BinaryResources.GetInt(1)
                                        Copy(Me, Analysis)
                                        CopySlices(Me, Analysis)
                                        CopySoilNailForceToSoilNails(case_no, Me, designSection)
                                        Analysis.DR_Side = AnalysisNo
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Reseed the bottom of the population with the exploration surfaces
                    If soil_nail_ground_surface_pop.Count > BinaryResources.GetInt(1) Then
                        ' At most a fixed number of exploration surfaces are put back, limited by
                        ' the list length. Each is copied into a slot counted back from the end of
                        ' the population and then given a few normal moves with a fixed standard
                        ' deviation.
                        Dim reseed_count As Integer = Math.Min(BinaryResources.GetInt(2), soil_nail_ground_surface_pop.Count)
                        For r As Integer = BinaryResources.GetInt(1) To reseed_count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Dim target_index As Integer = AUTO_POPULATIONSIZE - BinaryResources.GetInt(0) - r
                            soil_nail_ground_surface_pop(r).Copy(soil_nail_ground_surface_pop(r), POPULATION(target_index))
                            Dim last_point As Integer = POPULATION(target_index).Points.GetUpperBound(BinaryResources.GetInt(1))
                            For m As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                                Dim randomPntToChoose As Integer = CInt(Rnd() * (last_point - BinaryResources.GetInt(3))) + BinaryResources.GetInt(0)
                                Dim deltaX_l As Double = AUTO_ReturnNormalDelta(BinaryResources.GetDouble(17))
                                Dim deltaY_l As Double = AUTO_ReturnNormalDelta(BinaryResources.GetDouble(17))
                                Dim saved_point As GraphDrawing2.DataPoint = POPULATION(target_index).Points(randomPntToChoose)
                                Dim SmoothedSurface As Boolean = CBool(BinaryResources.GetInt(1))
                                Dim randsign As Integer = CInt(Rnd() * BinaryResources.GetFloat(5)) + BinaryResources.GetInt(0)
                                AUTO_MovePoints(POPULATION(target_index), designSection, case_no, randomPntToChoose, deltaX_l, deltaY_l, AUTO_Opts, AUTO_OptDirX, AUTO_OptDirY, randsign, SmoothedSurface, slopeX, slopeY, saved_point, designSection.ProjectInfo, project)
                                If SmoothedSurface Then POPULATION(target_index).Points(randomPntToChoose) = saved_point
                            Next
                        Next
                        gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & TextDecoder.Decode("", 58899) & reseed_count & " Soil Nail Success!" & vbCrLf
                        UnitConversions.ProjectName = gaTextBoxOutput
                        UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
                    End If

                    ' Introduce new random values into the population set for variation
                    For q As Integer = AUTO_ELITESIZE To AUTO_POPULATIONSIZE - BinaryResources.GetInt(15) Step BinaryResources.GetInt(0)
                        ' New end points are drawn uniformly within the left and right search
                        ' ranges, with the right end running from AUTO_XRmax toward AUTO_XRmin as
                        ' in the grid search.
                        Dim rand_xleft_new As Double = AUTO_Opts.AUTO_XLmin + (Rnd() * (AUTO_Opts.AUTO_XLmax - AUTO_Opts.AUTO_XLmin))
                        Dim rand_xright_new As Double = AUTO_Opts.AUTO_XRmax + (Rnd() * (AUTO_Opts.AUTO_XRmin - AUTO_Opts.AUTO_XRmax))
                        Dim new_surface_line As New SurfaceLineModule.SurfaceLine
                        ' The same two-generator fallback as in the grid is used. Only a valid
                        ' surface that passes the angle limits replaces POPULATION(q); otherwise
                        ' the slot and its fitness are kept.
                        Dim new_surface_line_valid As Boolean = SlopeStability2.GenerateReasonableCustomSurfaceNew(case_no, designSection, rand_xleft_new, rand_xright_new, new_surface_line, AUTO_Opts.AUTO_nP, AnalysisNo, SoilCodes, boringData, soilLayers, AUTO_Opts, project)
                        If Not new_surface_line_valid Then
                            new_surface_line_valid = SlopeStability2.GenerateReasonableCustomSurface(case_no, designSection, rand_xleft_new, rand_xright_new, new_surface_line, AUTO_Opts.AUTO_nP, AnalysisNo, SoilCodes, boringData, soilLayers, AUTO_Opts, project)
                        End If
                        If new_surface_line_valid Then
                            If SlopeSurfaceMeetsAngleLimitCriteria(new_surface_line, slopeX, slopeY, AUTO_Opts) Then
                                new_surface_line.Copy(new_surface_line, POPULATION(q))

                                ' IdentifyPotentialWeakLayer returns an offset for the span
                                ' between the surface's first and last point X. This offset feeds
                                ' the target elevation each point is pulled toward below.
                                Dim weak_layer_adjust As Double = IdentifyPotentialWeakLayer(designSection, boringData, soilLayers,
                                    POPULATION(q).Points(BinaryResources.GetInt(1)).X, POPULATION(q).Points(POPULATION(q).Points.GetUpperBound(BinaryResources.GetInt(1))).X, case_no, project)

                                Dim maxPTIndex As Integer = POPULATION(q).Points.GetUpperBound(BinaryResources.GetInt(1))
                                For p As Integer = BinaryResources.GetInt(0) To maxPTIndex - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                    ' perOrderPoints is the point's fraction along the surface, 0
                                    ' at the first point and 1 at the last. For example, point 5
                                    ' of 10 gives 0.5.
                                    Dim perOrderPoints As Double = p / maxPTIndex
                                    Dim ground_elevation As Double = InterpolateGroundElevation(POPULATION(q).Points(p).X, slopeX, slopeY)
                                    ' The offset changes along the surface through a sine of that
                                    ' fraction, so points at different positions get different
                                    ' target elevations.
                                    Dim weakLayerMultiplier As Double = weak_layer_adjust * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(5) * Math.Sin(BinaryResources.GetDouble(10) * perOrderPoints))
                                    ' LfSurfZ is a fixed fraction of the gap between the point and
                                    ' its target elevation, which is ground minus the shaped
                                    ' offset. For example, ground 20, offset 5 and point Y 12 give
                                    ' a gap of 3, so a fraction of 0.5 would give 1.5.
                                    Dim LfSurfZ As Double = (ground_elevation - weakLayerMultiplier - POPULATION(q).Points(p).Y) * BinaryResources.GetDouble(82)

                                    ' Normal noise is added, so surfaces that start from similar
                                    ' end points still end up different.
                                    Dim deltaY_l As Double = LfSurfZ + AUTO_ReturnNormalDelta(BinaryResources.GetDouble(83))
                                    Dim saved_point As GraphDrawing2.DataPoint = POPULATION(q).Points(p)
                                    Dim SmoothedSurface As Boolean = CBool(BinaryResources.GetInt(1))

                                    ' Unlike the random signs elsewhere, randsign_r comes from the
                                    ' point index through Mod, so it cycles along the surface.
                                    Dim randsign_r As Integer = p Mod BinaryResources.GetInt(19) + BinaryResources.GetInt(0)
                                    ' The X delta is a fixed value, while deltaY_l carries the
                                    ' pull toward the target elevation plus the noise.
                                    AUTO_MovePoints(POPULATION(q), designSection, case_no, p, BinaryResources.GetDouble(8), deltaY_l, AUTO_Opts, AUTO_OptDirX, AUTO_OptDirY, randsign_r, SmoothedSurface, slopeX, slopeY, saved_point, designSection.ProjectInfo, project)

                                    If SmoothedSurface Then POPULATION(q).Points(p) = saved_point

                                Next

                                ' Each refreshed surface is analyzed and can become the new best,
                                ' which is then published in the same way as for children.
                                AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                                          SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                                          minFS, minFS_reinforced, POPULATION(q), DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                                          BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                                          logFile, UnitsFT, project.Walls, project)

                                If Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, minForce, designSection.ProjectInfo, ForcePostProcess) Then
                                    FORCE_NEW_POPULATION(q) = Me.FactorOfSafety
                                    If FORCE_NEW_POPULATION(q) < minFS_User Then

                                        minFS_User = FORCE_NEW_POPULATION(q)
                                        POPULATION(q).Copy(POPULATION(q), next_crit_surf)
                                        local_fs_tracking = BinaryResources.GetInt(1)
                                        Copy(Me, Analysis)
                                        CopySlices(Me, Analysis)
                                        CopySoilNailForceToSoilNails(case_no, Me, designSection)
                                        Analysis.DR_Side = AnalysisNo

                                    End If
                                Else
                                    ' A refreshed surface without a result, or one that fails the
                                    ' checks, gets the failure fitness. This keeps its slot from
                                    ' being rated by the replaced surface's old value.
                                    FORCE_NEW_POPULATION(q) = BinaryResources.GetDouble(320)
                                End If
                            End If
                        End If

                    Next

                    ' Sort Population Objects based on force
                    SortPopulationByFitness(POPULATION, FORCE_NEW_POPULATION)

                End If
            Next

            ' The final block runs only if some accepted surface lowered minFS_User below its
            ' starting value. Otherwise this block writes nothing to Analysis or the design
            ' section.
            If minFS_User < BinaryResources.GetDouble(320) Then

                ' The best surface is copied into sliding_surface and analyzed once more. This
                ' makes the critical surface the last one analyzed on Me when
                ' CallSoilNailMobilization runs, so these two steps must stay in this order.
                next_crit_surf.Copy(next_crit_surf, sliding_surface)

                AnalyzeSlopeStabilityCase(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                          SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                          minFS, minFS_reinforced, sliding_surface, DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                          BinaryResources.GetDouble(9), UseDynamicNail, anchor_point, no_tension, CBool(BinaryResources.GetInt(0)),
                                          logFile, UnitsFT, project.Walls, project)

                CallSoilNailMobilization(case_no, designSection, SoilCodes, AnalysisNo, boringData, soilLayers, AUTO_Opts, SELECT_VALUE, correction,
                                         SurfVariation, total_slices_analyzed, slopeX, slopeY, auto_progress_out, terrainpoint_1, terrainpoint_2,
                                         minFS, minFS_reinforced, mobilization_surface, DrillingAndGroutingSuccess, crit_fs, rand_num_slope,
                                         UseDynamicNail, anchor_point, no_tension, logFile, UnitsFT, project)

                ' The final copy into Analysis comes after mobilization, so Analysis receives the
                ' state that CallSoilNailMobilization leaves in Me.
                Copy(Me, Analysis)
                CopySlices(Me, Analysis)
                CopySoilNailForceToSoilNails(case_no, Me, designSection)
                Analysis.DR_Side = AnalysisNo
                designSection.Walls(BinaryResources.GetInt(1)).Stages(case_no).results_valid = CBool(BinaryResources.GetInt(0))
                ' SetSlopeStabilityResultsForDS receives Analysis, so it has to run after the
                ' copies above have filled it.
                SetSlopeStabilityResultsForDS(designSection, case_no, AUTO_Opts, Analysis)

                gaTextBoxOutput = TextDecoder.Decode("", 62331) & case_no & " Method Slope Convergence Min FS = " & Math.Round(minFS_User, BinaryResources.GetInt(15)) & " with: " & exploration_success_count & " Soil Nail Success!" & vbCrLf
                UnitConversions.ProjectName = gaTextBoxOutput
                UnitConversions.Update_TXTbox(tbxSlopeStab, gaTextBoxOutput)
                ' Here the form is repainted whenever it is given, without the time limit used
                ' during the search.
                If mainForm IsNot Nothing Then
                    mainForm.Refresh()
                End If
            End If

        End Sub
    End Class
End Module
