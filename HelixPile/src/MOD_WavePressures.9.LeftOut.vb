' Computes wave effects on a wall for one stage: an overtopping discharge from one of several
' numbered equations, piecewise wave pressures written onto the wall nodes, and a PROVERBS wave
' classification for a footing with a berm. OvertopFlowRate and PROVERBS_METHOD both write their
' working into the FractionBuilder as they go, so the order of the Add_ calls is the order of the
' report. Both take stage geometry from DS.Stages(MyN) and read class settings such as Hmo, BETA,
' EuroTopEquation, InfluenceOfForeshore and WaveLengthMethod. They return codes for the caller to
' act on. The two pressure subs fill the solver's node-by-stage load arrays from elevation and
' pressure values the caller supplies.
Partial Module MOD_WavePressures

    Partial Class WaveAnalysisSettings

        ''' <summary>
        ''' Returns -1 when EuroTopEquation is zero or negative, and -2 when a regular surface is
        ''' too steep for the foreshore rule. EQ_USED is reset to 0 first and gets the chosen
        ''' equation number only after the foreshore check, so callers see 0 on both early returns.
        ''' Otherwise the result comes from one of six equation helpers. Q stays 0 if the selected
        ''' number is not one of 2 to 7.
        ''' </summary>
        Public Function OvertopFlowRate(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Wres As WallAnalysis.WallSolver,
                                    ByRef ELW As Double, ByRef EL_SUR As Double, ByRef MyXML As FormulaFormatting.FractionBuilder,
                                    ByRef MySIDE As Integer, ByRef EQ_USED As Integer, ByRef P3 As CountryLookup.ProjectModel) As Double
            EQ_USED = 0
            If EuroTopEquation <= 0 Then Return -1
            MyXML.Add_SimpleText("Calculate water overtopping flow rates:")
            Dim ST As StageListHelpers.StageSettings = DS.Stages(MyN)
            Dim EL_WALL_TOP As Double = Wres.RES.Top
            ' The wall base level is the stage surface at Wres.ForceAg, so HWall is measured from
            ' there, while HW uses the EL_SUR passed in.
            Dim Y_TOP As Double = ModMain.Y_Surface(Wres.ForceAg, ST)
            Dim HWall As Double = ELW - Y_TOP
            Dim HW As Double = ELW - EL_SUR
            MyXML.Add_SimpleEqual("d", "water", Math.Round(HWall, 3), DS.ProjectInfo.UnitL & " water depth to wall base")
            MyXML.Add_SimpleEqual("d", "f", Math.Round(HW, 3), DS.ProjectInfo.UnitL & " water depth to ground surface")
            ToRadians(BETA)
            Dim B As Double
            Dim BTOP As Double
            Dim HB As Double
            ' B, BTOP and HB are declared without values and read after this call, so they carry
            ' its outputs. B is reported as the base width and HB as the top width, and BTOP
            ' serves as a horizontal position for the depth D.
            Dim HBerm As Double = Return_BermHeightAndBaseWidth(ST, MySIDE, B, BTOP, HB, DS.ProjectInfo, MyN, Wres.RES.x)
            MyXML.Add_SimpleEqual("B", "b.base", Math.Round(B, 3), DS.ProjectInfo.UnitL & " berm width at base")
            MyXML.Add_SimpleEqual("B", "b.top", Math.Round(HB, 3), DS.ProjectInfo.UnitL & " top berm width")
            MyXML.Add_SimpleEqual("h", "b", Math.Round(HBerm, 3), DS.ProjectInfo.UnitL & " berm height")
            ' The average berm width is only reported here and is not passed to any equation.
            Dim BwidthAvr As Double = 0.5 * (HB + B)
            MyXML.Add_FractionTwoByOne("B", "eq", "B", "b.base", "", "B", "b.top", "", "2", "", "", Math.Round(BwidthAvr, 3), DS.ProjectInfo.UnitL & " average berm widht")
            ' D is the water depth at the BTOP position. It feeds the rat.1 and v2 ratios and
            ' equations 6-51 to 6-54.
            Dim D As Double = ELW - ModMain.Y_Surface(BTOP, ST)
            Dim LWAV As Double = ReturnWaveLength(WaveLengthMethod, DS.ProjectInfo, MyXML)
            ' Steepness example: Hmo 1.5 over LWAV 30 gives 0.05. S is passed only to the 6-51 to
            ' 6-54 helpers.
            Dim S As Double = Hmo / LWAV
            MyXML.Add_SimpleEqual("H", "mo", Math.Round(Hmo, 3), DS.ProjectInfo.UnitL)
            MyXML.Add_FractionSimple("s", "mo", "", "H", "mo", "", "", "L", "wave", "", "", Math.Round(S, 3), " wave steepness")
            ' Starts as the user's choice. Only EuroTopEquation 1 triggers the automatic selection
            ' below, so any other positive value is used directly as the equation number.
            Dim MyEQ_Used As Integer = EuroTopEquation
            ' Freeboard is positive when the wall top is above the water. For example, a top of
            ' 6.0 and water at 4.5 give RC 1.5.
            Dim RC As Double = Wres.RES.Top - ELW
            MyXML.Add_TwoParameterSubtract("R", "c", "EL", "wall.top", "EL", "water", Math.Round(RC, 3), DS.ProjectInfo.UnitL)
            ' Defaults to True, so InfluenceOfForeshore 1 (an empty case) and any unlisted value
            ' keep foreshore action.
            Dim UseForeshore As Boolean = True
            Select Case InfluenceOfForeshore
                Case 0
                    Dim FSAngle As Double
                    Dim IsIrregularBerm As Boolean
                    ' MySIDE decides which flag is passed to SingleStageSurfaceAlpha. FSAngle is
                    ' declared without a value and read after the call.
                    If MySIDE > 0 Then
                        IsIrregularBerm = ModMain.SingleStageSurfaceAlpha(FSAngle, ST, False)
                    Else
                        IsIrregularBerm = ModMain.SingleStageSurfaceAlpha(FSAngle, ST, True)
                    End If
                    ' When the call returns True, the angle decides the outcome. An angle that
                    ' rounds to zero at two decimals drops foreshore action. A tangent up to 0.1
                    ' (about 5.7 degrees) keeps it. Anything steeper ends the method with -2
                    ' before an equation is picked.
                    If IsIrregularBerm = True Then
                        MyXML.Add_SimpleEqual(GREEK_ALPHA, "surface", Math.Round(DEG(FSAngle), 2), "deg single surface angle")
                        If Math.Round(FSAngle, 2) = 0 Then
                            UseForeshore = False
                            MyXML.Add_SimpleText("Surface angle is close to zero, foreshore action ignored.")
                        Else
                            MyXML.Add_SimpleEqual(GREEK_ALPHA, "surface", Math.Round(DEG(FSAngle), 2), "deg approximate surface angle")
                            If Math.Abs(Math.Tan(FSAngle)) <= 0.1 Then
                                MyXML.Add_SimpleText("Tangent of surface angle is smaller equal to 0.1, foreshore action included.")
                                UseForeshore = True
                            Else
                                MyXML.Add_SimpleText("Tangent of surface angle is greater than 0.1, foreshore cannot be made based on current methods.")
                                Return -2
                            End If
                        End If
                    Else
                        ' When the call returns False, foreshore action is kept without any angle
                        ' test.
                        MyXML.Add_SimpleEqual(GREEK_ALPHA, "surface", Math.Round(DEG(FSAngle), 2), "deg approximate surface angle for irregular berm")
                        MyXML.Add_SimpleText("Freshore action included in overtopping calculations.")
                        UseForeshore = True
                    End If
                Case 1
                Case 2
                    UseForeshore = False
                    MyXML.Add_SimpleText("Freshore action ignored by user selection.")
            End Select

            ' Automatic selection starts from Eq. 6-49 (code 2) and refines it only when foreshore
            ' action is kept. With the foreshore ignored, 6-49 stands.
            If EuroTopEquation = 1 Then
                MyEQ_Used = 2
                MyXML.Add_SimpleText("Overtopping calculations performed according to EuroTop equations, initially as EQ. 6-49:")
                Dim RO As Double = RC / Hmo
                MyXML.Add_FractionSimple("rat", "2", "R", "c", "H", "mo", Math.Round(RO, 3), " ")
                If UseForeshore = True Then
                    MyXML.Add_SimpleText("For foreshore action:")
                    ' rat1 divides the depth to the ground surface by the depth D at BTOP. Above
                    ' 0.6 the vertical-wall branch runs; otherwise the composite branch does.
                    Dim rat1 As Double = HW / D
                    MyXML.Add_FractionSimple("rat", "1", "d", "f", "H", "mo", Math.Round(rat1, 3), " ")
                    If rat1 > 0.6 Then
                        MyXML.Add_SimpleText("rat.1 is greater than 0.6 treat case as vertical wall:")
                        ' For example, D 3, Hmo 1 and L 50 give 9 / 50 = 0.18, below 0.23. With RC
                        ' 1.0, RO is 1.0, below 1.35, so code 4 (Eq. 6-51) is chosen.
                        Dim VV As Double = D ^ 2 / (Hmo * L)
                        MyXML.Add_FractionOneByTwo("v", "2", "h", "s.water", "2", "H", "mo", "", "L", "", "", Math.Round(VV, 3), " ")
                        If VV < 0.23 Then
                            If RO < 1.35 Then
                                MyEQ_Used = 4
                                MyXML.Add_SimpleText("v2 smaller than 0.23 and rat.2 is smaller than 1.35, low freeboard use Eq. 6-51.")
                            Else
                                MyEQ_Used = 5
                                MyXML.Add_SimpleText("v2 smaller than 0.23 and rat.2= 1.35 or greater, low freeboard use Eq. 6-52.")
                            End If
                        Else
                            MyEQ_Used = 3
                            MyXML.Add_SimpleText("v2= 0.23 or greater, no possible breaking use Eq. 6-50.")
                        End If
                    Else
                        ' This branch handles rat1 of 0.6 or less.
                        MyXML.Add_SimpleText("rat.1 is greater than 0.6 treat as composite wall (shape)")
                        ' For example, D 4, HW 5, Hmo 1.5 and L 40 give 20 / 60 = 0.333, which is
                        ' below 0.65, so Eq. 6-53 or Eq. 6-54 is used.
                        Dim VV As Double = (D * HW) / (Hmo * L)
                        MyXML.Add_FractionTwoByTwo("v", "2", "h", "s.water", "", "d", "f", "", "H", "mo", "", "L", "",
                                                   "", Math.Round(VV, 3), " ")
                        ' A value exactly at 0.65 goes to Eq. 6-50. The 0.23 and 1.35 tests are
                        ' strict too, so boundary values fall to the branch after the Else.
                        If VV >= 0.65 Then
                            MyEQ_Used = 3
                            MyXML.Add_SimpleText("v2= 0.65 or greater, use Eq. 6-50.")
                        Else
                            If RO < 1.35 Then
                                MyEQ_Used = 6
                                MyXML.Add_SimpleText("v2 smaller than 0.65 and rat.2 is smaller than 1.35, low freeboard use Eq. 6-53.")
                            Else
                                MyEQ_Used = 7
                                MyXML.Add_SimpleText("v2 smaller than 0.65 and rat.2= 1.35 or greater, low freeboard use Eq. 6-54.")
                            End If
                        End If
                    End If
                End If
            End If
            ' EQ_USED is written only here, so it holds the final equation number whether it came
            ' from the user or the automatic selection.
            EQ_USED = MyEQ_Used
            Dim tsTop As String = OverTopMethodString(MyEQ_Used)
            ' Nothing is reported when OverTopMethodString returns an empty string.
            If tsTop <> "" Then MyXML.Add_SimpleText(tsTop)
            Dim Q As Double
            ' Each case passes only what its equation needs. 6-49 and 6-50 use Hmo and RC, 6-51
            ' and 6-52 add D and S, and 6-53 and 6-54 add S, HW and D.
            Select Case MyEQ_Used
                Case 2
                    Q = q_EQ_6_49(Hmo, RC, DS.ProjectInfo, MyXML)
                Case 3
                    Q = q_EQ_6_50(Hmo, RC, DS.ProjectInfo, MyXML)
                Case 4
                    Q = q_EQ_6_51(Hmo, RC, D, S, DS.ProjectInfo, MyXML)
                Case 5
                    Q = q_EQ_6_52(Hmo, RC, D, S, DS.ProjectInfo, MyXML)
                Case 6
                    Q = q_EQ_6_53(Hmo, RC, S, HW, D, DS.ProjectInfo, MyXML)
                Case 7
                    Q = q_EQ_6_54(Hmo, RC, S, HW, D, DS.ProjectInfo, MyXML)
            End Select

            Return Q
        End Function


        ''' <summary>
        ''' Sets WaveLoad for stage MyN on every node from ELBOT up to, but not including, EL_TOP.
        ''' Below EL_MAX, Find_VALinBetweenX gets the points (ELBOT, pBase) and (EL_MAX, pMax). From
        ''' EL_MAX upward it gets (EL_MAX, pMax) and (EL_TOP, 0). Nodes outside the band keep their
        ''' values. For example, with ELBOT 0, EL_MAX 2 and EL_TOP 5, a node at 3.5 uses the upper
        ''' pair, nodes at 1.0 and 0 use the lower pair, and a node at 5.0 is skipped.
        ''' </summary>
        Public Sub ApplyWavePressuresLeft(ByRef MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef EL_TOP As Double, ByRef EL_MAX As Double, ByRef ELBOT As Double, ByRef pMax As Double, ByRef pBase As Double)
            For I As Integer = 0 To MyW.GetNd
                If MyW.RES.EL(I) < EL_TOP And MyW.RES.EL(I) >= ELBOT Then
                    If MyW.RES.EL(I) >= EL_MAX Then
                        MyW.WaveLoad(I, MyN) = Find_VALinBetweenX(MyW.RES.EL(I), EL_MAX, pMax, EL_TOP, 0.0R)
                        ' Continue For stops the lower-segment assignment from overwriting the
                        ' value just set for a node at or above EL_MAX.
                        Continue For
                    End If
                    MyW.WaveLoad(I, MyN) = Find_VALinBetweenX(MyW.RES.EL(I), ELBOT, pBase, EL_MAX, pMax)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the same banding and two-segment profile as ApplyWavePressuresLeft, but writes into
        ''' LoadZ instead of WaveLoad.
        ''' </summary>
        Public Sub ApplyWavePressuresRight(ByRef MyN As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef EL_TOP As Double, ByRef EL_MAX As Double, ByRef ELBOT As Double, ByRef pMax As Double, ByRef pBase As Double)
            For I As Integer = 0 To MyW.GetNd
                If MyW.RES.EL(I) < EL_TOP And MyW.RES.EL(I) >= ELBOT Then
                    If MyW.RES.EL(I) >= EL_MAX Then
                        MyW.LoadZ(I, MyN) = Find_VALinBetweenX(MyW.RES.EL(I), EL_MAX, pMax, EL_TOP, 0.0R)
                        Continue For
                    End If
                    MyW.LoadZ(I, MyN) = Find_VALinBetweenX(MyW.RES.EL(I), ELBOT, pBase, EL_MAX, pMax)
                End If
            Next
        End Sub

        ' /// <summary>
        ' /// Examines if wave breaking classification may be applied using PROVERBS Method:
        ' /// </summary>
        ' /// <param name="MyN">Current Sattge Number</param>
        ' /// <param name="DS">Design Section that includes: the stages</param>
        ' /// <param name="FT">The footing that is in under evaluation</param>
        ' /// <param name="ELW">Water elevation</param>
        ' /// <param name="EL_SUR">The elevation of surface at the node of the switch point (Deep excavation Node or footing node)</param>
        ' /// <param name="MyXML">The XML document to return solution</param>
        ' /// <param name="MySIDE">The side of the wall </param>
        ' /// <param name="PTFT">The points across the footing; the first or last point gives the wall position</param>
        ' /// <returns>7 = waves are quasi standing or slightly breaking.
        ' /// 8 = waves are classified as impact.
        ' /// DesignMethod_Blackmore = waves are classified as broken.
        ' /// -1 = PROVERBS does not have an applicable method.</returns>
        Public Function PROVERBS_METHOD(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef FT As FootingModule.Footing, ByRef ELW As Double, ByRef EL_SUR As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MySIDE As Integer, ByRef PTFT As List(Of SlabReinforcement.SlabPoint)) As Integer
            Dim ST As StageListHelpers.StageSettings = DS.Stages(MyN)
            Dim Y_FT As Double = ModMain.Y_Surface(FT.CenterX, ST)
            ' Returns -1 before anything is reported when the water level is below the ground at
            ' the footing centre.
            If ELW - Y_FT < 0 Then Return -1

            ToRadians(BETA)
            MyXML.Add_SimpleText("Examine PROVERBS approach for wave pressures & berms:")
            ' The wall position is the first footing point, or the last one when MySIDE is
            ' positive. It is passed to the berm routine as the reference x.
            Dim X_WALL As Double = PTFT(0).X
            If MySIDE > 0 Then
                X_WALL = PTFT(PTFT.Count - 1).X
            End If
            Dim Hsi As Double = Me.Hsi
            Dim HB As Double
            Dim BTOP As Double
            Dim B As Double
            ' Here the outputs arrive in BTOP, B, HB order. BTOP is reported as the base width, B
            ' is the x position used for DT, and the average uses HB and BTOP.
            Dim HWall As Double = Return_BermHeightAndBaseWidth(ST, MySIDE, BTOP, B, HB, DS.ProjectInfo, MyN, X_WALL)
            Dim BwidthAvr As Double = 0.5 * (HB + BTOP)
            Dim DT As Double = ELW - ModMain.Y_SurfaceGeneral(MyN, B, DS)
            MyXML.Add_SimpleEqual("h", "sw", Math.Round(DT, 3), DS.ProjectInfo.UnitL & " water depth at base of berm")
            MyXML.Add_SimpleEqual("h", "b", Math.Round(HWall, 3), DS.ProjectInfo.UnitL & " berm height")
            MyXML.Add_SimpleEqual("H", "si", Math.Round(Hsi, 3), DS.ProjectInfo.UnitL & " incident significant wave height at toe of structure")
            MyXML.Add_SimpleEqual("b", "mtop", Math.Round(HB, 3), DS.ProjectInfo.UnitL & " top berm width")
            MyXML.Add_SimpleEqual("b", "mbase", Math.Round(BTOP, 3), DS.ProjectInfo.UnitL & " base berm width")
            MyXML.Add_FractionTwoByOne("b", "eq", "b", "mtop", "", "+ b", "mbase", "", "2", "", "", Math.Round(BwidthAvr, 3), DS.ProjectInfo.UnitL & " average berm width")
            ' Both ratios divide by the water depth DT at the berm base. For example, HWall 2, Hsi
            ' 1.5 and DT 5 give C1 0.4 and C2 0.3, which goes down the low mound branch to impact,
            ' code 8.
            Dim C1 As Double = HWall / DT
            Dim C2 As Double = Hsi / DT
            MyXML.Add_FractionSimple("h", "b*", "", "h", "b", "", "", "h", "sw", "", "", Math.Round(C1, 3), "")
            MyXML.Add_FractionSimple("H", "s*", "", "h", "si", "", "", "h", "sw", "", "", Math.Round(C2, 3), "")
            Dim SS As Integer
            Dim WS As Integer = 7
            Dim BR As Integer = 8
            Dim WB As Integer = DesignMethod_Blackmore
            ' This test uses the relative berm height C1.
            If C1 <= 0.3 Then
                ' A low berm, with C1 of 0.3 or less, is split only by C2 against 0.35. A C2 of
                ' exactly 0.35 counts as impact.
                If C2 < 0.35 Then
                    MyXML.Add_SimpleText("Hs* Is smaller than 0.35 with hb smaller equal to 0.3, waves classified as quasi standing.")
                    SS = WS
                Else
                    MyXML.Add_SimpleText("Hs* Is greater than 0.35 with hb smaller equal to 0.3, waves classified as impact.")
                    SS = BR
                End If
            Else
                MyXML.Add_SimpleText("Hb Is greater than 0.3 examine the following for classifying waves:")
                If C1 >= 0.9 Then
                    MyXML.Add_SimpleText("Hb* Is greater than 0.9, PROVERBS does Not have applicable method.")
                    SS = -1
                Else
                    ' The wave length is computed, and written to the report, for both low and
                    ' high mound cases, although only the high mound b* test uses it.
                    Dim WaveL As Double = ReturnWaveLength(WaveLengthMethod, DS.ProjectInfo, MyXML)
                    If C1 < 0.6 Then
                        MyXML.Add_SimpleText("Hb* Is smaller than 0.6, examine low mound wall conditions:")
                        If C2 < 0.2 Then
                            MyXML.Add_SimpleText("Hs* Is smaller than 0.2, wave conditions are quasistanding")
                            SS = WS
                        ElseIf C2 >= 0.2 And C2 < 0.6 Then
                            MyXML.Add_SimpleText("Hs* Is greater equal to 0.2 And smaller than 0.7, classify waves as impact.")
                            SS = BR
                        Else
                            MyXML.Add_SimpleText("Hs* Is greater than 0.6, PROVERBS does Not have applicable method.")
                            SS = -1
                        End If
                    Else
                        MyXML.Add_SimpleText("Hb* Is 0.6 Or greater, examine high mound wall conditions:")
                        If C2 < 0.2 Then
                            MyXML.Add_SimpleText("Hs* Is smaller than 0.2, wave conditions slightly breaking.")
                            SS = 7
                        ElseIf C2 >= 0.2 And C2 < 0.6 Then
                            ' b* compares the average berm width with the wave length. For
                            ' example, HWall 4 and DT 5 give C1 0.8. Hsi 1.5 gives C2 0.3. A width
                            ' of 6 over a WaveL of 30 gives 0.2, which lies in (0.12, 0.4], so the
                            ' result is impact, code 8.
                            Dim B_WL As Double = BwidthAvr / WaveL
                            MyXML.Add_FractionSimple("b", "*", "", "b", "eq", "", "", "L", "wave", "", "", Math.Round(B_WL, 3), " ")
                            If B_WL <= 0.12 Then
                                MyXML.Add_SimpleText("b* Is 0.12 Or smaller, wave conditions slightly breaking.")
                                SS = 7
                            ElseIf B_WL > 0.12 And B_WL <= 0.4 Then
                                MyXML.Add_SimpleText("b* Is greater than 0.12 And up to 0.4, classify waves as impact.")
                                SS = BR
                            ElseIf B_WL > 0.4 Then
                                MyXML.Add_SimpleText("b* Is greater than  0.4, classify waves as broken.")
                                SS = WB
                            End If
                        ElseIf C2 >= 0.6 Then
                            ' On a high mound, C2 of 0.6 or more is classed as broken, whereas on
                            ' a low mound the same C2 returns -1.
                            MyXML.Add_SimpleText("Hs* Is greater than  0.6, classify waves as broken.")
                            SS = WB
                        End If
                    End If
                End If
            End If
            ' Returns 7, 8, DesignMethod_Blackmore or -1 according to the branch taken above.
            Return SS
        End Function

    End Class


End Module
