Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        'NEW SLOPE STABILITY AUTOMATIC ITERATION CODE
        Public Sub AnalyzeSlopeStabilityAutomaticIteration(ByRef boreholeIndex As Integer,
                                                      ByRef designSection As SummaryTableBuilder.DesignSection,
                                                      ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
                                                      ByRef DR_Side As Integer,
                                                      ByRef SPH As BoringHelpers.Boring,
                                                      ByRef soilLayers As List(Of EarthPressure.SoilLayer2),
                                                      ByRef slope As SlopeSearchSettings,
                                                      ByRef stage As Integer,
                                                      ByRef notch_geom As SlipPoint(,),
                                                      ByRef resultAnalysis As SlopeAnalysis,
                                                      ByRef TXT As TextBox,
                                                      ByRef co As Integer,
                                                      ByRef cancel As Boolean,
                                                      ByRef no_slip As Double(),
                                                      ByRef no As Double(),
                                                      ByRef point_geometry_invalid As Boolean,
                                                      ByRef notch_dxt_ As Double,
                                                      ByRef notch_dzt_ As Double,
                                                      ByRef Form1 As HelixPile.FormMainNew, ByRef state_ As FileUtilities.LogFile,
                                                      ByRef _UseXDirection As Boolean, ByRef sa As CountryLookup.ProjectModel)

            Me.StatusText = ""

            Dim ok As Integer
            Dim checkSlices As Boolean = True
            Dim textString As String

            Dim sm As New SurfaceLineModule.SurfaceLine
            Dim iter As Integer = 0
            Dim MAX_ITER As Integer
            MAX_ITER = BinaryResources.GetInt(21)

            Dim a_act As Double = slope.A_act
            Dim a_pas As Double = slope.PassiveArea

            Me.DR_Side = DR_Side

            Dim NX As Integer
            Dim NY As Integer
            NX = 0
            NY = 0

            Dim xmin As Double = slope.CenterX
            Dim ymin As Double = slope.CenterY
            NX = 0
            NY = 0

            Dim XL As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Dim XR As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Dim XM As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint

            ' XL and XR are reordered so that XL always has the smaller X, whatever order the
            ' block points were entered in. For example, a start at X=12 and an end at X=4 give
            ' XL=(4,…) and XR=(12,…). This ordered pair is what CallSoilNailMobilization receives
            ' as the block limits further down.
            XL.X = slope.BlockPointStart.X
            XL.Y = slope.BlockPointStart.Y
            XR.X = slope.BlockPointEnd.X
            XR.Y = slope.BlockPointEnd.Y
            If slope.BlockPointEnd.X < slope.BlockPointStart.X Then
                XR.X = slope.BlockPointStart.X
                XR.Y = slope.BlockPointStart.Y
                XL.X = slope.BlockPointEnd.X
                XL.Y = slope.BlockPointEnd.Y
            End If

            ' ReDim without Preserve drops any earlier contents of notch_geom. Because NX and NY
            ' are both 0, the array is a single cell, which then holds the search centre taken
            ' from slope.CenterX and slope.CenterY.
            ReDim notch_geom(NX, NY)
            Dim vNotch As New SlipPoint
            Dim notchValue As Double
            ' The stage's co flag is cleared before any trial. AnalyzeSlopeStabilityAutoSpecific
            ' sets it True each time it accepts a trial, and it is cleared again after the grid
            ' result is copied out.
            designSection.Walls(0).Stages(boreholeIndex).co = False

            Dim P3 As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Dim P4 As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint

            notch_geom(0, 0).X = xmin
            notch_geom(0, 0).Y = ymin
            notch_geom(0, 0).IsSelected = False


            Dim vSurf2 As New SurfaceLineModule.SurfaceLine
            Dim vSurf3 As New SurfaceLineModule.SurfaceLine
            Dim vSurf4 As New SurfaceLineModule.SurfaceLine

            Dim ForceSuccessRange_Resistant As Double
            ' The slice-check tolerance is the force tolerance divided by resource 88, with
            ' resource 240 as its floor, so a zero ForceTolerance still gives a usable band. It is
            ' handed to every BaseSliceChecksAreProper call below.
            ForceSuccessRange_Resistant = slope.ForceTolerance / BinaryResources.GetDouble(88)
            ForceSuccessRange_Resistant = Math.Max(ForceSuccessRange_Resistant, BinaryResources.GetDouble(240))

            Dim nC As Integer
            ' nC sets the number of coarse intervals, and the coarse loop runs i = 0..nC, so it
            ' tries nC+1 surfaces.
            nC = 5
            Dim passo_X As Double
            Dim passo_X2 As Double
            Dim opt_limit_CF As Double
            ' opt_limit_CF is the ceiling that a trial must beat to become the best surface. It
            ' starts at resource 86 and only ever decreases.
            opt_limit_CF = BinaryResources.GetDouble(86)
            ' For the entry point, XLmin=0 and XLmax=10 give passo_X=2, so X1 takes the values 0,
            ' 2, 4, 6, 8 and 10.
            passo_X = (slope.AUTO_XLmax - slope.AUTO_XLmin) / nC
            ' passo_X2 runs from XRmax toward XRmin, so each step moves the exit point the other
            ' way from the entry point. For example, XRmax=40 and XRmin=30 give passo_X2=-2, so X2
            ' takes the values 40, 38, … 30.
            passo_X2 = (slope.AUTO_XRmin - slope.AUTO_XRmax) / nC
            Dim X1 As Double
            Dim X2 As Double

            If DR_Side <= 0 Then
                X1 = BinaryResources.GetDouble(17) * (slope.AUTO_XLmin + slope.AUTO_XLmax)
                X2 = BinaryResources.GetDouble(17) * (slope.AUTO_XRmin + slope.AUTO_XRmax)
            Else
                X1 = BinaryResources.GetDouble(17) * (slope.AUTO_XLmin + slope.AUTO_XLmax)
                X2 = BinaryResources.GetDouble(17) * (slope.AUTO_XRmin + slope.AUTO_XRmax)
            End If

            ' slope is passed ByRef, so this replacement of a non-positive AUTO_DXi by resource 9
            ' also persists in the caller's settings and reaches every later call that receives
            ' slope.
            If slope.AUTO_DXi <= 0 Then slope.AUTO_DXi = BinaryResources.GetDouble(9)

            Dim trialFs As Double
            Dim BreakCycle0 As Boolean
            Dim BreakCycle1 As Boolean
            Dim notchFlag As Boolean
            Dim middleFlag As Boolean
            Dim useInitialLine As Boolean
            Dim evaluate_custom_surfaces As Boolean = False
            ' This one flag selects two things: which candidate generator the coarse stage uses,
            ' and which refinement routine runs at the end (AnalyzeSlopeStabilityAutoSpecific or
            ' AnalyzeSlopeStabilityAutoSpecificFollowSurface).
            evaluate_custom_surfaces = ShouldUseSurfaceFollowingMethod(no_slip, no, slope, BinaryResources.GetDouble(373))

            ' When the stage's cv flag is set, its MainSurfaceLine is tried first. If that line
            ' yields a result, it becomes the best surface, and both the coarse search and the
            ' grid search are skipped.
            If designSection.Walls(0).Stages(boreholeIndex).cv Then

                vSurf2 = GenerateSlidingSurfaceFromInitialLine(designSection.Walls(0).Stages(boreholeIndex).MainSurfaceLine, designSection, boreholeIndex, DR_Side)
                If vSurf2 IsNot Nothing Then
                    ok = AnalyzeSlopeStabilityCase(boreholeIndex, designSection, codeSet, DR_Side, SPH, soilLayers, slope, vNotch, notchValue, stage, co, no_slip, no, cancel, P3, P4, a_act, a_pas, vSurf2, point_geometry_invalid, notch_dxt_, notch_dzt_, BinaryResources.GetDouble(9),
                                               notchFlag, XM, middleFlag, True, state_, _UseXDirection, sa.Walls, sa)
                    If Me.HasResult Then

                        ' The initial line is copied into vSurf3, which tracks the best surface,
                        ' and into vSurf4, which is the fallback. Its factor of safety becomes the
                        ' ceiling for everything that follows.
                        opt_limit_CF = Me.FactorOfSafety
                        vSurf2.Copy(vSurf2, vSurf3)
                        vSurf3.Copy(vSurf3, vSurf4)
                        BreakCycle0 = True
                        trialFs = Me.FactorOfSafety
                        opt_limit_CF = trialFs

                        textString = "    >>>    " & Math.Round(trialFs, 3) & " "
                        UnitConversions.ProjectName = textString
                        UnitConversions.Update_TXTbox(TXT, textString)
                        useInitialLine = True
                    End If
                End If

            End If

            If Not useInitialLine Then
                Dim ok2 As Boolean


                ' This is the standard path: one surface per (X1, X2) pair, built by
                ' GenerateReasonableCustomSurfaceNew with slope.AUTO_nP points.
                If evaluate_custom_surfaces = False Then
                    For i = 0 To nC
                        X1 = slope.AUTO_XLmin + passo_X * i
                        X2 = slope.AUTO_XRmax + passo_X2 * i

                        ok2 = GenerateReasonableCustomSurfaceNew(boreholeIndex, designSection, X1, X2, vSurf2, slope.AUTO_nP, DR_Side, codeSet, SPH, soilLayers, slope, sa)

                        ' On this path, a single failed generation aborts the whole run. The
                        ' method exits before the soft-layer pass, the refinement and
                        ' SetSlopeStabilityResultsForDS, so nothing is written for this borehole.
                        If Not ok2 Then
                            textString = "NUMERICAL PROBLEMS FOR BOREHOLE " & boreholeIndex & ". Surface generation terminated."

                            UnitConversions.ProjectName = textString
                            UnitConversions.Update_TXTbox(TXT, textString)
                            Exit Sub
                        End If

                        ' Surfaces that fail the angle limits are skipped without being analysed.
                        If SlopeSurfaceMeetsAngleLimitCriteria(vSurf2, no_slip, no, slope) = True Then

                            ok = AnalyzeSlopeStabilityCase(boreholeIndex, designSection, codeSet, DR_Side, SPH, soilLayers, slope, vNotch, notchValue, stage, co, no_slip, no, cancel, P3, P4, a_act, a_pas, vSurf2, point_geometry_invalid, notch_dxt_, notch_dzt_, BinaryResources.GetDouble(9),
                                               notchFlag, XM, middleFlag, True, state_, _UseXDirection, sa.Walls, sa)
                            ' A negative status clears HasResult, so a flag left set by an earlier
                            ' trial cannot promote this surface.
                            If ok < 0 Then
                                Me.HasResult = False
                            End If
                            If Me.HasResult Then

                                If Me.FactorOfSafety < opt_limit_CF Then
                                    opt_limit_CF = Me.FactorOfSafety
                                    vSurf2.Copy(vSurf2, vSurf3)
                                    BreakCycle0 = True
                                End If
                            End If

                        End If
                    Next i

                Else
                    ' This is the steep-surface path. nC is doubled, and
                    ' GenerateEntryExitPointsForSteepSurface fills the two node lists that supply
                    ' the entry and exit points.
                    Dim array_N_countLinesSurfaceGenerate As New List(Of NodeTools.Node)
                    Dim array_N_countLinesSurfaceGenerate_LEFT As New List(Of NodeTools.Node)

                    nC = nC * 2
                    Dim ok_followthesurface As Boolean
                    ok_followthesurface = GenerateEntryExitPointsForSteepSurface(boreholeIndex, designSection, slope, DR_Side, sa, no_slip, no, nC, array_N_countLinesSurfaceGenerate, array_N_countLinesSurfaceGenerate_LEFT)
                    If ok_followthesurface Then
                        Dim count_lines_right As Integer = array_N_countLinesSurfaceGenerate_LEFT.Count - 1
                        ' Node i of array_N_countLinesSurfaceGenerate is paired with a node taken
                        ' from the end of array_N_countLinesSurfaceGenerate_LEFT, walking
                        ' backward. With 4 and 6 nodes, i runs 0..3 and the left indices used are
                        ' 5, 4, 3 and 2.
                        Dim limited_loops As Integer = Math.Min((array_N_countLinesSurfaceGenerate.Count - 1), (array_N_countLinesSurfaceGenerate_LEFT.Count - 1))
                        For i = 0 To limited_loops
                            count_lines_right = Math.Max(count_lines_right, 0)

                            ok2 = GenerateReasonableCustomSurfaceFromNodes(boreholeIndex, designSection, array_N_countLinesSurfaceGenerate.Item(i), array_N_countLinesSurfaceGenerate_LEFT.Item(count_lines_right), vSurf2, slope.AUTO_nP, DR_Side, codeSet, SPH, soilLayers, slope, sa, no_slip, no, True)

                            count_lines_right = count_lines_right - 1

                            ' Unlike the standard path, a failed generation here only skips the
                            ' current pair.
                            If ok2 Then
                                If SlopeSurfaceMeetsAngleLimitCriteria(vSurf2, no_slip, no, slope) = True Then
                                    ok = AnalyzeSlopeStabilityCase(boreholeIndex, designSection, codeSet, DR_Side, SPH, soilLayers, slope, vNotch, notchValue, stage, co, no_slip, no, cancel, P3, P4, a_act, a_pas, vSurf2, point_geometry_invalid, notch_dxt_, notch_dzt_, BinaryResources.GetDouble(9),
                                               notchFlag, XM, middleFlag, True, state_, _UseXDirection, sa.Walls, sa)
                                    If ok < 0 Then
                                        Me.HasResult = False
                                    End If
                                    If Me.HasResult Then

                                        If Me.FactorOfSafety < opt_limit_CF Then
                                            opt_limit_CF = Me.FactorOfSafety
                                            vSurf2.Copy(vSurf2, vSurf3)
                                            BreakCycle0 = True
                                        End If
                                    End If
                                End If
                            End If

                        Next i
                    End If
                End If

                ' BreakCycle0 is True when at least one initial or coarse surface produced a
                ' result. Without it, the Exit Sub below ends the run with no soft-layer pass, no
                ' refinement and no result written.
                If BreakCycle0 Then

                    ' vSurf4 keeps the coarse best as a fallback. vSurf3 is re-analysed so that
                    ' Me, trialFs and opt_limit_CF all match it before the grid search starts.
                    vSurf3.Copy(vSurf3, vSurf4)
                    ok = AnalyzeSlopeStabilityCase(boreholeIndex, designSection, codeSet, DR_Side, SPH, soilLayers, slope, vNotch, notchValue, stage, co, no_slip, no, cancel, P3, P4, a_act, a_pas, vSurf3, point_geometry_invalid, notch_dxt_, notch_dzt_, BinaryResources.GetDouble(9),
                                               notchFlag, XM, middleFlag, True, state_, _UseXDirection, sa.Walls, sa)
                    trialFs = Me.FactorOfSafety
                    opt_limit_CF = trialFs
                    Dim stepX As Double
                    Dim stepZ As Double
                    ' Each grid step is its range divided by resource 60 or resource 15, with the
                    ' two divisors swapped according to side, and resource 9 as the lower limit.
                    ' For example, XLmax−XLmin=10 gives an entry step of 10 divided by resource 60
                    ' when DR_Side <= 0.
                    If DR_Side <= 0 Then
                        stepX = Math.Max(Math.Abs(slope.AUTO_XLmax - slope.AUTO_XLmin) / BinaryResources.GetDouble(60), BinaryResources.GetDouble(9))
                        stepZ = Math.Max(Math.Abs(slope.AUTO_XRmax - slope.AUTO_XRmin) / BinaryResources.GetDouble(15), BinaryResources.GetDouble(9))
                    Else
                        stepX = Math.Max(Math.Abs(slope.AUTO_XLmax - slope.AUTO_XLmin) / BinaryResources.GetDouble(15), BinaryResources.GetDouble(9))
                        stepZ = Math.Max(Math.Abs(slope.AUTO_XRmax - slope.AUTO_XRmin) / BinaryResources.GetDouble(60), BinaryResources.GetDouble(9))
                    End If

                    Dim v As Double
                    Dim v_limit As Double
                    Dim l As Double
                    Dim v2 As Double
                    Dim d_limit As Double
                    Dim l2 As Double

                    v = slope.AUTO_XLmax
                    v_limit = slope.AUTO_XLmin
                    l = -stepX
                    ' The outer loop walks the entry X down from XLmax to XLmin, and the inner
                    ' loop walks the exit X up from XRmin to XRmax. If a range is reversed (for
                    ' example XLmax < XLmin), that Double Step loop makes no passes.
                    For x As Double = v To v_limit Step l
                        X1 = x
                        v2 = slope.AUTO_XRmin
                        d_limit = slope.AUTO_XRmax
                        l2 = stepZ
                        For z As Double = v2 To d_limit Step l2
                            X2 = z


                            Dim val_evaluate As Boolean
                            ' trialFs and vSurf3 are passed by reference. After a true return,
                            ' trialFs is read as the candidate's factor of safety, and vSurf3 is
                            ' copied into vSurf2 once the candidate is accepted.
                            val_evaluate = ExamineSlidingSurfaceToExistingAuto(boreholeIndex, trialFs, vSurf3,
                                X1, X2, designSection, codeSet, DR_Side, SPH, soilLayers, slope, stage, co,
                                cancel, no_slip, no, point_geometry_invalid, notch_dxt_, notch_dzt_,
                                vNotch, notchValue, P3, P4, a_act, a_pas,
                                notchFlag, XM, middleFlag, state_, _UseXDirection, sa)
                            ' A candidate is accepted only if the call returns True, it beats the
                            ' current best, HasResult is set, and the slice checks pass. Passing
                            ' the slice checks is required before HasResult counts.
                            If val_evaluate And trialFs < opt_limit_CF Then
                                If Me.HasResult Then

                                    Dim bIsSoundSlice As Boolean
                                    bIsSoundSlice = BaseSliceChecksAreProper(Me.Slices, ForceSuccessRange_Resistant, designSection.ProjectInfo, checkSlices)
                                    If bIsSoundSlice = False Then Me.HasResult = False
                                End If
                                If Me.HasResult Then
                                    opt_limit_CF = trialFs
                                    BreakCycle1 = True
                                    Try
                                        ' After MAX_ITER accepted candidates the text box is
                                        ' emptied and the count restarts, which keeps the progress
                                        ' log short.
                                        iter = iter + 1
                                        If iter > MAX_ITER Then
                                            If TXT IsNot Nothing Then TXT.Text = ""
                                            iter = 0
                                        End If
                                        textString = "iter " & Math.Round(X1, 3) & " /" & Math.Round(X2, 3) & "   NEW LSC = " & Math.Round(trialFs, 3) & " "

                                        UnitConversions.Update_TXTbox(TXT, textString)
                                        vSurf2.Copy(vSurf3, vSurf2)

                                    Catch ex As Exception

                                    End Try
                                End If
                            End If

                        Next z
                    Next x


                    ' If the grid found nothing better, the coarse best kept in vSurf4 becomes
                    ' vSurf2, so the final analysis still has a surface to run on.
                    If BreakCycle1 = False And BreakCycle0 Then
                        vSurf4.Copy(vSurf4, vSurf2)
                        BreakCycle1 = True
                    End If


                    If BreakCycle1 Then
                        ' The final analysis runs on vSurf2 with notchFlag cleared. Its result and
                        ' slices are copied into resultAnalysis and its nail forces into
                        ' designSection. vSurf3 is then set equal to vSurf2, so both refinement
                        ' inputs start from the same line.
                        notchFlag = False
                        ok = AnalyzeSlopeStabilityCase(boreholeIndex, designSection, codeSet, DR_Side, SPH, soilLayers, slope, vNotch, notchValue, stage, co, no_slip, no, cancel, P3, P4, a_act, a_pas, vSurf2, point_geometry_invalid, notch_dxt_, notch_dzt_, BinaryResources.GetDouble(9),
                                               notchFlag, XM, middleFlag, True, state_, _UseXDirection, sa.Walls, sa)
                        CallSoilNailMobilization(boreholeIndex, designSection, codeSet, DR_Side, SPH, soilLayers, slope, vNotch, notchValue, stage, co, no_slip, no, cancel, XL, XR, a_act, a_pas, sm,
                                  point_geometry_invalid, notch_dxt_, notch_dzt_, notchFlag, XM, middleFlag, state_, _UseXDirection, sa)

                        Copy(Me, resultAnalysis)
                        CopySlices(Me, resultAnalysis)
                        CopySoilNailForceToSoilNails(boreholeIndex, Me, designSection)

                        designSection.Walls(0).Stages(boreholeIndex).co = False
                        vSurf2.Copy(vSurf2, vSurf3)


                    End If
                Else
                    Exit Sub
                End If
            End If


            ' The soft-layer pass runs after either path. It may lower opt_limit_CF and replace
            ' vSurf2, but vSurf3 and resultAnalysis are left as they were. Exceptions are
            ' swallowed per surface and for the whole block, so a failure keeps the earlier best.
            If slope.UseSoftLayerExploration Then
                Try
                    ' Call the soft layer exploration function
                    Dim vSurfList As New List(Of SurfaceLineModule.SurfaceLine)
                    GenerateEnhancedSoftLayerExplorationSurfaces(slope, designSection, boreholeIndex, DR_Side, codeSet, SPH, soilLayers, sa, slope.AUTO_nP, vSurfList, no_slip, no)
                    ' Analyze each generated surface
                    For Each vSurf As SurfaceLineModule.SurfaceLine In vSurfList
                        Try
                            ' Filter by angle criteria
                            If SlopeSurfaceMeetsAngleLimitCriteria(vSurf, no_slip, no, slope) Then
                                ' Analyze the slope stability case

                                ok = AnalyzeSlopeStabilityCase(boreholeIndex, designSection, codeSet, DR_Side, SPH, soilLayers, slope, vNotch, notchValue, stage, co, no_slip, no, cancel, P3, P4, a_act, a_pas, vSurf, point_geometry_invalid, notch_dxt_, notch_dzt_, BinaryResources.GetDouble(9),
                                               notchFlag, XM, middleFlag, True, state_, _UseXDirection, sa.Walls, sa)

                                ' Check if the safety factor is lower and meets slice checks
                                If Me.HasResult AndAlso BaseSliceChecksAreProper(Me.Slices, ForceSuccessRange_Resistant, designSection.ProjectInfo, checkSlices) Then
                                    If Me.FactorOfSafety < opt_limit_CF Then
                                        opt_limit_CF = Me.FactorOfSafety
                                        vSurf.Copy(vSurf, vSurf2)
                                        textString = "    >>>    " & Math.Round(Me.FactorOfSafety, 4) & " "
                                        UnitConversions.ProjectName = textString
                                        UnitConversions.Update_TXTbox(TXT, textString)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' Suppress any exceptions during the surface analysis loop
                        End Try
                    Next
                Catch ex As Exception
                    ' Suppress any exceptions in the soft layer exploration block
                End Try
            End If

            ' Both refinement routines receive vSurf2 as SL and vSurf3 as SLF, with -1 as the
            ' temporary-surface number.
            If evaluate_custom_surfaces = False Then
                AnalyzeSlopeStabilityAutoSpecific(boreholeIndex, designSection, codeSet, DR_Side, SPH, soilLayers, slope, stage, notch_geom, resultAnalysis, TXT, co, cancel, no_slip, no, point_geometry_invalid, notch_dxt_, notch_dzt_, Form1, state_, _UseXDirection, sa, vSurf2, vSurf3, -1)
            Else
                AnalyzeSlopeStabilityAutoSpecificFollowSurface(boreholeIndex, designSection, codeSet, DR_Side, SPH, soilLayers, slope, stage, notch_geom, resultAnalysis, TXT, co, cancel, no_slip, no, point_geometry_invalid, notch_dxt_, notch_dzt_, Form1, state_, _UseXDirection, sa, vSurf2, vSurf3, -1)
            End If
            ' The results are written to the design section from resultAnalysis. This is reached
            ' only on runs that did not exit earlier.
            SetSlopeStabilityResultsForDS(designSection, boreholeIndex, slope, resultAnalysis)

        End Sub

    End Class
End Module
