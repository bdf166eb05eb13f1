Partial Module SlopeStability2

    Partial Public Class SlopeAnalysis

#Region "Analyze Slope Stability Auto Specific"
        ''' <summary>
        ''' Returns the lowest-factor surface found between the AUTO limits, or Nothing. A
        ''' successful stage initial line is returned at once. Otherwise a coarse sweep of
        ''' IterationCountLimit+1 entry/exit pairs runs, followed by a capped grid refinement
        ''' through ExamineSlidingSurfaceToExistingAuto and, optionally, steep-terrain candidates.
        ''' If the sweep finds nothing and ExploreLongSlopes is False, the result is Nothing. Any
        ''' exception also returns Nothing.
        ''' </summary>
        Private Function FindInitialSlopeSurfaceFromLimits(ByRef WallNo As Integer, ByRef PrjDeepex As SummaryTableBuilder.DesignSection, ByRef AnPrj As SoilCodeDefaults.SoilCodeSet, ByRef DR_Side As Integer, ByRef trP As BoringHelpers.Boring, ByRef PTs1 As List(Of EarthPressure.SoilLayer2), ByRef SSA As SlopeStability2.SlopeSearchSettings, ByRef OS_ZoneType As Integer, ByRef TLsecNo As Integer, ByRef ProgressOK As Boolean, ByRef XG As Double(), ByRef YG As Double(), ByRef InitialSurfaceFound As Boolean, ByRef A_act As Double, ByRef A_pas As Double, ByRef GFG2Far As FileUtilities.LogFile, ByRef FullIterationOver As Boolean, ByRef FG2 As CountryLookup.ProjectModel, ByRef TB As TextBox, Optional ByVal ExploreLongSlopes As Boolean = False) As SurfaceLineModule.SurfaceLine
            Try
                Dim FinalSurface As SurfaceLineModule.SurfaceLine = Nothing
                ' MinSF starts at resource 320 and is the ceiling every candidate must beat. A
                ' candidate is kept only if its factor of safety is strictly lower.
                Dim MinSF As Double = BinaryResources.GetDouble(320)
                Dim InitialSurfaceFoundTemp As Boolean = False
                ' This is the same slice-check tolerance as in the automatic iteration:
                ' ForceTolerance divided by resource 88, with resource 240 as the floor.
                Dim dY_tol As Double = SSA.ForceTolerance / BinaryResources.GetDouble(88)
                dY_tol = Math.Max(dY_tol, BinaryResources.GetDouble(240))
                Dim ZeroUpliftMoment As Boolean = True
                Dim IterationCountLimit As Integer = BinaryResources.GetInt(16)
                Dim dx, dX1, xL, xR, sf1 As Double
                Dim PrototypeSurface As New SurfaceLineModule.SurfaceLine
                Dim SL As New SurfaceLineModule.SurfaceLine
                Dim AreaAct As Double = SSA.A_act
                Dim AreaPas As Double = SSA.PassiveArea
                Dim AuxFlag1 As Boolean = False
                Dim AuxPoint1 As New GraphDrawing2.DataPoint
                Dim AuxPoint2 As New GraphDrawing2.DataPoint
                Dim AuxPoint3 As New GraphDrawing2.DataPoint
                Dim AuxFlag2 As Boolean = False
                Dim Kh As SlopeStability2.SlipPoint = Nothing
                Dim ForceTol As Double = 0
                Dim dXC, dYC As Double
                Dim gNums, mNums As Integer
                Dim Msg As String

                If PrjDeepex.Walls(0).Stages(WallNo).cv Then
                    PrototypeSurface = GenerateSlidingSurfaceFromInitialLine(PrjDeepex.Walls(0).Stages(WallNo).MainSurfaceLine, PrjDeepex, WallNo, DR_Side)
                    If PrototypeSurface IsNot Nothing Then
                        ' A surface counts only when the status is nonnegative and HasResult is
                        ' True. AndAlso ensures HasResult is read only after a nonnegative status.
                        If Me.AnalyzeSlopeStabilityCase(WallNo, PrjDeepex, AnPrj, DR_Side, trP, PTs1, SSA, Kh, ForceTol, OS_ZoneType, TLsecNo, XG, YG, ProgressOK, AuxPoint1, AuxPoint2, AreaAct, AreaPas, PrototypeSurface, InitialSurfaceFound, A_act, A_pas, BinaryResources.GetDouble(9), AuxFlag1, AuxPoint3, AuxFlag2, True, GFG2Far, FullIterationOver, FG2.Walls, FG2) >= 0 AndAlso Me.HasResult = True Then
                            MinSF = Me.FactorOfSafety
                            FinalSurface = New SurfaceLineModule.SurfaceLine
                            PrototypeSurface.Copy(PrototypeSurface, FinalSurface)
                            InitialSurfaceFoundTemp = True
                            If TB IsNot Nothing Then
                                Msg = "" & CStr(MinSF)
                                UnitConversions.Update_TXTbox(TB, Msg)
                            End If
                            ' The early return means the initial line, once analysed successfully,
                            ' is the answer even when the AUTO limits might hold a lower surface.
                            Return FinalSurface
                        End If
                    End If
                End If

                ' The loop runs cn = 0..IterationCountLimit. xL climbs from XLmin by dx while xR
                ' falls from XRmax by dX1. For example, a limit of 4 with XL 0..8 and XR 40..32
                ' gives the pairs (0,40), (2,38), … (8,32).
                dx = (SSA.AUTO_XLmax - SSA.AUTO_XLmin) / IterationCountLimit
                dX1 = (SSA.AUTO_XRmin - SSA.AUTO_XRmax) / IterationCountLimit
                For cn = 0 To IterationCountLimit
                    xL = SSA.AUTO_XLmin + dx * cn
                    xR = SSA.AUTO_XRmax + dX1 * cn
                    ' Here a failed generation or a failed angle check just skips that pair,
                    ' rather than ending the search.
                    If SlopeStability2.GenerateReasonableCustomSurfaceNew(WallNo, PrjDeepex, xL, xR, PrototypeSurface, SSA.AUTO_nP, DR_Side, AnPrj, trP, PTs1, SSA, FG2) Then
                        If SlopeSurfaceMeetsAngleLimitCriteria(PrototypeSurface, XG, YG, SSA) Then
                            If AnalyzeSlopeStabilityCase(WallNo, PrjDeepex, AnPrj, DR_Side, trP, PTs1, SSA, Kh, ForceTol, OS_ZoneType, TLsecNo, XG, YG, ProgressOK, AuxPoint1, AuxPoint2, AreaAct, AreaPas, PrototypeSurface, InitialSurfaceFound, A_act, A_pas, BinaryResources.GetDouble(9), AuxFlag1, AuxPoint3, AuxFlag2, True, GFG2Far, FullIterationOver, FG2.Walls, FG2) >= 0 AndAlso Me.HasResult = True AndAlso Me.FactorOfSafety < MinSF Then
                                MinSF = Me.FactorOfSafety
                                ' FinalSurface is created only on the first success, so Nothing
                                ' tells the caller that no surface passed.
                                If FinalSurface Is Nothing Then FinalSurface = New SurfaceLineModule.SurfaceLine
                                PrototypeSurface.Copy(PrototypeSurface, FinalSurface)
                                InitialSurfaceFoundTemp = True
                            End If
                        End If
                    End If
                Next cn
                ' With ExploreLongSlopes set, the grid and steep-terrain passes run even when the
                ' sweep found nothing.
                If InitialSurfaceFoundTemp = False And ExploreLongSlopes = False Then
                    Return Nothing
                Else
                    ' The grid steps are sized exactly as in
                    ' AnalyzeSlopeStabilityAutomaticIteration: the range divided by resource 60 or
                    ' resource 15 according to side, floored at resource 9.
                    If DR_Side <= 0 Then
                        dXC = Math.Max(Math.Abs(SSA.AUTO_XLmax - SSA.AUTO_XLmin) / BinaryResources.GetDouble(60), BinaryResources.GetDouble(9))
                        dYC = Math.Max(Math.Abs(SSA.AUTO_XRmax - SSA.AUTO_XRmin) / BinaryResources.GetDouble(15), BinaryResources.GetDouble(9))
                    Else
                        dXC = Math.Max(Math.Abs(SSA.AUTO_XLmax - SSA.AUTO_XLmin) / BinaryResources.GetDouble(15), BinaryResources.GetDouble(9))
                        dYC = Math.Max(Math.Abs(SSA.AUTO_XRmax - SSA.AUTO_XRmin) / BinaryResources.GetDouble(60), BinaryResources.GetDouble(9))
                    End If
                    gNums = 0
                    ' mNums caps the total number of grid evaluations. gNums counts across both
                    ' loops, so the pair that pushes it past mNums is never evaluated, and the
                    ' outer loop stops too.
                    mNums = BinaryResources.GetInt(45)
                    ' sf1 is passed ByRef and comes back holding each candidate's factor of
                    ' safety. It is compared with MinSF but never reset, so it carries over from
                    ' one call to the next.
                    sf1 = MinSF
                    Dim XL1 As Double = SSA.AUTO_XLmax
                    Dim XL2 As Double = SSA.AUTO_XLmin
                    Dim XLi As Double = -dXC
                    For Xc = XL1 To XL2 Step XLi
                        Dim XR1 As Double = SSA.AUTO_XRmin
                        Dim XR2 As Double = SSA.AUTO_XRmax
                        Dim XRi As Double = dYC
                        For XRc = XR1 To XR2 Step XRi
                            gNums = gNums + 1
                            If gNums > mNums Then Exit For
                            xL = Xc
                            xR = XRc
                            ' AndAlso short-circuits, so the slice checks run only for results
                            ' that already beat MinSF.
                            If Me.ExamineSlidingSurfaceToExistingAuto(WallNo, sf1, SL, xL, xR, PrjDeepex, AnPrj, DR_Side, trP, PTs1, SSA, OS_ZoneType, TLsecNo, ProgressOK, XG, YG, InitialSurfaceFound, A_act, A_pas, Kh, ForceTol, AuxPoint1, AuxPoint2, AreaAct, AreaPas, AuxFlag1, AuxPoint3, AuxFlag2, GFG2Far, FullIterationOver, FG2) AndAlso sf1 < MinSF AndAlso Me.HasResult = True AndAlso BaseSliceChecksAreProper(Me.Slices, dY_tol, PrjDeepex.ProjectInfo, ZeroUpliftMoment) Then
                                MinSF = sf1

                                SL.Copy(SL, FinalSurface)

                                If TB IsNot Nothing Then
                                    Msg = "" & "XL: " & CStr(xL) & " XR: " & CStr(xR) & " FS:" & CStr(MinSF)
                                    UnitConversions.Update_TXTbox(TB, Msg)
                                End If
                            End If
                        Next
                        If gNums > mNums Then Exit For
                    Next Xc
                    If ExploreLongSlopes Then
                        Dim Surfaces = New List(Of SurfaceLineModule.SurfaceLine)
                        ' XR1 is the point count handed to
                        ' GenerateExplorationSurfacesForSteepTerrain. It defaults to AUTO_nP, or
                        ' is the upper bound of FinalSurface.Points when a surface exists.
                        Dim XR1 As Integer = SSA.AUTO_nP
                        If (FinalSurface IsNot Nothing) Then
                            If (FinalSurface.Points IsNot Nothing) Then
                                XR1 = FinalSurface.Points.GetUpperBound(0)
                            End If
                        End If
                        GenerateExplorationSurfacesForSteepTerrain(SSA, PrjDeepex, WallNo, DR_Side, AnPrj, trP, PTs1, FG2, XR1, Surfaces, BinaryResources.GetInt(19), XG, YG)
                        For indx = 0 To Surfaces.Count - 1
                            ' The returned value is tested like the status elsewhere: only a
                            ' nonnegative value together with HasResult and a lower factor
                            ' replaces the best surface.
                            Dim DummyFS = AnalyzeSlopeStabilityCase(WallNo, PrjDeepex, AnPrj, DR_Side, trP, PTs1, SSA, Kh, ForceTol, OS_ZoneType, TLsecNo, XG, YG, ProgressOK, AuxPoint1, AuxPoint2, AreaAct, AreaPas, Surfaces(indx), InitialSurfaceFound, A_act, A_pas, BinaryResources.GetDouble(9), AuxFlag1, AuxPoint3, AuxFlag2, True, GFG2Far, FullIterationOver, FG2.Walls, FG2)
                            If DummyFS >= 0 AndAlso Me.HasResult = True AndAlso Me.FactorOfSafety < MinSF Then
                                MinSF = Me.FactorOfSafety
                                If FinalSurface Is Nothing Then FinalSurface = New SurfaceLineModule.SurfaceLine
                                Surfaces(indx).Copy(Surfaces(indx), FinalSurface)
                                InitialSurfaceFoundTemp = True
                            End If
                        Next indx
                        ' The result may still be Nothing when no pass produced a valid surface.
                        Return FinalSurface
                    Else

                        Return FinalSurface
                    End If


                End If


            Catch ex As Exception
                ' Any exception yields Nothing, which the caller cannot tell apart from "no
                ' surface found".
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Refines SLF one point at a time. AUTO_MovePoints shifts point jC, and the surface is
        ''' re-analysed after each move. A move that lowers the rounded factor is kept; otherwise
        ''' the saved point bP is restored. Once a sweep reaches the last point, an extrapolated
        ''' surface is tried as well. The best result goes to DSS1. The search stops after EndI+1
        ''' passes or when the gains are small and the deltas are within tolerance. A result already
        ''' held by Me on entry is backed up and restored if the search ends worse.
        ''' </summary>
        Public Sub AnalyzeSlopeStabilityAutoSpecific(ByRef TLsecNo As Integer, ByRef PrjDeepex As SummaryTableBuilder.DesignSection, ByRef AnPrj As SoilCodeDefaults.SoilCodeSet, ByRef DR_Side As Integer, ByRef trP As BoringHelpers.Boring, ByRef PTs1 As List(Of EarthPressure.SoilLayer2), ByRef SSA As SlopeStability2.SlopeSearchSettings, ByRef OS_ZoneType As Integer, ByRef ResRange As SlopeStability2.SlipPoint(,), ByRef DSS1 As SlopeStability2.SlopeAnalysis, ByRef TB As TextBox, ByRef TagBC As Integer, ByRef ProgressOK As Boolean, ByRef XG As Double(), ByRef YG As Double(), ByRef InitialSurfaceFound As Boolean, ByRef Start_A As Double, ByRef End_A As Double, ByRef DR_Scale As HelixPile.FormMainNew, ByRef GF2Far As FileUtilities.LogFile, ByRef StopIterations As Boolean, ByRef FG2 As CountryLookup.ProjectModel, ByRef SL As SurfaceLineModule.SurfaceLine, ByRef SLF As SurfaceLineModule.SurfaceLine, Optional ByVal CurrentTempSurfaceNumber As Integer = -1)

            Dim AuxFlag2 As Boolean
            Dim ForceTol As Double
            Dim ContinueLoop As Boolean
            Dim jC As Integer
            Dim dxj, dyj As Double
            Dim bP As GraphDrawing2.DataPoint
            Dim iCount As Integer = 0
            Dim MinBL_PT1 As New GraphDrawing2.DataPoint
            Dim MaxBL_PT2 As New GraphDrawing2.DataPoint
            Dim AuxPoint3 As New GraphDrawing2.DataPoint
            ' The block limits are ordered by X for CallSoilNailMobilization, in the same way as
            ' in the automatic iteration.
            MinBL_PT1.X = SSA.BlockPointStart.X : MinBL_PT1.Y = SSA.BlockPointStart.Y
            MaxBL_PT2.X = SSA.BlockPointEnd.X : MaxBL_PT2.Y = SSA.BlockPointEnd.Y
            If SSA.BlockPointEnd.X < SSA.BlockPointStart.X Then
                MaxBL_PT2.X = SSA.BlockPointStart.X : MaxBL_PT2.Y = SSA.BlockPointStart.Y
                MinBL_PT1.X = SSA.BlockPointEnd.X : MinBL_PT1.Y = SSA.BlockPointEnd.Y
            End If
            Dim AuxPoint1 As New GraphDrawing2.DataPoint
            Dim AuxPoint2 As New GraphDrawing2.DataPoint
            Dim ZeroUpliftMoment As Boolean = True
            Dim rT1 As String
            Dim SL1tmp As New SurfaceLineModule.SurfaceLine
            'Automated Find Minimum SF Slope

            Dim LineCount As Integer = 0
            ' CT is the number of progress lines written before the text box is emptied.
            Dim CT As Integer = BinaryResources.GetInt(21)

            ' Without an incoming result, MinSF and NewMinSF start at resource 320 and SetMinSF at
            ' resource 86. With one, all three take Me's factor of safety.
            Dim MinSF As Double = BinaryResources.GetDouble(320)
            Dim NewMinSF As Double = BinaryResources.GetDouble(320)
            Dim RealSF As Double
            Dim SetMinSF As Double = BinaryResources.GetDouble(86)

            Dim SL_B As New SlopeStability2.SlopeAnalysis
            Dim BackupSaved As Boolean = False
            ' The incoming result is copied into SL_B, and SetMinSF keeps its factor of safety,
            ' for the comparison after the loop.
            If Me.HasResult = True Then
                MinSF = Me.FactorOfSafety
                NewMinSF = MinSF
                SetMinSF = MinSF
                BackupSaved = True
                CopyTo(SL_B)
                CopySlicesTo(SL_B)
            End If


            Dim SL2 As New SurfaceLineModule.SurfaceLine
            Dim dY_tol As Double = SSA.ForceTolerance / BinaryResources.GetDouble(88)
            dY_tol = Math.Max(dY_tol, BinaryResources.GetDouble(240))

            Dim A_act As Double = SSA.A_act
            Dim A_pas As Double = SSA.PassiveArea
            Dim iEI1 As Boolean
            Dim Kh As SlopeStability2.SlipPoint = Nothing

            ' The direction tables have resource 20 entries. AUTO_SetDirectionVectors fills them,
            ' and they are handed unchanged to every AUTO_MovePoints call.
            Dim XDR(BinaryResources.GetInt(20) - 1) As Integer
            Dim YDR(BinaryResources.GetInt(20) - 1) As Integer

            AUTO_SetDirectionVectors(XDR, YDR)

            Dim p As Integer = SLF.Points.GetUpperBound(0)
            Dim DeltaXI(p), DeltaYI(p) As Double
            AUTO_PassInitialDeltas(DeltaXI, DeltaYI, SSA)
            DeltaYI(0) = 0
            DeltaYI(p) = 0

            Dim XDRTOP, NewJ As Integer
            Dim XDRI As Integer = 1
            Dim jC1 As Integer = 0
            Dim iEI As Boolean
            Dim Xslow As Double = BinaryResources.GetDouble(240)
            ' XDRTOP is the last point index of SL. It bounds jC on the negative side and marks
            ' the end of a sweep there.
            XDRTOP = SL.Points.GetUpperBound(0)
            Dim sDelS As Double
            Dim TargetDXYMax As Double = BinaryResources.GetDouble(16)
            Dim RunExtrapolation As Boolean
            Dim IsUSuccessful As Boolean
            Dim TimeLimit As Integer
            Dim StartTime As Date

            ' The start index lies one step outside the range, so the first increment lands on an
            ' end point. DR_Side -1 starts at -1 with step +1, so point 0 is first. DR_Side 1
            ' starts at XDRTOP+1 with step -1, so the last point is first. Any other value keeps
            ' jC=0 and XDRI=1, so point 1 is first.
            Select Case DR_Side
                Case -1
                    jC = -1
                    XDRI = 1
                Case 1
                    jC = XDRTOP + 1
                    XDRI = -1
            End Select
            ' NewJ stores that start index, so a sweep can restart from it after extrapolation.
            NewJ = jC
            ' jC1 is passed ByRef to AUTO_MovePoints and compared with resource 19. That
            ' comparison decides whether the same point is retried through GoTo 2.
            jC1 = BinaryResources.GetInt(17)
            ' The loop runs at least resource 1382 passes, or AUTO_MaxIter if that is larger, plus
            ' one.
            Dim EndI = Math.Max(BinaryResources.GetInt(1382), SSA.AUTO_MaxIter)

            TimeLimit = BinaryResources.GetInt(65)
            ' StartTime and TimeLimit gate the form Refresh calls, so a refresh happens only once
            ' the time limit has been exceeded.
            StartTime = Now

            For iCount = 0 To EndI
                Try
                    Dim Status As Integer
                    ContinueLoop = False
                    ' Pass 0 skips the move and analyses SLF as received, to set the starting
                    ' factor.
                    If iCount <= 0 Then GoTo 3
1:                  jC = jC + XDRI

                    Select Case DR_Side
                        Case -1
                            ' Clamping keeps jC within the point indices when the increment steps
                            ' past an end.
                            jC = Math.Min(jC, XDRTOP)
                        Case 1
                            jC = Math.Max(jC, 0)
                    End Select

                    dxj = Math.Abs(AUTO_ReturnNormalDelta(DeltaXI(jC)))
                    dyj = Math.Abs(AUTO_ReturnNormalDelta(DeltaYI(jC)))

                    If jC = 0 Or jC = p Then dyj = 0

                    bP = SLF.Points(jC)

2:                  iEI = False

                    AUTO_MovePoints(SLF, PrjDeepex, TLsecNo, jC, dxj, dyj, SSA, XDR, YDR, jC1, iEI, XG, YG, bP, PrjDeepex.ProjectInfo, FG2)

                    ' iEI True means the move was not usable. The same point is retried while jC1
                    ' is below resource 19. After that, the next point is taken, or, at the final
                    ' point, the pass ends.
                    If iEI = True Then

                        If jC1 < BinaryResources.GetInt(19) Then
                            GoTo 2
                        Else
                            Select Case DR_Side
                                Case -1
                                    If jC <> XDRTOP Then GoTo 1
                                    Continue For
                                Case 1
                                    If jC <> 0 Then GoTo 1
                                    Continue For
                                Case Else
                                    GoTo 1
                            End Select

                        End If
                    End If
3:                  iEI1 = False

                    Status = Me.AnalyzeSlopeStabilityCase(TLsecNo, PrjDeepex, AnPrj, DR_Side, trP, PTs1, SSA, Kh, ForceTol, OS_ZoneType, TagBC, XG, YG, ProgressOK, AuxPoint1, AuxPoint2, A_act, A_pas, SLF, InitialSurfaceFound, Start_A, End_A, BinaryResources.GetDouble(9), iEI1, AuxPoint3, AuxFlag2, True, GF2Far, StopIterations, FG2.Walls, FG2)

                    ' A result counts only when the slice checks pass and the status is
                    ' nonnegative. Either failure clears HasResult.
                    If Me.HasResult = True Then If BaseSliceChecksAreProper(Me.Slices, dY_tol, PrjDeepex.ProjectInfo, ZeroUpliftMoment) = False Then Me.HasResult = False
                    If Status < 0 Then Me.HasResult = False

                    If Me.HasResult = True Then
                        RealSF = Me.FactorOfSafety

                        PrjDeepex.Walls(0).Stages(TLsecNo).co = True
                        CallSoilNailMobilization(TLsecNo, PrjDeepex, AnPrj, DR_Side, trP, PTs1, SSA, Kh, ForceTol, OS_ZoneType, TagBC, XG, YG, ProgressOK, MinBL_PT1, MaxBL_PT2, A_act, A_pas, SL1tmp, InitialSurfaceFound, Start_A, End_A, iEI1, AuxPoint3, AuxFlag2, GF2Far, StopIterations, FG2)

                        ' Both factors are rounded to resource 19 decimals, so differences below
                        ' that precision are not treated as gains.
                        If Math.Round(RealSF, BinaryResources.GetInt(19)) < Math.Round(NewMinSF, BinaryResources.GetInt(19)) Then

                            ' sDelS is the size of this gain and is tested against Xslow for
                            ' convergence.
                            sDelS = Math.Abs(RealSF - NewMinSF)
                            rT1 = "XSL " & TLsecNo & " fs: " & CStr(Math.Round(RealSF, 4)) & vbCr

                            UnitConversions.ProjectName = rT1

                            NewMinSF = RealSF
                            Try
                                LineCount = LineCount + 1
                                If LineCount > CT Then
                                    If TB IsNot Nothing Then
                                        TB.Text = ""
                                    End If

                                    LineCount = 0
                                End If

                                UnitConversions.Update_TXTbox(TB, rT1)
                                ' With a negative CurrentTempSurfaceNumber, the form shows Me as
                                ' the temporary surface and is refreshed only after TimeLimit.
                                ' With a nonnegative number, the number is passed through. Display
                                ' errors are swallowed.
                                If DR_Scale IsNot Nothing Then
                                    If CurrentTempSurfaceNumber < 0 Then
                                        DR_Scale.SetTemporarySurfaceForAutoIteration(Me)
                                        If GeometryHelpers.TimeFromStartExceedsLimit(StartTime, TimeLimit) Then
                                            DR_Scale.Refresh()
                                        End If
                                    Else
                                        DR_Scale.SetTemporarySurfaceForAutoIteration(Me, CurrentTempSurfaceNumber)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                            IsUSuccessful = True
                            ' Only a result at or below MinSF is copied into DSS1, together with
                            ' its slices, nail forces and side.
                            If RealSF <= MinSF Then
                                MinSF = RealSF
                                CopyTo(DSS1)
                                CopySlicesTo(DSS1)
                                CopySoilNailForceToSoilNails(TLsecNo, Me, PrjDeepex)
                                DSS1.DR_Side = DR_Side
                            End If
                            If iCount = 0 Then Continue For

                            ' Convergence requires a gain below Xslow together with
                            ' AUTO_DXiCheckTolerance passing. Me and DSS1 then take NewMinSF, the
                            ' surface results are written to the design section, and the loop
                            ' ends.
                            If sDelS < Xslow Then
                                If AUTO_DXiCheckTolerance(DeltaXI, DeltaYI, TargetDXYMax) Then
                                    ContinueLoop = True

                                    Me.HasResult = True
                                    DSS1.HasResult = True
                                    DSS1.FactorOfSafety = NewMinSF
                                    Me.FactorOfSafety = NewMinSF
                                    CopySlidingSurfaceResultsToDS(DSS1, TLsecNo, PrjDeepex)
                                    If CurrentTempSurfaceNumber < 0 AndAlso DR_Scale IsNot Nothing Then DR_Scale.Refresh()
                                    Exit For

                                ElseIf IsUSuccessful = False Then
                                    DeltaXI(jC) = DeltaXI(jC) * BinaryResources.GetDouble(234)
                                    DeltaYI(jC) = DeltaYI(jC) * BinaryResources.GetDouble(234)

                                End If
                            End If

                            If IsUSuccessful = True Then

                                ' Deltas already above TargetDXYMax grow by the distance the point
                                ' just moved. For example, if DeltaXI(jC) is 2.0, above the
                                ' target, and the point moved from X=10.0 to X=10.5, the delta
                                ' becomes 2.5.
                                If DeltaXI(jC) > TargetDXYMax Then _
                                    DeltaXI(jC) = DeltaXI(jC) + Math.Abs(SLF.Points(jC).X - bP.X)
                                If DeltaYI(jC) > TargetDXYMax Then _
                                    DeltaYI(jC) = DeltaYI(jC) + Math.Abs(SLF.Points(jC).Y - bP.Y)
                            End If
                            jC1 = 0

                            ' At the end point, jC wraps just outside the range, so the next
                            ' increment starts a new sweep. On DR_Side -1, jC=p becomes -1 and
                            ' then 0. On DR_Side 1, jC=0 becomes p+1 and then p.
                            Select Case DR_Side
                                Case -1
                                    If jC = p Then jC = -1
                                Case 1
                                    If jC = 0 Then jC = p + 1
                            End Select
                            Continue For
                        End If

                        If iCount = 0 Then Continue For
                        ' The move is rejected and point jC returns to bP. Once the retry count
                        ' reaches resource 19, both deltas are scaled by resource 17.
                        SLF.Points(jC) = bP
                        If jC1 = BinaryResources.GetInt(19) Then
                            DeltaXI(jC) = DeltaXI(jC) * BinaryResources.GetDouble(17)
                            DeltaYI(jC) = DeltaYI(jC) * BinaryResources.GetDouble(17)
                        End If
                    Else
                        If iCount = 0 Then Continue For
                    End If

                    ' Until jC1 reaches resource 19, the same point is moved again.
                    If jC1 <> BinaryResources.GetInt(19) Then
                        GoTo 2
                    End If

                    ' When a sweep has reached its final point, jC returns to NewJ and an
                    ' extrapolated surface is tried.
                    RunExtrapolation = False
                    Select Case DR_Side
                        Case -1
                            If jC = XDRTOP Then
                                jC = NewJ
                                RunExtrapolation = True
                            End If
                        Case 1
                            If jC = 0 Then
                                jC = NewJ
                                RunExtrapolation = True
                            End If
                    End Select

                    If RunExtrapolation = True Then
                        ' AUTO_ExtrapolateSurface builds SL2 from SL and SLF. If SL2 lowers
                        ' NewMinSF, its result goes to DSS1, and SL2 replaces SLF.
                        If AUTO_ExtrapolateSurface(SL, SLF, SL2, XG, YG) Then

                            If Me.AnalyzeSlopeStabilityCase(TLsecNo, PrjDeepex, AnPrj, DR_Side, trP, PTs1, SSA, Kh, ForceTol, OS_ZoneType, TagBC, XG, YG, ProgressOK, AuxPoint1, AuxPoint2, A_act, A_pas, SL2, InitialSurfaceFound, Start_A, End_A, BinaryResources.GetDouble(9), iEI1, AuxPoint3, AuxFlag2, True, GF2Far, StopIterations, FG2.Walls, FG2) < 0 Then
                                Me.HasResult = False
                            End If
                            If Me.HasResult = True AndAlso Me.FactorOfSafety < NewMinSF Then
                                RealSF = Me.FactorOfSafety
                                NewMinSF = Me.FactorOfSafety
                                MinSF = NewMinSF
                                CallSoilNailMobilization(TLsecNo, PrjDeepex, AnPrj, DR_Side, trP, PTs1, SSA, Kh, ForceTol, OS_ZoneType, TagBC, XG, YG, ProgressOK, MinBL_PT1, MaxBL_PT2, A_act, A_pas, SL1tmp, InitialSurfaceFound, Start_A, End_A, iEI1, AuxPoint3, AuxFlag2, GF2Far, StopIterations, FG2)
                                If RealSF <= MinSF Then
                                    MinSF = RealSF
                                    Call Copy(Me, DSS1)
                                    CopySlices(Me, DSS1)
                                    CopySoilNailForceToSoilNails(TLsecNo, Me, PrjDeepex)
                                    DSS1.DR_Side = DR_Side
                                End If
                                SL2.Copy(SL2, SLF)
                            End If

                        End If
                        ' SL takes the current SLF, so the next extrapolation starts from the
                        ' latest surface.
                        SLF.Copy(SLF, SL)
                    End If

                    jC1 = 0

                Catch ex As Exception

                End Try
            Next iCount

            ' The restore runs only if Me held a result on entry. In the single-line If, all three
            ' colon-separated statements run only when DSS1's factor exceeds SetMinSF. If Me ends
            ' without a result, DSS1 is restored from SL_B, and Me is marked as holding the entry
            ' factor.
            If BackupSaved Then
                If Me.HasResult = True Then
                    If DSS1.FactorOfSafety > SetMinSF Then DSS1.FactorOfSafety = SetMinSF : SL_B.CopyTo(DSS1) : SL_B.CopySlicesTo(DSS1)

                Else
                    SL_B.CopyTo(DSS1)
                    SL_B.CopySlicesTo(DSS1)
                    Me.FactorOfSafety = SetMinSF
                    Me.HasResult = True
                End If
            End If

        End Sub
#End Region

    End Class

End Module
