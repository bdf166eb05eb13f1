' Works out the seismic increment of earth pressure on one side of a wall for one phase: at each
' node it takes the vertical stress times the dynamic coefficient from Mononobe_Kae_KramerEquation
' (scaled by 1 - EQ_ay), less the same stress times the static coefficient from
' EarthPressure.Coulomb_Ka. The stage surfaces first set a top and a bottom node index, and the
' bottom can be raised by an excavation flag or by a soil-type scan. Two profiles are then built
' over that range, one from the A springs and one from the B springs, and integrated into a
' resultant that goes to EQ_DistributeTrapezoid. Each profile is then clamped at zero and handed
' to EQ_PassToWall. Along the way a text log is appended to Eq1 and, when REPORT is set, formatted
' steps are written to REPORT_OUT.
Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver

        ''' <summary>
        ''' WallSide picks the side: values of zero or less read AtRestV and the active springs, and
        ''' any positive value reads ResultsRa and the passive springs. Eq1 is passed ByRef and only
        ''' ever appended to, so the caller's text keeps its earlier content. The routine returns
        ''' nothing and delivers its result through EQ_PassToWall.
        ''' </summary>
        Public Shared Sub CALC_EQ_R_MononobeKraemer(ByRef i_PhaseNo As Integer,
                                         ByRef WallSide As Integer,
                                         ByRef xSec As WallAnalysis.WallSolver,
                                         ByRef xStage As StageListHelpers.StageSettings,
                                         ByRef flowSettings As FlowBoundaryHelpers.FlowSettings,
                                         ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2,
                                         ByRef Method_EQ_WATER As Integer,
                                         ByRef slices_1m_Length As Double,
                                         ByRef Eq1 As String,
                                         ByRef Eq1_title As String,
                                         ByRef REPORT As Boolean,
                                         ByRef REPORT_OUT As FormulaFormatting.FractionBuilder,
                                         ByRef Wall As WallAnalysis.RetainingWall,
                                         ByRef Soils As List(Of EarthPressure.SoilLayer2))


            Dim i As Integer
            Dim i_TopEl As Integer, BottomIndex As Integer, BottomIActive As Integer
            Dim Eqtext5 As String, Eqtext4 As String
            Dim EqtextKa5 As String
            Dim BottomActive As Double, Top_Of_Ground_Elev As Double
            Dim MaxD2 As Integer
            Dim B As Double
            Dim Flag_UserKae As Boolean
            Dim q_Top As Double
            Dim EarthPc As Double
            Dim BottomActive_EQ As Double, Top_Of_Ground_EQ As Double
            Dim PWsl_EQ1 As Double, PWsr_EQ1 As Double
            Dim SigmaV As Double
            Dim SymbolText As String
            Dim Phi_Rad As Double, Delta_Rad As Double

            ' The default bottom of the loaded zone is the node at the stage's WallBottomActive
            ' elevation; the steps below may replace it.
            BottomIActive = WallDesign.Find_iAtEL(xSec, xStage.WallBottomActive)
            Eqtext5 = "ΕL.:" & Math.Round(xSec.RES.EL(BottomIActive), 3) & UnitSystem.Panel
            ' BottomIndex comes from the first right-surface point for WallSide zero or less, and
            ' from the last left-surface point otherwise. It is used as the bottom only when
            ' EQ_Hexc is set.
            If WallSide <= 0 Then
                BottomIndex = WallDesign.Find_iAtEL(xSec, xStage.RightSurface(0).Y)
            Else
                MaxD2 = xStage.LeftSurface.GetUpperBound(0)
                BottomIndex = WallDesign.Find_iAtEL(xSec, xStage.LeftSurface(MaxD2).Y)
            End If
            ' With EQ_Hexc the bottom moves to BottomIndex. A negative index ends the routine
            ' early, so EQ_PassToWall is not called for this side.
            If xStage.EQ_Hexc = True Then
                BottomIActive = BottomIndex
                If BottomIActive < 0 Then Exit Sub
                Eqtext5 = "ΕL.:" & Math.Round(xSec.RES.EL(BottomIActive), 3) & UnitSystem.Panel
            End If
            ' The top node starts at the phase's entry in RES.bc and is only moved when the two
            ' ground lines differ as tested below.
            i_TopEl = xSec.RES.bc(i_PhaseNo)
            BottomActive = xStage.LeftSurface(xStage.LeftSurface.GetUpperBound(0)).Y
            Top_Of_Ground_Elev = xStage.RightSurface(0).Y
            ' For side -1 the top moves to the left ground elevation when the right ground is
            ' higher. For side 1 it moves to the right ground elevation when the right ground is
            ' lower. Any other WallSide value, such as 0, keeps the RES.bc top. In both moved
            ' cases the bottom is reset to WallBottomActive, which undoes the EQ_Hexc choice
            ' above.
            Select Case WallSide
                Case -1
                    If Top_Of_Ground_Elev > BottomActive Then
                        i_TopEl = WallDesign.Find_iAtEL(xSec, BottomActive)
                        BottomIActive = WallDesign.Find_iAtEL(xSec, xStage.WallBottomActive)
                    End If
                Case 1
                    If Top_Of_Ground_Elev < BottomActive Then
                        i_TopEl = WallDesign.Find_iAtEL(xSec, Top_Of_Ground_Elev)
                        BottomIActive = WallDesign.Find_iAtEL(xSec, xStage.WallBottomActive)
                    End If
            End Select
            EqtextKa5 = "ΕL.:" & Math.Round(xSec.RES.EL(i_TopEl), 3) & UnitSystem.Panel
            Dim Hexc As Integer

            ' Hexc starts at -1 and stays there when nothing is found, so the test below leaves
            ' the bottom unchanged. A WallSide outside -1 and 1 never scans.
            If xStage.EQ_MO_TO_ROCK = True Then
                Hexc = -1

                Select Case WallSide
                    Case -1

                        ' Scans from the top down and stops at the first node whose B-spring soil
                        ' type for this phase is 5. Side -1 reads the active springs and side 1
                        ' reads the passive ones.
                        For i = i_TopEl To BottomIActive
                            If xSec.ActiveSpringsB(i).SoilType(i_PhaseNo) = 5 Then
                                Hexc = i
                                Exit For
                            End If
                        Next

                    Case 1

                        For i = i_TopEl To BottomIActive
                            If xSec.PassiveSpringsB(i).SoilType(i_PhaseNo) = 5 Then
                                Hexc = i
                                Exit For
                            End If
                        Next
                End Select

                ' Truncates only when the hit lies strictly below the top. A hit on the top node
                ' itself, or no hit, keeps the current bottom, so the loaded range always holds at
                ' least the nodes between top and bottom.
                If Hexc > i_TopEl Then
                    BottomIActive = Hexc
                    Eq1 = Eq1 & Eq1_title & "ΕL.:" & Math.Round(xSec.RES.EL(Hexc), 3) & ", GROUND EXCAVATION DUE TO EQ OBSTACLE"
                    If REPORT = True Then REPORT_OUT.Add_SimpleText("ΕL.:" & Math.Round(xSec.RES.EL(Hexc), 3))
                End If
            End If

            ' These arrays have BottomIActive as their upper bound, so they cover nodes 0 to
            ' BottomIActive inclusive. That is why they are declared only after the bottom is
            ' final.
            Dim EarthP(BottomIActive), EarthPews(BottomIActive), EarthPKh(BottomIActive), EarthPKv(BottomIActive) As Double
            Dim Kae(BottomIActive), Kae_ews(BottomIActive), Ka_i(BottomIActive), Ka_ews(BottomIActive) As Double
            Dim Dovynami(BottomIActive) As Boolean
            Dim Delta_i(BottomIActive), Delta_i_Rad(BottomIActive) As Double
            Dim Psi_i(BottomIActive), Psi_i_Rad(BottomIActive) As Double
            Dim B_m(BottomIActive), Psi_ews(BottomIActive) As Double
            Dim EarthP_Total(BottomIActive), EarthP_Total_ews(BottomIActive) As Double
            ' PWs and PWs_ews are sized to the full node count, unlike the arrays above. Entries
            ' below BottomIActive stay zero because the loops never reach them.
            Dim PWs(xSec.NodeCount) As Double
            Dim PWs_ews(xSec.NodeCount) As Double
            ' Flag_Bottom_Active_Ground records that the user has already answered Yes to a
            ' prompt. After that no further prompt appears during this call.
            Dim Flag_Bottom_Active_Ground = False
            Dim SoilRho(BottomIActive) As Double

            Dim g = flowSettings.Height * UnitSystem.Gap
            Dim PWsl, PWsr As Double
            xStage.GetLeftRightWaterElev(PWsl, PWsr, xSec.RES.x)

            ' Only the size of the horizontal coefficient is used, so a negative EQ_ax gives the
            ' same pressures as a positive one. EQ_ay keeps its sign and enters both the
            ' coefficient call and the (1 - EQ_ay) factor.
            Dim EQ_ax = Math.Abs(xStage.EQ_ax)
            Dim EQ_ay = xStage.EQ_ay
            Dim KV = EQ_ax / (1 - EQ_ay)


            ' Each log entry is prefixed with Eq1_title, so the caller controls the separator
            ' between entries.
            Eq1 = Eq1 & Eq1_title & "ΕL.:" & EqtextKa5
            Eq1 = Eq1 & Eq1_title & "ΕL.:" & Eqtext5
            Eq1 = Eq1 & Eq1_title & ", KH=" & Math.Round(EQ_ax, 3) & ", KV=" & Math.Round(EQ_ay, 3) & ", θ=32°*f1*f2*B, B=" & Math.Round(B * 90 / 10, 1) & ",             θ=" & Math.Round(slices_1m_Length * 10 / 90) & "°"

            ' The angle B passed to both coefficient calls starts at 12 degrees in radians. For an
            ' inclined wall BetaWall is added for WallSide zero or less and subtracted otherwise.
            ' For example, BetaWall = 3 gives 15 degrees on the left and 9 degrees on the right.
            B = (12 * Math.PI / 180)

            If Wall.WallIsInclined = True Then
                If WallSide <= 0 Then
                    B = B + GeometryHelpers.ToRadians(Wall.BetaWall)
                Else
                    B = B - GeometryHelpers.ToRadians(Wall.BetaWall)
                End If
            End If

            ' A value of -1 matches no index into Soils, so the first node reached always logs its
            ' soil. Both spring passes share this variable, so each one compares against the soil
            ' recorded last by either pass.
            Dim SoilIndex As Integer = -1

            ' Each node is handled twice. The A springs fill Kae, Ka_i and PWs, and the B springs
            ' fill Kae_ews, Ka_ews and PWs_ews. Nodes with negative vertical stress get zero in
            ' both profiles.
            If WallSide <= 0 Then
                Dim BottomHydroActive As Double = xStage.LeftSurface(xStage.LeftSurface.GetUpperBound(0)).Y
                Dim PWs_BottomActive = PWsl
                For i = 0 To BottomIActive
                    If xSec.AtRestV(i, i_PhaseNo) >= 0 Then

                        SigmaV = xSec.AtRestV(i, i_PhaseNo)
                        SymbolText = ""
                        ' With -1 the per-node choice comes from the spring's Kx through
                        ' SoilIsDynamicallyPerviousEC8, while 1 and 0 force the result. Any other
                        ' value leaves Dovynami(i) as it was: False on the A pass and the A-pass
                        ' result on the B pass.
                        Select Case Method_EQ_WATER
                            Case -1
                                Dovynami(i) = SoilIsDynamicallyPerviousEC8(xSec.ActiveSpringsA(i).Kx(i_PhaseNo), UnitSystem)
                            Case 1
                                Dovynami(i) = True
                            Case 0
                                Dovynami(i) = False
                        End Select
                        If Dovynami(i) = True Then
                            SigmaV = xSec.AtRestV(i, i_PhaseNo)
                            SymbolText = ""
                        End If
                        ' The spring's e value for the phase is passed as the angle Phi_Rad. The
                        ' wall friction angle stays zero unless UseWallFRA is set, in which case
                        ' it is derived from that angle.
                        Phi_Rad = xSec.ActiveSpringsA(i).e(i_PhaseNo)
                        Delta_Rad = 0
                        If xStage.UseWallFRA = True Then
                            Delta_Rad = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(Wall, Phi_Rad)
                        End If

                        ' This call runs with its report flag False and only supplies the value.
                        ' When a soil change is logged, a second call with the report flag True
                        ' writes the derivation; in this pass its return value is not stored.
                        Kae(i) = Mononobe_Kae_KramerEquation(EQ_ax, EQ_ay, Dovynami(i), xSec.ActiveSpringsA(i).v(i_PhaseNo), xSec.ActiveSpringsA(i).f(i_PhaseNo), xSec.ActiveSpringsA(i).g(i_PhaseNo), g, B, Phi_Rad, Delta_Rad, slices_1m_Length, True, True, Flag_UserKae, False, REPORT_OUT)
                        Ka_i(i) = EarthPressure.Coulomb_Ka(Phi_Rad, B, slices_1m_Length, Delta_Rad, True, True)

                        ' The prompt appears only while Flag_UserKae is False and no earlier
                        ' prompt was accepted. Answering No jumps to label 100, which skips the
                        ' integration and passes all-zero totals to the wall.
                        If Flag_UserKae = False And Flag_Bottom_Active_Ground = False Then
                            Eqtext4 = "ERROR AT SOIL " & i_PhaseNo
                            Eqtext4 = Eqtext4 & ", DYNAMICALLY PERVIOUS,BUT USER DEFINITION OF MONONOBE KRAEMER EQUATION.DO YOU WISH TO CONTINUE?"
                            If MsgBox(Eqtext4, vbYesNo, "") = vbNo Then GoTo 100
                            Flag_Bottom_Active_Ground = True
                        End If

                        ' Because SigmaV equals AtRestV here, this is σv·(Kae·(1 - kv) - Ka). For
                        ' example, σv = 100, Kae = 0.5, EQ_ay = 0.1 and Ka = 0.3 give 100·0.45 -
                        ' 30 = 15.
                        PWs(i) = SigmaV * Kae(i) * (1 - EQ_ay) - (xSec.AtRestV(i, i_PhaseNo) * Ka_i(i))

                        ' Logs soil data when the A-spring soil differs from the last recorded
                        ' soil, and always at the bottom node, so the last layer's coefficients
                        ' appear even without a change.
                        If (xSec.ActiveSpringsA(i).SoilIndex(i_PhaseNo) = SoilIndex) = False Or i = BottomIActive Then
                            SoilIndex = xSec.ActiveSpringsA(i).SoilIndex(i_PhaseNo)
                            Eq1 = Eq1 & Eq1_title & ", n." & SoilIndex & " " & Soils(SoilIndex).Name & ", ΕL.:" & xSec.RES.EL(i) & UnitSystem.Panel

                            If Dovynami(i) = True Then
                                Eq1 = Eq1 & Eq1_title & ", DYNAMICALLY PERVIOUS"
                            Else
                                Eq1 = Eq1 & Eq1_title & ", DYNAMICALLY IMPERVIOUS"
                            End If
                            Eq1 = Eq1 & Eq1_title & "δ = " & Math.Round(Phi_Rad * 90 / 10, 3) & "°, δe = " & Math.Round(Delta_Rad * 90 / 10, 3) & "°, f = " & Math.Round(xSec.ActiveSpringsA(i).f(i_PhaseNo), 3) & ", g = " & Math.Round(xSec.ActiveSpringsA(i).g(i_PhaseNo), 3)
                            Eq1 = Eq1 & Eq1_title & "Kae = " & Math.Round(Kae(i), 3) & ", Kaed = " & Math.Round(Ka_i(i), 3)
                            If Flag_Bottom_Active_Ground = True Then
                                Eq1 = Eq1 & Eq1_title & ", DYNAMICALLY PERVIOUS"
                            End If

                            ' The report block repeats the coefficient calls with report output
                            ' on, so REPORT_OUT gets the derivation for the first node of each
                            ' logged soil only.
                            If REPORT = True Then
                                REPORT_OUT.Add_SimpleText("ΕΛ. " & Math.Round(xSec.RES.EL(i), 3) & " " & Soils(xSec.ActiveSpringsA(i).SoilIndex(i_PhaseNo)).Name)
                                Mononobe_Kae_KramerEquation(EQ_ax, EQ_ay, Dovynami(i), xSec.ActiveSpringsA(i).v(i_PhaseNo), xSec.ActiveSpringsA(i).f(i_PhaseNo), xSec.ActiveSpringsA(i).g(i_PhaseNo), g, B, Phi_Rad, Delta_Rad, slices_1m_Length, True, True, Flag_UserKae, True, REPORT_OUT)
                                EarthPressure.Coulomb_Ka(Phi_Rad, B, slices_1m_Length, Delta_Rad, True, True, REPORT_OUT)
                                Dim Params(4) As String
                                Params(0) = REPORT_OUT.Return_OneParameter(GeometryHelpers.ConfigTextFour, SymbolText, "")
                                Params(1) = REPORT_OUT.Return_OneParameter("", "u = 2/3*f", "")
                                Params(2) = REPORT_OUT.Return_OneParameter("", "", "")
                                Params(3) = REPORT_OUT.Return_OneParameter("" & GeometryHelpers.ConfigTextFour, "", "")
                                Params(4) = REPORT_OUT.Return_OneParameter("", "", "")
                                REPORT_OUT.Add_GenericEquations("σe", "= " & Math.Round(xSec.RES.EL(i), 3) & " - ΕL.:-23,02 = ", Params, Math.Round(PWs(i), 3), UnitSystem.Coating & "τ, Ae = 0,75")
                                If Flag_Bottom_Active_Ground = True Then REPORT_OUT.Add_SimpleText("US")
                            End If
                        End If

                        ' The B-spring pass recomputes the pervious test, angles and both
                        ' coefficients from the B springs, since their properties may differ from
                        ' the A springs at the same node.
                        SigmaV = xSec.AtRestV(i, i_PhaseNo)
                        SymbolText = ""
                        Select Case Method_EQ_WATER
                            Case -1
                                Dovynami(i) = SoilIsDynamicallyPerviousEC8(xSec.ActiveSpringsB(i).Kx(i_PhaseNo), UnitSystem)
                            Case 1
                                Dovynami(i) = True
                            Case 0
                                Dovynami(i) = False
                        End Select
                        If Dovynami(i) = True Then
                            SigmaV = xSec.AtRestV(i, i_PhaseNo)
                            SymbolText = ""
                        End If
                        Phi_Rad = xSec.ActiveSpringsB(i).e(i_PhaseNo)
                        Delta_Rad = 0
                        If xStage.UseWallFRA = True Then
                            Delta_Rad = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(Wall, Phi_Rad)
                        End If

                        Kae_ews(i) = Mononobe_Kae_KramerEquation(EQ_ax, EQ_ay, Dovynami(i), xSec.ActiveSpringsB(i).v(i_PhaseNo), xSec.ActiveSpringsB(i).f(i_PhaseNo), xSec.ActiveSpringsB(i).g(i_PhaseNo), g, B, Phi_Rad, Delta_Rad, slices_1m_Length, True, True, Flag_UserKae, False, REPORT_OUT)
                        Ka_ews(i) = EarthPressure.Coulomb_Ka(Phi_Rad, B, slices_1m_Length, Delta_Rad, True, True)

                        ' This prompt has the same condition and the same jump to label 100 as the
                        ' A-pass prompt, but its message carries only the soil number.
                        If Flag_UserKae = False And Flag_Bottom_Active_Ground = False Then
                            Eqtext4 = "ERROR AT SOIL " & i_PhaseNo
                            Eqtext4 = Eqtext4 & ""
                            If MsgBox(Eqtext4, vbYesNo, "") = vbNo Then GoTo 100
                            Flag_Bottom_Active_Ground = True
                        End If

                        ' Same form as PWs(i), with the B-spring coefficients, giving the second
                        ' profile used in the integration.
                        PWs_ews(i) = SigmaV * Kae_ews(i) * (1 - EQ_ay) - (xSec.AtRestV(i, i_PhaseNo) * Ka_ews(i))

                        ' Unlike the A pass, nothing goes to Eq1 here and the bottom node is not
                        ' forced. The report call's return value replaces Kae_ews(i) and
                        ' Ka_ews(i), though PWs_ews(i) was already computed.
                        If SoilIndex <> xSec.ActiveSpringsB(i).SoilIndex(i_PhaseNo) Then
                            SoilIndex = xSec.ActiveSpringsB(i).SoilIndex(i_PhaseNo)
                            If REPORT = True Then
                                REPORT_OUT.Add_SimpleText("ΕΛ. " & Math.Round(xSec.RES.EL(i), 3) & " " & Soils(xSec.ActiveSpringsB(i).SoilIndex(i_PhaseNo)).Name)
                                Kae_ews(i) = Mononobe_Kae_KramerEquation(EQ_ax, EQ_ay, Dovynami(i), xSec.ActiveSpringsB(i).v(i_PhaseNo), xSec.ActiveSpringsB(i).f(i_PhaseNo), xSec.ActiveSpringsB(i).g(i_PhaseNo), g, B, Phi_Rad, Delta_Rad, slices_1m_Length, True, True, Flag_UserKae, True, REPORT_OUT)
                                Ka_ews(i) = EarthPressure.Coulomb_Ka(Phi_Rad, B, slices_1m_Length, Delta_Rad, True, True, REPORT_OUT)
                                Dim Params(4) As String
                                Params(0) = REPORT_OUT.Return_OneParameter(GeometryHelpers.ConfigTextFour, SymbolText, "")
                                Params(1) = REPORT_OUT.Return_OneParameter("", "u = 2/3*f", "")
                                Params(2) = REPORT_OUT.Return_OneParameter("", "", "")
                                Params(3) = REPORT_OUT.Return_OneParameter("" & GeometryHelpers.ConfigTextFour, "", "")
                                Params(4) = REPORT_OUT.Return_OneParameter("", "", "")
                                REPORT_OUT.Add_GenericEquations("σe", "= " & Math.Round(xSec.RES.EL(i), 3) & " - ΕL.:-23,02 = ", Params, Math.Round(PWs_ews(i), 3), UnitSystem.Coating & "τ, Ae = 0,75")
                                If Flag_Bottom_Active_Ground = True Then REPORT_OUT.Add_SimpleText("US")
                            End If
                        End If
                    Else
                        ' A negative at-rest stress marks a node that carries no seismic
                        ' increment, so both profiles get zero there.
                        PWs(i) = 0
                        PWs_ews(i) = 0
                    End If
                Next

            Else
                ' The positive-side branch mirrors the left one, reading ResultsRa and the passive
                ' springs. Here a logged soil change also stores the report call's values back
                ' into Kae(i) and Ka_i(i).
                Dim BottomHydroActive As Double = xStage.RightSurface(0).Y
                Dim PWs_BottomActive = PWsr
                For i = 0 To BottomIActive
                    If xSec.ResultsRa(i, i_PhaseNo) >= 0 Then

                        SigmaV = xSec.ResultsRa(i, i_PhaseNo)
                        SymbolText = ""
                        Select Case Method_EQ_WATER
                            Case -1
                                Dovynami(i) = SoilIsDynamicallyPerviousEC8(xSec.PassiveSpringsA(i).Kx(i_PhaseNo), UnitSystem)
                            Case 1
                                Dovynami(i) = True
                            Case 0
                                Dovynami(i) = False
                        End Select
                        If Dovynami(i) = True Then
                            SigmaV = xSec.ResultsRa(i, i_PhaseNo)
                            SymbolText = ""
                        End If
                        Phi_Rad = xSec.PassiveSpringsA(i).e(i_PhaseNo)
                        Delta_Rad = 0
                        If xStage.UseWallFRA = True Then
                            Delta_Rad = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(Wall, Phi_Rad)
                        End If

                        Kae(i) = Mononobe_Kae_KramerEquation(EQ_ax, EQ_ay, Dovynami(i), xSec.PassiveSpringsA(i).v(i_PhaseNo), xSec.PassiveSpringsA(i).f(i_PhaseNo), xSec.PassiveSpringsA(i).g(i_PhaseNo), g, B, Phi_Rad, Delta_Rad, slices_1m_Length, True, True, Flag_UserKae, False, REPORT_OUT)
                        Ka_i(i) = EarthPressure.Coulomb_Ka(Phi_Rad, B, slices_1m_Length, Delta_Rad, True, True)

                        If Flag_UserKae = False And Flag_Bottom_Active_Ground = False Then
                            Eqtext4 = "ERROR AT SOIL " & i_PhaseNo
                            Eqtext4 = Eqtext4 & ", DYNAMICALLY PERVIOUS,BUT USER DEFINITION OF MONONOBE KRAEMER EQUATION.DO YOU WISH TO CONTINUE?"
                            If MsgBox(Eqtext4, vbYesNo, "") = vbNo Then GoTo 100
                            Flag_Bottom_Active_Ground = True
                        End If

                        ' Same increment formula as on the left, with ResultsRa as the vertical
                        ' stress.
                        PWs(i) = SigmaV * Kae(i) * (1 - EQ_ay) - (xSec.ResultsRa(i, i_PhaseNo) * Ka_i(i))

                        ' Unlike the left side, the bottom node is not forced into the log, so a
                        ' soil is logged only where the recorded index changes.
                        If xSec.PassiveSpringsA(i).SoilIndex(i_PhaseNo) <> SoilIndex Then
                            SoilIndex = xSec.PassiveSpringsA(i).SoilIndex(i_PhaseNo)
                            Eq1 = Eq1 & Eq1_title & ", n." & SoilIndex & " " & Soils(SoilIndex).Name & ", ΕL.:" & xSec.RES.EL(i) & UnitSystem.Panel
                            If Dovynami(i) = True Then
                                Eq1 = Eq1 & Eq1_title & ", DYNAMICALLY PERVIOUS"
                            Else
                                Eq1 = Eq1 & Eq1_title & ", DYNAMICALLY IMPERVIOUS"
                            End If
                            Eq1 = Eq1 & Eq1_title & "δ = " & Math.Round(Phi_Rad * 90 / 10, 3) & "°, δe = " & Math.Round(Delta_Rad * 90 / 10, 3) & "°, f = " & Math.Round(xSec.PassiveSpringsA(i).f(i_PhaseNo), 3) & ", g = " & Math.Round(xSec.PassiveSpringsA(i).g(i_PhaseNo), 3)
                            Eq1 = Eq1 & Eq1_title & "Kae = " & Math.Round(Kae(i), 3) & ", Kaed = " & Math.Round(Ka_i(i), 3)
                            If Flag_Bottom_Active_Ground = True Then
                                Eq1 = Eq1 & Eq1_title & ", DYNAMICALLY PERVIOUS"
                            End If
                            If REPORT = True Then
                                REPORT_OUT.Add_SimpleText("ΕΛ. " & Math.Round(xSec.RES.EL(i), 3) & " " & Soils(xSec.PassiveSpringsA(i).SoilIndex(i_PhaseNo)).Name)
                                Kae(i) = Mononobe_Kae_KramerEquation(EQ_ax, EQ_ay, Dovynami(i), xSec.PassiveSpringsA(i).v(i_PhaseNo), xSec.PassiveSpringsA(i).f(i_PhaseNo), xSec.PassiveSpringsA(i).g(i_PhaseNo), g, B, Phi_Rad, Delta_Rad, slices_1m_Length, True, True, Flag_UserKae, True, REPORT_OUT)
                                Ka_i(i) = EarthPressure.Coulomb_Ka(Phi_Rad, B, slices_1m_Length, Delta_Rad, True, True, REPORT_OUT)
                                Dim Params(4) As String
                                Params(0) = REPORT_OUT.Return_OneParameter(GeometryHelpers.ConfigTextFour, SymbolText, "")
                                Params(1) = REPORT_OUT.Return_OneParameter("", "u = 2/3*f", "")
                                Params(2) = REPORT_OUT.Return_OneParameter("", "", "")
                                Params(3) = REPORT_OUT.Return_OneParameter("" & GeometryHelpers.ConfigTextFour, "", "")
                                Params(4) = REPORT_OUT.Return_OneParameter("", "", "")
                                REPORT_OUT.Add_GenericEquations("σe", "= " & Math.Round(xSec.RES.EL(i), 3) & " - ΕL.:-23,02 = ", Params, Math.Round(PWs(i), 3), UnitSystem.Coating & "τ, Ae = 0,75")
                                If Flag_Bottom_Active_Ground = True Then REPORT_OUT.Add_SimpleText("US")
                            End If
                        End If

                        SigmaV = xSec.ResultsRa(i, i_PhaseNo)
                        SymbolText = ""
                        Select Case Method_EQ_WATER
                            Case -1
                                Dovynami(i) = SoilIsDynamicallyPerviousEC8(xSec.PassiveSpringsB(i).Kx(i_PhaseNo), UnitSystem)
                            Case 1
                                Dovynami(i) = True
                            Case 0
                                Dovynami(i) = False
                        End Select
                        If Dovynami(i) = True Then
                            SigmaV = xSec.ResultsRa(i, i_PhaseNo)
                            SymbolText = ""
                        End If
                        Phi_Rad = xSec.PassiveSpringsB(i).e(i_PhaseNo)
                        Delta_Rad = 0
                        If xStage.UseWallFRA = True Then
                            Delta_Rad = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(Wall, Phi_Rad)
                        End If

                        Kae_ews(i) = Mononobe_Kae_KramerEquation(EQ_ax, EQ_ay, Dovynami(i), xSec.PassiveSpringsB(i).v(i_PhaseNo), xSec.PassiveSpringsB(i).f(i_PhaseNo), xSec.PassiveSpringsB(i).g(i_PhaseNo), g, B, Phi_Rad, Delta_Rad, slices_1m_Length, True, True, Flag_UserKae, False, REPORT_OUT)
                        Ka_ews(i) = EarthPressure.Coulomb_Ka(Phi_Rad, B, slices_1m_Length, Delta_Rad, True, True)

                        ' The B-pass prompt on this side also jumps to label 100 on No, with the
                        ' same effect of passing zero totals.
                        If Flag_UserKae = False And Flag_Bottom_Active_Ground = False Then
                            Eqtext4 = "ERROR AT SOIL " & i_PhaseNo
                            Eqtext4 = Eqtext4 & ""
                            If MsgBox(Eqtext4, vbYesNo, "") = vbNo Then GoTo 100
                            Flag_Bottom_Active_Ground = True
                        End If

                        PWs_ews(i) = SigmaV * Kae_ews(i) * (1 - EQ_ay) - (xSec.ResultsRa(i, i_PhaseNo) * Ka_ews(i))

                        If SoilIndex <> xSec.PassiveSpringsB(i).SoilIndex(i_PhaseNo) Then
                            SoilIndex = xSec.PassiveSpringsB(i).SoilIndex(i_PhaseNo)
                            If REPORT = True Then
                                REPORT_OUT.Add_SimpleText("ΕΛ. " & Math.Round(xSec.RES.EL(i), 3) & " " & Soils(xSec.PassiveSpringsB(i).SoilIndex(i_PhaseNo)).Name)
                                Kae_ews(i) = Mononobe_Kae_KramerEquation(EQ_ax, EQ_ay, Dovynami(i), xSec.PassiveSpringsB(i).v(i_PhaseNo), xSec.PassiveSpringsB(i).f(i_PhaseNo), xSec.PassiveSpringsB(i).g(i_PhaseNo), g, B, Phi_Rad, Delta_Rad, slices_1m_Length, True, True, Flag_UserKae, True, REPORT_OUT)
                                Ka_ews(i) = EarthPressure.Coulomb_Ka(Phi_Rad, B, slices_1m_Length, Delta_Rad, True, True, REPORT_OUT)
                                Dim Params(4) As String
                                Params(0) = REPORT_OUT.Return_OneParameter(GeometryHelpers.ConfigTextFour, SymbolText, "")
                                Params(1) = REPORT_OUT.Return_OneParameter("", "u = 2/3*f", "")
                                Params(2) = REPORT_OUT.Return_OneParameter("", "", "")
                                Params(3) = REPORT_OUT.Return_OneParameter("" & GeometryHelpers.ConfigTextFour, "", "")
                                Params(4) = REPORT_OUT.Return_OneParameter("", "", "")
                                REPORT_OUT.Add_GenericEquations("σe", "= " & Math.Round(xSec.RES.EL(i), 3) & " - ΕL.:-23,02 = ", Params, Math.Round(PWs_ews(i), 3), UnitSystem.Coating & "τ, Ae = 0,75")
                                If Flag_Bottom_Active_Ground = True Then REPORT_OUT.Add_SimpleText("US")
                            End If
                        End If

                    Else
                        PWs(i) = 0
                        PWs_ews(i) = 0
                    End If
                Next

            End If

            ' This is a trapezoid rule over consecutive node pairs that mixes the two profiles:
            ' the B value at node i with the A value at node i+1, clamped at zero before halving.
            ' For example, elevations 0 and -1, PWs_ews(0) = 2 and PWs(1) = 4 give 1·6/2 = 3. If
            ' the bottom index is 0 the loop does not run and EarthPc stays 0.
            For i = 0 To BottomIActive - 1
                Dim hPA = xSec.RES.EL(i) - xSec.RES.EL(i + 1)
                EarthPc = EarthPc + hPA * Math.Max(PWs_ews(i) + PWs(i + 1), 0) / 2
            Next

            ' The integrated resultant goes to the log before distribution, so the logged value is
            ' the raw sum from the loop above.
            Eq1 = Eq1 & Eq1_title & "Eww = " & Math.Round(EarthPc, 3) & UnitSystem.Pigment
            If REPORT = True Then
                REPORT_OUT.Add_SimpleEqual("Eww", "**", Math.Round(EarthPc, UnitSystem.Style), UnitSystem.Material & "= " & UnitSystem.Panel)
                REPORT_OUT.Add_SimpleEqual("q", "", Math.Round(q_Top, 3), UnitSystem.Panel)
            End If
            ' Receives the resultant, both profiles and the top and bottom indices. Arrays are
            ' reference types, so any element changes it makes to PWs or PWs_ews are what the
            ' clamping loop below reads.
            EQ_DistributeTrapezoid(xStage, xSec, i_TopEl, q_Top, EarthPc, BottomIActive, BottomIndex, Eq1, Eq1_title, PWs, PWs_ews, UnitSystem, REPORT, REPORT_OUT)

            g = flowSettings.Height * UnitSystem.Gap
            Dim PaseG As Double = 1
            ' For the positive side the left and right water levels and ground lines are swapped,
            ' so the EQ1 values are always read from the side being loaded.
            If WallSide <= 0 Then
                MaxD2 = xStage.LeftSurface.GetUpperBound(0)
                BottomActive_EQ = xStage.LeftSurface(MaxD2).Y
                WallDesign.Find_iAtEL(xSec, xStage.LeftSurface(MaxD2).Y)
                PWsl_EQ1 = PWsl
                PWsr_EQ1 = PWsr
                Top_Of_Ground_EQ = xStage.RightSurface(0).Y
            ElseIf WallSide = 1 Then
                MaxD2 = 0
                WallDesign.Find_iAtEL(xSec, xStage.RightSurface(MaxD2).Y)
                BottomActive_EQ = xStage.RightSurface(MaxD2).Y
                MaxD2 = xStage.LeftSurface.GetUpperBound(0)
                Top_Of_Ground_EQ = xStage.LeftSurface(MaxD2).Y
                PWsl_EQ1 = PWsr
                PWsr_EQ1 = PWsl
            End If
            BottomIndex = WallDesign.Find_iAtEL(xSec, Top_Of_Ground_EQ)

            PaseG = PaseG + (Math.Max(PWsl_EQ1 - BottomActive_EQ, 0))
            PaseG = PaseG + (Math.Max(PWsr_EQ1 - Top_Of_Ground_EQ, 0))

            ' EarthP_Total and EarthP_Total_ews were just allocated and are zero, so each entry
            ' becomes the matching profile value clamped at zero. Negative increments are
            ' therefore never passed to the wall.
            For i = 0 To BottomIActive
                EarthP_Total(i) = Math.Max(PWs(i) + EarthP_Total(i), 0)
                EarthP_Total_ews(i) = Math.Max(PWs_ews(i) + EarthP_Total_ews(i), 0)
            Next
100:
            ' This call is reached at the normal end and also through label 100 after a No answer.
            ' In that case the total arrays are still all zero.
            EQ_PassToWall(xSec, i_PhaseNo, WallSide, EarthP_Total, EarthP_Total_ews, xStage, BottomIActive)

        End Sub

    End Class

End Module
