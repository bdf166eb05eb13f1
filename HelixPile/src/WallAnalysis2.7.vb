Imports System.Math
Imports BinaryResources

Partial Module WallAnalysis2


    Partial Public Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis


        ''' <summary>
        ''' Searches for the passive slip surface with the lowest passive force. It takes a starting
        ''' surface from the custom line when bMC is set, or else from a grid of trial wedges, and
        ''' keeps any lower exploration surface. It then runs adaptive simulated annealing: each
        ''' mini-iteration moves one point of the surface and accepts or rejects the move. If no
        ''' starting surface is found it returns before annealing and leaves BestForce,
        ''' ActiveForce2, CognitiveCoefficient, IsComplete and iZO unchanged.
        ''' </summary>
        Sub AnalyzePassiveSurfaceSimulatedAnnealingAdaptive(ByRef SurfaceNo As Integer, ByRef BE As SummaryTableBuilder.DesignSection, ByRef PF_SP As SoilCodeDefaults.SoilCodeSet, ByRef PO As BoringHelpers.Boring, ByRef BH As List(Of EarthPressure.SoilLayer2), ByRef iZO As SlopeStability2.SlopeAnalysis, ByRef Yazi As TextBox, ByRef XPN As Integer, ByRef SLX As Double(), ByRef SLY As Double(), ByRef picrtialHead As Boolean, ByRef NailObes As Double, ByRef NailAxial As Double, ByRef Form As HelixPile.FormMainNew,
                                                                  ByRef bForce As Boolean, ByRef bMoments As Boolean, ByRef CalculateStiffness As Boolean, ByRef bMC As Boolean, ByRef SW As FileUtilities.LogFile, ByRef bCeiling As Boolean, ByRef IM As CountryLookup.ProjectModel, ByRef XTASK As Integer)

            Dim IsRightSide, IsLeftSide As Boolean
            ' Only one of IsLeftSide and IsRightSide is assigned, chosen by comparing SideIndex
            ' with GetInt(1); the other keeps its default of False.
            Dim Is3DOnPassive As Boolean = CBool(GetInt(0))
            Dim originalVerticalPassiveSide As Double = GetDouble(8)
            Dim originalLoadType As Integer = Me.SideIndex
            If Me.SideIndex <= GetInt(1) Then
                IsLeftSide = CBool(GetInt(0))
            Else
                IsRightSide = CBool(GetInt(0))
            End If

            Dim nP As Integer
            Dim R_Width As Double
            Dim nR_Width, nR_UpperCoord, nR_LowerCoord As Integer
            Dim UseNails As Boolean

            ' Fills its ByRef arguments: nP bounds the outer annealing loop, nR_Width sizes each
            ' inner loop, R_Width scales the cooling rate, and nR_UpperCoord goes to the
            ' exploration surface generator.
            GetSAParameters(nP, R_Width, nR_Width, nR_UpperCoord, nR_LowerCoord, UseNails, SearchLimits)

            Dim nP_1 As Integer
            ' nP_1 has GetInt(2) as its floor; it sizes the per-point counters and sets the
            ' exponent in the cooling schedule.
            nP_1 = Max(GetInt(2), SearchLimits.AUTO_nP - GetInt(0))

            ' Both start from the same value, but Zamrqzvane stays fixed as the base that d0 is
            ' rebuilt from at each KP, while zamr2 only seeds e0, which is then adapted and
            ' compounded.
            Dim Zamrqzvane As Double = GetDouble(43)
            Dim zamr2 As Double = GetDouble(43)

            Dim ControlDeistvieBezUSPEH As Integer
            ' The annealing may not stop on the exit test until KP exceeds this count, which
            ' depends on ActiveSide.
            If ActiveSide = GetInt(0) Then
                ControlDeistvieBezUSPEH = GetInt(16)
            Else
                ControlDeistvieBezUSPEH = GetInt(19)
            End If

            ' Max keeps the exit tolerance from falling below GetDouble(240), however small
            ' ForceTolerance is.
            Dim ExitTolerance As Double = Max(SearchLimits.ForceTolerance / GetDouble(88), GetDouble(240))
            Dim SideOffset As Double = GetDouble(9) - RC_Side
            Dim RangeLeft As Double = SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin
            Dim RangeRight As Double = Abs(SearchLimits.AUTO_XRmax - SearchLimits.AUTO_XRmin)
            ' Vertical moves are scaled by the height range of SLY, and horizontal moves by the
            ' wider of the left and right X search ranges.
            Dim D_Razmer As Double = GeometryHelpers.Array_FindMax(SLY) - GeometryHelpers.Array_FindMin(SLY)
            Dim L_Razmer As Double = Max(RangeLeft, RangeRight)

            ' Direction tables filled by AUTO_SetDirectionVectors and passed unchanged to every
            ' point move.
            Dim NSPX(GetInt(20) - 1) As Integer
            Dim NSPY(GetInt(20) - 1) As Integer
            AUTO_SetDirectionVectors(NSPX, NSPY)

            ' Tmp_SurfaceLine holds the best surface found so far, Tmp_SL holds the current
            ' accepted state of the chain, and CurrentSL is the scratch candidate rebuilt from
            ' Tmp_SL before every move.
            Dim Tmp_SurfaceLine As New SurfaceLineModule.SurfaceLine
            Dim Tmp_SL As New SurfaceLineModule.SurfaceLine
            Dim CurrentSL As New SurfaceLineModule.SurfaceLine

            ' Pbest and the final test both use GetDouble(320), so results are stored only if some
            ' evaluated surface produced a lower force.
            Dim Pbest As Double = GetDouble(320)
            Dim CurrentPBest As Double = GetDouble(320)
            Dim PassiveEnergy As Double
            Dim PreviousPbest As Double = GetDouble(320)
            ' Ring buffer of recent changes in the accepted force, used to judge whether the
            ' search is still making progress.
            Dim DeltaPbest(GetInt(21) - 1) As Double
            Dim CurrentD_Max As Integer = GetInt(1)
            Dim Temp_d As Double = GetDouble(9)
            Dim DeltaPbest_Current As Double = GetDouble(8)
            Dim TG_D_Current As Integer = GetInt(1)
            Dim HeatFactor As Double = GetDouble(9)

            ' px_Surfaces counts improving moves per point index and FailSurfaces counts how often
            ' each index is picked; SelectPointBasedOnSuccessRestricted treats them as successes
            ' and tries.
            Dim px_Surfaces(nP_1 + GetInt(0) - 1) As Integer
            Dim FailSurfaces(nP_1 + GetInt(0) - 1) As Integer

            UnitConversions.Update_TXTbox(Yazi, "Passive Surface #" & SurfaceNo & " processing...")

            Dim SurfaceFound As Boolean = CBool(GetInt(1))
            Dim SlipPt As SlopeStability2.SlipPoint = Nothing
            Dim SlipFactor As Double = GetDouble(9)

            ' With bMC the stage's first surface line is evaluated as the starting surface; a NaN
            ' result leaves SurfaceFound unset, so the grid search below runs instead.
            If bMC Then
                Pbest = CustomSurface_HorizontalForce(IsRightSide, CBool(GetInt(1)), originalVerticalPassiveSide, SurfaceNo, BE, PF_SP, PO, BH, SearchLimits, SlipPt, SlipFactor, XTASK, XPN, SLX, SLY, BE.UseCustomLineMode, BE.Walls(GetInt(1)).Stages(SurfaceNo).SurfaceLineList(GetInt(1)), picrtialHead, NailObes, NailAxial, CalculateStiffness, CBool(GetInt(1)), CBool(GetInt(1)), GetDouble(8), GetDouble(8), GetDouble(8), Is3DOnPassive, CBool(GetInt(0)), Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, IM)

                If Not Double.IsNaN(Pbest) Then
                    CurrentPBest = Pbest
                    PreviousPbest = Pbest

                    BE.Walls(GetInt(1)).Stages(SurfaceNo).SurfaceLineList(GetInt(1)).Copy(BE.Walls(GetInt(1)).Stages(SurfaceNo).SurfaceLineList(GetInt(1)), Tmp_SurfaceLine)
                    BE.Walls(GetInt(1)).Stages(SurfaceNo).SurfaceLineList(GetInt(1)).Copy(BE.Walls(GetInt(1)).Stages(SurfaceNo).SurfaceLineList(GetInt(1)), Tmp_SL)
                    SurfaceFound = CBool(GetInt(0))
                    UnitConversions.Update_TXTbox(Yazi, "B/B Used for initial surface. Activated " & Round(Pbest, GetInt(2)) & BE.ProjectInfo.b & ".")
                End If
            End If

            ' Grid seeding runs only when there is no starting surface yet; any trial that lowers
            ' Pbest becomes both the best surface and the chain state.
            If SurfaceFound = False Then
                Dim SRR As Integer = GetInt(19)
                Dim SRRx, SRRy As Double

                If originalLoadType <= GetInt(1) Then
                    ' The step is the side's search range split into SRR parts; a left range of 10
                    ' with SRR of 5 gives SRRx = 2, so each step of TRy moves Level1X by 2.
                    SRRx = (SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin) / SRR
                    SRRy = GetDouble(8)
                Else
                    SRRx = GetDouble(8)
                    SRRy = (SearchLimits.AUTO_XRmax - SearchLimits.AUTO_XRmin) / SRR
                End If


                For [TRy] As Integer = GetInt(1) To SRR Step GetInt(0)
                    For TRx As Integer = GetInt(1) To SRR Step GetInt(0)
                        Try
                            Dim Level1X, Level1y As Double
                            ' On the left side Level1X steps along the left range while the second
                            ' coordinate is held at AUTO_XRmax; on the right side Level1X is held
                            ' at AUTO_XLmax and Level1y steps along the right range.
                            If originalLoadType <= GetInt(1) Then
                                Level1X = SearchLimits.AUTO_XLmin + SRRx * [TRy]
                                Level1y = SearchLimits.AUTO_XRmax
                            Else
                                Level1X = SearchLimits.AUTO_XLmax
                                Level1y = SearchLimits.AUTO_XRmin + SRRy * TRx
                            End If

                            Dim ZiSurf2 As New SurfaceLineModule.SurfaceLine
                            ' A trial counts only if a wedge can be generated, it passes the angle
                            ' limits, its force is not NaN, and that force is below Pbest.
                            If GenerateReasonableTrialCustomSurfacePassiveWedge(SurfaceNo, BE, Level1X, Level1y, ZiSurf2, nP_1, originalLoadType, PF_SP, PO, BH, SearchLimits, bForce, IM) = True Then
                                If SlopeSurfaceMeetsAngleLimitCriteria(ZiSurf2, SLX, SLY, SearchLimits) = True Then
                                    Dim WedgeForce As Double = EvaluatePassiveForce(SurfaceNo, BE, PF_SP, PO, BH, SearchLimits, ZiSurf2, XTASK, XPN, SLX, SLY, picrtialHead, NailObes, NailAxial, CalculateStiffness, IsRightSide, originalVerticalPassiveSide, Is3DOnPassive, SideOffset, IM)

                                    If Not Double.IsNaN(WedgeForce) AndAlso WedgeForce < Pbest Then
                                        Pbest = WedgeForce
                                        CurrentPBest = WedgeForce
                                        PreviousPbest = WedgeForce
                                        ZiSurf2.Copy(ZiSurf2, Tmp_SurfaceLine)
                                        ZiSurf2.Copy(ZiSurf2, Tmp_SL)
                                        SurfaceFound = CBool(GetInt(0))
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                Next

                If SurfaceFound = True Then
                    UnitConversions.Update_TXTbox(Yazi, "Local Minimum found. Activated " & Round(Pbest, GetInt(2)) & BE.ProjectInfo.b & ".")
                Else
                    UnitConversions.Update_TXTbox(Yazi, "Passive Surface #" & SurfaceNo & ": Not found good Passive Point")
                    ' Returns before annealing, so none of the result members or iZO are written.
                    Return
                End If
            End If


            Dim LISTaPOBMioTEzi_To4KI As New List(Of SurfaceLineModule.SurfaceLine)
            ' Exploration surfaces are evaluated in list order; each one that beats Pbest replaces
            ' both the best surface and the chain state.
            GenerateExplorationSurfacesForForceAnalysis(SearchLimits, BE, SurfaceNo, originalLoadType, PF_SP, PO, BH, IM, nP_1, LISTaPOBMioTEzi_To4KI, nR_UpperCoord, SLX, SLY)

            For Each ZiSurf As SurfaceLineModule.SurfaceLine In LISTaPOBMioTEzi_To4KI
                Try
                    If SlopeSurfaceMeetsAngleLimitCriteria(ZiSurf, SLX, SLY, SearchLimits) = True Then

                        Dim StoinostaP As Double = EvaluatePassiveForce(SurfaceNo, BE, PF_SP, PO, BH, SearchLimits, ZiSurf, XTASK, XPN, SLX, SLY, picrtialHead, NailObes, NailAxial, CalculateStiffness, IsRightSide, originalVerticalPassiveSide, Is3DOnPassive, SideOffset, IM)

                        If Not Double.IsNaN(StoinostaP) AndAlso StoinostaP < Pbest Then
                            Pbest = StoinostaP
                            CurrentPBest = StoinostaP
                            PreviousPbest = StoinostaP
                            ZiSurf.Copy(ZiSurf, Tmp_SurfaceLine)
                            ZiSurf.Copy(ZiSurf, Tmp_SL)
                            UnitConversions.Update_TXTbox(Yazi, "Optimal INIT Surface Passive Side: " & Round(Pbest, GetInt(2)) & BE.ProjectInfo.b & ".")
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next


            UnitConversions.Update_TXTbox(Yazi, "Passive Surface #" & SurfaceNo & " heating...")

            ' d0 scales the size of the proposed moves and e0 is the acceptance temperature; both
            ' are rescaled by HeatFactor at the start of each KP.
            Dim d0 As Double = Zamrqzvane
            Dim e0 As Double = zamr2
            Dim TG_COMEBACK_Current As Double = GetDouble(17)
            Dim TG_COMEBACK_Last As Double = GetDouble(17)
            Dim Celeviq_Index As Integer = GetInt(1)
            Dim IncreaseCounter As Integer = GetInt(1)
            Dim US_Palka_B As Integer = GetInt(1)
            ' NowTM and PK1 throttle form refreshes through TimeFromStartExceedsLimit.
            Dim NowTM As DateTime = Now
            Dim PK1 As Integer = GetInt(831)

            Dim KP As Integer
            Dim nteta, AcceptanceTeta, Cooling_Gamma, fsrSUM As Double
            Dim MiniIteration As Integer
            Dim UpperPT, jaScenaR, TaMinHaND, TaMaxHaND As Integer
            Dim Subs_uv, Subs_W, nsucc_u, SiloviZnam, Temperatura, MoveVu, MoveVw As Double
            Dim PTzwi As GraphDrawing2.DataPoint
            Dim Activation As Boolean
            Dim jaScenaR_Strana As Integer
            Dim DeltaSDelta As Double
            Dim Varchot_RB As Boolean
            Dim Zadovolstvo As Double

            ' Each KP is one temperature level; the adaptive updates below are skipped at the
            ' first KP, since no change in the accepted force exists yet.
            For KP = GetInt(0) To nP Step GetInt(0)
                Celeviq_Index = GetInt(1)
                IncreaseCounter = GetInt(1)

                If KP > GetInt(0) Then
                    DeltaPbest_Current = Abs(CurrentPBest - PreviousPbest)

                    ' Stores the latest change at the write index, then advances the index modulo
                    ' GetInt(21), the buffer length, so writes wrap and stay in range.
                    DeltaPbest(CurrentD_Max) = DeltaPbest_Current
                    CurrentD_Max = (CurrentD_Max + GetInt(0)) Mod GetInt(21)
                    fsrSUM = GetDouble(8)
                    ' Entries GetInt(1) to GetInt(20) are summed and divided by GetDouble(85) to
                    ' give the reference level that the latest change is compared with.
                    For fsrCNT As Integer = GetInt(1) To GetInt(20)
                        fsrSUM += DeltaPbest(fsrCNT)
                    Next fsrCNT
                    fsrSUM = fsrSUM / GetDouble(85)

                    ' A change above the reference times GetDouble(11) multiplies Temp_d by
                    ' GetDouble(155) with floor GetDouble(5) and resets the stagnation count. A
                    ' change below the reference times GetDouble(17) multiplies it by
                    ' GetDouble(51) with cap GetDouble(43) and advances the count. Otherwise
                    ' Temp_d is updated linearly.
                    If DeltaPbest_Current > fsrSUM * GetDouble(11) Then
                        Temp_d = Max(Temp_d * GetDouble(155), GetDouble(5))
                        TG_D_Current = GetInt(1)

                    ElseIf DeltaPbest_Current < fsrSUM * GetDouble(17) Then
                        Temp_d = Min(Temp_d * GetDouble(51), GetDouble(43))
                        TG_D_Current = TG_D_Current + GetInt(0)

                    Else
                        Temp_d = Temp_d * GetDouble(248) + GetDouble(69)
                    End If


                    ' Once the stagnation count passes GetInt(26), HeatFactor is reset to
                    ' GetDouble(11) to reheat; otherwise it is multiplied by GetDouble(247) and
                    ' held at no less than GetDouble(9).
                    If TG_D_Current > GetInt(26) Then
                        HeatFactor = GetDouble(11)
                        TG_D_Current = GetInt(1)
                        UnitConversions.Update_TXTbox(Yazi, "Passive Surface #" & SurfaceNo & " - Reheating Activated")
                    Else
                        HeatFactor = Max(HeatFactor * GetDouble(247), GetDouble(9))
                    End If

                End If

                nteta = d0 * HeatFactor
                AcceptanceTeta = e0 * HeatFactor

                ' Max clamps Temp_d below GetDouble(17) to that value, so the number of
                ' mini-iterations stops changing once Temp_d drops under it.
                For MiniIteration = GetInt(0) To CInt(nR_Width * (GetDouble(17) + GetDouble(17) / Max(Temp_d, GetDouble(17)))) Step GetInt(0)
                    Try
                        ' Every candidate starts from the accepted chain state, so a rejected or
                        ' skipped move leaves no trace.
                        Tmp_SL.Copy(Tmp_SL, CurrentSL)

                        UpperPT = CurrentSL.Points.GetUpperBound(GetInt(1))
                        ' Right-side surfaces exclude point 0 from the movable range, and
                        ' left-side surfaces exclude the last point, matching the fixed ends
                        ' skipped below.
                        TaMinHaND = If(originalLoadType > GetInt(1), 1, 0)
                        TaMaxHaND = If(originalLoadType <= GetInt(1), UpperPT - GetInt(0), UpperPT)

                        ' After KP passes GetInt(42), a fraction GetDouble(2) of picks use the
                        ' success ratios. Otherwise, with probability GetDouble(82), an end of the
                        ' movable range is picked; the remaining picks are uniform over the range.
                        If KP > GetInt(42) AndAlso Rnd() < GetDouble(2) Then
                            jaScenaR = SelectPointBasedOnSuccessRestricted(px_Surfaces, FailSurfaces, TaMinHaND, TaMaxHaND)
                        ElseIf Rnd() < GetDouble(82) Then
                            If Rnd() < GetDouble(17) Then
                                jaScenaR = TaMinHaND
                            Else
                                jaScenaR = TaMaxHaND
                            End If
                        ElseIf TaMaxHaND > TaMinHaND Then
                            jaScenaR = CInt(CDbl((Rnd() * (TaMaxHaND - TaMinHaND)))) + TaMinHaND
                        Else
                            jaScenaR = TaMinHaND
                        End If

                        jaScenaR = Max(TaMinHaND, Min(TaMaxHaND, jaScenaR))
                        If jaScenaR <= UpperPT Then
                            ' This counts the pick as a try even if the move is later skipped or
                            ' rejected.
                            FailSurfaces(jaScenaR) = FailSurfaces(jaScenaR) + GetInt(0)
                        End If

                        Subs_uv = Rnd()
                        Subs_W = Rnd()

                        ' The sign comes from the side of GetDouble(17) on which the uniform draw
                        ' falls; the magnitude is nteta times a power of
                        ' GetDouble(9)+GetDouble(9)/nteta, so nteta controls how widely the steps
                        ' spread.
                        nsucc_u = Sign(Subs_uv - GetDouble(17)) * nteta * (Pow(GetDouble(9) + GetDouble(9) / nteta, Abs(GetDouble(11) * Subs_uv - GetDouble(9))) - GetDouble(9))
                        Dim nsucc_W As Double = Sign(Subs_W - GetDouble(17)) * nteta * (Pow(GetDouble(9) + GetDouble(9) / nteta, Abs(GetDouble(11) * Subs_W - GetDouble(9))) - GetDouble(9))
                        ' SiloviZnam holds nteta at no less than GetDouble(16); Temperatura
                        ' switches value once KP reaches nP times GetDouble(17).
                        SiloviZnam = Max(GetDouble(16), nteta)
                        Temperatura = If(KP < nP * GetDouble(17), GetDouble(9), GetDouble(22))
                        MoveVu = nsucc_u * L_Razmer * Temperatura * SiloviZnam * Temp_d
                        MoveVw = nsucc_W * D_Razmer * Temperatura * SiloviZnam * Temp_d

                        ' When stagnation has lasted beyond GetInt(16) levels, a fraction
                        ' GetDouble(286) of moves are multiplied by GetDouble(11) to help escape
                        ' the local minimum.
                        If TG_D_Current > GetInt(16) AndAlso Rnd() < GetDouble(286) Then
                            MoveVu = MoveVu * GetDouble(11)
                            MoveVw = MoveVw * GetDouble(11)
                        End If

                        PTzwi = CurrentSL.Points(jaScenaR)
                        Activation = CBool(GetInt(1))
                        jaScenaR_Strana = CInt(Rnd() * GetFloat(5)) + GetInt(0)

                        ' The fixed end point of each side is never moved: the left side skips the
                        ' last index and the right side skips index 0.
                        If originalLoadType <= GetInt(1) Then
                            If jaScenaR = CurrentSL.Points.GetUpperBound(GetInt(1)) Then
                                Continue For
                            End If
                        ElseIf jaScenaR = 0 Then
                            Continue For
                        End If

                        ' The mover may set Activation; a candidate with Activation set is dropped
                        ' before evaluation.
                        AUTO_MovePointsFollowSurface(CurrentSL, BE, SurfaceNo, jaScenaR, MoveVu, MoveVw, SearchLimits, NSPX, NSPY, jaScenaR_Strana, Activation, SLX, SLY, PTzwi, IsRightSide, ReferencePoint.Y, IsLeftSide, ReferencePoint.Y)

                        ' After the move the end X is pinned back to the search limit: AUTO_XRmax
                        ' for the last point on the left side, AUTO_XLmax for point GetInt(1) on
                        ' the right side.
                        If originalLoadType <= GetInt(1) Then
                            CurrentSL.Points(CurrentSL.Points.GetUpperBound(GetInt(1))).X = SearchLimits.AUTO_XRmax
                        Else
                            CurrentSL.Points(GetInt(1)).X = SearchLimits.AUTO_XLmax
                        End If

                        If CurrentSL.Points(GetInt(1)).Y <> ReferencePoint.Y Then
                            IncreaseCounter = IncreaseCounter
                        End If

                        If Activation = True Then
                            Continue For
                        End If
                        If SlopeSurfaceMeetsAngleLimitCriteria(CurrentSL, SLX, SLY, SearchLimits) = False Then
                            Continue For
                        End If
                        PassiveEnergy = EvaluatePassiveForce(SurfaceNo, BE, PF_SP, PO, BH, SearchLimits, CurrentSL, XTASK, XPN, SLX, SLY, picrtialHead, NailObes, NailAxial, CalculateStiffness, IsRightSide, originalVerticalPassiveSide, Is3DOnPassive, SideOffset, IM)

                        ' IncreaseCounter counts evaluated moves and Celeviq_Index counts accepted
                        ' ones; their ratio drives the e0 adjustment after the loop.
                        IncreaseCounter += GetInt(0)

                        If Not Double.IsNaN(PassiveEnergy) Then
                            DeltaSDelta = PassiveEnergy - CurrentPBest
                            Varchot_RB = CBool(GetInt(1))
                            ' Lower forces are always accepted and credited to the moved point.
                            ' Higher forces are accepted with probability exp(-Δ/AcceptanceTeta):
                            ' Δ = 2 at AcceptanceTeta = 4 gives about 0.61.
                            If PassiveEnergy < CurrentPBest Then
                                Varchot_RB = CBool(GetInt(0))
                                If jaScenaR <= UpperPT Then
                                    px_Surfaces(jaScenaR) = px_Surfaces(jaScenaR) + GetInt(0)
                                End If
                            Else
                                Zadovolstvo = Exp(-DeltaSDelta / AcceptanceTeta)
                                If Rnd() < Zadovolstvo Then
                                    Varchot_RB = CBool(GetInt(0))
                                End If
                            End If

                            ' An accepted move becomes the chain state. Only a new overall minimum
                            ' updates Tmp_SurfaceLine, copies this analyzer and its slices into
                            ' iZO, and posts a status line.
                            If Varchot_RB Then
                                Celeviq_Index += GetInt(0)
                                PreviousPbest = CurrentPBest
                                CurrentPBest = PassiveEnergy
                                CurrentSL.Copy(CurrentSL, Tmp_SL)
                                If PassiveEnergy < Pbest Then
                                    Pbest = PassiveEnergy
                                    CurrentSL.Copy(CurrentSL, Tmp_SurfaceLine)
                                    US_Palka_B = GetInt(1)
                                    Copy(Me, iZO)
                                    CopySlices(Me, iZO)
                                    iZO.DR_Side = DR_Side

                                    Dim StatusText As String = "Passive Surface #" & SurfaceNo & " TG:" & KP & " MinF=" & Round(Pbest, GetInt(15)) & BE.ProjectInfo.b & ", T=" & Round(Temp_d, GetInt(3)) & ", efR=" & Round(DeltaPbest_Current, GetInt(2)) & "."
                                    UnitConversions.ProjectName = StatusText
                                    UnitConversions.Update_TXTbox(Yazi, StatusText)

                                    If Form IsNot Nothing Then
                                        Form.SetTemporarySurfaceForAutoIteration(Me)
                                        ' The form is redrawn only when TimeFromStartExceedsLimit
                                        ' reports that the PK1 limit has passed since NowTM.
                                        If TimeFromStartExceedsLimit(NowTM, PK1) Then
                                            Form.Refresh()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next

                ' The acceptance ratio is recomputed only when more than GetInt(1) evaluations
                ' took place; otherwise the previous ratio is kept.
                If IncreaseCounter > GetInt(1) Then
                    TG_COMEBACK_Current = Celeviq_Index / IncreaseCounter
                End If

                ' e0 is multiplied by GetDouble(111) when the ratio rises above GetDouble(11)
                ' times TG_COMEBACK_Last, and by GetDouble(239) when it falls below GetDouble(17)
                ' times it.
                If TG_COMEBACK_Current > GetDouble(11) * TG_COMEBACK_Last Then
                    e0 = e0 * GetDouble(111)
                ElseIf TG_COMEBACK_Current < GetDouble(17) * TG_COMEBACK_Last Then
                    e0 = e0 * GetDouble(239)
                End If

                ' d0 is rebuilt from Zamrqzvane at each level, while e0 compounds and is held at
                ' no less than GetDouble(677); KP = 16 with an exponent GetDouble(9)/nP_1 of 0.5
                ' gives Pow = 4, so the decay is exp(-4·Cooling_Gamma).
                Cooling_Gamma = R_Width * (GetDouble(11) - Temp_d)
                d0 = Zamrqzvane * Exp(-Cooling_Gamma * Pow(KP, GetDouble(9) / nP_1))
                e0 = Max(e0 * Exp(-Cooling_Gamma * Pow(KP, GetDouble(9) / nP_1)), GetDouble(677))

                US_Palka_B = US_Palka_B + GetInt(0)

                ' Stopping needs all three at once: a small latest change, enough levels done, and
                ' Temp_d below GetDouble(17).
                If DeltaPbest_Current < ExitTolerance AndAlso KP > ControlDeistvieBezUSPEH AndAlso Temp_d < GetDouble(17) Then
                    UnitConversions.Update_TXTbox(Yazi, "Passive Surface #" & SurfaceNo & " reached EXIT TEMPERATURE at TG:" & KP & ", MinF=" & Round(Pbest, GetInt(15)) & BE.ProjectInfo.b & ".")
                    Exit For
                End If
            Next KP


            ' Results are written only if some surface beat the starting value of Pbest.
            If Pbest < GetDouble(320) Then
                BestForce = Pbest

                If CalculateStiffness = True Then
                    ' With CalculateStiffness, the best surface is evaluated again with the
                    ' stiffness argument set to CBool(GetInt(1)), and the gap from BestForce is
                    ' stored in CognitiveCoefficient; otherwise CognitiveCoefficient is set to
                    ' GetDouble(8).
                    ActiveForce2 = EvaluatePassiveForce(SurfaceNo, BE, PF_SP, PO, BH, SearchLimits, Tmp_SurfaceLine, XTASK, XPN, SLX, SLY, picrtialHead, NailObes, NailAxial, CBool(GetInt(1)), IsRightSide, originalVerticalPassiveSide, Is3DOnPassive, SideOffset, IM)
                    CognitiveCoefficient = BestForce - ActiveForce2
                Else
                    ActiveForce2 = BestForce
                    CognitiveCoefficient = GetDouble(8)
                End If
                IsComplete = CBool(GetInt(0))

                ' The analyzer's final state and slices are copied into iZO, with DR_Side carried
                ' over separately.
                Copy(Me, iZO)
                CopySlices(Me, iZO)

                iZO.DR_Side = DR_Side
                UnitConversions.Update_TXTbox(Yazi, "Passive Surface #" & SurfaceNo & " Optimized F=" & Round(BestForce, GetInt(15)) & BE.ProjectInfo.b & ", T=" & Round(Temp_d, GetInt(2)) & ".")

                If Form IsNot Nothing Then
                    Form.Refresh()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the index between min and max with the highest success ratio plus random noise.
        ''' Indices outside either array are skipped, and an index with no more than GetInt(1) tries
        ''' scores GetDouble(8) plus noise. If no score beats GetDouble(3), min is returned; 3
        ''' successes in 12 tries score 0.25 before the noise.
        ''' </summary>
        Private Function SelectPointBasedOnSuccessRestricted(ByVal SuccessCounts() As Integer, ByVal TryCounts() As Integer, ByVal min As Integer, ByVal max As Integer) As Integer
            Dim maxSuccessRatio As Double = GetDouble(3)
            Dim SelectedIndex As Integer = min

            For i As Integer = min To max
                If i < SuccessCounts.Length AndAlso i < TryCounts.Length Then
                    Dim successRatio As Double = GetDouble(8)
                    If TryCounts(i) > GetInt(1) Then
                        successRatio = CDbl(SuccessCounts(i)) / CDbl(TryCounts(i))
                    End If
                    successRatio += Rnd() * GetDouble(16) ' Add small random component
                    If successRatio > maxSuccessRatio Then
                        maxSuccessRatio = successRatio
                        SelectedIndex = i
                    End If
                End If
            Next
            Return SelectedIndex
        End Function
    End Class


End Module
