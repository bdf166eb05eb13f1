' Computes Mononobe-Okabe seismic earth-pressure increments along a wall for one stage and passes
' them to the wall as nodal pressures. At each node, a Mononobe_Kae coefficient and a Coulomb_Ka
' coefficient are computed for two spring sets, one for each face. From these, a seismic increment
' is formed as stress times KaE times (1 - Az), minus stress times the Coulomb Ka. The increments
' are integrated into a total thrust, handed to EQ_DistributeTrapezoid, clipped at zero and sent
' to EQ_PassToWall. Along the way, the method appends a readable trace to tempECHO and, when
' OptRecordXML is set, records equations through MyXML.
Partial Module MOD_Seismic
    Partial Public Class SeismicWallResultCalculator

        ''' <summary>
        ''' DR_SIDE picks the stress source: -1 or 0 uses AtRestV with the ActiveSprings sets, and
        ''' any positive value uses ResultsRa with the PassiveSprings sets. The method writes
        ''' through the ByRef tempECHO and MyXML arguments, and its only effect on the wall is the
        ''' closing EQ_PassToWall call.
        ''' </summary>
        Public Shared Sub CALC_EQ_R_MononobeEC8(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyPermeabilityCheck As Integer, ByRef AlphaSurface As Double, ByRef tempECHO As String, ByRef MySpaceS As String, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef Soils As List(Of EarthPressure.SoilLayer2))
            Dim Find_iL As Integer
            Dim answer As String
            Dim NumId As Integer
            Dim i As Integer
            Dim BelowGroundCriteria As Integer
            Dim DummyDRside As Integer
            Dim LeftSeismicPressureMOanalysisStartsAt As Integer
            Dim Jtop As Integer
            Dim xLM As Double
            Dim DU As Double
            Dim DelH As Double
            Dim sumDU As Double 'total seismic soil force
            Dim KhoA(), KhoM(), KhoWA(), KhoWM() As Double
            Dim KaoWImp(), KaoWPer(), DQL(), DQR(), DIS(), KaMononobe() As Double
            Dim DeltaPL(), DeltaPR(), PeqL(), PeqR() As Double
            Dim PeqLDomain(), PeqRDomain() As Double
            Dim MyPL(), MyPR() As Double
            Dim IMperR() As Boolean
            Dim qsL() As Double
            Dim IsMononobe, ApplyMOEQ As Boolean
            Dim Ax, Az As Double
            Dim BETA_USE As Double
            Dim Bet As Double 'angle between the horizontal and the wall
            Dim PenetrationPoint As Double 'ground surface elevation at the wall
            Dim ABand_v As Integer
            Dim tempSTRING As String
            Dim TempY_Surf, tempY_wall As Double
            Dim FR0 As Double
            Dim dFR0 As Double
            Dim gw As Double
            Dim TempAk_applied As Double
            Dim tempDomain As String
            Dim tempSigma As Double
            ' Node indices run from 0 to NumId. Every per-node array below is sized from this
            ' count, so a later truncation of NumId shortens the depth that is integrated and
            ' passed to the wall.
            NumId = MyW.NodeCount


            ' This text goes into the echo further down, even though answer is later reused for
            ' the message-box prompt.
            answer = "Seismic pressures are applied to the wall bottom at EL= " & Math.Round(MyW.RES.EL(NumId), 3) & MyI.UnitL
            'this is to make sure results goes to the default density at the surface
            If DR_SIDE <= 0 Then
                LeftSeismicPressureMOanalysisStartsAt = NumId
            Else
                BelowGroundCriteria = UBound(ST.LeftSurface)
                LeftSeismicPressureMOanalysisStartsAt = NumId
            End If
            ' When EQ_Hexc is set, NumId is taken from the start index. A negative value exits
            ' before any array is allocated, so no pressure reaches the wall in that case.
            If ST.EQ_Hexc = True Then
                NumId = LeftSeismicPressureMOanalysisStartsAt
                If NumId < 0 Then
                    Exit Sub
                End If
                answer = "Seismic pressures are applied to the excavation at EL= " & Math.Round(MyW.RES.EL(NumId), 3) & MyI.UnitL
            End If
            'this is just to print the ground surface EL
            Find_iL = MyW.RES.bc(MyN)
            Dim YsurfL As Double
            Dim YsurfR As Double
            YsurfL = (ModMain.Y_Surface(MyW.RES.x, ST))
            YsurfR = (ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST))
            'now calculating the surcharge pressure due to seismic loads applied in both left & right
            Select Case DR_SIDE
                Case -1
                    If YsurfR > YsurfL Then
                        Find_iL = MyW.Find_iAtEL(YsurfL)
                    End If
                Case 1
                    If YsurfR < YsurfL Then
                        Find_iL = MyW.Find_iAtEL(YsurfR)
                    End If
            End Select
            tempSTRING = "Ground surface at EL= " & Math.Round(MyW.RES.EL(Find_iL), 3) & MyI.UnitL
            ' The search runs from the surface node downward for the first node whose B-set spring
            ' has soil type code 5, which the echo reports as the top of rock. If none is found,
            ' Jtop stays -1.
            If ST.EQ_MO_TO_ROCK = True Then 'check to calculate Mononobe earthquake to top of rock
                Jtop = -1
                Select Case DR_SIDE
                    Case -1
                        For i = Find_iL To NumId
                            If MyW.ActiveSpringsB(i).SoilType(MyN) = 5 Then
                                Jtop = i
                                Exit For
                            End If
                        Next
                    Case 1
                        For i = Find_iL To NumId
                            If MyW.PassiveSpringsB(i).SoilType(MyN) = 5 Then
                                Jtop = i
                                Exit For
                            End If
                        Next
                End Select
                ' NumId is truncated only when the match lies strictly below the surface node, so
                ' a match at the surface or no match leaves the full depth in use.
                If Jtop > Find_iL Then
                    NumId = Jtop
                    tempECHO = tempECHO & MySpaceS & "* " & "Seismic pressures with MO calculated to top of rock El. " & Math.Round(MyW.RES.EL(Jtop), 3) & vbNewLine
                    If OptRecordXML = True Then
                        MyXML.Add_SimpleText("* " & "Seismic pressures with MO calculated to top of rock El. " & Math.Round(MyW.RES.EL(Jtop), 3))
                    End If
                End If
            End If


            ' These working arrays follow the possibly truncated NumId. VB ReDim fills them with
            ' zeros, which MyPL and MyPR rely on further down.
            ReDim DeltaPL(NumId)
            ReDim DeltaPR(NumId)
            ReDim PeqL(NumId)
            ReDim PeqR(NumId)
            ReDim KhoM(NumId)
            ReDim KhoWM(NumId)
            ReDim KaMononobe(NumId)
            ReDim KhoWA(NumId)
            ReDim IMperR(NumId)
            ReDim KhoA(NumId)
            ReDim KaoWImp(NumId)
            ReDim KaoWPer(NumId)
            ReDim DQL(NumId)
            ReDim DQR(NumId)
            ReDim DIS(NumId)
            ReDim MyPL(NumId)
            ReDim MyPR(NumId)

            ' The two domain arrays keep the full wall node count whatever NumId is. Entries past
            ' NumId are never written here and stay zero.
            ReDim PeqLDomain(MyW.NodeCount)
            ReDim PeqRDomain(MyW.NodeCount)
            ' IsMononobe becomes True once the user accepts the fallback. From then on, every
            ' later prompt in this call is suppressed, on both faces and for all remaining nodes.
            IsMononobe = False
            ReDim qsL(NumId)

            ' gw is handed unchanged to every Mononobe_Kae call below.
            gw = GWT.Height * MyI.ConvG
            Dim Hw1 As Double 'hydrostatic water table at left
            Dim Hw2 As Double 'hydrostatic water table at right
            ' Both water levels are sampled at the wall faces, at x and at x + W. They are used
            ' only when choosing tmpRightGHlimit near the end.
            Hw1 = MODwater.Y_water(MyN, ST.WaterData, MyW.RES.x, MyW.RES.x)
            Hw2 = MODwater.Y_water(MyN, ST.WaterData, MyW.RES.x + MyW.RES.W, MyW.RES.x + MyW.RES.W)
            'this step is to find the seismic loads for both left and right sides of the wall

            Ax = Math.Abs(ST.EQ_ax)
            Az = ST.EQ_az
            ' For example, Ax = 0.2 and Az = 0.1 give 0.2 / 0.9 = 0.222. Az = 1 makes this a
            ' Double division by zero, which yields Infinity rather than an exception.
            TempAk_applied = Ax / (1 - Az)


            ' These echo lines head the seismic block of tempECHO before any per-soil samples are
            ' added.
            tempECHO = tempECHO & vbNewLine & MySpaceS & "* " & tempSTRING & vbNewLine
            tempECHO = tempECHO & MySpaceS & "* " & answer & vbNewLine
            tempECHO = tempECHO & MySpaceS & "* " & "Ax= " & Math.Round(Ax, 3) & "g, " & "Az= " & Math.Round(Az, 3) & "g, " & "BetaWall= " & Math.Round(Bet * 180 / Math.PI, 1) & "deg, AlphaSurface= " & Math.Round((AlphaSurface * Math.PI / 180)) & "deg" & vbNewLine
            'the following lines is only for the purpose of viewing calculation as theoretical sample
            '18.06.23: using this code because DMB method use minimum distributed triangle surcharge which is equal to linear interploation aplied over Almost 1.5H (closer to 2H)!
            Bet = Math.PI / 2
            ' Starting at -1 forces the first node to print a sample, unless a soil index itself
            ' equals -1. After that, a sample is printed only when the soil index changes.
            ABand_v = -1
            ' The left-driven branch reads stresses from AtRestV, and any positive DR_SIDE takes
            ' the ResultsRa branch below.
            If DR_SIDE <= 0 Then
                TempY_Surf = ModMain.Y_Surface(MyW.XCoordinate, ST)
                For i = 0 To NumId
                    ' A negative stress marks a node above the ground surface. Such nodes get zero
                    ' increments on both faces, through the Else branch.
                    If MyW.AtRestV(i, MyN) >= 0 Then
                        tempSigma = MyW.AtRestV(i, MyN)
                        tempDomain = "v.tot"
                        ' MyPermeabilityCheck -1 decides permeability per node from the spring's
                        ' Kx, while 1 forces pervious and 0 forces impervious. Any other value
                        ' leaves IMperR(i) at its previous content.
                        Select Case MyPermeabilityCheck
                            Case -1
                                IMperR(i) = SoilIsDynamicallyPerviousEC8(MyW.ActiveSpringsA(i).Kx(MyN), MyI)
                            Case 1
                                IMperR(i) = True
                            Case 0
                                IMperR(i) = False
                        End Select
                        ' Only the subscript label changes here, to "v.eff", and it drives the
                        ' symbol written in the XML equation.
                        If IMperR(i) = True Then
                            tempSigma = MyW.AtRestV(i, MyN)
                            tempDomain = "v.eff"
                        End If
                        ' Friction angles are in radians, which the echo converts with 180/pi.
                        ' Wall friction stays zero unless UseWallFRA is set.
                        FR0 = MyW.ActiveSpringsA(i).Fr(MyN)
                        dFR0 = 0
                        If ST.UseWallFRA = True Then
                            dFR0 = ST.Return_ActiveWallFrictionDeltaRAD(FR0)
                        End If
                        ' The check right after this call treats ApplyMOEQ = False as the case
                        ' where the Mononobe-Okabe equation does not apply.
                        KhoM(i) = Mononobe_Kae(Ax, Az, IMperR(i), MyW.ActiveSpringsA(i).IsSubmerged(MyN), MyW.ActiveSpringsA(i).gT(MyN), MyW.ActiveSpringsA(i).gD(MyN), gw, Bet, FR0, dFR0, AlphaSurface, True, True, ApplyMOEQ, False, MyXML)
                        KaMononobe(i) = MODsoils.Coulomb_Ka(FR0, Bet, AlphaSurface, dFR0, True, True)
                        ' Answering No jumps straight to PassToWallNow. At that point MyPL and
                        ' MyPR still hold only the zeros from ReDim, so the wall receives no
                        ' seismic pressure.
                        If ApplyMOEQ = False And IsMononobe = False Then
                            answer = "Mononobe equation is not applicable, in stage " & MyN
                            answer = answer & " Would you like to continue and use KaE= 1?"
                            If MsgBox(answer, MsgBoxStyle.YesNo, "Warning: Mononobe-Okabe Equation is not applicable") = vbNo Then
                                GoTo PassToWallNow
                            Else
                                IsMononobe = True
                            End If
                        End If
                        ' The increment is the seismic pressure minus the static Coulomb pressure.
                        ' For example, stress 100, KaE 0.45, Az 0.1 and Ka 0.3 give 100 × 0.45 ×
                        ' 0.9 - 100 × 0.3 = 10.5. The result can be negative, and it is clipped
                        ' only when MyPL is built.
                        PeqLDomain(i) = tempSigma * KhoM(i) * (1 - Az) - MyW.AtRestV(i, MyN) * KaMononobe(i)
                        ' A sample is written at each change of soil layer and always at the last
                        ' node.
                        If MyW.ActiveSpringsA(i).SoilIndex(MyN) <> ABand_v Or i = NumId Then
                            ABand_v = MyW.ActiveSpringsA(i).SoilIndex(MyN)
                            tempECHO = tempECHO & MySpaceS & "* " & "Soil type " & ABand_v & ", sample calculation for Mononobe Okabe, Soil type: " & Soils(ABand_v).Name & ", at EL= " & MyW.RES.EL(i) & MyI.UnitL & vbNewLine
                            If IMperR(i) = True Then
                                tempECHO = tempECHO & MySpaceS & "*     Soil is treated as pervious" & vbNewLine
                            Else
                                tempECHO = tempECHO & MySpaceS & "*     Soil is treated as impervious" & vbNewLine
                            End If
                            tempECHO = tempECHO & MySpaceS & "*      FR= " & Math.Round(FR0 * 180 / Math.PI, 3) & "deg, " & "Wall DFR= " & Math.Round(dFR0 * 180 / Math.PI, 3) & "deg, gT= " & Math.Round(MyW.ActiveSpringsA(i).gT(MyN), 3) & ", gd= " & Math.Round(MyW.ActiveSpringsA(i).gD(MyN), 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & "*      Mononobe-Okabe Ka.MO= " & Math.Round(KhoM(i), 3) & ", Coulomb Ka.coul= " & Math.Round(KaMononobe(i), 3) & vbNewLine
                            If IsMononobe = True Then
                                tempECHO = tempECHO & MySpaceS & "      Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user though forces value Ka.MO=1 (approximate)." & vbNewLine
                            End If
                            ' The two coefficient calls are repeated with their last flag True and
                            ' MyXML supplied, so the derivation gets recorded. Their return values
                            ' are discarded here, leaving KhoM and KaMononobe as computed above.
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleText("Sample Mononobe-Okabe calculation at El. " & Math.Round(MyW.RES.EL(i), 3) & ", soil type: " & Soils(MyW.ActiveSpringsA(i).SoilIndex(MyN)).Name)
                                Mononobe_Kae(Ax, Az, IMperR(i), MyW.ActiveSpringsA(i).IsSubmerged(MyN), MyW.ActiveSpringsA(i).gT(MyN), MyW.ActiveSpringsA(i).gD(MyN), gw, Bet, FR0, dFR0, AlphaSurface, True, True, ApplyMOEQ, True, MyXML)
                                MODsoils.Coulomb_Ka(FR0, Bet, AlphaSurface, dFR0, True, True, MyXML)
                                ' The five strings build the printed form sigma × Kae.h × (1 - Az)
                                ' - sigma × Ka.Coulomb, followed by the value already stored in
                                ' PeqLDomain.
                                Dim sample(4) As String
                                sample(0) = MyXML.Return_OneParameter(GREEK_Sigma, tempDomain, "")
                                sample(1) = MyXML.Return_OneParameter("K", "ae.h", "")
                                sample(2) = MyXML.Return_OneParameter("(1 - A", "z", "")
                                sample(3) = MyXML.Return_OneParameter(") - " & GREEK_Sigma, "v.eff", "")
                                sample(4) = MyXML.Return_OneParameter("K", "a.h.Coulomb", "")
                                MyXML.Add_GenericEquations("q", "eq.(" & Math.Round(MyW.RES.EL(i), 3) & ")", sample, Math.Round(PeqLDomain(i), 3), MyI.UnitS & " (seismic surcharge not distributed yet)")
                                If IsMononobe = True Then
                                    MyXML.Add_SimpleText("Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user selected value Ka.MO=1 (approximate).")
                                End If
                            End If
                        End If

                        'now fo the other side of the wall
                        tempSigma = MyW.AtRestV(i, MyN)
                        tempDomain = "v.tot"
                        Select Case MyPermeabilityCheck
                            Case -1
                                IMperR(i) = SoilIsDynamicallyPerviousEC8(MyW.ActiveSpringsB(i).Kx(MyN), MyI)
                            Case 1
                                IMperR(i) = True
                            Case 0
                                IMperR(i) = False
                        End Select
                        If IMperR(i) = True Then
                            tempSigma = MyW.AtRestV(i, MyN)
                            tempDomain = "v.eff"
                        End If
                        FR0 = MyW.ActiveSpringsB(i).Fr(MyN)
                        dFR0 = 0
                        If ST.UseWallFRA = True Then
                            dFR0 = ST.Return_ActiveWallFrictionDeltaRAD(FR0)
                        End If
                        ' KhoWM and KhoWA are the second face's counterparts of KhoM and
                        ' KaMononobe.
                        KhoWM(i) = Mononobe_Kae(Ax, Az, IMperR(i), MyW.ActiveSpringsB(i).IsSubmerged(MyN), MyW.ActiveSpringsB(i).gT(MyN), MyW.ActiveSpringsB(i).gD(MyN), gw, Bet, FR0, dFR0, AlphaSurface, True, True, ApplyMOEQ, False, MyXML)
                        KhoWA(i) = MODsoils.Coulomb_Ka(FR0, Bet, AlphaSurface, dFR0, True, True)
                        ' This prompt appears only if the first face at this node, or any earlier
                        ' node, has not already set IsMononobe.
                        If ApplyMOEQ = False And IsMononobe = False Then
                            answer = "Mononobe equation is not applicable, in stage " & MyN
                            answer = answer & " Would you like to continue and use KaE= 1 for all cases from now on?"
                            If MsgBox(answer, MsgBoxStyle.YesNo, "Warning: Mononobe-Okabe Equation is not applicable") = vbNo Then
                                GoTo PassToWallNow
                            Else
                                IsMononobe = True
                            End If
                        End If
                        ' This is the same increment formula as for the first face, written into
                        ' the right-hand domain array.
                        PeqRDomain(i) = tempSigma * KhoWM(i) * (1 - Az) - MyW.AtRestV(i, MyN) * KhoWA(i)
                        ' ABand_v is shared with the first face, which has just set it. The second
                        ' face therefore records an XML sample only when its soil index differs
                        ' from the first face's index at the same node. This face adds no echo
                        ' text.
                        If ABand_v <> MyW.ActiveSpringsB(i).SoilIndex(MyN) Then
                            ABand_v = MyW.ActiveSpringsB(i).SoilIndex(MyN)
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleText("Sample Mononobe-Okabe calculation at El. " & Math.Round(MyW.RES.EL(i), 3) & ", soil type: " & Soils(MyW.ActiveSpringsA(i).SoilIndex(MyN)).Name)
                                ' Unlike the first face, these XML variants store their results
                                ' back into KhoWM and KhoWA.
                                KhoWM(i) = Mononobe_Kae(Ax, Az, IMperR(i), MyW.ActiveSpringsB(i).IsSubmerged(MyN), MyW.ActiveSpringsB(i).gT(MyN), MyW.ActiveSpringsB(i).gD(MyN), gw, Bet, FR0, dFR0, AlphaSurface, True, True, ApplyMOEQ, True, MyXML)
                                KhoWA(i) = MODsoils.Coulomb_Ka(FR0, Bet, AlphaSurface, dFR0, True, True, MyXML)
                                Dim sample(4) As String
                                sample(0) = MyXML.Return_OneParameter(GREEK_Sigma, tempDomain, "")
                                sample(1) = MyXML.Return_OneParameter("K", "ae.h", "")
                                sample(2) = MyXML.Return_OneParameter("(1 - A", "z", "")
                                sample(3) = MyXML.Return_OneParameter(") - " & GREEK_Sigma, "v.eff", "")
                                sample(4) = MyXML.Return_OneParameter("K", "a.h.Coulomb", "")
                                MyXML.Add_GenericEquations("q", "eq.(" & Math.Round(MyW.RES.EL(i), 3) & ")", sample, Math.Round(PeqRDomain(i), 3), MyI.UnitS & " (seismic surcharge not distributed yet)")
                                If IsMononobe = True Then
                                    MyXML.Add_SimpleText("Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user selected value Ka.MO=1 (approximate).")
                                End If
                            End If

                        End If
                    Else
                        ' Above-ground nodes contribute nothing to the thrust sum or the wall
                        ' pressures.
                        PeqLDomain(i) = 0
                        PeqRDomain(i) = 0
                    End If ' the ground surface is met
                Next

            Else
                'this is the part for the right side
                tempY_wall = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)
                For i = 0 To NumId
                    ' As in the other branch, a negative ResultsRa value marks an above-ground
                    ' node and gives zero increments.
                    If MyW.ResultsRa(i, MyN) >= 0 Then
                        tempSigma = MyW.ResultsRa(i, MyN)
                        tempDomain = "v.tot"
                        Select Case MyPermeabilityCheck
                            Case -1
                                IMperR(i) = SoilIsDynamicallyPerviousEC8(MyW.PassiveSpringsA(i).Kx(MyN), MyI)
                            Case 1
                                IMperR(i) = True
                            Case 0
                                IMperR(i) = False
                        End Select
                        If IMperR(i) = True Then
                            tempSigma = MyW.ResultsRa(i, MyN)
                            tempDomain = "v.eff"
                        End If
                        ' Wall friction is still taken from Return_ActiveWallFrictionDeltaRAD,
                        ' even on the passive spring sets.
                        FR0 = MyW.PassiveSpringsA(i).Fr(MyN)
                        dFR0 = 0
                        If ST.UseWallFRA = True Then
                            dFR0 = ST.Return_ActiveWallFrictionDeltaRAD(FR0)
                        End If
                        KhoM(i) = Mononobe_Kae(Ax, Az, IMperR(i), MyW.PassiveSpringsA(i).IsSubmerged(MyN), MyW.PassiveSpringsA(i).gT(MyN), MyW.PassiveSpringsA(i).gD(MyN), gw, Bet, FR0, dFR0, AlphaSurface, True, True, ApplyMOEQ, False, MyXML)
                        KaMononobe(i) = MODsoils.Coulomb_Ka(FR0, Bet, AlphaSurface, dFR0, True, True)
                        ' Declining the fallback jumps to the wall call with all-zero MyPL and
                        ' MyPR.
                        If ApplyMOEQ = False And IsMononobe = False Then
                            answer = "Mononobe equation is not applicable, in stage " & MyN
                            answer = answer & " Would you like to continue and use KaE= 1?"
                            If MsgBox(answer, MsgBoxStyle.YesNo, "Warning: Mononobe-Okabe Equation is not applicable") = vbNo Then
                                GoTo PassToWallNow
                            Else
                                IsMononobe = True
                            End If
                        End If
                        ' For example, stress 80, KaE 0.5, Az 0 and Ka 0.33 give 80 × 0.5 - 80 ×
                        ' 0.33 = 13.6.
                        PeqLDomain(i) = tempSigma * KhoM(i) * (1 - Az) - MyW.ResultsRa(i, MyN) * KaMononobe(i)
                        ' Unlike the left-driven branch, reaching the last node does not force a
                        ' sample here, so only soil changes trigger one.
                        If MyW.PassiveSpringsA(i).SoilIndex(MyN) <> ABand_v Then
                            ABand_v = MyW.PassiveSpringsA(i).SoilIndex(MyN)
                            tempECHO = tempECHO & MySpaceS & "* " & "Soil " & ABand_v & ", sample calculation for Mononobe Okabe, Soil type: " & Soils(ABand_v).Name & ", at EL= " & MyW.RES.EL(i) & MyI.UnitL & vbNewLine
                            If IMperR(i) = True Then
                                tempECHO = tempECHO & MySpaceS & "*     Soil is treated as pervious" & vbNewLine
                            Else
                                tempECHO = tempECHO & MySpaceS & "*     Soil is treated as impervious" & vbNewLine
                            End If
                            tempECHO = tempECHO & MySpaceS & "*      FR= " & Math.Round(FR0 * 180 / Math.PI, 3) & "deg, " & "Wall DFR= " & Math.Round(dFR0 * 180 / Math.PI, 3) & "deg, " & " gT= " & Math.Round(MyW.PassiveSpringsA(i).gT(MyN), 3) & ", gd= " & Math.Round(MyW.PassiveSpringsA(i).gD(MyN), 3) & vbNewLine
                            tempECHO = tempECHO & MySpaceS & "*      Mononobe-Okabe Ka.MO= " & Math.Round(KhoM(i), 3) & ", Coulomb Ka.coul= " & Math.Round(KaMononobe(i), 3) & vbNewLine
                            If IsMononobe = True Then
                                tempECHO = tempECHO & MySpaceS & "      Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user though forces value Ka.MO=1 (approximate)." & vbNewLine
                            End If
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleText("Sample Mononobe-Okabe calculation at El. " & Math.Round(MyW.RES.EL(i), 3) & ", soil type: " & Soils(MyW.PassiveSpringsA(i).SoilIndex(MyN)).Name)
                                ' In this branch the XML recalculation overwrites KhoM and
                                ' KaMononobe with the results of the printing call.
                                KhoM(i) = Mononobe_Kae(Ax, Az, IMperR(i), MyW.PassiveSpringsA(i).IsSubmerged(MyN), MyW.PassiveSpringsA(i).gT(MyN), MyW.PassiveSpringsA(i).gD(MyN), gw, Bet, FR0, dFR0, AlphaSurface, True, True, ApplyMOEQ, True, MyXML)
                                KaMononobe(i) = MODsoils.Coulomb_Ka(FR0, Bet, AlphaSurface, dFR0, True, True, MyXML)
                                Dim sample(4) As String
                                sample(0) = MyXML.Return_OneParameter(GREEK_Sigma, tempDomain, "")
                                sample(1) = MyXML.Return_OneParameter("K", "ae.h", "")
                                sample(2) = MyXML.Return_OneParameter("(1 - A", "z", "")
                                sample(3) = MyXML.Return_OneParameter(") - " & GREEK_Sigma, "v.eff", "")
                                sample(4) = MyXML.Return_OneParameter("K", "a.h.Coulomb", "")
                                MyXML.Add_GenericEquations("q", "eq.(" & Math.Round(MyW.RES.EL(i), 3) & ")", sample, Math.Round(PeqLDomain(i), 3), MyI.UnitS & " (seismic surcharge not distributed yet)")
                                If IsMononobe = True Then
                                    MyXML.Add_SimpleText("Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user selected value Ka.MO=1 (approximate).")
                                End If
                            End If
                        End If

                        'now fo the other side of the wall
                        tempSigma = MyW.ResultsRa(i, MyN)
                        tempDomain = "v.tot"
                        Select Case MyPermeabilityCheck
                            Case -1
                                IMperR(i) = SoilIsDynamicallyPerviousEC8(MyW.PassiveSpringsB(i).Kx(MyN), MyI)
                            Case 1
                                IMperR(i) = True
                            Case 0
                                IMperR(i) = False
                        End Select
                        If IMperR(i) = True Then
                            tempSigma = MyW.ResultsRa(i, MyN)
                            tempDomain = "v.eff"
                        End If
                        FR0 = MyW.PassiveSpringsB(i).Fr(MyN)
                        dFR0 = 0
                        If ST.UseWallFRA = True Then
                            dFR0 = ST.Return_ActiveWallFrictionDeltaRAD(FR0)
                        End If
                        KhoWM(i) = Mononobe_Kae(Ax, Az, IMperR(i), MyW.PassiveSpringsB(i).IsSubmerged(MyN), MyW.PassiveSpringsB(i).gT(MyN), MyW.PassiveSpringsB(i).gD(MyN), gw, Bet, FR0, dFR0, AlphaSurface, True, True, ApplyMOEQ, False, MyXML)
                        KhoWA(i) = MODsoils.Coulomb_Ka(FR0, Bet, AlphaSurface, dFR0, True, True)
                        If ApplyMOEQ = False And IsMononobe = False Then
                            answer = "Mononobe equation is not applicable, in stage " & MyN
                            answer = answer & " Would you like to continue and use KaE= 1 for all cases from now on?"
                            If MsgBox(answer, MsgBoxStyle.YesNo, "Warning: Mononobe-Okabe Equation is not applicable") = vbNo Then
                                GoTo PassToWallNow
                            Else
                                IsMononobe = True
                            End If
                        End If
                        ' This increment uses the PassiveSprings B coefficients together with the
                        ' same ResultsRa stress.
                        PeqRDomain(i) = tempSigma * KhoWM(i) * (1 - Az) - MyW.ResultsRa(i, MyN) * KhoWA(i)
                        ' As on the first branch, the second face samples only when its soil index
                        ' differs from the one the first face just stored.
                        If ABand_v <> MyW.PassiveSpringsB(i).SoilIndex(MyN) Then
                            ABand_v = MyW.PassiveSpringsB(i).SoilIndex(MyN)
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleText("Sample Mononobe-Okabe calculation at El. " & Math.Round(MyW.RES.EL(i), 3) & ", soil type: " & Soils(MyW.PassiveSpringsB(i).SoilIndex(MyN)).Name)
                                KhoWM(i) = Mononobe_Kae(Ax, Az, IMperR(i), MyW.PassiveSpringsB(i).IsSubmerged(MyN), MyW.PassiveSpringsB(i).gT(MyN), MyW.PassiveSpringsB(i).gD(MyN), gw, Bet, FR0, dFR0, AlphaSurface, True, True, ApplyMOEQ, True, MyXML)
                                KhoWA(i) = MODsoils.Coulomb_Ka(FR0, Bet, AlphaSurface, dFR0, True, True, MyXML)
                                Dim sample(4) As String
                                sample(0) = MyXML.Return_OneParameter(GREEK_Sigma, tempDomain, "")
                                sample(1) = MyXML.Return_OneParameter("K", "ae.h", "")
                                sample(2) = MyXML.Return_OneParameter("(1 - A", "z", "")
                                sample(3) = MyXML.Return_OneParameter(") - " & GREEK_Sigma, "v.eff", "")
                                sample(4) = MyXML.Return_OneParameter("K", "a.h.Coulomb", "")
                                MyXML.Add_GenericEquations("q", "eq.(" & Math.Round(MyW.RES.EL(i), 3) & ")", sample, Math.Round(PeqRDomain(i), 3), MyI.UnitS & " (seismic surcharge not distributed yet)")
                                If IsMononobe = True Then
                                    MyXML.Add_SimpleText("Mononobe-Okabe equation not truly applicable (high Ax relative to friction), user selected value Ka.MO=1 (approximate).")
                                End If
                            End If
                        End If
                    Else
                        ' Above-ground nodes are zeroed on both faces, just as in the left-driven
                        ' branch.
                        PeqLDomain(i) = 0
                        PeqRDomain(i) = 0
                    End If


                Next

            End If

            ' The sum is a trapezoid over node segments, down to NumId only. Each segment averages
            ' PeqRDomain at the upper node and PeqLDomain at the lower node, and negative sums are
            ' clipped to zero. For example, EL 10 to 9 with values 4 and 6 adds 1 × 10 / 2 = 5.
            ' sumDU starts at the Double default of 0.
            For i = 0 To NumId - 1
                ' DU is positive when elevations decrease with the node index.
                DU = MyW.RES.EL(i) - MyW.RES.EL(i + 1)
                sumDU = sumDU + DU * Math.Max(PeqRDomain(i) + PeqLDomain(i + 1), 0) / 2
            Next
            'sumDU gives the total hydrodynamic soil force due to earthquake
            tempECHO = tempECHO & MySpaceS & "*     " & "TOTAL HORIZONTAL SEISMIC THRUST DUE TO SOIL Feqk= " & Math.Round(sumDU, 3) & MyI.Pigment & vbNewLine
            If OptRecordXML = True Then
                ' The XML record rounds the thrust with MyI.RoundF, while the echo line rounds it
                ' to three decimals.
                MyXML.Add_SimpleEqual("F", "eqk", Math.Round(sumDU, MyI.RoundF), MyI.UnitF & " per " & MyI.UnitL & "(total soil seismic thrust)")
                MyXML.Add_SimpleEqual("H", "", Math.Round(xLM, 3), MyI.UnitL)
            End If
            'CAUTION: it is not determined yet what would be the exact value for Liquefacion analysis
            EQ_DistributeTrapezoid(ST, MyW, Find_iL, xLM, sumDU, NumId, LeftSeismicPressureMOanalysisStartsAt, tempECHO, MySpaceS, PeqLDomain, PeqRDomain, MyI, OptRecordXML, MyXML)
            'MyW.SpLJ(i). andMyW.SpRJ(i). could also be separately defined but let, simply use the surface, wall and the bottom of wall.
            'note MyW.SpLJ(i).gT(MyN) IS THE sume AS MyW.SpLI(i).gT(MyN) BUT THE ONLY DIFFERENCE IS THAT WITHIN THE WALL THE MyW.SpLJ(i).gT(MyN) REPLACES FOR THE GICKET  VALUE MyW.GamG FROM AFTER PRESSURE DISTRIBUTION
            gw = GWT.Height * MyI.ConvG
            Dim tmpLeftGHlimit As Double
            Dim tmpRightGHlimit As Double
            BETA_USE = 1
            ' Only DR_SIDE values of -1 and 1 set these limits. Any other value leaves them at
            ' zero.
            If DR_SIDE = -1 Then
                PenetrationPoint = ModMain.Y_Surface(MyW.RES.x, ST)
                DummyDRside = MyW.NodeCount
                tmpRightGHlimit = Hw1
                ' DelH is the wall top minus RES.L, and the left limit is set equal to it.
                DelH = MyW.RES.Top - MyW.RES.L
                tmpLeftGHlimit = DelH
            ElseIf DR_SIDE = 1 Then
                PenetrationPoint = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)
                DummyDRside = MyW.NodeCount
                tmpRightGHlimit = Hw2
                DelH = MyW.RES.Top - MyW.RES.L
                tmpLeftGHlimit = DelH
            End If
            LeftSeismicPressureMOanalysisStartsAt = MyW.NodeCount
            Dim GroundSurfaceMinusSoilSurcharge As Double
            Dim GroundSurfaceMinusSoilSurcharge1 As Double
            ' For example, a water level of 8 against a surface at 10 gives max(-2, 0) = 0.
            GroundSurfaceMinusSoilSurcharge = Math.Max(tmpRightGHlimit - PenetrationPoint, 0)
            ' Because tmpLeftGHlimit equals DelH on both assigned sides, this difference is always
            ' 0 there.
            GroundSurfaceMinusSoilSurcharge1 = Math.Max(tmpLeftGHlimit - DelH, 0)
            ' MyPL and MyPR are still zero from ReDim, so each entry becomes the domain value
            ' clipped at zero. A negative increment, where the static Coulomb term exceeds the
            ' seismic term, therefore never pulls on the wall.
            For i = 0 To NumId
                MyPL(i) = Math.Max(PeqLDomain(i) + MyPL(i), 0)
                MyPR(i) = Math.Max(PeqRDomain(i) + MyPR(i), 0)
            Next
            'NOW PASSING SEISMIC PRESSURES DUE TO SOIL AND WATER TO [WALL
PassToWallNow:
            ' This label is reached either after the normal loop or straight from a declined
            ' prompt. In both cases EQ_PassToWall gets MyPL and MyPR for nodes 0 to NumId.
            EQ_PassToWall(MyW, MyN, DR_SIDE, MyPL, MyPR, ST, NumId)
        End Sub
    End Class
End Module
