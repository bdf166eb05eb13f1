' Computes the seismic increment of lateral earth pressure on one side of a wall for one stage. It
' uses a Mononobe-Okabe coefficient and subtracts the static Coulomb share. It first fixes a node
' range: from the ground-surface node down to the wall bottom, or down to the top of rock. Then it
' walks every node, computing two increment profiles from two spring sets on the driving side, and
' integrates them into a total thrust. That thrust and both profiles go to EQ_DistributeTrapezoid;
' the profiles are then clipped at zero and passed to EQ_PassToWall. Text is appended to tempECHO
' and, when OptRecordXML is set, to MyXML.
Partial Module MOD_Seismic
    Partial Public Class SeismicWallResultCalculator

        ''' <summary>
        ''' DR_SIDE selects the loaded face: zero or below means the left face, anything else the
        ''' right face. MyPermeabilityCheck is -1 (judge each soil by its Kx), 1 (all pervious) or 0
        ''' (all impervious). Results are not returned but handed to EQ_PassToWall at the end.
        ''' tempECHO is extended in place, so callers see the added lines.
        ''' </summary>
        Public Shared Sub CALC_EQ_R_MononobeKraemer(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyPermeabilityCheck As Integer, ByRef AlphaSurface As Double, ByRef tempECHO As String, ByRef MySpaceS As String, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef Soils As List(Of EarthPressure.SoilLayer2))
            'Mononobe Okabe seismic earth pressure analysis.
            'Mononobe-Okabe equation is used instead of Rankine

            Dim allowKaEError As Boolean = False
            Dim PhiR_ok As Boolean
            Dim MyMsg As String

            Dim beta As Double
            Dim i As Integer

            Dim i_EQ_Surface As Integer

            Dim H As Double

            Dim TestcID As Integer
            Dim num_EQ_Layers As Integer

            ' Despite the L/R suffixes, KaEL and KaER follow spring set A and set B. On the left
            ' face they come from ActiveSpringsA/B, and on the right face from PassiveSpringsA/B.
            Dim KaEL(), KaER() As Double
            Dim KaEL_coul(), KaER_coul() As Double
            Dim SoilIsEffectivelyPervious() As Boolean

            Dim Ka_Left() As Double
            Dim Ka_Left_Coul() As Double
            Dim Ka_Right() As Double
            Dim Ka_Right_Coul() As Double
            Dim FR_L() As Double
            Dim FR_R() As Double
            Dim DRatio_L() As Double
            Dim DRatio_R() As Double
            Dim Pcoul_L() As Double
            Dim Pcoul_R() As Double
            Dim SvEQ_L() As Double

            ' The Cos profile is filled from spring set A and the Sin profile from set B, one
            ' value per node.
            Dim Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos() As Double
            Dim Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin() As Double
            ' The total thrust starts at the Double default of 0 and is only ever added to in the
            ' integration loop.
            Dim Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sum_P As Double
            Dim Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Cos() As Double
            Dim Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Sin() As Double

            Dim FR_i As Double
            Dim DRatio_i As Double

            Dim A_adjusted As Double

            Dim SoilStressUnits As String

            Dim Ay_i As Double
            Dim rollerH As Double = 0
            Dim value_i As Double
            Dim value_EQ As Double

            Dim local_iSUR_Left As Double
            Dim local_iSUR_Right As Double
            Dim dy_maxL As Double
            Dim dy_maxR As Double
            Dim bm As Double
            Dim bx As Double
            Dim bw As Double
            Dim by As Double

            Dim y_Surface_L As Double
            Dim y_Surface_R As Double

            Dim gammaW As Double

            Dim EQ_TopC_End As Integer
            Dim EQ_BottomC_End As Integer
            Dim v_adj As Double

            ' By default the pressure range runs from node 0 to the last node, which is the wall
            ' bottom.
            num_EQ_Layers = MyW.NodeCount

            'seismic pressures can be applied bottom of wall
            MyMsg = "Seismic pressures are applied to the wall bottom at EL= " & Round(MyW.RES.EL(num_EQ_Layers), 3) & MyI.UnitL

            ' EQ_BottomC_End ends up as NodeCount on both branches, so only EQ_TopC_End differs
            ' between them.
            If DR_SIDE <= 0 Then
                EQ_BottomC_End = MyW.NodeCount
            Else
                EQ_TopC_End = ST.LeftSurface.GetUpperBound(0)
                EQ_BottomC_End = MyW.NodeCount
            End If

            ' EQ_BottomC_End was just set to NodeCount, so this branch keeps the same depth and
            ' only changes the message. A negative count leaves the sub before any array is sized
            ' and before EQ_PassToWall runs.
            If ST.EQ_Hexc Then 'seismic pressures should be applied to the bottom of excavation
                num_EQ_Layers = EQ_BottomC_End
                If num_EQ_Layers < 0 Then Exit Sub
                MyMsg = "Seismic pressures are applied to the excavation at EL= " & Round(MyW.RES.EL(num_EQ_Layers), 3) & MyI.UnitL
            End If

            ' The starting surface node for this stage comes from the stored bc index. It is
            ' changed below only when the ground on the two faces differs in the way each case
            ' tests.
            i_EQ_Surface = MyW.RES.bc(MyN)

            ' Ground elevations are taken at the two faces, X and X+W. For DR_SIDE -1 with higher
            ' ground on the right, the surface node moves to the left ground level; for DR_SIDE 1
            ' the test is mirrored. For example, left EL 10 and right EL 12 with DR_SIDE -1 start
            ' the range at the node found for EL 10. DR_SIDE 0 matches neither case and keeps the
            ' bc node.
            Dim my_Surface_L As Double = ModMain.Y_Surface(MyW.RES.X, ST)
            Dim my_Surface_R As Double = ModMain.Y_Surface(MyW.RES.X + MyW.RES.W, ST)
            Select Case DR_SIDE
                Case -1
                    If my_Surface_R > my_Surface_L Then
                        i_EQ_Surface = MyW.Find_iAtEL(my_Surface_L)
                        num_EQ_Layers = MyW.NodeCount
                    End If
                Case 1
                    If my_Surface_R < my_Surface_L Then
                        i_EQ_Surface = MyW.Find_iAtEL(my_Surface_R)
                        num_EQ_Layers = MyW.NodeCount
                    End If
            End Select

            Dim MSG As String
            MSG = "Ground surface at EL= " & Round(MyW.RES.EL(i_EQ_Surface), 3) & MyI.UnitL

            ' With this option, the first node from the surface down whose spring soil type is 5
            ' becomes the new bottom of the range. The left face scans ActiveSpringsB and the
            ' right face PassiveSpringsB. The GoTo and the Exit For both stop at the first match.
            If ST.EQ_MO_TO_ROCK Then

                Dim topRockC As Integer = -1

                Select Case DR_SIDE
                    Case -1
                        For i = i_EQ_Surface To num_EQ_Layers
                            If MyW.ActiveSpringsB(i).SoilType(MyN) = 5 Then
                                topRockC = i
                                GoTo gotTopRockC
                            End If
                        Next
                    Case 1
                        For i = i_EQ_Surface To num_EQ_Layers
                            If MyW.PassiveSpringsB(i).SoilType(MyN) = 5 Then
                                topRockC = i
                                Exit For
                            End If
                        Next
                End Select

gotTopRockC:

                ' If no rock is found, topRockC stays -1. If rock sits at the surface node itself,
                ' the test also fails. In both cases the depth is unchanged.
                If topRockC > i_EQ_Surface Then
                    num_EQ_Layers = topRockC

                    'seismic pressures cannot exist above the top of very hard rock, thus it acts as a cantilever wall
                    tempECHO &= MySpaceS & "* Seismic pressures with MO calculated to top of rock El. " & Round(MyW.RES.EL(topRockC), 3) & vbCrLf
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("* Seismic pressures with MO calculated to top of rock El. " & Round(MyW.RES.EL(topRockC), 3))
                    End If

                End If
            End If

            'initialize variables

            ReDim Ka_Left(num_EQ_Layers)
            ' All per-node arrays are sized only after num_EQ_Layers is final, so indices 0 to
            ' num_EQ_Layers are valid. ReDim also fills them with zeros, which the clipping loop
            ' near the end depends on.
            ReDim Ka_Left_Coul(num_EQ_Layers)
            ReDim Ka_Right(num_EQ_Layers)
            ReDim Ka_Right_Coul(num_EQ_Layers)

            ReDim KaEL(num_EQ_Layers)
            ReDim KaER(num_EQ_Layers)

            ReDim KaEL_coul(num_EQ_Layers)
            ReDim KaER_coul(num_EQ_Layers)

            ReDim SoilIsEffectivelyPervious(num_EQ_Layers)

            ReDim FR_L(num_EQ_Layers)
            ReDim FR_R(num_EQ_Layers)
            ReDim DRatio_L(num_EQ_Layers)
            ReDim DRatio_R(num_EQ_Layers)
            ReDim Pcoul_L(num_EQ_Layers)
            ReDim Pcoul_R(num_EQ_Layers)
            ReDim Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Cos(num_EQ_Layers)
            ReDim Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Sin(num_EQ_Layers)
            ' These two profiles span every node whatever the cut-off depth, so entries below
            ' num_EQ_Layers stay 0.
            ReDim Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos(MyW.NodeCount)
            ReDim Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin(MyW.NodeCount)
            allowKaEError = False
            ReDim SvEQ_L(num_EQ_Layers)
            ' gammaW is passed to every Mononobe_Kae_KramerEquation call below.
            gammaW = GWT.Height * MyI.ConvG

            'water elevations on both sides of the wall
            Call ST.GetLeftRightWaterElev(A_adjusted, Ay_i, MyW)
            ' The sign of the horizontal acceleration is dropped, so the loaded face is set only
            ' by DR_SIDE; Az keeps its sign.
            Dim Ax As Double = System.Math.Abs(ST.EQ_ax)
            Dim Az As Double = ST.EQ_az

            ' Ax = 0.3 and Az = 0.1 give 0.3 / 0.9 = 0.333. An Az of exactly 1 gives an infinite
            ' ratio under Double arithmetic.
            value_EQ = Ax / (1 - Az)

            tempECHO &= vbCrLf & MySpaceS & "* " & MSG & vbCrLf
            tempECHO &= MySpaceS & "* " & MyMsg & vbCrLf
            ' This input summary is written to the echo before any per-soil lines.
            tempECHO &= MySpaceS & "* Ax= " & Round(Ax, 3) & "g, Az= " & Round(Az, 3) & "g, BetaWall= " & Round(beta * 180 / PI, 1) & "deg, AlphaSurface= " & Round(AlphaSurface * PI / 180) & "deg" & vbCrLf

            ' beta is the wall-back angle in radians (90 degrees) and is passed to both
            ' coefficient functions. TestcID starts at -1, so the first soil reached always gets
            ' an echo block, since a valid Soils index is at least 0.
            beta = Pi / 2
            TestcID = -1

            'pressures from the left side of the wall
            If DR_SIDE <= 0 Then
                y_Surface_L = ModMain.Y_Surface(MyW.XCoordinate, ST)
                local_iSUR_Left = A_adjusted

                For i = 0 To num_EQ_Layers
                    ' A negative AtRestV makes the Else branch set both increments at this node to
                    ' 0.
                    If MyW.AtRestV(i, MyN) >= 0 Then
                        value_i = MyW.AtRestV(i, MyN)
                        SoilStressUnits = "v.tot"

                        ' Case Else changes nothing. The flag then keeps its ReDim default of
                        ' False, or, for the set-B pass further down, the value set for set A at
                        ' this node.
                        Select Case MyPermeabilityCheck
                            Case -1 'based on soil permeability
                                SoilIsEffectivelyPervious(i) = SoilIsDynamicallyPerviousEC8(MyW.ActiveSpringsA(i).Kx(MyN), MyI)

                            Case 1 'user: all soils are pervious
                                SoilIsEffectivelyPervious(i) = True

                            Case 0 'user: all soils are impervious
                                SoilIsEffectivelyPervious(i) = False

                            Case Else

                        End Select

                        ' value_i is reassigned the same AtRestV value, so only the stress label
                        ' used in the XML equation changes.
                        If SoilIsEffectivelyPervious(i) Then
                            value_i = MyW.AtRestV(i, MyN)
                            SoilStressUnits = "v.eff"
                        End If

                        FR_i = MyW.ActiveSpringsA(i).Fr(MyN)

                        DRatio_i = 0
                        ' Without the UseWallFRA option, wall friction is zero in both
                        ' coefficients.
                        If ST.UseWallFRA Then DRatio_i = ST.Return_ActiveWallFrictionDeltaRAD(FR_i)

                        ' This call passes False before MyXML and only computes the value. When a
                        ' new soil is reached, the echo block repeats it with True so the steps
                        ' are recorded in MyXML. PhiR_ok is checked right after the call.
                        KaEL(i) = Mononobe_Kae_KramerEquation(Ax, Az, SoilIsEffectivelyPervious(i), MyW.ActiveSpringsA(i).IsSubmerged(MyN), MyW.ActiveSpringsA(i).gT(MyN), MyW.ActiveSpringsA(i).gD(MyN), gammaW, beta, FR_i, DRatio_i, AlphaSurface, True, True, PhiR_ok, False, MyXML)
                        KaEL_coul(i) = MODsoils.Coulomb_Ka(FR_i, beta, AlphaSurface, DRatio_i, True, True)

                        ' Only the first failure in this call prompts the user. Answering No jumps
                        ' to PassToWall, skipping integration, distribution and clipping, so
                        ' EQ_PassToWall receives the Kh profiles still all zero from ReDim.
                        ' Answering Yes suppresses later prompts.
                        If PhiR_ok = False And allowKaEError = False Then
                            MyMsg = "Mononobe equation is not applicable, in stage " & MyN
                            MyMsg &= " Would you like to continue and use KaE= 1?"
                            If MsgBox(MyMsg, vbYesNo, "Warning: Mononobe-Okabe Equation is not applicable") = vbNo Then GoTo PassToWall
                            allowKaEError = True
                        End If

                        'calc total horizontal Pseismic earth pressures on wall (due to earthqake)
                        Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos(i) = value_i * KaEL(i) * (1 - Az) - MyW.AtRestV(i, MyN) * KaEL_coul(i)

                        ' TestcID is shared by the set-A and set-B passes. This block therefore
                        ' fires whenever the set-A soil differs from the last index seen by either
                        ' pass, and always at the last node.
                        If MyW.ActiveSpringsA(i).SoilIndex(MyN) <> TestcID Or i = num_EQ_Layers Then
                            'Display soil type coefficients in ECHO.Text
                            TestcID = MyW.ActiveSpringsA(i).SoilIndex(MyN)

                            tempECHO &= MySpaceS & "* Soil type " & TestcID & ", sample calculation for Mononobe Okabe, Soil type: " & Soils(TestcID).Name & ", at EL= " & MyW.RES.EL(i) & MyI.UnitL & vbCrLf

                            If SoilIsEffectivelyPervious(i) Then
                                tempECHO &= MySpaceS & "*     Soil is treated as pervious" & vbCrLf
                            Else
                                tempECHO &= MySpaceS & "*     Soil is treated as impervious" & vbCrLf
                            End If

                            tempECHO &= MySpaceS & "*      FR= " & Round(FR_i * 180 / PI, 3) & "deg, Wall DFR= " & Round(DRatio_i * 180 / PI, 3) & "deg, gT= " & Round(MyW.ActiveSpringsA(i).gT(MyN), 3) & ", gd= " & Round(MyW.ActiveSpringsA(i).gD(MyN), 3) & vbCrLf
                            tempECHO &= MySpaceS & "*      Mononobe-Okabe Ka.MO= " & Round(KaEL(i), 3) & ", Coulomb Ka.coul= " & Round(KaEL_coul(i), 3) & vbCrLf
                            If allowKaEError Then
                                tempECHO &= MySpaceS & "      Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user though forces value Ka.MO=1 (approximate)." & vbCrLf
                            End If

                            If OptRecordXML Then
                                MyXML.Add_SimpleText("Sample Mononobe-Okabe calculation at El. " & Round(MyW.RES.EL(i), 3) & ", soil type: " & Soils(MyW.ActiveSpringsA(i).SoilIndex(MyN)).Name)
                                ' The result is discarded; the call is repeated only to write its
                                ' worked steps into MyXML.
                                Dim dummy As Double = Mononobe_Kae_KramerEquation(Ax, Az, SoilIsEffectivelyPervious(i), MyW.ActiveSpringsA(i).IsSubmerged(MyN), MyW.ActiveSpringsA(i).gT(MyN), MyW.ActiveSpringsA(i).gD(MyN), gammaW, beta, FR_i, DRatio_i, AlphaSurface, True, True, PhiR_ok, True, MyXML)
                                dummy = MODsoils.Coulomb_Ka(FR_i, beta, AlphaSurface, DRatio_i, True, True, MyXML)

                                ' The five fragments spell out the increment formula for the XML
                                ' report beside the computed value at this elevation.
                                Dim MyExpression_Case1(4) As String
                                MyExpression_Case1(0) = MyXML.Return_OneParameter(GREEK_Sigma, SoilStressUnits, "")
                                MyExpression_Case1(1) = MyXML.Return_OneParameter("K", "ae.h", "")
                                MyExpression_Case1(2) = MyXML.Return_OneParameter("(1 - A", "z", "")
                                MyExpression_Case1(3) = MyXML.Return_OneParameter(") - " & GREEK_Sigma, "v.eff", "")
                                MyExpression_Case1(4) = MyXML.Return_OneParameter("K", "a.h.Coulomb", "")
                                MyXML.Add_GenericEquations("q", "eq.(" & Round(MyW.RES.EL(i), 3) & ")", MyExpression_Case1, Round(Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos(i), 3), MyI.UnitS & " (seismic surcharge not distributed yet)")

                                If allowKaEError Then
                                    MyXML.Add_SimpleText("Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user selected value Ka.MO=1 (approximate).")
                                End If

                            End If

                        End If

                        ' Second pass at the same node, now with spring set B, feeding KaER and
                        ' the Sin profile.
                        value_i = MyW.AtRestV(i, MyN)
                        SoilStressUnits = "v.tot"

                        Select Case MyPermeabilityCheck
                            Case -1 'based on soil permeability
                                SoilIsEffectivelyPervious(i) = SoilIsDynamicallyPerviousEC8(MyW.ActiveSpringsB(i).Kx(MyN), MyI)

                            Case 1 'user: all soils are pervious
                                SoilIsEffectivelyPervious(i) = True

                            Case 0 'user: all soils are impervious
                                SoilIsEffectivelyPervious(i) = False

                            Case Else

                        End Select

                        If SoilIsEffectivelyPervious(i) Then
                            value_i = MyW.AtRestV(i, MyN)
                            SoilStressUnits = "v.eff"
                        End If

                        FR_i = MyW.ActiveSpringsB(i).Fr(MyN)

                        DRatio_i = 0
                        If ST.UseWallFRA Then DRatio_i = ST.Return_ActiveWallFrictionDeltaRAD(FR_i)

                        KaER(i) = Mononobe_Kae_KramerEquation(Ax, Az, SoilIsEffectivelyPervious(i), MyW.ActiveSpringsB(i).IsSubmerged(MyN), MyW.ActiveSpringsB(i).gT(MyN), MyW.ActiveSpringsB(i).gD(MyN), gammaW, beta, FR_i, DRatio_i, AlphaSurface, True, True, PhiR_ok, False, MyXML)
                        KaER_coul(i) = MODsoils.Coulomb_Ka(FR_i, beta, AlphaSurface, DRatio_i, True, True)

                        If PhiR_ok = False And allowKaEError = False Then
                            MyMsg = "Mononobe equation is not applicable, in stage " & MyN
                            MyMsg &= " Would you like to continue and use KaE= 1 for all cases from now on?"
                            If MsgBox(MyMsg, vbYesNo, "Warning: Mononobe-Okabe Equation is not applicable") = vbNo Then GoTo PassToWall
                            allowKaEError = True
                        End If

                        ' Same increment formula as for set A, with set B coefficients and the
                        ' same stress value.
                        Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin(i) = value_i * KaER(i) * (1 - Az) - MyW.AtRestV(i, MyN) * KaER_coul(i)

                        'print soil type info. once per change of soilindex.
                        If TestcID <> MyW.ActiveSpringsB(i).SoilIndex(MyN) Then
                            TestcID = MyW.ActiveSpringsB(i).SoilIndex(MyN)

                            If OptRecordXML Then
                                MyXML.Add_SimpleText("Sample Mononobe-Okabe calculation at El. " & Round(MyW.RES.EL(i), 3) & ", soil type: " & Soils(MyW.ActiveSpringsA(i).SoilIndex(MyN)).Name)
                                ' KaER(i) is overwritten with a call using the same inputs and
                                ' recording turned on. The Sin value above was already computed
                                ' from the first result.
                                KaER(i) = Mononobe_Kae_KramerEquation(Ax, Az, SoilIsEffectivelyPervious(i), MyW.ActiveSpringsB(i).IsSubmerged(MyN), MyW.ActiveSpringsB(i).gT(MyN), MyW.ActiveSpringsB(i).gD(MyN), gammaW, beta, FR_i, DRatio_i, AlphaSurface, True, True, PhiR_ok, True, MyXML)
                                KaER_coul(i) = MODsoils.Coulomb_Ka(FR_i, beta, AlphaSurface, DRatio_i, True, True, MyXML)

                                Dim MyExpression_Case1(4) As String
                                MyExpression_Case1(0) = MyXML.Return_OneParameter(GREEK_Sigma, SoilStressUnits, "")
                                MyExpression_Case1(1) = MyXML.Return_OneParameter("K", "ae.h", "")
                                MyExpression_Case1(2) = MyXML.Return_OneParameter("(1 - A", "z", "")
                                MyExpression_Case1(3) = MyXML.Return_OneParameter(") - " & GREEK_Sigma, "v.eff", "")
                                MyExpression_Case1(4) = MyXML.Return_OneParameter("K", "a.h.Coulomb", "")
                                MyXML.Add_GenericEquations("q", "eq.(" & Round(MyW.RES.EL(i), 3) & ")", MyExpression_Case1, Round(Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin(i), 3), MyI.UnitS & " (seismic surcharge not distributed yet)")

                                If allowKaEError Then
                                    MyXML.Add_SimpleText("Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user selected value Ka.MO=1 (approximate).")
                                End If

                            End If

                        End If

                    Else
                        ' Nodes without a non-negative at-rest stress contribute nothing to either
                        ' profile.
                        Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos(i) = 0.0#
                        Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin(i) = 0.0#

                    End If

                Next
                'pressures on the right side of the wall
            Else
                ' The right-face branch mirrors the left one. ResultsRa supplies the vertical
                ' stress, PassiveSpringsA fills the Cos profile and PassiveSpringsB fills the Sin
                ' profile.
                y_Surface_R = ModMain.Y_Surface(MyW.XCoordinate + MyW.RES.W, ST)
                local_iSUR_Right = Ay_i

                For i = 0 To num_EQ_Layers
                    ' A negative ResultsRa zeroes both profiles at this node through the Else
                    ' branch.
                    If MyW.ResultsRa(i, MyN) >= 0 Then
                        value_i = MyW.ResultsRa(i, MyN)
                        SoilStressUnits = "v.tot"

                        Select Case MyPermeabilityCheck
                            Case -1 'based on soil permeability
                                SoilIsEffectivelyPervious(i) = SoilIsDynamicallyPerviousEC8(MyW.PassiveSpringsA(i).Kx(MyN), MyI)

                            Case 1 'user: all soils are pervious
                                SoilIsEffectivelyPervious(i) = True

                            Case 0 'user: all soils are impervious
                                SoilIsEffectivelyPervious(i) = False

                            Case Else

                        End Select

                        If SoilIsEffectivelyPervious(i) Then
                            value_i = MyW.ResultsRa(i, MyN)
                            SoilStressUnits = "v.eff"
                        End If

                        FR_i = MyW.PassiveSpringsA(i).Fr(MyN)

                        DRatio_i = 0
                        If ST.UseWallFRA Then DRatio_i = ST.Return_ActiveWallFrictionDeltaRAD(FR_i)

                        ' As on the left face, PhiR_ok from this quiet call decides whether the
                        ' user is asked to continue.
                        KaEL(i) = Mononobe_Kae_KramerEquation(Ax, Az, SoilIsEffectivelyPervious(i), MyW.PassiveSpringsA(i).IsSubmerged(MyN), MyW.PassiveSpringsA(i).gT(MyN), MyW.PassiveSpringsA(i).gD(MyN), gammaW, beta, FR_i, DRatio_i, AlphaSurface, True, True, PhiR_ok, False, MyXML)
                        KaEL_coul(i) = MODsoils.Coulomb_Ka(FR_i, beta, AlphaSurface, DRatio_i, True, True)

                        If PhiR_ok = False And allowKaEError = False Then
                            MyMsg = "Mononobe equation is not applicable, in stage " & MyN
                            MyMsg &= " Would you like to continue and use KaE= 1?"
                            If MsgBox(MyMsg, vbYesNo, "Warning: Mononobe-Okabe Equation is not applicable") = vbNo Then GoTo PassToWall
                            allowKaEError = True
                        End If

                        'calc total horizontal Pseismic earth pressures on wall (due to earthqake)
                        Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos(i) = value_i * KaEL(i) * (1 - Az) - MyW.ResultsRa(i, MyN) * KaEL_coul(i)

                        'print soil type info. once per change of soilindex.
                        If MyW.PassiveSpringsA(i).SoilIndex(MyN) <> TestcID Then
                            TestcID = MyW.PassiveSpringsA(i).SoilIndex(MyN)

                            tempECHO &= MySpaceS & "* Soil " & TestcID & ", sample calculation for Mononobe Okabe, Soil type: " & Soils(TestcID).Name & ", at EL= " & MyW.RES.EL(i) & MyI.UnitL & vbCrLf
                            If SoilIsEffectivelyPervious(i) Then
                                tempECHO &= MySpaceS & "*     Soil is treated as pervious" & vbCrLf
                            Else
                                tempECHO &= MySpaceS & "*     Soil is treated as impervious" & vbCrLf
                            End If

                            tempECHO &= MySpaceS & "*      FR= " & Round(FR_i * 180 / PI, 3) & "deg, Wall DFR= " & Round(DRatio_i * 180 / PI, 3) & "deg,  gT= " & Round(MyW.PassiveSpringsA(i).gT(MyN), 3) & ", gd= " & Round(MyW.PassiveSpringsA(i).gD(MyN), 3) & vbCrLf
                            tempECHO &= MySpaceS & "*      Mononobe-Okabe Ka.MO= " & Round(KaEL(i), 3) & ", Coulomb Ka.coul= " & Round(KaEL_coul(i), 3) & vbCrLf
                            If allowKaEError Then
                                tempECHO &= MySpaceS & "      Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user though forces value Ka.MO=1 (approximate)." & vbCrLf
                            End If

                            If OptRecordXML Then
                                MyXML.Add_SimpleText("Sample Mononobe-Okabe calculation at El. " & Round(MyW.RES.EL(i), 3) & ", soil type: " & Soils(MyW.ActiveSpringsA(i).SoilIndex(MyN)).Name)
                                KaEL(i) = Mononobe_Kae_KramerEquation(Ax, Az, SoilIsEffectivelyPervious(i), MyW.PassiveSpringsA(i).IsSubmerged(MyN), MyW.PassiveSpringsA(i).gT(MyN), MyW.PassiveSpringsA(i).gD(MyN), gammaW, beta, FR_i, DRatio_i, AlphaSurface, True, True, PhiR_ok, True, MyXML)
                                KaEL_coul(i) = MODsoils.Coulomb_Ka(FR_i, beta, AlphaSurface, DRatio_i, True, True, MyXML)

                                Dim MyExpression_Case1(4) As String
                                MyExpression_Case1(0) = MyXML.Return_OneParameter(GREEK_Sigma, SoilStressUnits, "")
                                MyExpression_Case1(1) = MyXML.Return_OneParameter("K", "ae.h", "")
                                MyExpression_Case1(2) = MyXML.Return_OneParameter("(1 - A", "z", "")
                                MyExpression_Case1(3) = MyXML.Return_OneParameter(") - " & GREEK_Sigma, "v.eff", "")
                                MyExpression_Case1(4) = MyXML.Return_OneParameter("K", "a.h.Coulomb", "")
                                MyXML.Add_GenericEquations("q", "eq.(" & Round(MyW.RES.EL(i), 3) & ")", MyExpression_Case1, Round(Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos(i), 3), MyI.UnitS & " (seismic surcharge not distributed yet)")

                                If allowKaEError Then
                                    MyXML.Add_SimpleText("Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user selected value Ka.MO=1 (approximate).")
                                End If

                            End If
                        End If

                        value_i = MyW.ResultsRa(i, MyN)
                        SoilStressUnits = "v.tot"

                        ' This Select has no Case Else. Any other setting leaves the flag as set
                        ' for spring set A at this node.
                        Select Case MyPermeabilityCheck
                            Case -1 'based on soil permeability
                                SoilIsEffectivelyPervious(i) = SoilIsDynamicallyPerviousEC8(MyW.PassiveSpringsB(i).Kx(MyN), MyI)

                            Case 1 'user: all soils are pervious
                                SoilIsEffectivelyPervious(i) = True

                            Case 0 'user: all soils are impervious
                                SoilIsEffectivelyPervious(i) = False

                        End Select

                        If SoilIsEffectivelyPervious(i) Then
                            value_i = MyW.ResultsRa(i, MyN)
                            SoilStressUnits = "v.eff"
                        End If

                        FR_i = MyW.PassiveSpringsB(i).Fr(MyN)

                        DRatio_i = 0
                        If ST.UseWallFRA Then DRatio_i = ST.Return_ActiveWallFrictionDeltaRAD(FR_i)

                        KaER(i) = Mononobe_Kae_KramerEquation(Ax, Az, SoilIsEffectivelyPervious(i), MyW.PassiveSpringsB(i).IsSubmerged(MyN), MyW.PassiveSpringsB(i).gT(MyN), MyW.PassiveSpringsB(i).gD(MyN), gammaW, beta, FR_i, DRatio_i, AlphaSurface, True, True, PhiR_ok, False, MyXML)
                        KaER_coul(i) = MODsoils.Coulomb_Ka(FR_i, beta, AlphaSurface, DRatio_i, True, True)

                        If PhiR_ok = False And allowKaEError = False Then
                            MyMsg = "Mononobe equation is not applicable, in stage " & MyN
                            MyMsg &= " Would you like to continue and use KaE= 1 for all cases from now on?"
                            If MsgBox(MyMsg, vbYesNo, "Warning: Mononobe-Okabe Equation is not applicable") = vbNo Then GoTo PassToWall
                            allowKaEError = True
                        End If

                        ' The Sin entry from set B is the one paired with the next node's Cos
                        ' entry in the thrust integration.
                        Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin(i) = value_i * KaER(i) * (1 - Az) - MyW.ResultsRa(i, MyN) * KaER_coul(i)

                        'print soil type info. once per change of soilindex.
                        If TestcID <> MyW.PassiveSpringsB(i).SoilIndex(MyN) Then
                            TestcID = MyW.PassiveSpringsB(i).SoilIndex(MyN)

                            If OptRecordXML Then
                                MyXML.Add_SimpleText("Sample Mononobe-Okabe calculation at El. " & Round(MyW.RES.EL(i), 3) & ", soil type: " & Soils(MyW.ActiveSpringsA(i).SoilIndex(MyN)).Name)
                                KaER(i) = Mononobe_Kae_KramerEquation(Ax, Az, SoilIsEffectivelyPervious(i), MyW.PassiveSpringsB(i).IsSubmerged(MyN), MyW.PassiveSpringsB(i).gT(MyN), MyW.PassiveSpringsB(i).gD(MyN), gammaW, beta, FR_i, DRatio_i, AlphaSurface, True, True, PhiR_ok, True, MyXML)
                                KaER_coul(i) = MODsoils.Coulomb_Ka(FR_i, beta, AlphaSurface, DRatio_i, True, True, MyXML)

                                Dim MyExpression_Case1(4) As String
                                MyExpression_Case1(0) = MyXML.Return_OneParameter(GREEK_Sigma, SoilStressUnits, "")
                                MyExpression_Case1(1) = MyXML.Return_OneParameter("K", "ae.h", "")
                                MyExpression_Case1(2) = MyXML.Return_OneParameter("(1 - A", "z", "")
                                MyExpression_Case1(3) = MyXML.Return_OneParameter(") - " & GREEK_Sigma, "v.eff", "")
                                MyExpression_Case1(4) = MyXML.Return_OneParameter("K", "a.h.Coulomb", "")
                                MyXML.Add_GenericEquations("q", "eq.(" & Round(MyW.RES.EL(i), 3) & ")", MyExpression_Case1, Round(Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin(i), 3), MyI.UnitS & " (seismic surcharge not distributed yet)")

                                If allowKaEError Then
                                    MyXML.Add_SimpleText("Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user selected value Ka.MO=1 (approximate).")
                                End If

                            End If
                        End If

                    Else
                        Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos(i) = 0.0#
                        Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin(i) = 0.0#
                    End If

                Next
            End If

            'find seismic resultant at wall
            For i = 0 To num_EQ_Layers - 1
                ' Node elevations are taken as descending with index, so H is the positive
                ' thickness between node i and node i+1.
                H = MyW.RES.EL(i) - MyW.RES.EL(i + 1)
                ' Each layer adds H·max(Sin(i) + Cos(i+1), 0)/2, pairing the set-B value at the
                ' top node with the set-A value at the bottom node. For example, EL 10 to 9 with
                ' Sin=4 and Cos=6 adds 1·10/2 = 5. A negative pair adds nothing.
                Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sum_P += H * Max(Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin(i) + Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos(i + 1), 0.0#) / 2
            Next
            tempECHO &= MySpaceS & "*     TOTAL HORIZONTAL SEISMIC THRUST DUE TO SOIL Feqk= " & Round(Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sum_P, 3) & MyI.Pigment & vbCrLf
            If OptRecordXML Then
                ' rollerH is still 0 when it is written here, since it is next passed on in the
                ' distribution call.
                MyXML.Add_SimpleEqual("F", "eqk", Round(Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sum_P, MyI.RoundF), MyI.UnitF & " per " & MyI.UnitL & "(total soil seismic thrust)")
                MyXML.Add_SimpleEqual("H", "", Round(rollerH, 3), MyI.UnitL)
            End If

            'calc location of Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sum_P on wall for trapezoidal distribution
            EQ_DistributeTrapezoid(ST, MyW, i_EQ_Surface, rollerH, Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sum_P, num_EQ_Layers, EQ_BottomC_End, tempECHO, MySpaceS, Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos, Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin, MyI, OptRecordXML, MyXML)

            gammaW = GWT.Height * MyI.ConvG
            v_adj = 1

            ' bm and bx are ground elevations at the two faces, and bw and by are the water
            ' elevations returned earlier. On the right face the roles swap, and bx is the last
            ' point of LeftSurface. For DR_SIDE above 1 neither branch runs and all four stay 0.
            If DR_SIDE <= 0 Then 'Left side
                EQ_TopC_End = ST.LeftSurface.GetUpperBound(0)
                bm = ModMain.Y_Surface(MyW.XCoordinate, ST)
                MyW.Find_iAtEL(bm)
                bw = A_adjusted
                by = Ay_i
                bx = ModMain.Y_Surface(MyW.XCoordinate + MyW.RES.W, ST)
            ElseIf DR_SIDE = 1 Then 'RIGHT SIDE
                EQ_TopC_End = 0
                bm = ModMain.Y_Surface(MyW.XCoordinate, ST)
                MyW.Find_iAtEL(bm)
                EQ_TopC_End = ST.LeftSurface.GetUpperBound(0)
                bx = ST.LeftSurface(EQ_TopC_End).Y
                bw = Ay_i
                by = A_adjusted
            End If

            EQ_BottomC_End = MyW.NodeCount
            ' Each value is water elevation minus ground elevation, clamped at 0. For example,
            ' water at 12 over ground at 10 gives 2, and water below ground gives 0.
            dy_maxL = Max(bw - bm, 0.0#)
            dy_maxR = Max(by - bx, 0.0#)

            For i = 0 To num_EQ_Layers
                ' The Kh arrays still hold their ReDim zeros, so each entry becomes max(P, 0).
                ' This keeps only the positive part of each increment, from node 0 to
                ' num_EQ_Layers.
                Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Cos(i) = Max(Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Cos(i) + Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Cos(i), 0.0#)
                Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Sin(i) = Max(Pseismic_for_ymax_in_SoilB_Based_On_SoilA_Sin(i) + Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Sin(i), 0.0#)
            Next

' Reached either in normal flow or from a No answer to an applicability prompt. In the second case
' both Kh profiles are still all zero.
PassToWall:
            ' The clipped profiles, stage, loaded face and depth limit are handed to
            ' EQ_PassToWall, which is how this routine's results reach the wall.
            EQ_PassToWall(MyW, MyN, DR_SIDE, Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Cos, Pseismic_Kh_from_ax_for_ymax_in_SoilB_Based_On_SoilA_Sin, ST, num_EQ_Layers)

        End Sub

    End Class
End Module
