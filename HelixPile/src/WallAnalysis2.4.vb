Imports System.Math

Partial Module WallAnalysis2

    Partial Public Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis

        ''' <summary>
        ''' Searches for the sliding surface with the lowest horizontal force from
        ''' CustomSurface_HorizontalForce. When AlternatingNailLayout2D is set, it evaluates SL0
        ''' once and stops. Otherwise a coarse grid scan over left and right end positions picks a
        ''' starting surface, and then points of that surface are moved one at a time. Each move is
        ''' kept only if the force drops. The best state is copied into bestslice, and BestForce and
        ''' IsComplete are written last. The overload above passes SuccessCounter as loadcombo and
        ''' Index_Wall as calc_Step, so loadcombo picks the side throughout.
        ''' </summary>
        Public Sub AnalyzePassiveSurfaceAutoIterationFull(ByRef calc_Step As Integer, _
                                              ByRef p2 As SummaryTableBuilder.DesignSection, ByRef Co As SoilCodeDefaults.SoilCodeSet, _
                                               ByRef loadcombo As Integer, ByRef cs As BoringHelpers.Boring, ByRef p2s As List(Of EarthPressure.SoilLayer2), ByRef PileInclude As Integer, ByRef bestslice As SlopeStability2.SlopeAnalysis, ByRef tBox As TextBox, _
                                ByRef PI As Integer, ByRef PROBLEM As Boolean, ByRef temp_H() As Double, ByRef temp_F() As Double, ByRef Is_Muliti_Phase_Mobilization As Boolean, _
                                               ByRef V_Reaction As Double, ByRef H_Reaction As Double, ByRef F2 As HelixPile.FormMainNew, ByRef ReturnBestSurface As Boolean, ByRef IncludeNails As Boolean, _
                                                ByRef Is3dCase As Boolean, ByRef AlternatingNailLayout2D As Boolean, ByRef SL0 As SurfaceLineModule.SurfaceLine, ByRef SkinMat As CountryLookup.ProjectModel)

            Dim TB_Text As String
            Dim DirPositive As Boolean
            Dim DirNegative As Boolean
            Dim Q_MULT As Double
            Dim bestsurface As Boolean
            Dim hold_RC_Bottom As Double
            Dim BestF As Double
            Dim CurrentF As Double
            Dim best_F As Double
            Dim ResidualF As Double
            Dim SurfaceOK As Boolean
            Dim polyerror As Boolean
            Dim NOT_XC_GOOD As Boolean
            Dim BestSlip As SlopeStability2.SlipPoint
            Dim bestSurfaceFound As Boolean
            Dim LA_act As Double
            Dim LA_pass As Double
            Dim BP As GraphDrawing2.DataPoint
            Dim wp1 As GraphDrawing2.DataPoint
            Dim wp2 As GraphDrawing2.DataPoint
            Dim CenterOffsetY As Double
            Dim NW1 As Integer

            Dim BEST_SL As SurfaceLineModule.SurfaceLine
            Dim SS As SurfaceLineModule.SurfaceLine
            Dim ExtrapolatedSL As SurfaceLineModule.SurfaceLine

            Dim XL_TEMP As Double
            Dim XR_TEMP As Double
            Dim XL_CURRENT As Double
            Dim XR_CURRENT As Double
            Dim DXL As Double
            Dim DXR As Double
            Dim LastF As Double

            Dim AUTO_XRMin As Double
            Dim AUTO_XRMax As Double
            Dim AUTO_XLMin As Double
            Dim AUTO_XLMax As Double

            Dim ii As Integer
            Dim LastUpper As Integer
            Dim Msg() As String

            Dim MaxIter As Integer
            Dim ITERATION_INT As Integer
            Dim DirX() As Integer
            Dim DirY() As Integer
            Dim LastPtIndex As Integer
            Dim PtDX() As Double
            Dim PtDY() As Double
            Dim IJ As Integer
            Dim nsgU As Integer
            Dim BestIJ As Integer
            Dim ITERATION_DIR As Integer
            Dim CNT As Integer
            Dim MoveAgain As Boolean
            Dim StepX As Double
            Dim StepY As Double
            Dim AUTO_ForceTolerance As Double
            Dim AUTO_FORCE_CHANGE As Double
            Dim RelChange As Double
            Dim ptHold As GraphDrawing2.DataPoint
            Dim DeltaLimit As Double
            Dim ReachedEnd As Boolean

            Dim GUI_IterationCounter As Integer
            Dim REFRESH_GUI_INTERVAL As Integer
            Dim CycleCounter As Integer
            Dim AUTO_MaxIterPerCycleCheck As Integer
            Dim NoImproveCount As Integer
            Dim Max_Cycles As Integer
            Dim START_TIME As Date
            Dim TimeLimit As Integer
            Dim SkipIndex As Integer
            Dim ExtrapF As Double
            Dim EvaluateOnly As Boolean
            Dim SelectNextPoint As Boolean

            ' The status text is set before any evaluation, so a caller reading StatusText during
            ' the search sees it from the start.
            Me.StatusText = TextDecoder.Decode("", 58270)
            ' Q_MULT, BestF and CurrentF all start from the same BinaryResources.GetDouble(8)
            ' value. Q_MULT is then passed unchanged to every force evaluation.
            Q_MULT = BinaryResources.GetDouble(8)
            bestsurface = BinaryResources.GetInt(0) <> 0
            ' Only one of the two direction flags is set, chosen by loadcombo, and the other keeps
            ' its default of False. Both flags feed every force evaluation and
            ' AUTO_MovePointsFollowSurface, so exactly one side's direction is active.
            If loadcombo <= BinaryResources.GetInt(1) Then
                DirNegative = BinaryResources.GetInt(0) <> 0
            Else
                DirPositive = BinaryResources.GetInt(0) <> 0
            End If
            ' This is derived from RC_Side once and passed unchanged to every
            ' CustomSurface_HorizontalForce call, so all evaluations use the same bottom value.
            hold_RC_Bottom = BinaryResources.GetDouble(9) - RC_Side
            BestF = BinaryResources.GetDouble(8)
            CurrentF = BinaryResources.GetDouble(8)

            ' Nails are reset and their skin frictions recomputed once, before any surface is
            ' evaluated, so every evaluation in the search sees the same nail state. This gate
            ' reads the IncludeNailsInRes field, not the IncludeNails parameter, and it skips an
            ' empty nail list.
            If IncludeNailsInRes AndAlso p2.SoilNails.Count <> 0 Then
                For NW1 = BinaryResources.GetInt(1) To p2.SoilNails.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    p2.SoilNails(NW1).ResetNailXZ(p2.SoilNails(NW1).nDIV, p2.SoilNails(NW1).DesignLoad)
                    p2.SoilNails(NW1).SetNailSkinFrictionsAtEachNode(calc_Step, p2, cs, p2s, Co, PROBLEM, Is_Muliti_Phase_Mobilization, SkinMat.Slots, SkinMat)
                Next
            End If

            ' Local copies of the active and passive areas are taken before the scan and passed by
            ' reference to each coarse-scan examination.
            LA_act = SearchLimits.A_act
            LA_pass = SearchLimits.PassiveArea

            ' This uses the same relation as the calling overload, DR_Side =
            ' BinaryResources.GetInt(1) - SuccessCounter, so the side stays consistent with the
            ' XL/XR limits set there.
            DR_Side = BinaryResources.GetInt(1) - loadcombo

            ' The co flag of stage calc_Step is set before the search, whichever branch below is
            ' taken.
            p2.Stages(calc_Step).co = BinaryResources.GetInt(1) <> 0

            ' In this single-evaluation path the result of SL0 becomes BestF directly. BEST_SL, SS
            ' and ExtrapolatedSL are never created, and control goes straight to the final
            ' BestForce assignment.
            If AlternatingNailLayout2D Then
                ' Evaluate the given surface only
                BestF = CustomSurface_HorizontalForce(DirPositive, BinaryResources.GetInt(1) <> 0, Q_MULT, calc_Step, p2, Co, cs, p2s, SearchLimits, BestSlip, ResidualF, PileInclude, PI, temp_H, temp_F, PROBLEM, SL0, Is_Muliti_Phase_Mobilization, V_Reaction, H_Reaction, Is3dCase, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), bestsurface, BinaryResources.GetInt(0) <> 0, Is3D, Width3D, ApplyCorrection, CenterRadius, hold_RC_Bottom, IncludeNailsInRes, SkinMat)
            Else
                ' BEST_SL receives the surface returned by the coarse scan. SS is the working
                ' surface whose points are moved during refinement. ExtrapolatedSL is only filled
                ' when a refinement cycle reaches its far end.
                BEST_SL = New SurfaceLineModule.SurfaceLine
                SS = New SurfaceLineModule.SurfaceLine
                ExtrapolatedSL = New SurfaceLineModule.SurfaceLine

                ' A zero or negative automatic increment is replaced. The replacement is written
                ' into SearchLimits, so it persists after this call.
                If SearchLimits.AUTO_DXi <= BinaryResources.GetDouble(8) Then
                    SearchLimits.AUTO_DXi = BinaryResources.GetDouble(9)
                End If
                ' Scan steps are the end-position ranges divided by BinaryResources divisors, with
                ' a different divisor for each end depending on loadcombo. On the second side each
                ' step is also capped at AutoIncrement. For example, with an XL range of 12 and
                ' AutoIncrement 0.5, DXL is the smaller of 12 / GetDouble(15) and 0.5.
                If loadcombo <= BinaryResources.GetInt(1) Then
                    DXL = Abs(SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin) / BinaryResources.GetDouble(60)
                    DXR = Abs(SearchLimits.AUTO_XRmax - SearchLimits.AUTO_XRmin) / BinaryResources.GetDouble(15)
                Else
                    DXL = Min(Abs(SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin) / BinaryResources.GetDouble(15), AutoIncrement)
                    DXR = Min(Abs(SearchLimits.AUTO_XRmax - SearchLimits.AUTO_XRmin) / BinaryResources.GetDouble(60), AutoIncrement)
                End If
                LastF = best_F
                ' A zero step would keep the For loops below from ever advancing, and a negative
                ' one would reverse their direction, so non-positive steps are replaced before the
                ' scan.
                If DXR <= BinaryResources.GetDouble(8) Then
                    DXR = BinaryResources.GetDouble(9)
                End If
                If DXL <= BinaryResources.GetDouble(8) Then
                    DXL = BinaryResources.GetDouble(9)
                End If
                ' best_F is reset before the coarse scan, and a scanned surface is only accepted
                ' if its force comes in below this value.
                best_F = BinaryResources.GetDouble(252)

                ' The limits are copied into locals so that clipping them to the wall geometry
                ' below never changes SearchLimits itself.
                AUTO_XRMin = SearchLimits.AUTO_XRmin
                AUTO_XRMax = SearchLimits.AUTO_XRmax
                AUTO_XLMax = SearchLimits.AUTO_XLmax
                AUTO_XLMin = SearchLimits.AUTO_XLmin

                ' Limit the search range by the wall geometry
                If loadcombo = BinaryResources.GetInt(0) Then
                    ' Each right-surface point is compared with the one before it, and only points
                    ' left of AUTO_XRMin are considered. A vertical step (equal rounded X) is
                    ' skipped unless its point lies below the first surface point, in which case
                    ' AUTO_XRMin moves to it. A segment whose slope is below the GetDouble(673)
                    ' threshold also moves AUTO_XRMin to its point. If that point is below
                    ' WallBottomActive, the range narrows to that segment and DXR becomes a
                    ' fraction of the segment's width.
                    For ii = BinaryResources.GetInt(0) To p2.Walls(PileInclude).Stages(calc_Step).RightSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        If p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).X < AUTO_XRMin Then
                            If Round(p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).X, BinaryResources.GetInt(2)) = Round(p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii - BinaryResources.GetInt(0)).X, BinaryResources.GetInt(2)) Then
                                If Not (p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).Y < p2.Walls(PileInclude).Stages(calc_Step).RightSurface(BinaryResources.GetInt(1)).Y) Then
                                    Continue For
                                End If
                                If ii > BinaryResources.GetInt(0) Then
                                    AUTO_XRMin = p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).X
                                    Exit For
                                End If
                                AUTO_XRMin = p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).X
                                Exit For
                            End If
                            If (p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).Y - p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii - BinaryResources.GetInt(0)).Y) / (p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).X - p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii - BinaryResources.GetInt(0)).X) < BinaryResources.GetDouble(673) Then
                                If ii > BinaryResources.GetInt(0) Then
                                    AUTO_XRMin = p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).X
                                    If Not (p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).Y < p2.Walls(PileInclude).Stages(calc_Step).WallBottomActive) Then
                                        Exit For
                                    End If
                                    AUTO_XRMin = p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii - BinaryResources.GetInt(0)).X
                                    AUTO_XRMax = p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).X
                                    DXR = BinaryResources.GetDouble(16) * (AUTO_XRMax - AUTO_XRMin)
                                    Exit For
                                End If
                                AUTO_XRMin = p2.Walls(PileInclude).Stages(calc_Step).RightSurface(ii).X
                                Exit For
                            End If
                        End If
                    Next
                ElseIf loadcombo = -1 Then
                    ' This mirrors the right-side clipping for the left surface, walking backward
                    ' from the last point and adjusting AUTO_XLMax. Vertical steps are tested
                    ' against the last point's Y, and segment slopes against the GetDouble(2)
                    ' threshold.
                    LastUpper = p2.Walls(PileInclude).Stages(calc_Step).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    For ii = p2.Walls(PileInclude).Stages(calc_Step).LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                        If p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii).X < AUTO_XRMax Then
                            If Round(p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii + BinaryResources.GetInt(0)).X, BinaryResources.GetInt(2)) = Round(p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii).X, BinaryResources.GetInt(2)) Then
                                If Not (p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii).Y < p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(LastUpper).Y) Then
                                    Continue For
                                End If
                                If ii < LastUpper Then
                                    AUTO_XLMax = p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii).X
                                    Exit For
                                End If
                                AUTO_XLMax = p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii).X
                                Exit For
                            End If
                            If (p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii + BinaryResources.GetInt(0)).Y - p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii).Y) / (p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii + BinaryResources.GetInt(0)).X - p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii).X) > BinaryResources.GetDouble(2) Then
                                If ii < LastUpper Then
                                    AUTO_XLMax = p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii + BinaryResources.GetInt(0)).X
                                    If Not (p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii).Y < p2.Walls(PileInclude).Stages(calc_Step).WallBottomActive) Then
                                        Exit For
                                    End If
                                    AUTO_XLMin = p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii - BinaryResources.GetInt(0)).X
                                    AUTO_XLMax = p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(ii).X
                                    DXL = BinaryResources.GetDouble(16) * (AUTO_XRMax - AUTO_XRMin)
                                    Exit For
                                End If
                                AUTO_XLMax = p2.Walls(PileInclude).Stages(calc_Step).LeftSurface(LastUpper).X
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' Coarse scan of the start and end positions
                For XL_CURRENT = AUTO_XLMax To AUTO_XLMin Step -DXL
                    ' XL runs from its maximum down to its minimum while XR runs upward, so every
                    ' grid pair is evaluated. XL_TEMP and XR_TEMP are copies because the
                    ' examination receives them by reference.
                    XL_TEMP = XL_CURRENT
                    For XR_CURRENT = AUTO_XRMin To AUTO_XRMax Step DXR
                        XR_TEMP = XR_CURRENT
                        ' The examination fills BEST_SL, LastF, SurfaceOK and the other output
                        ' arguments by reference. LastF is the force of the surface just examined.
                        SurfaceOK = ExamineSlidingSurfaceToExistingAutoPassive(calc_Step, best_F, BEST_SL, XL_TEMP, XR_TEMP, p2, Co, DR_Side, cs, p2s, SearchLimits, PileInclude, PI, PROBLEM, temp_H, temp_F, Is_Muliti_Phase_Mobilization, V_Reaction, H_Reaction, BestSlip, ResidualF, wp1, wp2, LA_act, LA_pass, polyerror, BP, NOT_XC_GOOD, DirPositive, LastF, loadcombo, Is3dCase, bestsurface, Is3D, Width3D, SkinMat)

                        ' A grid pair is accepted only if its surface is valid and strictly lowers
                        ' best_F, so on equal forces the first pair found is kept.
                        If LastF < best_F And SurfaceOK Then
                            best_F = LastF
                            ' Errors from the copy or the display are swallowed so they cannot
                            ' stop the scan. best_F has already been updated by then.
                            Try
                                bestSurfaceFound = BinaryResources.GetInt(0) <> 0
                                BEST_SL.Copy(BEST_SL, SS)
                                ' Message pieces are placed by BinaryResources indices, and
                                ' String.Concat joins them in array order, not in the order they
                                ' are assigned.
                                Msg = New String(BinaryResources.GetInt(19) - 1) {}
                                Msg(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62766)
                                Msg(BinaryResources.GetInt(0)) = CStr(Round(XL_TEMP, BinaryResources.GetInt(2)))
                                Msg(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58369)
                                Msg(BinaryResources.GetInt(2)) = CStr(Round(XR_TEMP, BinaryResources.GetInt(2)))
                                Msg(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60966)
                                Msg(BinaryResources.GetInt(16)) = CStr(Round(LastF, BinaryResources.GetInt(2)))
                                Msg(BinaryResources.GetInt(17)) = p2.ProjectInfo.b
                                Msg(BinaryResources.GetInt(18)) = TextDecoder.Decode("", 62407)
                                TB_Text = String.Concat(Msg)
                                UnitConversions.Update_TXTbox(tBox, TB_Text)
                                If F2 IsNot Nothing Then
                                    F2.SetTemporarySurfaceForAutoIteration(Me)
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next

                ' Me and its slices go into bestslice only if some grid pair was accepted. When
                ' none was, refinement still runs on SS as it was created.
                If bestSurfaceFound Then
                    Copy(Me, bestslice)
                    CopySlices(Me, bestslice)
                    BestSlip.IsSelected = BinaryResources.GetInt(0) <> 0
                    SS.Copy(SS, BEST_SL)
                End If

                ' Point by point refinement of the best surface
                DirX = New Integer(BinaryResources.GetInt(20) - 1) {}
                ' The direction vectors filled here drive how AUTO_MovePointsFollowSurface tries
                ' to move a point.
                DirY = New Integer(BinaryResources.GetInt(20) - 1) {}
                AUTO_SetDirectionVectors(DirX, DirY)

                ' There is one X step and one Y step per surface point, sized from SS and seeded
                ' from SearchLimits by AUTO_PassInitialDeltas. ExamineSurfaceInteresections can
                ' later resize these arrays.
                LastPtIndex = SS.Points.GetUpperBound(BinaryResources.GetInt(1))
                PtDX = New Double(LastPtIndex + BinaryResources.GetInt(0) - 1) {}
                PtDY = New Double(LastPtIndex + BinaryResources.GetInt(0) - 1) {}
                AUTO_PassInitialDeltas(PtDX, PtDY, SearchLimits)
                ' The Y steps of the point at the lowest index used (BinaryResources.GetInt(1))
                ' and of the last point are cleared. The selection code below also forces StepY to
                ' zero at these two points.
                PtDY(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                PtDY(LastPtIndex) = BinaryResources.GetDouble(8)

                ITERATION_DIR = BinaryResources.GetInt(0)
                nsgU = BEST_SL.Points.GetUpperBound(BinaryResources.GetInt(1))
                ' DeltaLimit is both the threshold above which steps grow after a success and the
                ' limit given to AUTO_DXiCheckTolerance for convergence.
                DeltaLimit = BestForceValue

                ' With loadcombo -1, selection starts at the last point, walks toward lower
                ' indices and freezes the last point. With the GetInt(0) case it starts below the
                ' range, walks upward and freezes the lowest-index point. For any other value IJ
                ' stays 0 and the direction is GetInt(0).
                Select Case loadcombo
                    Case -1
                        IJ = nsgU
                        ITERATION_DIR = -1
                        PtDX(IJ) = BinaryResources.GetDouble(8)
                        PtDY(IJ) = BinaryResources.GetDouble(8)
                    Case BinaryResources.GetInt(0)
                        IJ = -1
                        ITERATION_DIR = BinaryResources.GetInt(0)
                        PtDX(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                        PtDY(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                End Select

                ' BestIJ remembers the starting index, and selection returns to it whenever a
                ' cycle reaches the far end.
                BestIJ = IJ
                CNT = BinaryResources.GetInt(17)
                ' MaxIter is never below BinaryResources.GetInt(1382), even if
                ' SearchLimits.AUTO_MaxIter is smaller.
                MaxIter = Max(BinaryResources.GetInt(1382), SearchLimits.AUTO_MaxIter)
                GUI_IterationCounter = BinaryResources.GetInt(1)
                REFRESH_GUI_INTERVAL = BinaryResources.GetInt(21)
                CycleCounter = BinaryResources.GetInt(1)
                AUTO_MaxIterPerCycleCheck = BinaryResources.GetInt(45)
                NoImproveCount = BinaryResources.GetInt(1)
                Max_Cycles = BinaryResources.GetInt(37)
                ' best_F is scaled once before refinement, so the first refined evaluation is
                ' compared against this scaled scan result.
                best_F = best_F * BinaryResources.GetDouble(83)
                AUTO_ForceTolerance = BinaryResources.GetDouble(240)
                ' START_TIME and TimeLimit only decide whether F2.Refresh is called during
                ' improvements. They never stop the search.
                START_TIME = Now
                TimeLimit = BinaryResources.GetInt(65)
                ' SkipIndex is the point that selection jumps over. On the loadcombo <= GetInt(1)
                ' side it is the last point.
                SkipIndex = BinaryResources.GetInt(1)
                If loadcombo <= BinaryResources.GetInt(1) Then
                    SkipIndex = nsgU
                End If

                ' Each pass runs one Do loop, which ends through Exit Do, Exit For or Continue
                ' For. The Try swallows any exception, so a failure during one move or evaluation
                ' only ends that iteration.
                For ITERATION_INT = BinaryResources.GetInt(1) To MaxIter Step BinaryResources.GetInt(0)
                    Try
                        SurfaceOK = BinaryResources.GetInt(1) <> 0
                        ' Early iterations evaluate SS unchanged before any point is moved.
                        EvaluateOnly = ITERATION_INT <= BinaryResources.GetInt(1)
                        If Not EvaluateOnly Then
                            ' After AUTO_MaxIterPerCycleCheck iterations, this test can end the
                            ' search with BestF reset.
                            If ITERATION_INT > AUTO_MaxIterPerCycleCheck And If(best_F <= BinaryResources.GetDouble(8), 0, 1) = BinaryResources.GetInt(1) Then
                                BestF = BinaryResources.GetDouble(8)
                                Exit For
                            End If
                        End If

                        ' SelectNextPoint True picks a new point. It is set to False after a
                        ' rejected move, so the same point is retried from the same ptHold.
                        SelectNextPoint = True
                        Do
                            If Not EvaluateOnly Then
                                If SelectNextPoint Then
                                    ' Select the next point to move
                                    IJ = IJ + ITERATION_DIR
                                    ' IJ is clamped to the valid index range before the skip test,
                                    ' so stepping past either end lands on an end point.
                                    IJ = Max(IJ, BinaryResources.GetInt(1))
                                    IJ = Min(IJ, nsgU)
                                    If IJ = SkipIndex Then
                                        If IJ = 0 Then
                                            IJ = IJ + BinaryResources.GetInt(0)
                                        Else
                                            IJ = BinaryResources.GetInt(1)
                                        End If
                                    End If
                                    ' Step sizes come from the point's current deltas through
                                    ' AUTO_ReturnNormalDelta, taken as absolute values. End points
                                    ' get no Y step, so they slide only horizontally.
                                    StepX = Abs(AUTO_ReturnNormalDelta(PtDX(IJ)))
                                    StepY = Abs(AUTO_ReturnNormalDelta(PtDY(IJ)))
                                    If IJ = BinaryResources.GetInt(1) Or IJ = LastPtIndex Then
                                        StepY = BinaryResources.GetDouble(8)
                                    End If
                                    ' The point's position is saved before moving so that a
                                    ' rejected move can be undone.
                                    ptHold = SS.Points(IJ)
                                End If

                                ' Move the point along the surface
                                Do
                                    ' The point is moved repeatedly while
                                    ' AUTO_MovePointsFollowSurface asks for another try and CNT is
                                    ' below BinaryResources.GetInt(19).
                                    MoveAgain = BinaryResources.GetInt(1) <> 0
                                    AUTO_MovePointsFollowSurface(SS, p2, calc_Step, IJ, StepX, StepY, SearchLimits, DirX, DirY, CNT, MoveAgain, temp_H, temp_F, ptHold, DirPositive, ReferencePoint.Y, DirNegative, ReferencePoint.Y)
                                    ' This can insert points, which changes nsgU, IJ and the sizes
                                    ' of PtDX and PtDY by reference, so later indices refer to the
                                    ' adjusted surface.
                                    ExamineSurfaceInteresections(SS, temp_H, temp_F, nsgU, PtDX, PtDY, loadcombo, IJ)
                                Loop While MoveAgain AndAlso CNT < BinaryResources.GetInt(19)

                                ' If the point still could not be placed, the iteration ends at
                                ' the last point in the search direction. Otherwise the next point
                                ' is selected without evaluating.
                                If MoveAgain Then
                                    Select Case DR_Side
                                        Case -1
                                            If IJ = nsgU Then
                                                Continue For
                                            End If
                                        Case BinaryResources.GetInt(0)
                                            If IJ = 0 Then
                                                Continue For
                                            End If
                                    End Select
                                    SelectNextPoint = True
                                    Continue Do
                                End If
                            End If
                            ' After the first pass EvaluateOnly stays False, so every retry within
                            ' this iteration moves a point.
                            EvaluateOnly = False

                            ' The force is evaluated for SS in its current form, including any
                            ' point moves just made.
                            CurrentF = CustomSurface_HorizontalForce(DirPositive, BinaryResources.GetInt(1) <> 0, Q_MULT, calc_Step, p2, Co, cs, p2s, SearchLimits, BestSlip, ResidualF, PileInclude, PI, temp_H, temp_F, PROBLEM, SS, Is_Muliti_Phase_Mobilization, V_Reaction, H_Reaction, Is3dCase, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), bestsurface, BinaryResources.GetInt(0) <> 0, Is3D, Width3D, ApplyCorrection, CenterRadius, hold_RC_Bottom, IncludeNailsInRes, SkinMat)

                            ' This check comes after the evaluation but before any comparison.
                            ' NoImproveCount only ever increases, so the search ends after
                            ' Max_Cycles rejected moves in total, not Max_Cycles in a row.
                            If NoImproveCount >= Max_Cycles Then
                                BestF = best_F
                                IsSolutionFound = BinaryResources.GetInt(0) <> 0
                                Exit For
                            End If

                            ' This is the improvement path. The new force must be strictly below
                            ' best_F.
                            If CurrentF < best_F Then
                                AUTO_FORCE_CHANGE = Abs(CurrentF - best_F)
                                ' The message goes to UnitConversions.ProjectName on every
                                ' improvement. The text box is updated only when IncludeNails is
                                ' set and the rounded force also drops, and it is cleared every
                                ' REFRESH_GUI_INTERVAL updates.
                                Msg = New String(BinaryResources.GetInt(17) - 1) {}
                                Msg(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57653)
                                Msg(BinaryResources.GetInt(0)) = CStr(calc_Step)
                                Msg(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59762)
                                Msg(BinaryResources.GetInt(2)) = CStr(Round(CurrentF, BinaryResources.GetInt(15)))
                                Msg(BinaryResources.GetInt(15)) = p2.ProjectInfo.b
                                Msg(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 62407)
                                TB_Text = String.Concat(Msg)
                                UnitConversions.ProjectName = TB_Text
                                Try
                                    If Round(CurrentF, BinaryResources.GetInt(15)) < Round(best_F, BinaryResources.GetInt(15)) And IncludeNails Then
                                        GUI_IterationCounter = GUI_IterationCounter + BinaryResources.GetInt(0)
                                        If GUI_IterationCounter > REFRESH_GUI_INTERVAL Then
                                            If tBox IsNot Nothing Then
                                                tBox.Text = ""
                                            End If
                                            GUI_IterationCounter = BinaryResources.GetInt(1)
                                        End If
                                        UnitConversions.Update_TXTbox(tBox, TB_Text)
                                        If F2 IsNot Nothing Then
                                            F2.SetTemporarySurfaceForAutoIteration(Me)
                                            If TimeFromStartExceedsLimit(START_TIME, TimeLimit) Then
                                                F2.Refresh()
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try

                                ' Me goes into bestslice together with the current DR_Side, so the
                                ' stored slices and the side always match.
                                BestF = best_F
                                If best_F >= CurrentF Then
                                    Copy(Me, bestslice)
                                    CopySlices(Me, bestslice)
                                    bestslice.DR_Side = DR_Side
                                End If
                                If ITERATION_INT = 0 Then
                                    Continue For
                                End If
                                ' The change is taken relative to the previous best. For example,
                                ' a previous best of 100 and a current force of 98 give
                                ' AUTO_FORCE_CHANGE 2 and RelChange 0.02.
                                If best_F > BinaryResources.GetDouble(8) Then
                                    RelChange = Abs(AUTO_FORCE_CHANGE / best_F)
                                End If
                                BestF = CurrentF

                                ' Converged
                                If (If(RelChange <= AUTO_ForceTolerance, 0, 1) = BinaryResources.GetInt(1) And BestF > BinaryResources.GetDouble(8)) AndAlso AUTO_DXiCheckTolerance(PtDX, PtDY, DeltaLimit) Then
                                    ' On convergence the current state becomes the result. A
                                    ' reference point is then written into WallSpacing of wall
                                    ' GetInt(1) for stage calc_Step.
                                    SurfaceOK = BinaryResources.GetInt(0) <> 0
                                    BestF = CurrentF
                                    Copy(Me, bestslice)
                                    CopySlices(Me, bestslice)
                                    IsSolutionFound = BinaryResources.GetInt(0) <> 0
                                    ' The vertical offset added to the reference point depends on
                                    ' the project unit system.
                                    CenterOffsetY = BinaryResources.GetDouble(85)
                                    If p2.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                                        CenterOffsetY = BinaryResources.GetDouble(43)
                                    End If
                                    ' The X position is taken from the first slice's LeftX and the
                                    ' last slice's RightX, working from the end that matches
                                    ' loadcombo. Y is the higher of the last slice's RightSurfaceY
                                    ' and the first slice's Eta, plus the offset.
                                    Select Case loadcombo
                                        Case -1
                                            p2.Walls(BinaryResources.GetInt(1)).Stages(calc_Step).WallSpacing.X = Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX - BinaryResources.GetDouble(1) * (Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX - -Me.Slices(BinaryResources.GetInt(1)).LeftX)
                                            p2.Walls(BinaryResources.GetInt(1)).Stages(calc_Step).WallSpacing.Y = Max(Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightSurfaceY, Me.Slices(BinaryResources.GetInt(1)).Eta) + CenterOffsetY
                                        Case BinaryResources.GetInt(0)
                                            p2.Walls(BinaryResources.GetInt(1)).Stages(calc_Step).WallSpacing.X = Me.Slices(BinaryResources.GetInt(1)).LeftX + BinaryResources.GetDouble(1) * (Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX - -Me.Slices(BinaryResources.GetInt(1)).LeftX)
                                            p2.Walls(BinaryResources.GetInt(1)).Stages(calc_Step).WallSpacing.Y = Max(Me.Slices(Me.Slices.GetUpperBound(BinaryResources.GetInt(1))).RightSurfaceY, Me.Slices(BinaryResources.GetInt(1)).Eta) + CenterOffsetY
                                    End Select
                                    If F2 IsNot Nothing Then
                                        F2.Refresh()
                                    End If
                                    Exit For
                                End If

                                ' After a success, a step above DeltaLimit grows by the distance
                                ' the point actually moved, so repeated successes in one direction
                                ' speed up the search.
                                If PtDX(IJ) > DeltaLimit Then
                                    PtDX(IJ) += Abs(SS.Points(IJ).X - ptHold.X)
                                End If
                                If PtDY(IJ) > DeltaLimit Then
                                    PtDY(IJ) += Abs(SS.Points(IJ).Y - ptHold.Y)
                                End If
                                ' CNT is reset, and IJ wraps around when it reaches the end for
                                ' this side. best_F takes the new force, and Continue For moves on
                                ' to selecting the next point.
                                CNT = BinaryResources.GetInt(1)
                                Select Case loadcombo
                                    Case -1
                                        If IJ = 0 Then
                                            IJ = LastPtIndex
                                        End If
                                    Case BinaryResources.GetInt(0)
                                        If IJ = LastPtIndex Then
                                            IJ = BinaryResources.GetInt(1)
                                        End If
                                End Select
                                best_F = CurrentF
                                Continue For
                            End If

                            ' No improvement: restore the point
                            NoImproveCount = NoImproveCount + BinaryResources.GetInt(0)
                            ' NoImproveCount is raised before this check, so even an iteration
                            ' that skips here counts toward Max_Cycles.
                            If ITERATION_INT = 0 Then
                                Continue For
                            End If
                            ' A rejected move is undone by restoring the saved point.
                            SS.Points(IJ) = ptHold
                            ' Only when the move loop used all of its tries (CNT at GetInt(19))
                            ' are both steps scaled by GetDouble(17) and the cycle closed.
                            ' Otherwise the same point is retried.
                            If CNT = BinaryResources.GetInt(19) Then
                                PtDX(IJ) *= BinaryResources.GetDouble(17)
                                PtDY(IJ) *= BinaryResources.GetDouble(17)
                            End If
                            If CNT <> BinaryResources.GetInt(19) Then
                                SelectNextPoint = False
                                Continue Do
                            End If

                            ' A cycle ends here. If IJ is at the far end for this side, selection
                            ' returns to BestIJ and extrapolation is tried.
                            CycleCounter = CycleCounter + BinaryResources.GetInt(0)
                            ReachedEnd = BinaryResources.GetInt(1) <> 0
                            Select Case loadcombo
                                Case -1
                                    If IJ = 0 Then
                                        IJ = BestIJ
                                        ReachedEnd = BinaryResources.GetInt(0) <> 0
                                    End If
                                Case BinaryResources.GetInt(0)
                                    If IJ = nsgU Then
                                        IJ = BestIJ
                                        ReachedEnd = BinaryResources.GetInt(0) <> 0
                                    End If
                            End Select

                            If ReachedEnd Then
                                ' An extrapolated surface, built from BEST_SL and SS, is kept only
                                ' if its force is below CurrentF. The stored result and SS are
                                ' then updated from it.
                                If AUTO_ExtrapolateSurface(BEST_SL, SS, ExtrapolatedSL, temp_H, temp_F) Then
                                    ExtrapF = CustomSurface_HorizontalForce(DirPositive, BinaryResources.GetInt(1) <> 0, Q_MULT, calc_Step, p2, Co, cs, p2s, SearchLimits, BestSlip, ResidualF, PileInclude, PI, temp_H, temp_F, PROBLEM, ExtrapolatedSL, Is_Muliti_Phase_Mobilization, V_Reaction, H_Reaction, Is3dCase, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), bestsurface, BinaryResources.GetInt(0) <> 0, Is3D, Width3D, ApplyCorrection, CenterRadius, hold_RC_Bottom, IncludeNailsInRes, SkinMat)
                                    If ExtrapF < CurrentF Then
                                        best_F = ExtrapF
                                        Copy(Me, bestslice)
                                        CopySlices(Me, bestslice)
                                        bestslice.DR_Side = DR_Side
                                        ExtrapolatedSL.Copy(ExtrapolatedSL, SS)
                                    End If
                                End If
                                ' SS and BEST_SL are synchronised at every cycle end, whether or
                                ' not extrapolation helped.
                                SS.Copy(SS, BEST_SL)
                            End If
                            ' CNT is reset so the next point starts with a full set of move tries.
                            ' Exit Do ends this iteration.
                            CNT = BinaryResources.GetInt(1)
                            Exit Do
                        Loop
                    Catch ex As Exception
                    End Try
                Next
            End If

            ' Both branches reach this point, so BestForce always receives the final BestF,
            ' including the early-exit and single-evaluation cases.
            BestForce = BestF
            IsComplete = BinaryResources.GetInt(0) <> 0
        End Sub

        ''' <summary>
        ''' Finds where EvSL crosses itself, using tempXC and tempYC. When more than
        ''' BinaryResources.GetInt(1) intersection points are found, it reshapes the line and
        ''' refreshes nsgU. It also clamps RCDot into the valid index range and resizes the step
        ''' arrays. ReDim Preserve keeps the existing per-point steps and sets new entries to zero.
        ''' Results come back only through the ByRef parameters; the caller passes loadcombo as
        ''' Calc_Step and its point index as RCDot.
        ''' </summary>
        Public Function ExamineSurfaceInteresections(ByRef EvSL As SurfaceLineModule.SurfaceLine, ByRef tempXC As Double(), ByRef tempYC As Double(), ByRef nsgU As Integer, ByRef initx As Double(), ByRef inity As Double(), ByRef Calc_Step As Integer, ByRef RCDot As Integer) As Object

            Dim alltest As New List(Of GraphDrawing2.DataPoint)

            Dim neareststart As New List(Of Integer)
            alltest = EvSL.InternalPointsIntersect(tempXC, tempYC, neareststart)

            If alltest.Count > BinaryResources.GetInt(1) Then  ' There is a NEW CASE of having two starting Dx cases for each intersection point.

                EvSL.AdjustLineForInternalIntersectionPoints(alltest, neareststart, Calc_Step, initx, inity)

                nsgU = EvSL.Points.GetUpperBound(BinaryResources.GetInt(1))
                RCDot = Max(RCDot, BinaryResources.GetInt(1))
                RCDot = Min(RCDot, nsgU)
                ReDim Preserve initx(nsgU + BinaryResources.GetInt(0) - 1)
                ReDim Preserve inity(nsgU + BinaryResources.GetInt(0) - 1)

            End If

        End Function
    End Class
End Module
