' Classifies wave loading on a wall fronted by a rubble berm and supplies the force and
' reduction-factor formulas used for wave pressures. PROVERBS_METHOD reads the stage geometry and
' the berm dimensions, forms relative berm height and relative wave height, and walks a threshold
' tree to an integer method code. The other functions stand alone: two impact-force power laws,
' two Goda-style lambda factors for sloping tops, and a Takahashi lambda1 for rubble mounds. Each
' routine writes its working into the FractionBuilder report as it computes. The formula functions
' skip reporting when the builder is Nothing, but PROVERBS_METHOD and RoubleMount_Lamda1_Takahashi
' call it unconditionally, so they need a live builder.
Imports HelixPile.MOD_WallResults
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_SoilLayer
Imports HelixPile.MOD_StageClass
Imports HelixPile.MOD_XmlResults

Partial Module MOD_WavePressures

    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Returns 7 for quasi-standing or slightly breaking waves, 8 for impact,
        ''' DesignMethod_Blackmore for broken waves, and -1 where no branch applies. For example,
        ''' water depth 5 and berm height 3.5 give hb* 0.7, and Hs 1.5 gives Hs* 0.3. Widths 6 and
        ''' 10 average to 8, which over a wave length of 40 gives b* 0.2, so the result is impact,
        ''' 8.
        ''' </summary>
        Public Function PROVERBS_METHOD(ByRef MyN As Integer,
                                          ByRef DS As SummaryTableBuilder.DesignSection,
                                          ByRef Wres As WallAnalysis.WallSolver,
                                          ByRef ELW As Double, ByRef EL_SUR As Double,
                                          ByRef MyXML As FormulaFormatting.FractionBuilder,
                                          ByRef MySIDE As Integer, ByRef P3 As CountryLookup.ProjectModel) As Integer

            Dim MyST As StageListHelpers.StageSettings = DS.Stages(MyN)
            Dim EL_layer_head As Double = ModMain.Y_Surface(Wres.RES.x, MyST)
            Dim Ymudline As Double = Wres.RES.Top
            Dim BERM_ALPHA_RAD As Double = ToRadians(BETA)
            MyXML.Add_SimpleText("Examine PROVERBS approach for wave pressures & berms:")

            ' Hs, and BETA above, are not parameters, so the caller must have set them on the
            ' instance or module before this call.
            Dim Hs As Double = Hsi
            Dim bB As Double, XbermBase As Double, Bmw As Double
            ' bB, XbermBase and Bmw start at zero and are used afterwards as this call leaves
            ' them. The returned value is the berm height used for hb*.
            Dim BermHeight As Double = Return_BermHeightAndBaseWidth(MyST, MySIDE, bB, XbermBase, Bmw, DS.ProjectInfo, MyN, Wres.RES.x)
            ' The equivalent berm width is the mean of the top and base widths, so 6 and 10 give
            ' 8.
            Dim B As Double = 0.5 * (Bmw + bB)
            ' The depth is measured from the water level ELW down to the ground surface at the
            ' berm base, not at the wall.
            Dim hwater As Double = ELW - ModMain.Y_Surface(XbermBase, MyST)
            MyXML.Add_SimpleEqual("h", "sw", Math.Round(hwater, 3), DS.ProjectInfo.UnitL & " water depth at base of berm")
            MyXML.Add_SimpleEqual("h", "b", Math.Round(BermHeight, 3), DS.ProjectInfo.UnitL & " berm height")
            MyXML.Add_SimpleEqual("H", "si", Math.Round(Hs, 3), DS.ProjectInfo.UnitL & " incident significant wave height at toe of structure")
            MyXML.Add_SimpleEqual("b", "mtop", Math.Round(Bmw, 3), DS.ProjectInfo.UnitL & " top berm width")
            MyXML.Add_SimpleEqual("b", "mbase", Math.Round(bB, 3), DS.ProjectInfo.UnitL & " base berm width")
            MyXML.Add_FractionTwoByOne("b", "eq", "b", "mtop", "", "+ b", "mbase", "", "2", "", "", Math.Round(B, 3), DS.ProjectInfo.UnitL & " average berm width")

            ' Both ratios divide by hwater. A zero depth gives infinite or NaN ratios, which then
            ' fall through the comparisons below.
            Dim hb As Double = BermHeight / hwater
            Dim ss As Double = Hs / hwater

            MyXML.Add_FractionSimple("h", "b*", "", "h", "b", "", "", "h", "sw", "", "", Math.Round(hb, 3), "")
            MyXML.Add_FractionSimple("H", "s*", "", "h", "si", "", "", "h", "sw", "", "", Math.Round(ss, 3), "")

            ' C1 and Q1 share the value 7, so a caller cannot tell quasi-standing waves from
            ' slightly breaking ones by the returned code alone.
            Dim C1 As Integer = 7 'quasy standing per waves
            Dim Q1 As Integer = 7 'quasi by CUR
            Dim IMP As Integer = 8 'impact waves
            Dim ODEN As Integer = DesignMethod_Blackmore '13, odemark & Ahrtens BROKEN WAVES

            ' A low berm is decided by Hs* alone with a 0.35 split. For example, hb* 0.2 with Hs*
            ' 0.4 returns 8.
            If hb <= 0.3 Then
                If ss < 0.35 Then
                    MyXML.Add_SimpleText("Hs* Is smaller than 0.35 with hb smaller equal to 0.3, waves classified as quasi standing.")
                    PROVERBS_METHOD = C1 'quasy
                Else

                    MyXML.Add_SimpleText("Hs* Is greater than 0.35 with hb smaller equal to 0.3, waves classified as impact.")
                    PROVERBS_METHOD = IMP
                End If
                Exit Function
            End If

            MyXML.Add_SimpleText("Hb Is greater than 0.3 examine the following for classifying waves:")

            ' This exit comes before the wave length is computed, so the wave-length report lines
            ' appear only for hb* between 0.3 and 0.9.
            If hb >= 0.9 Then
                MyXML.Add_SimpleText("Hb* Is greater than 0.9, PROVERBS does Not have applicable method.")
                PROVERBS_METHOD = -1 'proverbs
                Exit Function
            End If

            ' Lw is used only in the high-mound impact band, but it is computed and reported for
            ' every case past this point.
            Dim Lw As Double = ReturnWaveLength(WaveLengthMethod, DS.ProjectInfo, MyXML)
            ' For hb* from 0.3 up to 0.6: Hs* below 0.2 gives 7, Hs* from 0.2 up to 0.6 gives 8,
            ' and anything higher gives -1.
            If hb < 0.6 Then
                MyXML.Add_SimpleText("Hb* Is smaller than 0.6, examine low mound wall conditions:")
                If ss < 0.2 Then
                    'QUASI STANDIG
                    MyXML.Add_SimpleText("Hs* Is smaller than 0.2, wave conditions are quasistanding")
                    PROVERBS_METHOD = C1 'quasy standing
                    Exit Function
                ElseIf ss >= 0.2 And ss < 0.6 Then
                    'IMPACT
                    MyXML.Add_SimpleText("Hs* Is greater equal to 0.2 And smaller than 0.7, classify waves as impact.")
                    PROVERBS_METHOD = IMP
                    Exit Function
                End If
                'UNDER PROVERBS BROKEN WAVES APPY
                MyXML.Add_SimpleText("Hs* Is greater than 0.6, PROVERBS does Not have applicable method.")
                PROVERBS_METHOD = -1
                Exit Function
            End If 'hb<06

            'HB>=0.6 PLUNGING BREAKING WAVES
            MyXML.Add_SimpleText("Hb* Is 0.6 Or greater, examine high mound wall conditions:")
            ' For hb* from 0.6 up to 0.9, Hs* below 0.2 gives 7 and Hs* of 0.6 or more gives
            ' broken waves. Only the middle band consults the relative berm width.
            If ss < 0.2 Then
                MyXML.Add_SimpleText("Hs* Is smaller than 0.2, wave conditions slightly breaking.")
                PROVERBS_METHOD = Q1
                Exit Function
            ElseIf ss >= 0.2 And ss < 0.6 Then

                ' The relative berm width compares the averaged berm width with the wave length,
                ' for example 8 / 40 = 0.2.
                Dim B2L As Double = B / Lw
                MyXML.Add_FractionSimple("b", "*", "", "b", "eq", "", "", "L", "wave", "", "", Math.Round(B2L, 3), " ")

                ' The bands are b* up to 0.12 giving 7, above 0.12 up to 0.4 giving 8, and above
                ' 0.4 giving broken waves.
                If B2L <= 0.12 Then
                    MyXML.Add_SimpleText("b* Is 0.12 Or smaller, wave conditions slightly breaking.")
                    PROVERBS_METHOD = Q1
                    Exit Function
                ElseIf B2L > 0.12 And B2L <= 0.4 Then
                    'IMPACT
                    MyXML.Add_SimpleText("b* Is greater than 0.12 And up to 0.4, classify waves as impact.")
                    PROVERBS_METHOD = IMP
                    Exit Function

                ElseIf B2L > 0.4 Then
                    MyXML.Add_SimpleText("b* Is greater than  0.4, classify waves as broken.")
                    PROVERBS_METHOD = ODEN '13, odemark & Ahrtens BROKEN WAVES
                    Exit Function
                End If
            ElseIf ss >= 0.6 Then
                'UNDER PROVERBS, Odermark method applies
                MyXML.Add_SimpleText("Hs* Is greater than  0.6, classify waves as broken.")
                PROVERBS_METHOD = ODEN '13, odemark & Ahrtens BROKEN WAVES
                Exit Function
            End If
        End Function
        ''' <summary>
        ''' Slopes up to 0.02 (1 in 50) take the steeper exponent. With pg_water 10, d 4 and Hsi 2
        ''' the ratio is 0.5, giving about 285 on the gentle branch and about 528 on the steep
        ''' branch, so steeper slopes yield the larger force at this ratio.
        ''' </summary>
        Public Function Qwh_Allsop(ByRef SLOPE As Double, ByRef pg_water As Double, ByRef Hsi As Double, ByRef d As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double

            If SLOPE <= 0.02 Then
                Qwh_Allsop = 20.23 * pg_water * d ^ 2 * (Hsi / d) ^ 3.504
                If Not MyXML Is Nothing Then MyXML.Add_SimpleEqual("Q", "wh", " 20.23 g.water d^2 (Hsi/d)^3.504= " & Math.Round(Qwh_Allsop, 4), " impact force from Alsope for slopes smaller than 1by 50")
            Else
                Qwh_Allsop = 22.947 * pg_water * d ^ 2 * (Hsi / d) ^ 2.798
                If Not MyXML Is Nothing Then MyXML.Add_SimpleEqual("Q", "wh", " 22.947 g.water d^2 (Hsi/d)^2.798= " & Math.Round(Qwh_Allsop, 4), " impact force from Alsope for slopes  1 by 50 Or steeper")
            End If

        End Function

        ''' <summary>
        ''' The force scales with Hmo, Lhs and cr_1^1.65, times a depth factor that is 1 when hb
        ''' equals d. It falls linearly to 0 at hb = 0 or hb = 2d and turns negative beyond; hb 3
        ''' with d 4 gives 0.75.
        ''' </summary>
        Public Function Qwh_Cuomo_2010(ByRef pg_water As Double,
                                       ByRef hb As Double, ByRef d As Double, ByRef Hmo As Double, ByRef Lhs As Double, ByRef cr_1 As Double,
                                       ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            'HB the depth above the berm is  Hs (hwater above berm) 
            'Hmo 1-spectral zero order moment of water surface (equal to Hs for narrow spectrum assumed here) 
            'd the depth  in front of berm by CUR it is usually 10% larger than bslope toe nNWT 2538 The Cuomo resutls extended to 0.8m wave heights (clause 5.3.2 dissertation March 2010)   
            'Cu=pg q*N  force per unit width (having delta_sl equal to unity, i.e., extended torelief structure)
            'with hb in m and Hmo in m
            Qwh_Cuomo_2010 = pg_water * Hmo * Lhs * (1 - Math.Abs(hb - d) / d) * cr_1 ^ 1.65
            If Not MyXML Is Nothing Then MyXML.Add_SimpleEqual("Q", "wh", " g.water Hmo Lhs (1 - Abs(hb - d)/d) cr.1 ^ 1.65= " & Math.Round(Qwh_Cuomo_2010, 4), " impact force from Cuomo 2020 Hmo between 0.2m And 0.7m")

        End Function
        Public Function Lamda_SL_GODA(ByRef alpha_rad As Double, ByRef Hwave As Double, ByRef Lwave As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            'EM 1110-2-1100 SECTION VI-5-5 WAVE PRESSURES AGAINST SLOPING WALLS SLOPE
            Dim LSL1 As Double = Math.Sin(alpha_rad) ^ 2
            ' The cosine argument is clipped to at most 1 radian, so the squared cosine is at
            ' least about 0.29. The 23 term therefore outweighs 1.46, LSL2 is negative, and v4
            ' comes from LSL1.
            Dim LSL2 As Double = 1 + 0.46 * Math.Cos(alpha_rad) ^ 2 - 23 * Math.Cos(Math.Min(Math.Abs(alpha_rad * Hwave / Lwave), 1)) ^ 2
            ' With v4 equal to sin² α and never above 1, the quotient below works out to 1. A zero
            ' angle gives v4 = 0 and takes the Else branch, which also returns 1.
            Dim LSL4 As Double = Math.Min(1.0, Math.Max(LSL1, LSL2))
            If LSL4 > 0 Then
                Lamda_SL_GODA = LSL4 / Math.Sin(alpha_rad) ^ 2
                If Not MyXML Is Nothing Then
                    MyXML.Add_SimpleText("Calculation per  pg 346 CEM 2011 VI-5-158 for lamda SL on sloping top structures:")
                    MyXML.Add_SimpleEqual(GREEK_ALPHA, "", Math.Round(DEG(alpha_rad), 1), "deg wall inclination.")
                    MyXML.Add_SimpleEqual("v", "1", "sin(" & GREEK_ALPHA & ")^2 = " & Math.Round(LSL1, 3), " ")
                    MyXML.Add_SimpleEqual("v", "2", "1 + 0.46 [Cos(" & GREEK_ALPHA & ")]^2 - 23 [Cos(" & GREEK_ALPHA & " Hwave/Lwave)]^2 " & Math.Round(LSL2, 3), " ")
                    MyXML.Add_TwoParameterMaxComma("v", "4", "v", "1", "v", "2", Math.Round(Math.Max(LSL1, LSL2), 3), " intermediate calculation parameter")
                    MyXML.Add_TwoParameterMinComma("v", "3", "1.0", "", "v", "4", Math.Round(LSL4, 3), " ")

                    MyXML.Add_FractionSimple(GREEK_Lamda, "sl", "", "v", "3", "", "", "[sin(" & GREEK_ALPHA & ")]", "", "2", "", Math.Round(Lamda_SL_GODA, 3), " ")
                End If

            Else
                ' This branch repeats the report lines of the first branch but replaces the final
                ' fraction with a fixed value of 1.
                If Not MyXML Is Nothing Then
                    MyXML.Add_SimpleText("Calculation per  pg 346 CEM 2011 VI-5-158 for lamda SL on sloping top structures:")
                    MyXML.Add_SimpleEqual(GREEK_ALPHA, "", Math.Round(DEG(alpha_rad), 1), "deg wall inclination.")
                    MyXML.Add_SimpleEqual("v", "1", "sin(" & GREEK_ALPHA & ")^2 = " & Math.Round(LSL1, 3), " ")
                    MyXML.Add_SimpleEqual("v", "2", "1 + 0.46 [Cos(" & GREEK_ALPHA & ")]^2 - 23 [Cos(" & GREEK_ALPHA & " Hwave/Lwave)]^2 " & Math.Round(LSL2, 3), " ")
                    MyXML.Add_TwoParameterMaxComma("v", "4", "v", "1", "v", "2", Math.Round(Math.Max(LSL1, LSL2), 3), " intermediate calculation parameter")
                    MyXML.Add_TwoParameterMinComma("v", "3", "1.0", "", "v", "4", Math.Round(LSL4, 3), " ")
                    MyXML.Add_SimpleEqual(GREEK_Lamda, "sl", "1", " because v3 Is smaller than 1")
                End If
                Lamda_SL_GODA = 1
            End If
        End Function
        ''' <summary>
        ''' Example: dc 2, Hwave 4 and Lwave 40 give v1 1.65 and v2 1.15, capped to 1. Raising Hwave
        ''' to 10 with dc 0 gives v2 -0.15.
        ''' </summary>
        Public Function Lamda_Lv_GODA(ByRef dc As Double, ByRef Hwave As Double, ByRef Lwave As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim LambdaV1 As Double = 1.1 + 11 * dc / Lwave
            Dim LambdaV2 As Double = Math.Max(1.1, LambdaV1) - 5 * Hwave / Lwave
            Lamda_Lv_GODA = Math.Min(1.0, LambdaV2)
            ' A negative factor is replaced by 0.01, while an exact 0 is kept. Later products
            ' therefore stay non-zero unless v2 lands exactly on 0.
            If Lamda_Lv_GODA < 0.0 Then Lamda_Lv_GODA = 0.01
            If Not MyXML Is Nothing Then
                MyXML.Add_SimpleText("Calculation per  pg 346 CEM 2011 VI-5-158 for lamda v on sloping top structures:")
                MyXML.Add_OneParameterMergeTwoParameterFraction("v", "1", "1.1", "", "+", "11 d", "c", "L", "wave", Math.Round(LambdaV1, 3), " ")
                MyXML.Add_TwoParameterMaxComma("v", "1b", "1.1", "", "v", "1", Math.Round(Math.Max(1.1, LambdaV1), 3), " intermediate calculation parameter")
                MyXML.Add_OneParameterMergeTwoParameterFraction("v", "2", "v", "1b", "-", "5 H", "wave", "L", "wave", Math.Round(LambdaV2, 3), " ")
                MyXML.Add_TwoParameterMinComma(GREEK_Lamda, "v", "1.0", "", "v", "2", Math.Round(Lamda_Lv_GODA, 3), " but Not smaller than 0 for computational purposes")
            End If

        End Function

        ''' <summary>
        ''' The factor is piecewise in m = Hdes / hwaterFar: 1 up to 0.3, then 1.2 - 0.67m, then 0.8
        ''' above 0.6. For example, m 0.45 gives about 0.899. The linear segment meets the flat ones
        ''' only approximately, at 0.999 and 0.798.
        ''' </summary>
        Public Function RoubleMount_Lamda1_Takahashi(ByRef Hdes As Double, ByRef hwaterFar As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            'MULTIPLE PILE GROUP WALLS page 334 via nCWT 2538 page
            'large rubble mounds
            'Hdes incident significant wave height at 20 wave length distance from structure  in /m 
            'hwaterFar water depthe at  20 wave length distance from structure 
            'for the sake of simplicity assume them same/ fair weather water level.
            Dim m As Double = Hdes / hwaterFar
            MyXML.Add_FractionSimple("m", "", "", "H", "des", "", "", "h", "water.far", "", "", Math.Round(m, 3), " ratio")
            If m <= 0.3 Then
                MyXML.Add_SimpleEqual(GREEK_Lamda, "1", "1", " because m Is 0.3 Or smaller")
                RoubleMount_Lamda1_Takahashi = 1
            ElseIf m > 0.3 And m <= 0.6 Then
                ' At the band edges the linear form gives 0.999 at m 0.3 and 0.798 at m 0.6, so
                ' the result steps slightly when m crosses either edge.
                RoubleMount_Lamda1_Takahashi = 1.2 - 0.67 * m
                MyXML.Add_SimpleEqual(GREEK_Lamda, "1", "1.2 - 0.67m = " & Math.Round(RoubleMount_Lamda1_Takahashi, 3), " because m greater than 0.3 And smaller equal to 0.6")
            Else

                MyXML.Add_SimpleEqual(GREEK_Lamda, "1", "0.8", " because m greater than 0.6")
                RoubleMount_Lamda1_Takahashi = 0.8
            End If
        End Function
        Public Function RoubleMount_Lamda2_Takahashi() As Double
            Return 0
        End Function

    End Class

End Module
