Imports System.Math

Partial Friend Module SeismicCalculations
    Partial Public Class EquilibriumSolver

        ''' <summary>
        ''' Works down the wall node by node and computes, for one stage, the seismic increment of
        ''' surcharge pressure on two spring sets (A and B). It appends a readable report to POUT
        ''' and, when LOG_ is set, to LOG_EXT. It then averages the result over depth, passes it to
        ''' EQ_DistributeTrapezoid, and finally hands the per-node values to EQ_PassToWall. CalcType
        ''' selects the side: zero or less uses the active springs and AtRestV, larger values use
        ''' the passive springs and ResultsRa. POUT is extended in place, and LGT is written before
        ''' each report line.
        ''' </summary>
        Public Shared Sub CALC_EQ_R_MononobeEC8(ByRef StageIndex As Integer, ByRef CalcType As Integer, ByRef PV As WallAnalysis.WallSolver, ByRef stageSettings As StageListHelpers.StageSettings, ByRef _Prc As FlowBoundaryHelpers.FlowSettings, ByRef _Inf As ProjectInfoHelper.ProjectInfo2, ByRef WhatToDoWithDryUnitWeightsUnderWater As Integer, ByRef WaterContribution As Double, ByRef POUT As String, ByRef LGT As String, ByRef LOG_ As Boolean, ByRef LOG_EXT As FormulaFormatting.FractionBuilder, ByRef SoilParams As List(Of EarthPressure.SoilLayer2))

            Dim q As Integer
            Dim PhiImA2 As Double
            Dim UseWallFRA As Boolean
            Dim SigmaRobel As Double
            Dim SigmaVSurfTotalSUB As Double
            Dim YNULL As Double
            Dim WaterAtWall As Double
            Dim YRect As Double
            Dim NOSub As Double
            Dim STR_SIGMAI As String
            Dim STR_SIGMAII As String
            Dim Depth As Integer

            ' q is the deepest node index the loops visit. PV.RES.EL is indexed with it directly,
            ' so every per-node loop below runs 0 To q inclusive. q may later be replaced by
            ' iAtBottom or cut short at a rock node.
            q = PV.NodeCount()
            STR_SIGMAI = "               Level = " & Math.Round(PV.RES.EL(q), 3) & _Inf.Panel

            ' iAtBottom is handed to EQ_DistributeTrapezoid. Under EQ_Hexc it also becomes the
            ' last node processed.
            Dim iAtBottom As Integer
            If CalcType <= 0 Then
                iAtBottom = q
            Else
                iAtBottom = stageSettings.LeftSurface.GetUpperBound(0)
                iAtBottom = q
            End If

            'For Hexcavation only
            If stageSettings.EQ_Hexc Then
                ' With EQ_Hexc set, the bottom index comes from iAtBottom and the bottom-level
                ' label is rebuilt from it. A negative index means there is no node to work on, so
                ' the routine leaves before any array is sized or POUT is written.
                q = iAtBottom
                If q < 0 Then Exit Sub
                STR_SIGMAI = "               Level = " & Math.Round(PV.RES.EL(q), 3) & _Inf.Panel
            End If

            ' z1 starts at the stage's bc node. It is the upper level reported in STR_SIGMAII, the
            ' start of the rock search, and the top node given to EQ_DistributeTrapezoid.
            Dim z1 As Integer = PV.RES.bc(StageIndex)
            Dim YminWall As Double 'down left
            Dim YMaxwall As Double 'down right
            ' These are the ground surface elevations at the wall's left edge x and right edge
            ' x+W, ignoring walls. They are compared below to move z1 to the lower surface on the
            ' side being computed.
            YminWall = SurfaceCalculations.Y_SurfaceNoWalls(PV.RES.x, stageSettings)
            YMaxwall = SurfaceCalculations.Y_SurfaceNoWalls(PV.RES.x + PV.RES.W, stageSettings)

            ' For CalcType -1, z1 moves to the node at the left surface only when the right
            ' surface is higher. For CalcType 1, it moves to the node at the right surface only
            ' when that surface is the lower one. Example: CalcType -1 with a left surface at 5.0
            ' and a right surface at 7.0 sets z1 = Find_iAtEL(5.0); with the surfaces swapped, z1
            ' keeps its bc value. CalcType 0 leaves z1 alone.
            Select Case CalcType
                Case Is = -1
                    If YMaxwall > YminWall Then
                        z1 = PV.Find_iAtEL(YminWall)
                    End If
                Case Is = 1
                    If YMaxwall < YminWall Then
                        z1 = PV.Find_iAtEL(YMaxwall)
                    End If
            End Select

            ' Label for the upper level. It is echoed at 126, ahead of the bottom-level label.
            STR_SIGMAII = "               Level = " & Math.Round(PV.RES.EL(z1), 3) & _Inf.Panel

            Dim iRock As Integer
            ' With EQ_MO_TO_ROCK set, the depth range stops at the first node from z1 downward
            ' whose B spring on the computed side reports SoilType 5. iRock stays -1 when no node
            ' matches, or when CalcType is neither -1 nor 1.
            If stageSettings.EQ_MO_TO_ROCK Then
                iRock = -1
                Select Case CalcType
                    Case Is = -1
                        For Depth = z1 To q
                            If PV.ActiveSpringsB(Depth).SoilType(StageIndex) = 5 Then
                                iRock = Depth
                                Exit For
                            End If
                        Next
                    Case Is = 1
                        For Depth = z1 To q
                            If PV.PassiveSpringsB(Depth).SoilType(StageIndex) = 5 Then
                                iRock = Depth
                                Exit For
                            End If
                        Next
                End Select
                ' The strict test leaves q unchanged when the match is at z1 itself. Example: z1 =
                ' 10, q = 40 and a first match at node 25 give q = 25, so the arrays below are
                ' sized to 25 and no deeper node gets a pressure. The rock elevation is appended
                ' to POUT and, if logging, to LOG_EXT.
                If iRock > z1 Then
                    q = iRock
                    POUT = POUT & LGT & "" & Math.Round(PV.RES.EL(iRock), 3) & "  "
                    If LOG_ Then
                        LOG_EXT.Add_SimpleText("" & Math.Round(PV.RES.EL(iRock), 3))
                    End If
                End If
            End If

            Dim temx As String
            Dim SURCHARGE As Double

            ' These per-node arrays are sized after any rock cut, so their upper bound is the
            ' final q. SigmaHSurf and SigmaHSurfLostSUB are the outputs sent to EQ_PassToWall.
            Dim SigmaMUEST(q) As Double
            Dim SigmaMUWSH(q) As Double
            Dim KaSur(q) As Double
            Dim KaSurSub(q) As Double
            Dim TheCaseWasPervious(q) As Boolean

            Dim SigmaHSurf(q) As Double
            Dim SigmaHSurfLostSUB(q) As Double

            ' Unlike the arrays above, SigSur and SigSurSub keep the full node count even after a
            ' rock cut. Nodes deeper than q keep the zero default of a new Double array and are
            ' passed that way to EQ_DistributeTrapezoid. SigSur holds the A-spring increment at
            ' each node and SigSurSub the B-spring increment.
            Dim SigSur(PV.NodeCount()) As Double
            Dim SigSurSub(PV.NodeCount()) As Double

            ' This flag is shared by both spring passes and both CalcType branches. As a result,
            ' the wall-friction prompt appears at most once per call: Yes sets the flag, and No
            ' leaves the loops at once.
            Dim WallFrictionWarned As Boolean = False

            Dim WP As Double
            Dim DET As Double
            Dim PERG As Double
            Dim OldSoil As Integer

            Dim _EQ_Ah As Double
            Dim _EQ_Av As Double

            Dim GAMAWATER As Double
            Dim GAMAWtop As Double
            Dim GAMAWbot As Double
            Dim GRAV As Double

            ' The product of _Prc.Height and _Inf.Gap is passed to every Mononobe_Kae call. It is
            ' recomputed with the same expression at 505.
            GAMAWATER = _Prc.Height * _Inf.Gap

            ' Water values at the left edge x and the right edge x+W. They are kept for
            ' WaterAtWall at 512 and 522.
            GAMAWtop = FlowBoundaryHelpers.Y_water(StageIndex, stageSettings.WaterData, PV.RES.x, PV.RES.x)

            GAMAWbot = FlowBoundaryHelpers.Y_water(StageIndex, stageSettings.WaterData, PV.RES.x + PV.RES.W, PV.RES.x + PV.RES.W)

            ' Only the magnitude of the horizontal coefficient is used, so a negative EQ_ax gives
            ' the same pressures as a positive one. The vertical coefficient keeps its sign and
            ' enters each node through the factor (GetDouble(9) - _EQ_Av).
            _EQ_Ah = Abs(stageSettings.EQ_ax)
            _EQ_Av = stageSettings.EQ_az

            ' The upper level (z1) is written before the bottom level (q, or its EQ_Hexc
            ' replacement).
            POUT = POUT & "  " & LGT & "" & STR_SIGMAII & "  "
            POUT = POUT & LGT & "" & STR_SIGMAI & "  "

            ' Echo line for Eq. (8). Its angle-like values are scaled by
            ' GetDouble(90)/GetDouble(10) for display only, the same scaling used later for PERG
            ' and WP. Nothing printed here feeds the calculation.
            POUT = POUT & LGT & "Eq. (8)   a = Ah / (g - Av) = " & Math.Round(_EQ_Ah, 3) & " / (" & Math.Round(_EQ_Av, 3) & ")  = " & _
                                   Math.Round(PhiImA2 * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 1) & _
                                   " * Kh * H = " & Math.Round(WaterContribution * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) & ""

            ' One fixed PhiImA2 is passed to every Mononobe_Kae and Coulomb_Ka call below. Setting
            ' OldSoil = -1 makes the first processed node print a soil header.
            PhiImA2 = BinaryResources.GetDouble(12)
            OldSoil = -1

            ' A CalcType of zero or less works on the active springs, with AtRestV as the
            ' surcharge base. Case Else covers every positive value, using the passive springs and
            ' ResultsRa.
            Select Case CalcType
                Case Is <= 0

                    Dim YS As Double
                    YS = SurfaceCalculations.Y_SurfaceNoWalls(PV.XCoordinate(), stageSettings)
                    For Depth = 0 To q

                        ' A node whose at-rest vertical value is below GetDouble(8) skips all work
                        ' and gets GetDouble(8) in both SigSur and SigSurSub, through the Else
                        ' branch.
                        If PV.AtRestV(Depth, StageIndex) >= BinaryResources.GetDouble(8) Then

                            SURCHARGE = PV.AtRestV(Depth, StageIndex)

                            ' temx is the left label of the first logged parameter. It is reset
                            ' for each pass and switched to the dry-soil text when the node is
                            ' treated as pervious.
                            temx = "                    "

                            '----------------------------------------------------------------------------------------
                            Select Case WhatToDoWithDryUnitWeightsUnderWater
                                ' The mode works as follows: -1 lets SoilIsDynamicallyPerviousEC8
                                ' decide from the A spring's Kx, 1 forces pervious, and 0 forces
                                ' impervious. Any other value leaves the flag as it was, which on
                                ' this first pass is the False default of the new array.
                                Case Is = -1
                                    TheCaseWasPervious(Depth) = SoilIsDynamicallyPerviousEC8(PV.ActiveSpringsA(Depth).Kx(StageIndex), _Inf)
                                Case Is = 1
                                    TheCaseWasPervious(Depth) = True
                                Case Is = 0
                                    TheCaseWasPervious(Depth) = False
                            End Select
                            ' For a pervious node only temx changes. SURCHARGE stays the at-rest
                            ' vertical value set just above.
                            If TheCaseWasPervious(Depth) Then
                                SURCHARGE = PV.AtRestV(Depth, StageIndex)
                                temx = "                Dry-soil assumed"
                            End If
                            '----------------------------------------------------------------------------------------
                            'Set the Soil Parameters
                            PERG = PV.ActiveSpringsA(Depth).e(StageIndex)

                            '--------------------------------------------------
                            '                  WALL FRICTION
                            WP = BinaryResources.GetDouble(8)
                            ' WP starts at GetDouble(8). It is replaced by the stage's active
                            ' wall-friction value, computed from PERG, only when the stage enables
                            ' wall friction.
                            If stageSettings.UseWallFRA Then
                                WP = stageSettings.Return_ActiveWallFrictionDeltaRAD(PERG)
                            End If
                            '-------------------------------------------------------------
                            'CLAC the earth pressure coefficient
                            SigmaMUEST(Depth) = Mononobe_Kae(_EQ_Ah, _EQ_Av, TheCaseWasPervious(Depth), PV.ActiveSpringsA(Depth).v(StageIndex), PV.ActiveSpringsA(Depth).f(StageIndex), PV.ActiveSpringsA(Depth).g(StageIndex), GAMAWATER, PhiImA2, PERG, WP, WaterContribution, True, True, UseWallFRA, False, LOG_EXT)
                            ' Static Coulomb coefficient, using the same PERG, PhiImA2 and WP as
                            ' the seismic coefficient above. SigSur subtracts the static term
                            ' built from it.
                            KaSur(Depth) = EarthPressure.Coulomb_Ka(PERG, PhiImA2, WaterContribution, WP, True, True)

                            ' The local UseWallFRA flag, not stageSettings.UseWallFRA, drives this
                            ' prompt. Answering No jumps to PassToWall and skips the remaining
                            ' nodes, the depth sum and EQ_DistributeTrapezoid, so EQ_PassToWall
                            ' receives SigmaHSurf and SigmaHSurfLostSUB as new, all-zero arrays.
                            If UseWallFRA = False And WallFrictionWarned = False Then
                                STR_SIGMAI = "   Calculations related to surcharge of type : " & CStr(StageIndex)
                                STR_SIGMAI = STR_SIGMAI & "   are going to be done assuming WALL FRICTION "
                                If MsgBox(STR_SIGMAI, vbDefaultButton1 + vbYesNo, "CBIOS Answers that x from yourself") = vbNo Then

                                    GoTo PassToWall

                                End If

                                WallFrictionWarned = True
                            End If

                            ' The increment is the seismic pressure minus the static Coulomb part.
                            ' Since SURCHARGE equals AtRestV here, it reduces to
                            ' AtRestV*(SigmaMUEST*(GetDouble(9) - Av) - KaSur). For example, with
                            ' Av = 0, a seismic coefficient of 0.4 and a static one of 0.3, it is
                            ' AtRestV*(0.4*GetDouble(9) - 0.3).
                            SigSur(Depth) = SURCHARGE * SigmaMUEST(Depth) * (BinaryResources.GetDouble(9) - _EQ_Av) - PV.AtRestV(Depth, StageIndex) * KaSur(Depth)
                            '----------------------------------------------------------------------------------------
                            If PV.ActiveSpringsA(Depth).SoilIndex(StageIndex) <> OldSoil Or Depth = q Then
                                OldSoil = PV.ActiveSpringsA(Depth).SoilIndex(StageIndex)
                                POUT = POUT & LGT & "Soil with ID : " & CStr(OldSoil) & " with name : " & SoilParams(OldSoil).Name & " located at depth : " & CStr(PV.RES.EL(Depth)) & _Inf.Panel & "  "

                                '----------------------------------------------------------------------------------------

                                If TheCaseWasPervious(Depth) Then
                                    POUT = POUT & LGT & "                Dry-soil assumed"
                                Else
                                    POUT = POUT & LGT & ""
                                End If

                                '----------------------------------------------------------------------------------------

                                POUT = POUT & LGT & "                     d  = " & Math.Round(PERG * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3) & _
                                    "  *  (du) Kae = " & Math.Round(WP * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3) & _
                                    "°   KoAE = " & Math.Round(PV.ActiveSpringsA(Depth).f(StageIndex), 3) & _
                                    "   KaAE = " & Math.Round(PV.ActiveSpringsA(Depth).g(StageIndex), 3) & "  "

                                ' In the report, the Mononobe value is labelled as soil surcharge
                                ' and the Coulomb value as Kae*. The angles on the line above use
                                ' the GetDouble(90)/GetDouble(10) display scale.
                                POUT = POUT & LGT & "   Soil surcharge  (Gama*h) = " & Math.Round(SigmaMUEST(Depth), 3) & _
                                    "    Kae*      = " & Math.Round(KaSur(Depth), 3) & "  "

                                If WallFrictionWarned Then
                                    POUT = POUT & LGT & ""
                                End If
                                '----------------------------------------------------------------------------------------

                                If LOG_ = True Then

                                    LOG_EXT.Add_SimpleText("Calculation of active earth pressures at el. : " & Math.Round(PV.RES.EL(Depth), 3) & "  for soil no. : " & SoilParams(PV.ActiveSpringsA(Depth).SoilIndex(StageIndex)).Name)

                                    ' The coefficient calls are repeated with logging enabled so
                                    ' Mononobe_Kae and Coulomb_Ka write their derivations into
                                    ' LOG_EXT. Their results are not stored on this side, so
                                    ' SigmaMUEST and KaSur keep the values from the unlogged
                                    ' calls.
                                    Mononobe_Kae(_EQ_Ah, _EQ_Av, TheCaseWasPervious(Depth), PV.ActiveSpringsA(Depth).v(StageIndex), PV.ActiveSpringsA(Depth).f(StageIndex), PV.ActiveSpringsA(Depth).g(StageIndex), GAMAWATER, PhiImA2, PERG, WP, WaterContribution, True, True, UseWallFRA, True, LOG_EXT)
                                    EarthPressure.Coulomb_Ka(PERG, PhiImA2, WaterContribution, WP, True, True, LOG_EXT)

                                    ' These are five parameter labels for the logged equation. The
                                    ' result shown is the SigSur already computed, rounded to
                                    ' three places.
                                    Dim SmsMUEST(4) As String
                                    SmsMUEST(0) = LOG_EXT.Return_OneParameter(GeometryHelpers.ConfigTextFour, temx, "")
                                    SmsMUEST(1) = LOG_EXT.Return_OneParameter("    gamma (uw)", "=", "")
                                    SmsMUEST(2) = LOG_EXT.Return_OneParameter("h", "!!!!=", "")
                                    SmsMUEST(3) = LOG_EXT.Return_OneParameter("q * (uw)" & GeometryHelpers.ConfigTextFour, "=", "")
                                    SmsMUEST(4) = LOG_EXT.Return_OneParameter(" (uw)", "=", "")

                                    ' The logged equation carries _Inf.Grade as its unit text. The
                                    ' dry-soil statement follows only once the wall-friction
                                    ' prompt has been answered Yes.
                                    LOG_EXT.Add_GenericEquations("", "Swn(h = " & Math.Round(PV.RES.EL(Depth), 3) & ") = Ae * q", SmsMUEST, CStr(Math.Round(SigSur(Depth), 3)), _Inf.Grade & "")
                                    If WallFrictionWarned Then
                                        LOG_EXT.Add_SimpleText("Results of place where Dry-soil is assumed for the Active Earth Pressure Coeﬃcients are in agreement with MO-TYABE (1926, 1929) theory")
                                    End If

                                End If
                            End If

                            ' A second pass at the same node repeats the procedure on the B
                            ' springs, storing into SigmaMUWSH, KaSurSub and SigSurSub. It
                            ' overwrites TheCaseWasPervious(Depth), so after the loop the array
                            ' holds the B-side decision.
                            SURCHARGE = PV.AtRestV(Depth, StageIndex)

                            temx = "                    "

                            '----------------------------------------------------------------------------------------
                            Select Case WhatToDoWithDryUnitWeightsUnderWater
                                ' On the B pass, the perviousness decision uses the B spring's Kx.
                                ' A mode outside -1, 0 and 1 keeps the A-pass result for this
                                ' node.
                                Case Is = -1
                                    TheCaseWasPervious(Depth) = SoilIsDynamicallyPerviousEC8(PV.ActiveSpringsB(Depth).Kx(StageIndex), _Inf)
                                Case Is = 1
                                    TheCaseWasPervious(Depth) = True
                                Case Is = 0
                                    TheCaseWasPervious(Depth) = False
                            End Select
                            If TheCaseWasPervious(Depth) Then
                                SURCHARGE = PV.AtRestV(Depth, StageIndex)
                                temx = "                Dry-soil assumed"
                            End If
                            '----------------------------------------------------------------------------------------
                            'Set the Soil Parameters
                            PERG = PV.ActiveSpringsB(Depth).e(StageIndex)

                            '--------------------------------------------------
                            '                  WALL FRICTION
                            WP = BinaryResources.GetDouble(8)
                            ' The wall friction is taken again, from the B spring's PERG.
                            If stageSettings.UseWallFRA Then
                                WP = stageSettings.Return_ActiveWallFrictionDeltaRAD(PERG)
                            End If
                            '-------------------------------------------------------------
                            'CLAC the earth pressure coefficient
                            SigmaMUWSH(Depth) = Mononobe_Kae(_EQ_Ah, _EQ_Av, TheCaseWasPervious(Depth), PV.ActiveSpringsB(Depth).v(StageIndex), PV.ActiveSpringsB(Depth).f(StageIndex), PV.ActiveSpringsB(Depth).g(StageIndex), GAMAWATER, PhiImA2, PERG, WP, WaterContribution, True, True, UseWallFRA, False, LOG_EXT)
                            KaSurSub(Depth) = EarthPressure.Coulomb_Ka(PERG, PhiImA2, WaterContribution, WP, True, True)

                            ' Same prompt as above with a shorter message. It appears here only if
                            ' the A pass at this node has not already set WallFrictionWarned.
                            If UseWallFRA = False And WallFrictionWarned = False Then
                                STR_SIGMAI = "   Calculations related to surcharge of type : " & CStr(StageIndex)
                                STR_SIGMAI = STR_SIGMAI & ""
                                If MsgBox(STR_SIGMAI, vbDefaultButton1 + vbYesNo, "CBIOS Answers that x from yourself") = vbNo Then
                                    GoTo PassToWall
                                End If
                                WallFrictionWarned = True
                            End If

                            ' Same increment formula as SigSur, built from the B-side
                            ' coefficients.
                            SigSurSub(Depth) = SURCHARGE * SigmaMUWSH(Depth) * (BinaryResources.GetDouble(9) - _EQ_Av) - PV.AtRestV(Depth, StageIndex) * KaSurSub(Depth)
                            '----------------------------------------------------------------------------------------
                            If OldSoil <> PV.ActiveSpringsB(Depth).SoilIndex(StageIndex) Then
                                OldSoil = PV.ActiveSpringsB(Depth).SoilIndex(StageIndex)
                                If LOG_ = True Then
                                    'Log the begining of a new soil in an inspectable way
                                    LOG_EXT.Add_SimpleText("Calculation of active earth pressures at el. : " & Math.Round(PV.RES.EL(Depth), 3) & "  for soil no. : " & SoilParams(PV.ActiveSpringsA(Depth).SoilIndex(StageIndex)).Name)
                                    ' Unlike the A pass, the logged results here do replace
                                    ' SigmaMUWSH and KaSurSub. SigSurSub was already computed at
                                    ' 281 and is not recomputed.
                                    SigmaMUWSH(Depth) = Mononobe_Kae(_EQ_Ah, _EQ_Av, TheCaseWasPervious(Depth), PV.ActiveSpringsB(Depth).v(StageIndex), PV.ActiveSpringsB(Depth).f(StageIndex), PV.ActiveSpringsB(Depth).g(StageIndex), GAMAWATER, PhiImA2, PERG, WP, WaterContribution, True, True, UseWallFRA, True, LOG_EXT)
                                    KaSurSub(Depth) = EarthPressure.Coulomb_Ka(PERG, PhiImA2, WaterContribution, WP, True, True, LOG_EXT)

                                    Dim SmsMUWSH(4) As String
                                    SmsMUWSH(0) = LOG_EXT.Return_OneParameter(GeometryHelpers.ConfigTextFour, temx, "")
                                    SmsMUWSH(1) = LOG_EXT.Return_OneParameter("    gamma (uw)", "=", "")
                                    SmsMUWSH(2) = LOG_EXT.Return_OneParameter("h", "!!!!=", "")
                                    SmsMUWSH(3) = LOG_EXT.Return_OneParameter("q * (uw)" & GeometryHelpers.ConfigTextFour, "=", "")
                                    SmsMUWSH(4) = LOG_EXT.Return_OneParameter(" (uw)", "=", "")

                                    LOG_EXT.Add_GenericEquations("", "Swn(h = " & Math.Round(PV.RES.EL(Depth), 3) & ") = Ae * q", SmsMUWSH, CStr(Math.Round(SigSurSub(Depth), 3)), _Inf.Grade & "")
                                    If WallFrictionWarned Then
                                        LOG_EXT.Add_SimpleText("Results of place where Dry-soil is assumed for the Active Earth Pressure Coeﬃcients are in agreement with MO-TYABE (1926, 1929) theory")
                                    End If
                                End If

                            End If

                        Else
                            ' Nodes below the threshold contribute GetDouble(8) to both arrays.
                            SigSur(Depth) = BinaryResources.GetDouble(8)
                            SigSurSub(Depth) = BinaryResources.GetDouble(8)
                        End If

                    Next

                Case Else

                    Dim YmaxS As Double
                    YmaxS = SurfaceCalculations.Y_SurfaceNoWalls(PV.RES.x + PV.RES.W, stageSettings)
                    For Depth = 0 To q

                        ' The passive branch runs the same two passes on PassiveSpringsA and
                        ' PassiveSpringsB. ResultsRa(Depth, StageIndex) replaces AtRestV both as
                        ' the surcharge and as the static base.
                        If PV.ResultsRa(Depth, StageIndex) >= BinaryResources.GetDouble(8) Then

                            SURCHARGE = PV.ResultsRa(Depth, StageIndex)

                            temx = "                    "

                            '----------------------------------------------------------------------------------------
                            Select Case WhatToDoWithDryUnitWeightsUnderWater
                                Case Is = -1
                                    ' Perviousness on the first passive pass is decided from
                                    ' PassiveSpringsA's Kx.
                                    TheCaseWasPervious(Depth) = SoilIsDynamicallyPerviousEC8(PV.PassiveSpringsA(Depth).Kx(StageIndex), _Inf)
                                Case Is = 1
                                    TheCaseWasPervious(Depth) = True
                                Case Is = 0
                                    TheCaseWasPervious(Depth) = False
                            End Select
                            If TheCaseWasPervious(Depth) Then
                                SURCHARGE = PV.ResultsRa(Depth, StageIndex)
                                temx = "                Dry-soil assumed"
                            End If
                            '----------------------------------------------------------------------------------------
                            'Set the Soil Parameters
                            PERG = PV.PassiveSpringsA(Depth).e(StageIndex)

                            '--------------------------------------------------
                            '                  WALL FRICTION
                            WP = BinaryResources.GetDouble(8)
                            If stageSettings.UseWallFRA Then
                                ' On the passive side the wall friction is also taken from
                                ' Return_ActiveWallFrictionDeltaRAD.
                                WP = stageSettings.Return_ActiveWallFrictionDeltaRAD(PERG)
                            End If
                            '-------------------------------------------------------------
                            'CLAC the earth pressure coefficient

                            SigmaMUEST(Depth) = Mononobe_Kae(_EQ_Ah, _EQ_Av, TheCaseWasPervious(Depth), PV.PassiveSpringsA(Depth).v(StageIndex), PV.PassiveSpringsA(Depth).f(StageIndex), PV.PassiveSpringsA(Depth).g(StageIndex), GAMAWATER, PhiImA2, PERG, WP, WaterContribution, True, True, UseWallFRA, False, LOG_EXT)
                            KaSur(Depth) = EarthPressure.Coulomb_Ka(PERG, PhiImA2, WaterContribution, WP, True, True)

                            If UseWallFRA = False And WallFrictionWarned = False Then
                                STR_SIGMAI = "   Calculations related to surcharge of type : " & CStr(StageIndex)
                                STR_SIGMAI = STR_SIGMAI & "   are going to be done assuming WALL FRICTION "
                                If MsgBox(STR_SIGMAI, vbDefaultButton1 + vbYesNo, "CBIOS Answers that x from yourself") = vbNo Then
                                    GoTo PassToWall
                                End If
                                WallFrictionWarned = True
                            End If

                            ' Increment as in the active branch, with ResultsRa in both terms.
                            SigSur(Depth) = SURCHARGE * SigmaMUEST(Depth) * (BinaryResources.GetDouble(9) - _EQ_Av) - PV.ResultsRa(Depth, StageIndex) * KaSur(Depth)
                            '----------------------------------------------------------------------------------------
                            If PV.PassiveSpringsA(Depth).SoilIndex(StageIndex) <> OldSoil Then
                                OldSoil = PV.PassiveSpringsA(Depth).SoilIndex(StageIndex)
                                ' Passive headers print the soil ID and name under their own
                                ' caption. The same angle and coefficient lines follow.
                                POUT = POUT & LGT & "Projection of The Cantillever front wall : " & CStr(OldSoil) & " with name : " & SoilParams(OldSoil).Name & " located at depth : " & CStr(PV.RES.EL(Depth)) & _Inf.Panel & "  "

                                '----------------------------------------------------------------------------------------

                                If TheCaseWasPervious(Depth) Then
                                    POUT = POUT & LGT & "                Dry-soil assumed"
                                Else
                                    POUT = POUT & LGT & ""
                                End If

                                '----------------------------------------------------------------------------------------

                                POUT = POUT & LGT & "                     d  = " & Math.Round(PERG * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3) & _
                                    "  *  (du) Kae = " & Math.Round(WP * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3) & _
                                    "°   KoAE = " & Math.Round(PV.PassiveSpringsA(Depth).f(StageIndex), 3) & _
                                    "   KaAE = " & Math.Round(PV.PassiveSpringsA(Depth).g(StageIndex), 3) & "  "

                                POUT = POUT & LGT & "   Soil surcharge  (Gama*h) = " & Math.Round(SigmaMUEST(Depth), 3) & _
                                    "    Kae*      = " & Math.Round(KaSur(Depth), 3) & "  "

                                If WallFrictionWarned Then
                                    POUT = POUT & LGT & ""
                                End If
                                '----------------------------------------------------------------------------------------

                                If LOG_ = True Then

                                    LOG_EXT.Add_SimpleText("Calculation of active earth pressures at el. : " & Math.Round(PV.RES.EL(Depth), 3) & "  for soil no. : " & SoilParams(PV.ActiveSpringsA(Depth).SoilIndex(StageIndex)).Name)

                                    ' Here the logged call does replace SigmaMUEST and KaSur, but
                                    ' SigSur was already set at 363 and keeps its value.
                                    SigmaMUEST(Depth) = Mononobe_Kae(_EQ_Ah, _EQ_Av, TheCaseWasPervious(Depth), PV.PassiveSpringsA(Depth).v(StageIndex), PV.PassiveSpringsA(Depth).f(StageIndex), PV.PassiveSpringsA(Depth).g(StageIndex), GAMAWATER, PhiImA2, PERG, WP, WaterContribution, True, True, UseWallFRA, True, LOG_EXT)
                                    KaSur(Depth) = EarthPressure.Coulomb_Ka(PERG, PhiImA2, WaterContribution, WP, True, True, LOG_EXT)

                                    Dim SmsMUEST(4) As String
                                    SmsMUEST(0) = LOG_EXT.Return_OneParameter(GeometryHelpers.ConfigTextFour, temx, "")
                                    SmsMUEST(1) = LOG_EXT.Return_OneParameter("    gamma (uw)", "=", "")
                                    SmsMUEST(2) = LOG_EXT.Return_OneParameter("h", "!!!!=", "")
                                    SmsMUEST(3) = LOG_EXT.Return_OneParameter("q * (uw)" & GeometryHelpers.ConfigTextFour, "=", "")
                                    SmsMUEST(4) = LOG_EXT.Return_OneParameter(" (uw)", "=", "")

                                    LOG_EXT.Add_GenericEquations("", "Swn(h = " & Math.Round(PV.RES.EL(Depth), 3) & ") = Ae * q", SmsMUEST, CStr(Math.Round(SigSur(Depth), 3)), _Inf.Grade & "")
                                    If WallFrictionWarned Then
                                        LOG_EXT.Add_SimpleText("Results of place where Dry-soil is assumed for the Active Earth Pressure Coeﬃcients are in agreement with MO-TYABE (1926, 1929) theory")
                                    End If
                                End If
                            End If

                            ' The B pass on the passive side restarts from ResultsRa and a fresh
                            ' temx.
                            SURCHARGE = PV.ResultsRa(Depth, StageIndex)

                            temx = "                    "

                            '----------------------------------------------------------------------------------------
                            Select Case WhatToDoWithDryUnitWeightsUnderWater
                                Case Is = -1
                                    TheCaseWasPervious(Depth) = SoilIsDynamicallyPerviousEC8(PV.PassiveSpringsB(Depth).Kx(StageIndex), _Inf)
                                Case Is = 1
                                    TheCaseWasPervious(Depth) = True
                                Case Is = 0
                                    TheCaseWasPervious(Depth) = False
                            End Select
                            If TheCaseWasPervious(Depth) Then
                                SURCHARGE = PV.ResultsRa(Depth, StageIndex)
                                temx = "                Dry-soil assumed"
                            End If
                            '----------------------------------------------------------------------------------------
                            'Set the Soil Parameters
                            PERG = PV.PassiveSpringsB(Depth).e(StageIndex)

                            '--------------------------------------------------
                            '                  WALL FRICTION
                            WP = BinaryResources.GetDouble(8)
                            If stageSettings.UseWallFRA Then
                                WP = stageSettings.Return_ActiveWallFrictionDeltaRAD(PERG)
                            End If
                            '-------------------------------------------------------------

                            'CLAC the earth pressure coefficient
                            SigmaMUWSH(Depth) = Mononobe_Kae(_EQ_Ah, _EQ_Av, TheCaseWasPervious(Depth), PV.PassiveSpringsB(Depth).v(StageIndex), PV.PassiveSpringsB(Depth).f(StageIndex), PV.PassiveSpringsB(Depth).g(StageIndex), GAMAWATER, PhiImA2, PERG, WP, WaterContribution, True, True, UseWallFRA, False, LOG_EXT)
                            KaSurSub(Depth) = EarthPressure.Coulomb_Ka(PERG, PhiImA2, WaterContribution, WP, True, True)

                            If UseWallFRA = False And WallFrictionWarned = False Then
                                STR_SIGMAI = "   Calculations related to surcharge of type : " & CStr(StageIndex)
                                STR_SIGMAI = STR_SIGMAI & ""
                                If MsgBox(STR_SIGMAI, vbDefaultButton1 + vbYesNo, "CBIOS Answers that x from yourself") = vbNo Then
                                    GoTo PassToWall
                                End If
                                WallFrictionWarned = True
                            End If

                            SigSurSub(Depth) = SURCHARGE * SigmaMUWSH(Depth) * (BinaryResources.GetDouble(9) - _EQ_Av) - PV.ResultsRa(Depth, StageIndex) * KaSurSub(Depth)
                            '----------------------------------------------------------------------------------------
                            If OldSoil <> PV.PassiveSpringsB(Depth).SoilIndex(StageIndex) Then
                                OldSoil = PV.PassiveSpringsB(Depth).SoilIndex(StageIndex)
                                If LOG_ = True Then
                                    'Log the begining of a new soil in an inspectable way
                                    LOG_EXT.Add_SimpleText("Calculation of active earth pressures at el. : " & Math.Round(PV.RES.EL(Depth), 3) & "  for soil no. : " & SoilParams(PV.ActiveSpringsA(Depth).SoilIndex(StageIndex)).Name)
                                    SigmaMUWSH(Depth) = Mononobe_Kae(_EQ_Ah, _EQ_Av, TheCaseWasPervious(Depth), PV.PassiveSpringsB(Depth).v(StageIndex), PV.PassiveSpringsB(Depth).f(StageIndex), PV.PassiveSpringsB(Depth).g(StageIndex), GAMAWATER, PhiImA2, PERG, WP, WaterContribution, True, True, UseWallFRA, True, LOG_EXT)
                                    KaSurSub(Depth) = EarthPressure.Coulomb_Ka(PERG, PhiImA2, WaterContribution, WP, True, True, LOG_EXT)

                                    Dim SmsMUWSH(4) As String
                                    SmsMUWSH(0) = LOG_EXT.Return_OneParameter(GeometryHelpers.ConfigTextFour, temx, "")
                                    SmsMUWSH(1) = LOG_EXT.Return_OneParameter("    gamma (uw)", "=", "")
                                    SmsMUWSH(2) = LOG_EXT.Return_OneParameter("h", "!!!!=", "")
                                    SmsMUWSH(3) = LOG_EXT.Return_OneParameter("q * (uw)" & GeometryHelpers.ConfigTextFour, "=", "")
                                    SmsMUWSH(4) = LOG_EXT.Return_OneParameter(" (uw)", "=", "")

                                    LOG_EXT.Add_GenericEquations("", "Swn(h = " & Math.Round(PV.RES.EL(Depth), 3) & ") = Ae * q", SmsMUWSH, CStr(Math.Round(SigSurSub(Depth), 3)), _Inf.Grade & "")
                                    If WallFrictionWarned Then
                                        LOG_EXT.Add_SimpleText("Results of place where Dry-soil is assumed for the Active Earth Pressure Coeﬃcients are in agreement with MO-TYABE (1926, 1929) theory")
                                    End If
                                End If
                            End If
                        Else
                            SigSur(Depth) = BinaryResources.GetDouble(8)
                            SigSurSub(Depth) = BinaryResources.GetDouble(8)
                        End If
                    Next

            End Select

            ' For each segment between node Depth and Depth+1, this adds the thickness DET times
            ' the larger of (SigSurSub at the upper node plus SigSur at the lower node) and
            ' GetDouble(8), divided by GetDouble(11). Example: EL(0) = 10.0 and EL(1) = 9.5 give
            ' DET = 0.5, so that segment adds 0.5*Max(SigSurSub(0) + SigSur(1),
            ' GetDouble(8))/GetDouble(11). The sum starts from the zero default of the local
            ' Double, and with q = 0 the loop does not run.
            For Depth = 0 To (q - 1)
                DET = PV.RES.EL(Depth) - PV.RES.EL(Depth + 1)
                SigmaVSurfTotalSUB = SigmaVSurfTotalSUB + DET * Max(SigSurSub(Depth) + SigSur(Depth + 1), BinaryResources.GetDouble(8)) / BinaryResources.GetDouble(11)
            Next

            ' Reports the accumulated value with the _Inf.Pigment unit text. The logged copy is
            ' rounded to _Inf.Style places instead of three.
            POUT = POUT & LGT & "Average vertical load ION (PV) = " & _
                                                Math.Round(SigmaVSurfTotalSUB, 3) & _
                                                _Inf.Pigment & "  "

            If LOG_ Then
                LOG_EXT.Add_SimpleEqual("Average vertical load distributed on level : ", "", _
                                    CStr(Math.Round(SigmaVSurfTotalSUB, _Inf.Style)), _Inf.Material & "" & _Inf.Panel & "")

                LOG_EXT.Add_SimpleEqual("Intervals are not considered", "", CStr(Math.Round(SigmaRobel, 3)), _Inf.Panel)

            End If

            ' This call comes after the sum so it can receive SigmaVSurfTotalSUB, along with z1,
            ' q, iAtBottom and both per-node arrays. SigSur and SigSurSub are read again at 533
            ' after it returns.
            EQ_DistributeTrapezoid(stageSettings, PV, z1, SigmaRobel, SigmaVSurfTotalSUB, q, iAtBottom, POUT, LGT, SigSur, SigSurSub, _Inf, LOG_, LOG_EXT)

            GAMAWATER = _Prc.Height * _Inf.Gap
            GRAV = BinaryResources.GetDouble(9)

            ' Picks the wall side for the surface and water values: CalcType -1 uses the left edge
            ' x with GAMAWtop, and CalcType 1 uses the right edge x+W with GAMAWbot. CalcType 0
            ' and other values leave YNULL, WaterAtWall, YRect and NOSub at their zero defaults.
            ' YRect is the wall top minus PV.RES.L.
            If CalcType = -1 Then
                YNULL = SurfaceCalculations.Y_SurfaceNoWalls(PV.RES.x, stageSettings)
                PV.NodeCount()

                WaterAtWall = GAMAWtop

                YRect = PV.RES.Top - PV.RES.L
                NOSub = YRect

            ElseIf CalcType = 1 Then

                YNULL = SurfaceCalculations.Y_SurfaceNoWalls(PV.RES.x + PV.RES.W, stageSettings)
                PV.NodeCount()

                WaterAtWall = GAMAWbot

                YRect = PV.RES.Top - PV.RES.L
                NOSub = YRect

            End If

            iAtBottom = PV.NodeCount()
            Max(WaterAtWall - YNULL, BinaryResources.GetDouble(8))
            Max(NOSub - YRect, BinaryResources.GetDouble(8))

            ' Each output is the node's increment raised to at least GetDouble(8). SigmaHSurf and
            ' SigmaHSurfLostSUB are new arrays, so their added term is zero and this copies SigSur
            ' and SigSurSub with the floor applied. Example: SigSur(3) = 4.5 gives SigmaHSurf(3) =
            ' Max(4.5, GetDouble(8)).
            For Depth = 0 To q
                SigmaHSurf(Depth) = Max(SigSur(Depth) + SigmaHSurf(Depth), BinaryResources.GetDouble(8))
                SigmaHSurfLostSUB(Depth) = Max(SigSurSub(Depth) + SigmaHSurfLostSUB(Depth), BinaryResources.GetDouble(8))
            Next

' Reached either by falling through after the floor loop or from a No answer to the wall-friction
' prompt. In both cases EQ_PassToWall receives the two output arrays sized to the final q.
PassToWall:
            EQ_PassToWall(PV, StageIndex, CalcType, SigmaHSurf, SigmaHSurfLostSUB, stageSettings, q)

        End Sub

    End Class

End Module
