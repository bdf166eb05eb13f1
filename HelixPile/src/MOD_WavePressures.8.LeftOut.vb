Option Strict Off
Option Explicit On

Imports HelixPile.StringFunctions
Imports HelixPile.MOD_Profile2D_WAVE
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_Wall
Imports HelixPile.MOD_Layers


Partial Module MOD_WavePressures
    ' WaveAnalysisSettings.RubbleMoundReductions: 1 takes the Takahashi rubble mound lambdas, as
    ' the Goda routine of MOD_WavePressures.5 reads it.
    Private Enum RubbleMound
        NoReductionForWavesRepresentationsOverTheRubbleMount = 1
    End Enum


    Partial Public Class WaveAnalysisSettings


        ''' <summary>
        ''' Fills the ByRef elevations and pressures for the design method chosen. With MyXML set to
        ''' Nothing no report lines are written. MyDesignMethod is ByVal, so the PROVERBS
        ''' substitution below never reaches the caller.
        ''' </summary>
        Public Sub GenerateWavePressureBaseValues(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Wres As WallAnalysis.WallSolver, ByRef ELW As Double, ByRef EL_SUR As Double,
                                              ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef SIDE As Integer,
                                              ByRef EL_TOP As Double, ByRef EL_MAX As Double, ByRef ELBOT As Double,
                                              ByRef p1_max As Double, ByRef p2_bot As Double, ByRef p3_lowWave As Double,
                                              ByRef EL_3 As Double, MyDesignMethod As Integer, ByRef p2_seaward As Double,
                                              ByRef pu_base As Double, ByRef pu_base_seaward As Double, ByRef P3 As CountryLookup.ProjectModel, ByRef BETA_WALLrad As Double)

            ' Returns before any ByRef output is assigned, so the caller's EL and pressure values
            ' pass through unchanged for this method.
            If MyDesignMethod = DesignMethod_USACE_EM_11104141 Then
                Exit Sub
            End If


            Dim ST As StageListHelpers.StageSettings = DS.Stages(MyN)

            'assume wave towards dike, set EL to level of current vertical wall in stage

            ELBOT = Wres.RES.Top - Wres.RES.L ' Start at top of wall
            Dim ELTOP As Double = Wres.RES.Top    'soil bearing level is at top of wall-li

            ' Replaces the top-minus-length start value with the ground level at the wall's x for
            ' this stage. DEPTH below turns negative when that ground sits above ELW.
            ELBOT = ModMain.Y_Surface(Wres.RES.x, DS.Stages(MyN))

            'water depth at wall
            Dim DEPTH As Double = ELW - ELBOT
            ' Pressures below are this unit weight times a height, in the project's force units.
            Dim G_WATER As Double = DS.Water.Height * DS.ProjectInfo.ConvG
            Dim BETA_WALL As Double = BETA_WALLrad
            ' Holds what ReturnWaveLength returns and is used below as a length (farXLimit *
            ' Twave).
            Dim Twave As Double = ReturnWaveLength(WaveLengthMethod, DS.ProjectInfo, MyXML)

            ' A local copy, so PROVERBS can switch it to landward without changing the class
            ' setting.
            Dim DesignMethod_Seaward_LD As Integer = DesignMethod_Seaward

            If MyDesignMethod = DesignMethod_PROVERBS Then
                ' A negative result only raises a warning, and the Select below then runs with
                ' that value. The seaward method is forced to landward in the local copy, which
                ' leaves the class setting unchanged.
                MyDesignMethod = PROVERBS_METHOD(MyN, DS, Wres, ELW, EL_SUR, MyXML, SIDE, P3)
                DesignMethod_Seaward_LD = 1 'landward focused (passive)
                If MyDesignMethod < 0 Then MsgBox("Wave methods/conditions not applicable", MsgBoxStyle.OkOnly, MyProgName & ":  Warning")
            End If

            ' The angle is converted to degrees for the report only. The calculation keeps
            ' radians.
            If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual(GREEK_BETA, "", Math.Round(DEG(BETA_WALLrad), 3), " deg wall angle")
            If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("d", "water", Math.Round(DEPTH, 3), DS.ProjectInfo.UnitL)

            Select Case MyDesignMethod
                Case DesignMethod_Goda, DesignMethod_ModifiedGoda
                    If MyDesignMethod = DesignMethod_Goda Then
                        If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Calculate wave pressures with Goda method:")
                    ElseIf MyDesignMethod = DesignMethod_ModifiedGoda Then
                        If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Calculate wave pressures with modified Goda method:")
                    End If
                    Dim Hinc As Double = Return_Hinc(MyXML, DS.ProjectInfo)

                    'initial lamda values
                    Dim Lamda_1 As Double = Goda_l1
                    Dim Lamda_2 As Double = Goda_l2
                    Dim Lamda_3 As Double = Goda_l3
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Set initial Goda lamda values.")
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual(GREEK_Lamda, "1", Lamda_1, " ")
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual(GREEK_Lamda, "2", Lamda_2, " ")
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual(GREEK_Lamda, "3", Lamda_3, " ")
                    'main calculation
                    'set nstar is method NOT return periods !!!!
                    Dim a_max As Double = Goda_nStar(BETA_WALL, Lamda_1, Hinc, MyXML)

                    'calculate wavelength
                    'calculate cross shore extents that need to be considered, determines the profile local flatness
                    'must be identical to profile settings in 2D calculations


                    Dim farXLimit As Double = 2.5    'default value far limit wave pressures
                    Dim frontXLimit As Double = 5.0   'default value front limit wave pressures

                    Dim XFAR As Double
                    Dim YFAR As Double
                    Dim MIDH1 As Double
                    Dim MIDH2 As Double

                    'to model wave directed at dike (spelling with 4)

                    Dim SW_DEPTH As Double
                    ' Water depth over EL_SUR. It is negative when EL_SUR is above ELW and feeds
                    ' alpha2.
                    SW_DEPTH = ELW - EL_SUR

                    MIDH1 = DEPTH

                    ' SIDE -1 looks toward lower x. Every other value looks toward higher x.
                    ' Example: x=50, Twave=40 gives XFAR=50-2.5*40=-50, then it is raised to the
                    ' first surface X.
                    If SIDE = -1 Then
                        XFAR = Wres.RES.x                                 'landside wave design pressure
                        MIDH2 = XFAR
                        XFAR = XFAR - farXLimit * Twave
                        ' The clamp keeps XFAR on the profile so Y_Surface samples real ground.
                        ' MIDH2 is offset from the clamped value by 5*Hs.
                        XFAR = Math.Max(XFAR, ST.LeftSurface(0).X)           'set max distance to start of profile left

                        'Find position of berm.  Assume that waves do not change until first change in profile (the berm)
                        ' waves then directed seaward
                        MIDH2 = XFAR - frontXLimit * Hs ' =5*Hs reaches berm
                    Else
                        XFAR = Wres.RES.x                               'landside wave design pressure
                        MIDH2 = XFAR
                        XFAR = XFAR + farXLimit * Twave
                        ' Right-hand counterpart, limited to the stage's right x limit.
                        XFAR = Math.Min(XFAR, ST.GetRightXLimit)

                        MIDH2 = XFAR + frontXLimit * Hs       ' 5*Hs reaches berm
                    End If

                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("x", "far", Math.Round(XFAR, 3), DS.ProjectInfo.UnitL & " at far distance (2.5 times wave length)")
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("x", "front", Math.Round(MIDH2, 3), DS.ProjectInfo.UnitL & " at front berm if present (5 times wave length)")
                    'the effective water depth of the waves could be less than the specified water depth, depending on the upslope profile
                    ' We will use the specified water depth from the user and modified using the Goda (1992) method only

                    'set b to position relative to XFAR
                    YFAR = ModMain.Y_Surface(XFAR, ST)
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("EL", "ground.far", Math.Round(YFAR, 3), DS.ProjectInfo.UnitL & " at xfar")
                    Dim b_far As Double = DEPTH
                    ' Water depth at the far point. It drives the rubble-mound lambda, alpha2, the
                    ' Takahashi terms and ho.
                    b_far = ELW - YFAR

                    Dim YMIDH1 As Double = ModMain.Y_Surface(MIDH2, ST)
                    ' Water depth at MIDH2, used by alpha1 and alpha3. MIDH1 is the depth at the
                    ' wall.
                    Dim h1 As Double = ELW - YMIDH1
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterSubtract("h", "b", "EL", "w", "EL", "ground.far", Math.Round(b_far, 3), DS.ProjectInfo.UnitL & " at xfar")


                    'reduce Hinc only over rubblemount
                    If EL_SUR > ELW And ELW > YFAR Then
                        ' Reached only when EL_SUR lies above still water and the far ground lies
                        ' below it. The Takahashi lambdas apply under the first case; any other
                        ' setting keeps the initial Goda values.
                        Select Case RubbleMoundReductions
                            Case RubbleMound.NoReductionForWavesRepresentationsOverTheRubbleMount
                                If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Modify Goda lamda values for Rubble mount according to Takasashi 1990:")
                                'assume crown of ice or rubblemount is at the still water level
                                Lamda_1 = RoubleMount_Lamda1_Takahashi(Hinc, b_far, MyXML)
                                ' Takes the initial Goda lambda 1, not the Takahashi value just
                                ' assigned to Lamda_1.
                                Lamda_3 = Goda_l1
                                Lamda_2 = RoubleMount_Lamda2_Takahashi()
                                If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual(GREEK_Lamda, "1", Lamda_1, " ")
                                If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual(GREEK_Lamda, "2", Lamda_2, " set to zero for method")
                                If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual(GREEK_Lamda, "3", Lamda_3, " set to initial lamda 1")
                            Case Else
                                'do nothing
                        End Select
                    End If


                    Dim alpha_1 As Double = Goda_a1(h1, Twave, MyXML)
                    Dim Alpha_2 As Double = Goda_a2(b_far, Hinc, SW_DEPTH, MyXML)
                    Dim Alpha_3 As Double = Goda_a3(h1, MIDH1, Twave, MyXML)

                    ' Standard Goda uses alpha2. Only the modified Goda method may raise it.
                    Dim Alpha_Goda As Double = Alpha_2

                    If MyDesignMethod = DesignMethod_ModifiedGoda Then
                        Dim BermW_top As Double = Return_BermWidthTop(MyN, ST, SIDE, Wres.RES.x)
                        Dim Takahashi_alpha_i0_cusp As Double = Takahashi_alpha_i0(Hinc, DEPTH)
                        Dim Takahashi_d11L As Double = Takahashi_d11(BermW_top, Twave, b_far, DEPTH)
                        Dim Takahashi_d1L As Double = Takahashi_d1(Takahashi_d11L)

                        Call Takahashi_d22(BermW_top, Twave, b_far, DEPTH)
                        Dim Takahashi_alpha_i0_seaward As Double = Takahashi_alpha_i0(b_far, DEPTH)

                        Dim Takahash_alpha_i1_avg As Double = Takahash_alpha_i1(Takahashi_alpha_i0_seaward, Takahashi_d1L) * Takahashi_alpha_i0_cusp

                        ' Taking the larger value means the modified method never gives a smaller
                        ' crest pressure than plain Goda.
                        Alpha_Goda = Math.Max(Alpha_2, Takahash_alpha_i1_avg)

                    End If

                    'calculate crest pressure p1
                    Dim p1Crest As Double = Goda_p1(BETA_WALL, Lamda_1, alpha_1, Lamda_2, Alpha_Goda, Hinc, G_WATER)
                    'calculate pressure at crest level p2
                    Dim p2_crest As Double = Alpha_3 * p1Crest
                    ' Alpha3 scales the crest pressure down to the level reported as p_o. p2_bot
                    ' takes this same value.
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "o", GREEK_ALPHA, "3", "p", "1", Math.Round(p2_crest, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)

                    'calculate ho
                    Dim ho As Double = Return_ho(DesignMethod, Hinc, b_far, H, Twave, MyXML, DEPTH, DS.ProjectInfo)
                    'calculate uplift pressure at MWL p3 table 3.9
                    p3_lowWave = SainFlou_p3(G_WATER, ho, Hinc, DesignMethod_Seaward_LD, MyXML, DS.ProjectInfo, "o")

                    'calculate pressure at base p2 table 3.9 and 3.10, simplified (use b depth?)
                    p2_bot = p2_crest
                    ' The seaward bottom pressure uses the local seaward method, which is landward
                    ' under PROVERBS.
                    p2_seaward = SailFlou_p2bot_seaward(G_WATER, p2_crest, Hinc, DEPTH, Twave, DesignMethod_Seaward_LD, MyXML, DS.ProjectInfo, "d")

                    'set pressure parameters in DS
                    p1_max = p1Crest
                    ' Example: ELW=3, a_max=2.5, ho=0.3, Hinc=2 gives EL_TOP=5.5, EL_MAX=3.3,
                    ' EL_3=1.3.
                    EL_TOP = ELW + a_max
                    EL_MAX = ELW + ho
                    EL_3 = ELW - Hinc + ho

                    'Takahashi 1990 p.619-1
                    pu_base = 0.5 * (1.0 + Math.Cos(BETA_WALL)) * Lamda_3 * alpha_1 * Alpha_3 * G_WATER * Hinc
                    ' The landward uplift above uses Lamda_3, so the rubble-mound override changes
                    ' it. Example: beta=0, lambda3=1, a1=0.8, a3=0.9, g=10, H=2 gives
                    ' 0.5*2*1*0.8*0.9*10*2=14.4.
                    pu_base_seaward = p2_seaward

                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("p", "2.bot", Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure")
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("p", "1.max", Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " max pressure")
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "n", "*", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", "h", "o", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_ThreeParameterMerge("EL", "3", "EL", "water", "", "-", "", "h", "d", "", "+", "h", "o", "", "", Math.Round(EL_3, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_ThreeParameterMerge("p", "u.base", "0.5 cos(" & GREEK_BETA & ") " & GREEK_Lamda, "3", "", "", "", GREEK_ALPHA & "1 " & GREEK_ALPHA & "3 pg", "water", "", "", "H", "d", "", "", Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot.seaward", Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure seaward")


                Case DesignMethod_Allsop ' use Alsop towards wall and SainFlou seaward direction
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Calculate wave pressures with Allsop towards wall and SainFlou for seaward:")
                    ' SetSainFlouValues fills every output first. This branch then overwrites
                    ' p1_max, EL_TOP, EL_MAX and p2_bot, so ELBOT, p3_lowWave, EL_3 and p2_seaward
                    ' stay as SainFlou left them.
                    SetSainFlouValues(G_WATER, ST, DS, MyN, Wres, Twave, ELW, DEPTH, EL_TOP, EL_MAX, ELBOT, p1_max, p2_bot, p3_lowWave, EL_3, MyXML, DesignMethod_Seaward_LD, p2_seaward, P3)
                    'overwrite the p1_max point load

                    Dim SLOPE As Double
                    If SIDE <= 0 Then
                        ' Slope of the first surface segment for SIDE <= 0, else of the last
                        ' segment, with its run measured to the right x limit. Double division
                        ' gives Infinity or NaN on a zero run, not an exception.
                        SLOPE = Math.Abs(ST.LeftSurface(1).Y - ST.LeftSurface(0).Y) / (ST.LeftSurface(1).X - ST.LeftSurface(0).X)
                    Else
                        SLOPE = Math.Abs(ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).Y - ST.LeftSurface(ST.LeftSurface.GetUpperBound(0) - 1).Y) / (ST.GetRightXLimit - ST.LeftSurface(ST.LeftSurface.GetUpperBound(0) - 1).X)
                    End If


                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("Slope", "surface", Math.Round(SLOPE, 3), " (i.e. Delta EL/Delta X ratio)")

                    Dim Q_WH_Ratio As Double = Qwh_Allsop(SLOPE, G_WATER, Hsi, DEPTH, MyXML)


                    'caclulate important pressure and forces
                    Dim Hinc As Double = Return_Hinc(MyXML, DS.ProjectInfo)


                    'ALLSOPS version (1993) of SainFlou but only applied in landward direction
                    'ajust pressure
                    ' = 0.5 (1+ COS Beta) P1.max= Q/(0.5 Hs + 0.725 D)
                    'los of .725D results in less force
                    'Super-imposes on traditional shape, so assume that traditional shape is used and this is applied over the total pressure below MWL;
                    ' hence, include wave transmission factor.

                    Dim a_max As Double = Goda_nStar(BETA_WALL, Goda_l1, Hinc, MyXML)
                    ' Example: Q=100, a_max=2, d=4 gives 100/(1+2.9)=25.64.
                    p1_max = Q_WH_Ratio / (0.5 * a_max + 0.725 * DEPTH)
                    EL_TOP = ELW + a_max
                    EL_MAX = ELW ' largest value set to EL or stillwater surface, lower toward seabed
                    ' The bottom pressure is fixed at 45% of the peak, and the landward uplift
                    ' equals it.
                    p2_bot = 0.45 * p1_max
                    pu_base = p2_bot

                    pu_base_seaward = p2_seaward

                    If MyXML IsNot Nothing Then MyXML.Add_FractionOneByTwo("p", "1.max", "Q", "wh", "", "0.5 n", "*", "", " + 0.725 d", "water", "", Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " max pressure")
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "n", "*", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", "0", "", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "2.bot", "0.45", "", "p", "1.max", Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure")

                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot", Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot.seaward", Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure seaward")

                Case DesignMethod_Cuomo_2010
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Calculate impact wave pressures with Cuomo 2010 towards wall, no seaward pressures:")
                    ' The SainFlou values are set before the range checks below, so an early Exit
                    ' Sub leaves those SainFlou outputs in place instead of Cuomo values.
                    SetSainFlouValues(G_WATER, ST, DS, MyN, Wres, Twave, ELW, DEPTH, EL_TOP, EL_MAX, ELBOT, p1_max, p2_bot, p3_lowWave, EL_3, MyXML, DesignMethod_Seaward_LD, p2_seaward, P3)

                    'only applied for cuomo method between 0.5m and 1.3m
                    'applied for top of a vertical wall below still water level
                    Dim MaxDepth_Cuomo As Double = 1.3 'meters
                    Dim MinDepth_Cuomo As Double = 0.5 'meters
                    If DS.ProjectInfo.UnitSystem = ProjectInfoHelper.ProjectInfo2.Enum_UnitSystem.units_USA Then
                        ' Converts the metre limits to feet. Example: 1.3 m becomes 4.265 ft. Tavg
                        ' limits are seconds and stay unconverted.
                        MaxDepth_Cuomo = MaxDepth_Cuomo * 3.280839895013123
                        MinDepth_Cuomo = MinDepth_Cuomo * 3.280839895013123
                    End If

                    ' The limits are exclusive: a depth of exactly 0.5 or 1.3 m also aborts.
                    ' Passing this check keeps DEPTH positive for the division in arm1.
                    If DEPTH >= MaxDepth_Cuomo Or DEPTH <= MinDepth_Cuomo Then
                        If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("d", "water", Math.Round(DEPTH, 3), DS.ProjectInfo.UnitL)
                        If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Cuomo method is applicable for water depths between 1.3 and 0.5m depth. Method aborted")
                        Exit Sub
                    End If

                    'is avg period in expected range
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("T", "avg", Math.Round(Tavg, 3), " sec, average wave period")

                    ' Also exclusive: 2.0 s and 3.7 s abort.
                    If Tavg <= 2.0 Or Tavg >= 3.7 Then
                        If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Cuomo method is applicable for average wave periods between 2 and 3.7 seconds. Method aborted")
                        Exit Sub
                    End If


                    ' Example: L=20, Hmo=1 gives 20/6.283*atan(0.357)=3.183*0.343=1.092. L of zero
                    ' makes this NaN.
                    Dim Hb As Double = L / (2 * Math.PI) * Math.Atan(Hmo / (0.14 * L))
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("H", "mo", Math.Round(Hb, 3), DS.ProjectInfo.UnitL) 'Cuomo eq 16
                    If MyXML IsNot Nothing Then MyXML.Add_OneParameterMergeTwoParameterFraction("h", "b", "L", "wave", "/(2" & GREEK_PI & ") + ATAN", "H", "mo", "0.14 L", "wave", Math.Round(Hb, 3), DS.ProjectInfo.UnitL)

                    'calculate Q total force from Cuomo chapter 6
                    Dim Q_total As Double = Qwh_Cuomo_2010(G_WATER, Hb, DEPTH, Hmo, L, Cr, MyXML)

                    'calculate arms for trapezoidal pressure distribution
                    Dim arm1 As Double = DEPTH * (0.78 * Hmo / DEPTH + 0.34)
                    Dim arm_resultant = 1.5 * Hmo
                    ' Moment of the total force about arm1, passed to the trapezoid routine.
                    Dim arm3 As Double = arm1 * Q_total
                    p2_bot = Hmo * G_WATER

                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("L", "arm", "d.water (0.78 Hmo / d.water + 0.34)= " & Math.Round(arm1, 3), DS.ProjectInfo.UnitL & " force location arm")
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("n", "*", "1.5", "", "H", "mo", Math.Round(arm_resultant, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("M", "total", "L", "arm", "Q", "wh", Math.Round(arm3, 3), DS.ProjectInfo.UnitM)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "2.bot", "H", "mo", "g", "water", Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure")

                    ' end of idenntical FEM and PIXY potions

                    'FEM approach
                    'Calc trapezoidal load
                    'recalc p1 and q here using function to preserve original values
                    Call LinearSolver.loadReturn(arm1, Hmo, Q_total, arm3, DEPTH + 0.2 * Hmo, arm_resultant, p1_max)
                    ' p1_max in this branch comes only from loadReturn, after SetSainFlouValues.
                    EL_TOP = ELW + arm_resultant
                    EL_MAX = ELW + 0.2 * Hmo             'extend vertical section to bottom of deck slab
                    pu_base = p2_bot                        'p1 = peak posittive pressure bottom ,  p2 = peak negative pressure top

                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "n", "*", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", "0.2 H", "mo", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("p", "1.max", Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " from integrating trapezoidal pressures to give Qwh total load and force location")
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot", Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")

                Case DesignMethod_ASCE_7_16
                    ' This branch never calls SetSainFlouValues, so ELBOT, p3_lowWave, EL_3,
                    ' p2_seaward and pu_base_seaward keep the values the caller passed in.
                    ' Example: d=2, Cp=2.8, g=9.81 gives p1=4.0*2*9.81=78.48 and
                    ' p2=1.2*2*9.81=23.54.
                    EL_TOP = ELW + 1.2 * DEPTH   'design for ht of wave at any level, y - DEPTH
                    EL_MAX = ELW        'location of maximum dynamic pressure at ELW
                    Dim ASCE_7RiskCatorgory_Cp As Double = ReturnCP_ASCE7()
                    p1_max = (1.2 + ASCE_7RiskCatorgory_Cp) * DEPTH * G_WATER
                    p2_bot = 1.2 * DEPTH * G_WATER
                    pu_base = p2_bot

                    If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Calculate wave pressures ASCE 7-16 approach:")
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "1.2 d", "water", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", " ", " ", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("C", "p", Math.Round(ASCE_7RiskCatorgory_Cp, 3), " According to ASCE 7-16 Risk category")
                    If MyXML IsNot Nothing Then MyXML.Add_ThreeParameterMerge("p", "1.max", "(1.2 + C", "p", "", ") (", "", "d", "water", "", "", "g", "water", "", ")", Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "2.bot", "1.2 d", "water", "g", "water", Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure")

                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot", Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")


                Case DesignMethod_ASCE_7_22 'ASCE 7-22 Addendum 2

                    If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Calculate wave pressures ASCE 7-22 Addendum 2 approach:")

                    Dim Hinc As Double = Return_Hinc(MyXML, DS.ProjectInfo)

                    EL_TOP = ELW + Hinc   'design for ht of wave at any level, SWL + H
                    EL_MAX = ELW        'location of maximum dynamic pressure at ELW
                    Dim ASCE_7RiskCatorgory_Cp As Double = ReturnCP_ASCE7()
                    Dim LW As Double = L
                    ' The stored L is used unless it is zero or a wave-length method is selected,
                    ' in which case it is recomputed from depth and Tp.
                    If LW = 0 Or WaveLengthMethod > 0 Then LW = WaveLength_ASCE7_22(DS.ProjectInfo, DEPTH, Tp)
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("H", "mo", "0", " user must specify water elevations in program")


                    Dim Alpha As Double = 0
                    If isASCEbreakingWave Then
                        Alpha = 0.8
                        If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual(GREEK_ALPHA, "*", "0.8", " for breaking waves")
                    Else
                        If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual(GREEK_ALPHA, "*", "0", " for nonbreaking waves")
                    End If

                    'CALS 25,9.26 ft and Bottom pressure set to lof max pressure

                    p1_max = (0.6 + 0.5 * (4 * Math.PI * DEPTH / LW / sinh(4 * Math.PI * DEPTH / LW)) ^ 2 + Alpha) * Hs * G_WATER 'shows peak pressure occuring at MWL
                    ' Example: d=5, L=50 gives cosh(0.628)=1.204, so p2 is 0.83*p1. In p1 above,
                    ' 4*pi*d/L=1.257 and sinh=1.618, so the bracket is
                    ' 0.6+0.5*0.603+alpha=0.90+alpha.
                    p2_bot = p1_max / Math.Cosh(2 * Math.PI * DEPTH / LW) ' at base of wall given equation as constant 45%, value suggests there is a p3
                    pu_base = p2_bot

                    ' (EL_TOP) in parentheses and the Nothing arguments go to SetSainFlouValues by
                    ' value, so EL_TOP keeps ELW + Hinc and EL_MAX, ELBOT, p1_max and p2_bot keep
                    ' the values set above. Only p3_lowWave, EL_3 and p2_seaward come back from
                    ' the SainFlou call.
                    SetSainFlouValues(G_WATER, ST, DS, MyN, Wres, Twave, ELW, DEPTH, (EL_TOP), Nothing, Nothing, Nothing, Nothing, p3_lowWave, EL_3, MyXML, DesignMethod_Seaward_LD, p2_seaward, P3)

                    If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Calculate wave pressures ASCE 7-22 Addendum 2:")
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "n", "*", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", "0.2 H", "mo", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("C", "p", Math.Round(ASCE_7RiskCatorgory_Cp, 3), " According to ASCE 7-16 Risk category")
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("L", "wave", Math.Round(LW, 3), DS.ProjectInfo.UnitL)
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("p", "1.max", "(0.6 + 0.5 ((4 " & GREEK_PI & "  d.water/Lwave) / (sinh(4 " & GREEK_PI & " d.water/Lwave)))^2 + a*) Hs  gwater =" & Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " EQ. 5.4-9")
                    If MyXML IsNot Nothing Then MyXML.Add_FractionOneByTwo("p", "2.bot", "p", "1.max", "", "cosh(2 " & GREEK_PI & " d", "water", "", "/Lwave)", "", "", Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " EQ. 5.4-11")


                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot", Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")


                Case Else 'all remaining cases on sainFlou
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Calculate wave pressures with SainFlou approach:")

                    ' The seaward method argument here is the local seaward setting.
                    SetSainFlouValues(G_WATER, ST, DS, MyN, Wres, Twave, ELW, DEPTH, EL_TOP, EL_MAX, ELBOT, p1_max, p2_bot, p3_lowWave, EL_3, MyXML, DesignMethod_Seaward_LD, p2_seaward, P3)
                    pu_base = p2_bot
                    pu_base_seaward = p2_seaward
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot", Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")
                    If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot.seaward", Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure seaward")

            End Select
            'not design method specific

            If LowWaveBaseUplift_UseLandwardValue Then
                ' Runs after every branch, including ASCE_22, which never sets pu_base_seaward
                ' itself. It comes before the factor below, so the factor scales this value too.
                pu_base_seaward = p2_bot
                If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot", Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " use landward value per user selection")
            End If

            If UseLowWaveAdjustment Then
                ' Applied last. Example: 20 with factor 0.5 gives 10.
                pu_base_seaward = pu_base_seaward * lowWaveAdjust
                If MyXML IsNot Nothing Then MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", Math.Round(lowWaveAdjust, 3), "", "p", "u.base.seaward", Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure for seaward adjusted times user factor.")
            End If

        End Sub

    End Class

End Module
