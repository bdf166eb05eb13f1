' Computes the wave pressure values at one stage of a design section and returns them through
' ByRef arguments: wave-top, peak-pressure and bottom elevations, peak, bottom and low-wave
' pressures, and base uplift on the landward and seaward sides. Shared geometry is worked out
' first: the footing's extreme points along the wave direction, the ground elevation at the toe,
' and the water depth d. Then a Select on the design method picks one formula set. Each step is
' written to the report builder when one is supplied. Finally, two optional user settings replace
' or scale the seaward uplift.
Imports DeepEx
Partial Module MOD_WavePressures
    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Only MyDesignMethod is passed ByVal, so resolving method 9 into a concrete method below
        ''' does not change the caller's copy. An output that the chosen branch does not assign
        ''' keeps the value the caller passed in. For example, cases 11 and 12 leave p3_lowWave,
        ''' EL_3, p2_seaward and pu_base_seaward untouched, so callers should start from sensible
        ''' defaults.
        ''' </summary>
        Public Sub GenerateWavePressureBaseValues(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection,
                                                  ByRef FT As FootingModule.Footing,
                                                  ByRef ELW As Double, ByRef EL_SUR As Double,
                                               ByRef MyXML As FormulaFormatting.FractionBuilder,
                                               ByRef SIDE As Integer, ByRef EL_TOP As Double, ByRef EL_MAX As Double,
                                               ByRef ELBOT As Double, ByRef p1_max As Double,
                                               ByRef p2_bot As Double, ByRef p3_lowWave As Double,
                                               ByRef EL_3 As Double, MyDesignMethod As Integer,
                                               ByRef p2_seaward As Double, ByRef pu_base As Double,
                                               ByRef pu_base_seaward As Double)

            ' Method 0 means no wave loading. The method returns before any output is written,
            ' ELBOT included.
            If MyDesignMethod = 0 Then Exit Sub


            ' The stage's LeftSurface station array is used later to clamp the far station in
            ' cases 6/7 and to take the end slope in case 8.
            Dim ST As StageListHelpers.StageSettings = DS.Stages(MyN)
            ' The wave vector comes from the class's own Side property, not the SIDE argument. A
            ' Side of 2 forces the vector to 180 degrees, whatever AngleWaveDEG holds.
            Dim ANG As Double = AngleWaveDEG
            Dim SIDE2 As Integer = Me.Side
            If SIDE2 = 2 Then
                ANG = 180
            End If
            ' PTS(0) is treated as the toe and PTS(1) as the heel along that vector, so the
            ' returned list must hold at least two points. The same list is also handed to
            ' PROVERBS_METHOD and SetSainFlouValues.
            Dim PTS As List(Of SlabReinforcement.SlabPoint) = FT.ReturnMinMaxPTSatVector(ANG)
            Dim YTOE As Double = ModMain.Y_Surface(MyN, PTS(0).X, DS.Stages(MyN))
            Dim YHEEL As Double = ModMain.Y_Surface(MyN, PTS(1).X, DS.Stages(MyN))
            ' ELBOT is always set to the ground elevation at the toe, so depths are measured from
            ' there. For example, ELW = 5.0 and a toe ground of 1.5 give d = 3.5.
            ELBOT = YTOE
            'since beta angle is relative to the high water table surface this is where 
            'we measure the depth "d".
            Dim d As Double = ELW - ELBOT

            ' This product is the factor that turns every head (a length) below into a pressure,
            ' as in p = factor × height.
            Dim WATER_DENSITY As Double = DS.Water.Height * DS.ProjectInfo.ConvG
            Dim beta_R As Double = ToRadians(BETA)
            ' The wave length L is used by cases 6/7 to place the far station and is passed to
            ' SetSainFlouValues. Case 10 uses Me.L instead, and case 12 may use Me.L or compute
            ' its own.
            Dim L As Double = ReturnWaveLength(WaveLengthMethod, DS.ProjectInfo, MyXML)
            ' PYSEA selects the seaward treatment inside SainFlou_p3, SailFlou_p2bot_seaward and
            ' SetSainFlouValues. For method 9 it ends as 1, because the second assignment replaces
            ' the value read from DesignMethod_Seaward.
            Dim PYSEA As Integer = 0
            If MyDesignMethod = 9 Then
                'Implement PROVERBS method for determine which method of the three to use
                PYSEA = Me.DesignMethod_Seaward
                MyDesignMethod = PROVERBS_METHOD(MyN, DS, FT, ELW, EL_SUR, MyXML, SIDE, PTS)
                PYSEA = 1
                ' A negative result only shows a warning and does not stop the run. No case
                ' matches a negative method, so it falls to Case Else and is handled with the
                ' SainFlou values.
                If MyDesignMethod < 0 Then MsgBox("Wave methods/conditions not applicable", MsgBoxStyle.OkOnly, ModMain.MyProgName & ":  Warning")
            Else
                PYSEA = Me.DesignMethod_Seaward
            End If

            ' These two lines head the report for every method, before the method-specific steps.
            If Not MyXML Is Nothing Then
                MyXML.Add_SimpleEqual(GREEK_BETA, "", Math.Round(BETA, 3), " deg wall angle")
                MyXML.Add_SimpleEqual("d", "water", Math.Round(d, 3), DS.ProjectInfo.UnitL)
            End If
            Select Case MyDesignMethod
                Case 6, 7
                    Select Case MyDesignMethod
                        Case 6
                            ' Cases 6 and 7 write to MyXML without a Nothing check, so they
                            ' need a report object.
                            MyXML.Add_SimpleText("Calculate wave pressures with Goda method:")
                        Case 7
                            MyXML.Add_SimpleText("Calculate wave pressures with modified Goda method:")
                    End Select
                    ' Hinc is the incident wave height used throughout the Goda branch. The three
                    ' lamda factors start from the class's Goda_l1..Goda_l3 settings and may be
                    ' replaced below for a rubble mound.
                    Dim Hinc As Double = Return_Hinc(MyXML, DS.ProjectInfo)
                    Dim Lamda_1 As Double = Goda_l1
                    Dim Lamda_2 As Double = Goda_l2
                    Dim Lamda_3 As Double = Goda_l3
                    MyXML.Add_SimpleText("Set initial Goda lamda values.")
                    MyXML.Add_SimpleEqual(GREEK_Lamda, "1", Lamda_1, " ")
                    MyXML.Add_SimpleEqual(GREEK_Lamda, "2", Lamda_2, " ")
                    MyXML.Add_SimpleEqual(GREEK_Lamda, "3", Lamda_3, " ")

                    ' nStar is the height above the water level that the wave reaches. It sets
                    ' EL_TOP further down.
                    Dim nStar As Double = Goda_nStar(beta_R, Lamda_1, Hinc, MyXML)

                    Dim X_far As Double
                    Dim X_front As Double
                    Dim LmultFar As Double = 2.5
                    Dim LmultFront As Double = 5
                    Dim d_sur_smaller_EL As Double = ELW - EL_SUR
                    Dim deltaEL As Double = d
                    Dim nstations As Integer = ST.LeftSurface.GetUpperBound(0)
                    ' SIDE = -1 walks seaward to the left from the toe; any other value walks
                    ' right from the heel. For example, with toe X = 10, L = 4 and Hs = 1.2, X_far
                    ' = 10 − 10 = 0 (or the first station's X if that is larger), and X_front = 0
                    ' − 6 = −6. Only X_far is clamped to the surface stations.
                    If SIDE = -1 Then
                        X_far = PTS(0).X
                        X_front = X_far
                        X_far -= LmultFar * L
                        X_far = Math.Max(X_far, ST.LeftSurface(0).X)
                        X_front = X_far - LmultFront * Hs
                    Else
                        X_far = PTS(1).X
                        X_front = X_far
                        X_far += LmultFar * L
                        X_far = Math.Min(X_far, ST.LeftSurface(nstations).X)
                        X_front = X_far + LmultFront * Hs

                    End If
                    MyXML.Add_SimpleEqual("x", "far", Math.Round(X_far, 3), DS.ProjectInfo.UnitL & " at far distance (2.5 times wave length)")
                    MyXML.Add_SimpleEqual("x", "front", Math.Round(X_front, 3), DS.ProjectInfo.UnitL & " at front berm if present (5 times wave length)")
                    ' Ground elevations at the two stations turn into water depths below ELW.
                    ' D_surface_far is the depth at the far station and d_front is the depth at
                    ' the front station.
                    Dim EL_grnd As Double = ModMain.Y_Surface(MyN, X_far, DS)
                    MyXML.Add_SimpleEqual("EL", "ground.far", Math.Round(EL_grnd, 3), DS.ProjectInfo.UnitL & " at xfar")
                    Dim D_surface_far As Double = d
                    D_surface_far = ELW - EL_grnd
                    Dim EL_grnd_FRONT As Double = ModMain.Y_Surface(MyN, X_front, DS)
                    Dim d_front As Double = ELW - EL_grnd_FRONT

                    MyXML.Add_TwoParameterSubtract("h", "b", "EL", "w", "EL", "ground.far",
                                               Math.Round(D_surface_far, 3), DS.ProjectInfo.UnitL & " at xfar")

                    ' The rubble mound change applies only when the surface elevation is above the
                    ' water and the water is above the far ground, and only when
                    ' RubbleMoundReductions is 1. Lamda_3 then takes the original Goda_l1 setting,
                    ' not the new Lamda_1.
                    If EL_SUR > ELW And ELW > EL_grnd Then
                        Select Case RubbleMoundReductions
                            Case = 1
                                MyXML.Add_SimpleText("Modify Goda lamda values for Rubble mount according to Takasashi 1990:")
                                Lamda_1 = RoubleMount_Lamda1_Takahashi(Hinc, D_surface_far, MyXML)
                                Lamda_3 = Goda_l1
                                Lamda_2 = RoubleMount_Lamda2_Takahashi()
                                MyXML.Add_SimpleEqual(GREEK_Lamda, "1", Lamda_1, " ")
                                MyXML.Add_SimpleEqual(GREEK_Lamda, "2", Lamda_2, " set to zero for method")
                                MyXML.Add_SimpleEqual(GREEK_Lamda, "3", Lamda_3, " set to initial lamda 1")
                        End Select
                    End If


                    ' alpha_1 comes from the front depth and wave length, alpha_2 from the far
                    ' depth, Hinc and the water-to-surface depth, and alpha_3 from the front depth
                    ' and d. alpha_2 is the default coefficient for the second term of p1.
                    Dim goda_alpha_1 As Double = Goda_a1(d_front, L, MyXML)
                    Dim goda_alpha_2 As Double = Goda_a2(D_surface_far, Hinc, d_sur_smaller_EL, MyXML)
                    Dim goda_alpha_3 As Double = Goda_a3(d_front, deltaEL, L, MyXML)

                    Dim d_use As Double = goda_alpha_2
                    ' The modified method uses berm width and depth ratios to build an impulsive
                    ' coefficient and keeps the larger of it and alpha_2. For example, alpha_2 =
                    ' 0.30 against an impulsive 0.45 gives d_use = 0.45, which raises p1.
                    If MyDesignMethod = 7 Then
                        Dim Bw As Double = Return_BermWidthTop(MyN,
                                            ST, SIDE, FT.CenterX)
                        Dim HOR_ALPHA_i0_1 As Double
                        Dim HOR_ALPHA_i0_2 As Double
                        Dim goda_alpha_i2 As Double
                        Dim d11 As Double
                        Dim d1 As Double
                        Dim d22 As Double
                        HOR_ALPHA_i0_1 = Takahashi_alpha_i0(Hinc, d)
                        d11 = Takahashi_d11(Bw, L, D_surface_far, d)
                        d1 = Takahashi_d1(d11)
                        d22 = Takahashi_d22(Bw, L, D_surface_far, d)
                        HOR_ALPHA_i0_2 = Takahashi_alpha_i0(D_surface_far, d)
                        goda_alpha_i2 = Takahash_alpha_i1(HOR_ALPHA_i0_2, d1) * HOR_ALPHA_i0_1
                        d_use = Math.Max(goda_alpha_2, goda_alpha_i2)
                    End If

                    Dim p1 As Double = Goda_p1(beta_R, Lamda_1, goda_alpha_1, Lamda_2, d_use, Hinc, WATER_DENSITY)
                    ' The bottom pressure is alpha_3 × p1, and it becomes p2_bot below.
                    Dim po As Double = goda_alpha_3 * p1

                    If Not MyXML Is Nothing Then MyXML.Add_TwoParameterMultiply("p", "o", GREEK_ALPHA, "3", "p", "1", Math.Round(po, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)
                    ' The height ho is solved with the class's DesignMethod property, not the
                    ' local MyDesignMethod. For method 9 the two can differ.
                    Dim EL_3_solve As Double = Return_ho(DesignMethod, Hinc, D_surface_far, H,
                                     L, MyXML, d, DS.ProjectInfo)
                    ' p3 at the low-wave level and the seaward bottom pressure both depend on
                    ' PYSEA, so the seaward method chosen above changes these values.
                    p3_lowWave = SainFlou_p3(WATER_DENSITY, EL_3_solve, Hinc, PYSEA, MyXML, DS.ProjectInfo, "o")
                    p2_bot = po
                    p2_seaward = SailFlou_p2bot_seaward(WATER_DENSITY, po, Hinc, d, L, PYSEA, MyXML, DS.ProjectInfo, "d")

                    ' Example: ELW = 5, nStar = 3, Hinc = 2 and ho = 0.4 give EL_TOP = 8, EL_MAX =
                    ' 5.4 and EL_3 = 3.4.
                    p1_max = p1
                    EL_TOP = ELW + nStar
                    EL_MAX = ELW + EL_3_solve
                    EL_3 = ELW - Hinc + EL_3_solve
                    ' Example: beta = 0 makes 0.5(1 + cos) equal 1. Then Lamda_3 = 1, alpha_1 =
                    ' 0.8, alpha_3 = 0.9, factor = 10 and Hinc = 2 give pu_base = 14.4.
                    pu_base = 0.5 * (1 + Math.Cos(beta_R)) * Lamda_3 * goda_alpha_1 * goda_alpha_3 * WATER_DENSITY * Hinc
                    pu_base_seaward = p2_seaward

                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleEqual("p", "2.bot", Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure")
                        MyXML.Add_SimpleEqual("p", "1.max", Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " max pressure")

                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water",
                                  "n", "*", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water",
                                  "h", "o", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_ThreeParameterMerge("EL", "3", "EL", "water", "", "-", "", "h", "d", "",
                                                      "+", "h", "o", "",
                                                      "", Math.Round(EL_3, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_ThreeParameterMerge("p", "u.base",
                                                      "0.5 cos(" & GREEK_BETA & ") " & GREEK_Lamda, "3",
                                      "", "",
                                       "", GREEK_ALPHA & "1 " & GREEK_ALPHA & "3 pg", "water", "",
                                      "", "H", "d",
                                      "", "",
                                       Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)
                        MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot.seaward",
                                    Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1),
                                            DS.ProjectInfo.UnitS & " bottom pressure seaward")

                    Else


                    End If

                Case 8
                    'SELECTED SAIN FLOW FOR SEAWARD  SIDE
                    'SELECTED ALSOP FOR LANDWARD SIDE
                    If Not MyXML Is Nothing Then MyXML.Add_SimpleText("Calculate wave pressures with Allsop towards wall and SainFlou for seaward:")

                    ' SetSainFlouValues runs first, so outputs not reassigned below (p3_lowWave,
                    ' EL_3, ELBOT, p2_seaward) keep what it left. Only the landward pressures and
                    ' elevations are replaced by the Allsop values.
                    SetSainFlouValues(WATER_DENSITY, ST, DS, MyN, FT, L, ELW, d,
                                      EL_TOP, EL_MAX, ELBOT, p1_max, p2_bot, p3_lowWave,
                                      EL_3, MyXML, PYSEA, p2_seaward, PTS)

                    Dim SURFACE_SLOPE As Double
                    ' The slope is the absolute rise over run of the first two stations (SIDE <=
                    ' 0) or the last two stations otherwise. The surface therefore needs at least
                    ' two stations, with distinct X values.
                    If SIDE <= 0 Then
                        SURFACE_SLOPE = Math.Abs(ST.LeftSurface(1).Y - ST.LeftSurface(0).Y) / (ST.LeftSurface(1).X - ST.LeftSurface(0).X)
                    Else
                        Dim nstations As Integer = ST.LeftSurface.GetUpperBound(0)
                        SURFACE_SLOPE = Math.Abs(ST.LeftSurface(nstations).Y - ST.LeftSurface(nstations - 1).Y) / (ST.LeftSurface(nstations).X - ST.LeftSurface(nstations - 1).X)
                    End If
                    If Not MyXML Is Nothing Then MyXML.Add_SimpleEqual("Slope", "surface", Math.Round(SURFACE_SLOPE, 3), " (i.e. Delta EL/Delta X ratio)")

                    ' A_Coef is the total horizontal wave load, built from the slope, the pressure
                    ' factor, Hsi and d.
                    Dim A_Coef As Double = Qwh_Allsop(SURFACE_SLOPE, WATER_DENSITY, Hsi, d, MyXML)

                    Dim Hinc As Double = Return_Hinc(MyXML, DS.ProjectInfo)
                    Dim NSTAR As Double = Goda_nStar(beta_R, Goda_l1, Hinc, MyXML)

                    ' The total load is spread over an effective height of 0.5 nStar + 0.725 d.
                    ' For example, a load of 50 with nStar = 2 and d = 3 gives 50 / 3.175 ≈ 15.75,
                    ' and then p2_bot = 0.45 × 15.75 ≈ 7.09.
                    p1_max = A_Coef / (0.5 * NSTAR + 0.725 * d)
                    EL_TOP = ELW + NSTAR
                    EL_MAX = ELW

                    p2_bot = 0.45 * p1_max
                    pu_base = p2_bot
                    pu_base_seaward = p2_seaward

                    If Not MyXML Is Nothing Then
                        MyXML.Add_FractionOneByTwo("p", "1.max", "Q", "wh", "",
                                                   "0.5 n", "*", "",
                                               " + 0.725 d", "water", "",
                                               Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " max pressure")

                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water",
                                      "n", "*", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water",
                                      "0", "", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterMultiply("p", "2.bot", "0.45", "", "p", "1.max",
                                       Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1),
                                               DS.ProjectInfo.UnitS & " bottom pressure")
                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot",
                                         Math.Round(pu_base, DS.ProjectInfo.RoundF + 1),
                                         DS.ProjectInfo.UnitS & " base pressure")
                        MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot.seaward",
                                     Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1),
                                             DS.ProjectInfo.UnitS & " base pressure seaward")

                    Else


                    End If


                Case 10
                    If Not MyXML Is Nothing Then MyXML.Add_SimpleText("Calculate impact wave pressures with Cuomo 2010 towards wall, no seaward pressures:")
                    ' SetSainFlouValues runs before the applicability checks. If a check exits
                    ' early, the outputs keep the SainFlou results, and the final seaward uplift
                    ' steps are skipped.
                    SetSainFlouValues(WATER_DENSITY, ST, DS, MyN, FT, L, ELW, d,
                                      EL_TOP, EL_MAX, ELBOT, p1_max, p2_bot, p3_lowWave,
                                       EL_3, MyXML, PYSEA, p2_seaward, PTS)

                    Dim d_max As Double = 1.3
                    Dim d_min As Double = 0.5
                    ' The limits are in metres; for English units they are converted to feet,
                    ' about 4.27 and 1.64. Both bounds are strict, so d = 1.3 m exactly aborts.
                    If DS.ProjectInfo.UnitSystem = eUnitSystem.English Then
                        d_max = d_max * 3.280839895013123
                        d_min = d_min * 3.280839895013123
                    End If
                    If d >= d_max Or d <= d_min Then
                        If Not MyXML Is Nothing Then
                            MyXML.Add_SimpleEqual("d", "water", Math.Round(d, 3), DS.ProjectInfo.UnitL)
                            MyXML.Add_SimpleText("Cuomo method is applicable for water depths between 1.3 and 0.5m depth. Method aborted")
                        End If
                        Exit Sub
                    End If

                    If Not MyXML Is Nothing Then MyXML.Add_SimpleEqual("T", "avg", Math.Round(Tavg, 3), " sec, average wave period")

                    ' The period check is also strict at both ends, so Tavg values of exactly 2 or
                    ' 3.7 abort the method.
                    If Tavg <= 2 Or Tavg >= 3.7 Then
                        If Not MyXML Is Nothing Then
                            MyXML.Add_SimpleText("Cuomo method is applicable for average wave periods between 2 and 3.7 seconds. Method aborted")
                        End If
                        Exit Sub
                    End If
                    ' This uses the class's Me.L rather than the local L from ReturnWaveLength.
                    Dim HMO_STEEP As Double = Me.L / (2 * Math.PI) * Math.Atan(Hmo / (0.14 * Me.L))
                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleEqual("H", "mo", Math.Round(HMO_STEEP, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_OneParameterMergeTwoParameterFraction("h", "b", "L", "wave", "/(2" & GREEK_PI & ") + ATAN", "H", "mo", "0.14 L", "wave", Math.Round(HMO_STEEP, 3), DS.ProjectInfo.UnitL)
                    End If
                    Dim QWH_L As Double = Qwh_Cuomo_2010(WATER_DENSITY, HMO_STEEP, d, Hmo, Me.L, Cr, MyXML)
                    ' The force arm reduces to 0.78 Hmo + 0.34 d. For example, Hmo = 0.5 and d =
                    ' 1.0 give an arm of 0.73, and the moment is arm × load. p2_L = 1.5 Hmo is a
                    ' height, used below as the wave-top offset above ELW.
                    Dim HO_MO As Double = d * (0.78 * Hmo / d + 0.34)
                    Dim p2_L As Double = 1.5 * Hmo
                    Dim M_BASE As Double = HO_MO * QWH_L
                    p2_bot = Hmo * WATER_DENSITY
                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleEqual("L", "arm", "d.water (0.78 Hmo / d.water + 0.34)= " & Math.Round(HO_MO, 3), DS.ProjectInfo.UnitL & " force location arm")
                        MyXML.Add_TwoParameterMultiply("n", "*", "1.5", "", "H", "mo", Math.Round(p2_L, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterMultiply("M", "total", "L", "arm", "Q", "wh", Math.Round(M_BASE, 3), DS.ProjectInfo.UnitM)
                        MyXML.Add_TwoParameterMultiply("p", "2.bot", "H", "mo", "g", "water",
                                       Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1),
                                               DS.ProjectInfo.UnitS & " bottom pressure")
                    End If

                    Dim H1 As Double = d + 0.2 * Hmo
                    ' The solver gets the arm, Hmo, total load, moment, pressure height H1 = d +
                    ' 0.2 Hmo and the top height, and p1_max is read back afterwards. The report
                    ' line below describes p1_max as the peak of a trapezoid that matches the load
                    ' and its arm.
                    LinearSolver.loadReturn(HO_MO, Hmo, QWH_L, M_BASE, H1, p2_L, p1_max)
                    EL_TOP = ELW + p2_L
                    EL_MAX = ELW + 0.2 * Hmo

                    pu_base = p2_bot

                    If Not MyXML Is Nothing Then
                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water",
                                  "n", "*", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water",
                                  "0.2 H", "mo", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_SimpleEqual("p", "1.max", Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " from integrating trapezoidal pressures to give Qwh total load and force location")

                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot",
                                       Math.Round(pu_base, DS.ProjectInfo.RoundF + 1),
                                               DS.ProjectInfo.UnitS & " base pressure")
                    Else


                    End If

                Case 11
                    'ASCE 7-16
                    EL_TOP = ELW + 1.2 * d
                    EL_MAX = ELW
                    Dim Cp As Double = ReturnCP_ASCE7()
                    ' Example: d = 2, Cp = 2.8 and factor = 10 give p1_max = 4.0 × 2 × 10 = 80 and
                    ' p2_bot = 24.
                    p1_max = (1.2 + Cp) * d * WATER_DENSITY
                    p2_bot = 1.2 * d * WATER_DENSITY
                    pu_base = p2_bot

                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleText("Calculate wave pressures ASCE 7-16 approach:")


                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water",
                                  "1.2 d", "water", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water",
                                  " ", " ", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_SimpleEqual("C", "p", Math.Round(Cp, 3), " According to ASCE 7-16 Risk category")

                        MyXML.Add_ThreeParameterMerge("p", "1.max", "(1.2 + C", "p", "", ") (",
                                                      "", "d", "water", "", "", "g", "water",
                                                      "",
                                                      ")", Math.Round(p1_max, DS.ProjectInfo.RoundF + 1),
                                                      DS.ProjectInfo.UnitS)
                        MyXML.Add_TwoParameterMultiply("p", "2.bot", "1.2 d", "water", "g", "water",
                                       Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1),
                                               DS.ProjectInfo.UnitS & " bottom pressure")

                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot",
                                         Math.Round(pu_base, DS.ProjectInfo.RoundF + 1),
                                         DS.ProjectInfo.UnitS & " base pressure")


                    Else


                    End If
                Case 12
                    'ASCE 7-22
                    If Not MyXML Is Nothing Then MyXML.Add_SimpleText("Calculate wave pressures ASCE 7-22 Addendum 2 approach:")
                    Dim Hinc As Double = Return_Hinc(MyXML, DS.ProjectInfo)
                    EL_TOP = ELW + Hinc
                    EL_MAX = ELW
                    ' Cp is only written to the report in this case; the pressures below do not
                    ' use it.
                    Dim Cp As Double = ReturnCP_ASCE7()

                    Dim L_READ As Double = Me.L 'wavelength
                    ' The stored wave length Me.L is used unless it is zero or a wave length
                    ' method is selected. Otherwise the length is computed from d and Tp.
                    If L_READ = 0 Or WaveLengthMethod > 0 Then
                        L_READ = WaveLength_ASCE7_22(DS.ProjectInfo, d, Tp)
                    End If
                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleEqual("H", "mo", 0, " user must specify water elevations in program")
                    End If

                    Dim B_breaking As Double = 0 'breaking calc alpha star area has not been implemented we shall just input 0.8 if it is breaking waves
                    ' The breaking term adds 0.8 to the p1_max coefficient for breaking waves and
                    ' 0 otherwise.
                    If isASCEbreakingWave Then
                        B_breaking = 0.8
                        If Not MyXML Is Nothing Then MyXML.Add_SimpleEqual(GREEK_ALPHA, "*", 0.8, " for breaking waves")
                    Else
                        If Not MyXML Is Nothing Then MyXML.Add_SimpleEqual(GREEK_ALPHA, "*", 0, " for nonbreaking waves")
                    End If

                    ' With k = 4πd/L, the coefficient is 0.6 + 0.5 (k / sinh k)² + the breaking
                    ' term. In deep water k is large, so the middle term fades and p1_max
                    ' approaches 0.6 Hs × factor. As k approaches 0, k / sinh k approaches 1 and
                    ' the coefficient approaches 1.1.
                    p1_max = (0.6 + 0.5 * (4 * Math.PI * d / L_READ / GeometryHelpers.sinh(4 * Math.PI * d / L_READ)) ^ 2 + B_breaking) * Hs * WATER_DENSITY
                    ' The bottom pressure decays by cosh(2πd/L). For example, 2πd/L = 1 divides
                    ' p1_max by about 1.543.
                    p2_bot = p1_max / Math.Cosh(2 * Math.PI * d / L_READ)
                    pu_base = p2_bot

                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleText("Calculate wave pressures ASCE 7-22 Addendum 2:")
                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water",
                                  "n", "*", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water",
                                  "0.2 H", "mo", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_SimpleEqual("C", "p", Math.Round(Cp, 3), " According to ASCE 7-16 Risk category")
                        MyXML.Add_SimpleEqual("L", "wave", Math.Round(L_READ, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_SimpleEqual("p", "1.max",
                                              "(0.6 + 0.5 ((4 " & GREEK_PI &
                                              "  d.water/Lwave) / (sinh(4 " & GREEK_PI &
                                              " d.water/Lwave)))^2 + a*) Hs  gwater =" & Math.Round(p1_max, DS.ProjectInfo.RoundF + 1),
                                              DS.ProjectInfo.UnitS & " EQ. 5.4-9")
                        MyXML.Add_FractionOneByTwo("p", "2.bot", "p", "1.max", "",
                                                   "cosh(2 " & GREEK_PI & " d", "water", "",
                                               "/Lwave)", "", "",
                                                   Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1),
                                                   DS.ProjectInfo.UnitS & " EQ. 5.4-11")
                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot",
                                         Math.Round(pu_base, DS.ProjectInfo.RoundF + 1),
                                         DS.ProjectInfo.UnitS & " base pressure")

                    Else


                    End If
                ' This branch covers every method not listed above, including a negative result
                ' from PROVERBS_METHOD. The base uplifts are set equal to the SainFlou bottom
                ' pressures.
                Case Else
                    If Not MyXML Is Nothing Then MyXML.Add_SimpleText("Calculate wave pressures with SainFlou approach:")
                    SetSainFlouValues(WATER_DENSITY, ST, DS, MyN, FT, L, ELW, d, EL_TOP, EL_MAX, ELBOT,
                                      p1_max, p2_bot,
                                      p3_lowWave, EL_3, MyXML, PYSEA, p2_seaward, PTS)

                    pu_base = p2_bot
                    pu_base_seaward = p2_seaward

                    If Not MyXML Is Nothing Then
                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot",
                                       Math.Round(pu_base, DS.ProjectInfo.RoundF + 1),
                                               DS.ProjectInfo.UnitS & " base pressure")

                        MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot.seaward",
                                     Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1),
                                             DS.ProjectInfo.UnitS & " base pressure seaward")
                    End If
            End Select
            ' The user setting replaces the seaward uplift with the landward bottom pressure. It
            ' runs before the scaling below, so the factor also applies to the replaced value.
            If LowWaveBaseUplift_UseLandwardValue = True Then
                pu_base_seaward = p2_bot
                If Not MyXML Is Nothing Then
                    MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot",
                                     Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1),
                                             DS.ProjectInfo.UnitS & " use landward value per user selection")

                End If
            End If
            ' Example: a seaward uplift of 12 with factor 0.8 becomes 9.6. The report line is
            ' written only when MyXML is supplied.
            If UseLowWaveAdjustment = True Then
                ' The scaling multiplies whatever the seaward uplift holds at this point. In cases
                ' 10, 11 and 12 that is the caller's incoming value, unless the landward override
                ' above replaced it.
                pu_base_seaward = pu_base_seaward * lowWaveAdjust
                If Not MyXML Is Nothing Then
                    MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", Math.Round(lowWaveAdjust, 3), "", "p", "u.base.seaward",
                               Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1),
                       DS.ProjectInfo.UnitS & " base pressure for seaward adjusted times user factor.")
                End If
            End If

        End Sub
    End Class
End Module
