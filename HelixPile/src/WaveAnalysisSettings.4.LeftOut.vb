' Works out the wave pressure values at one pile for one stage, returning every result through
' ByRef arguments and, when a FractionBuilder is given, writing each step as a report line. The
' water depth, the unit-weight product p, the wall angle in radians and the wave length are worked
' out once before branching on the design method. Method 9 is first swapped for the method
' PROVERBS_METHOD returns. Goda, Allsop, Cuomo, ASCE 7-16, ASCE 7-22 or SainFlou branches then set
' the top and peak elevations, the peak, bottom and base pressures. After the Select, two optional
' user switches can override or scale the seaward base uplift.
Partial Module MOD_WavePressures
#Region "Wave Pressures Calculations"
    Partial Public Class WaveAnalysisSettings

        Public Sub GenerateWavePressureBaseValues(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection,
                                      ByRef HP As MOD_Helical.Helical_Pile,
                                      ByRef ELW As Double, ByRef EL_SUR As Double,
                                       ByRef MyXML As FormulaFormatting.FractionBuilder,
                                       ByRef SIDE As Integer,
                                       ByRef EL_TOP As Double, ByRef EL_MAX As Double,
                                       ByRef ELBOT As Double, ByRef p1_max As Double,
                                       ByRef p2_bot As Double, ByRef p3_lowWave As Double, ByRef EL_3 As Double,
                                       MyDesignMethod As Integer, ByRef p2_seaward As Double,
                                       ByRef pu_base As Double, ByRef pu_base_seaward As Double)
            'Assume uplift/sliding load is based in center of base so distances h and d are un-needed

            If MyDesignMethod = 0 Then
                ' Method 0 returns with every ByRef output untouched, and it also skips the
                ' seaward uplift adjustments at the end of the method.
                Exit Sub
            End If
            'Input values

            Dim MyStage As StageListHelpers.StageSettings = DS.Stages(MyN)
            ' The list holds only the pile's own point. It is the Surface passed to
            ' PROVERBS_METHOD and SetSainFlouValues, and the first point used to place the seaward
            ' sample points below.
            Dim Surface As New List(Of SlabReinforcement.SlabPoint)
            Surface.Add(New SlabReinforcement.SlabPoint With {.X = HP.X, .Y = HP.Y, .Z = HP.Z})

            ' ELBOT is overwritten with the seabed elevation under the pile, so its incoming value
            ' is ignored; d on the next line is measured from here.
            Dim Y_BOT As Double = ModMain.Y_Surface(MyN, Surface(0).X, DS.Stages(MyN))
            ELBOT = Y_BOT 'Sea floor elevation at seaward distance
            Dim d As Double = ELW - ELBOT 'DEPTH OF WATER
            ' Every pressure formula below is linear in p, so doubling p doubles all returned
            ' pressures.
            Dim p As Double = DS.Water.Height * DS.ProjectInfo.ConvG  'water unit weight
            Dim OMEGA As Double = ToRadians(BETA)  'returns wall angle in radian
            ' WaveLen feeds the Goda and SainFlou branches; the Cuomo branch uses L directly and
            ' the ASCE 7-22 branch uses L or its own computed length.
            Dim WaveLen As Double = ReturnWaveLength(WaveLengthMethod, DS.ProjectInfo, MyXML)
            'in the event proverbs is used -reset design method
            Dim Method_Seaward As Integer = DesignMethod_Seaward

            ' PROVERBS_METHOD picks the working method. A negative result shows the warning but
            ' does not stop the run: no Case matches a negative value, so it falls to Case Else
            ' and uses SainFlou.
            If MyDesignMethod = 9 Then
                MyDesignMethod = PROVERBS_METHOD(MyN, DS, Nothing, ELW, EL_SUR, MyXML, SIDE, Surface)
                ' After a PROVERBS choice the seaward method is forced to 1 instead of the stored
                ' DesignMethod_Seaward, and this value is what the SainFlou seaward routines
                ' receive.
                Method_Seaward = 1
                If MyDesignMethod < 0 Then
                    MsgBox("Wave methods/conditions not applicable", vbOKOnly, MyProgName & ":  Warning")
                End If
            End If

            If Not MyXML Is Nothing Then
                MyXML.Add_SimpleEqual(GREEK_BETA, "", System.Math.Round(BETA, 3), " deg wall angle")
                MyXML.Add_SimpleEqual("d", "water", System.Math.Round(d, 3), DS.ProjectInfo.UnitL)
            End If
            Select Case MyDesignMethod
                Case 6, 7 'Goda gets pressures from Hinc and Hmax at surface: Seaward at x = 2.5 L wave length
                    'refer to "Wave Force On CRIPPLE WALL" SponsoredTesting 7 July 2016.doc

                    'Set initial Goda lamda values
                    Select Case MyDesignMethod
                        Case 6
                            MyXML.Add_SimpleText("Calculate wave pressures with Goda method:")
                        Case 7
                            MyXML.Add_SimpleText("Calculate wave pressures with modified Goda method:")
                    End Select

                    ' Hinc is the wave height that all Goda pressures, nSTAR, EL_3 and pu_base
                    ' below scale with.
                    Dim Hinc As Double = Return_Hinc(MyXML, DS.ProjectInfo) 'This sets the account for Hinc (=H99*(0.85+0.3
                    Dim LAMDA1 As Double = Goda_l1
                    Dim LAMDA2 As Double = Goda_l2
                    Dim LAMDA3 As Double = Goda_l3
                    MyXML.Add_SimpleText("Set initial Goda lamda values.")
                    MyXML.Add_SimpleEqual(GREEK_Lamda, "1", LAMDA1, " ")
                    MyXML.Add_SimpleEqual(GREEK_Lamda, "2", LAMDA2, " ")
                    MyXML.Add_SimpleEqual(GREEK_Lamda, "3", LAMDA3, " ")

                    ' nSTAR is computed with the initial LAMDA1, before any rubble mound change,
                    ' so EL_TOP is not affected by that adjustment.
                    Dim nSTAR As Double = Goda_nStar(OMEGA, LAMDA1, Hinc, MyXML)
                    'Horizontal distance from point #i to offshore still water level
                    Dim lamdaHs As Double = 2.5 'distance seaward is 2.5 L
                    Dim lamdaHs_base As Double = 5 'distance seaward is 5hs
                    Dim SWLdist As Double = ELW - EL_SUR 'SWL above surface at wall 
                    Dim dWall As Double = d 'ELW - Y_BOT at wall
                    ' i is the last index of the stage's left surface profile and bounds xfar on
                    ' the positive side.
                    Dim i As Integer = MyStage.LeftSurface.GetUpperBound(0)
                    Dim xfar As Double
                    Dim xFront As Double
                    Dim ti As Integer
                    ' SIDE = -1 looks toward smaller X and any other value toward larger X. Both
                    ' branches read the single point in Surface, because Count - 1 is 0. Example:
                    ' pile at X = 10, WaveLen = 20, left edge at -30, Hs = 2 gives xfar = 10 - 50
                    ' = -40, clamped to -30, then xFront = -30 - 10 = -40.
                    If SIDE = -1 Then
                        ti = 0
                        xfar = Surface(ti).X
                        xFront = xfar
                        xfar = xfar - lamdaHs * WaveLen
                        ' Clamping keeps xfar on the stage profile so that Y_Surface is sampled
                        ' inside it; xFront is taken from the clamped xfar, not from the pile.
                        xfar = System.Math.Max(xfar, MyStage.LeftSurface(0).X)
                        xFront = xfar - lamdaHs_base * Hs
                    Else
                        ti = Surface.Count - 1
                        xfar = Surface(ti).X
                        xFront = xfar
                        xfar = xfar + lamdaHs * WaveLen
                        xfar = System.Math.Min(xfar, MyStage.LeftSurface(i).X)
                        xFront = xfar + lamdaHs_base * Hs
                    End If
                    MyXML.Add_SimpleEqual("x", "far", System.Math.Round(xfar, 3), DS.ProjectInfo.UnitL & " at far distance (2.5 times wave length)")
                    MyXML.Add_SimpleEqual("x", "front", System.Math.Round(xFront, 3), DS.ProjectInfo.UnitL & " at front berm if present (5 times wave length)")
                    Dim Yfar As Double = ModMain.Y_Surface(MyN, xfar, DS)
                    MyXML.Add_SimpleEqual("EL", "ground.far", System.Math.Round(Yfar, 3), DS.ProjectInfo.UnitL & " at xfar")
                    Dim di As Double = d
                    ' di replaces the wall depth with the depth at xfar, and it drives alpha2, the
                    ' rubble mound LAMDA1 and ho.
                    di = ELW - Yfar 'depth at wave slope versus ELw - y-position (normal elevation)
                    Dim Y_BOT_front As Double = ModMain.Y_Surface(MyN, xFront, DS)  'EL of sea bottom at front position
                    ' ELbot_front is the depth of still water over the seabed at xFront, and it is
                    ' the depth used by alpha1 and alpha3.
                    Dim ELbot_front As Double = ELW - Y_BOT_front 'Height of SWL above wall bottom
                    MyXML.Add_TwoParameterSubtract("h", "b", "EL", "w", "EL", "ground.far", System.Math.Round(di, 3), DS.ProjectInfo.UnitL & " at xfar")
                    'Adjust Goda lamda values for Rubble mount
                    If (EL_SUR > ELW) And (ELW > Yfar) Then
                        Select Case RubbleMoundReductions
                            Case 1
                                'Adjust Goda lamda values for Rubble mount according to Takasashi 1990
                                '22.4 Estimation of Water Pressures, Port and Harbour Construction Vol.1
                                MyXML.Add_SimpleText("Modify Goda lamda values for Rubble mount according to Takasashi 1990:")
                                ' LAMDA3 takes the stored Goda_l1, not the local LAMDA1, so it
                                ' keeps the initial value even though LAMDA1 has just been
                                ' replaced.
                                LAMDA1 = RoubleMount_Lamda1_Takahashi(Hinc, di, MyXML) : LAMDA3 = Goda_l1
                                LAMDA2 = RoubleMount_Lamda2_Takahashi()
                                MyXML.Add_SimpleEqual(GREEK_Lamda, "1", LAMDA1, " ")
                                MyXML.Add_SimpleEqual(GREEK_Lamda, "2", LAMDA2, " set to zero for method")
                                MyXML.Add_SimpleEqual(GREEK_Lamda, "3", LAMDA3, " set to initial lamda 1")
                        End Select
                    End If

                    Dim alpha1 As Double = Goda_a1(ELbot_front, WaveLen, MyXML)
                    Dim alpha2 As Double = Goda_a2(di, Hinc, SWLdist, MyXML)
                    Dim alpha3 As Double = Goda_a3(ELbot_front, dWall, WaveLen, MyXML)

                    ' alpha2P starts as the plain Goda alpha2 and changes only for method 7.
                    Dim alpha2P As Double = alpha2
                    ' For modified Goda the Takahashi coefficient is the product of two factors.
                    ' Max keeps alpha2P from ever falling below the plain alpha2, so the modified
                    ' method cannot give a smaller peak pressure than plain Goda.
                    If MyDesignMethod = 7 Then
                        Dim B As Double = Return_BermWidthTop(MyN, MyStage, SIDE, HP.X)
                        Dim alphaIO As Double = Takahashi_alpha_i0(Hinc, d)
                        Dim D11 As Double = Takahashi_d11(B, WaveLen, di, d)
                        Dim D1 = Takahashi_d1(D11)
                        Takahashi_d22(B, WaveLen, di, d)
                        Dim alpha_i0 = Takahashi_alpha_i0(di, d)
                        Dim alpha_i2P = Takahash_alpha_i1(alpha_i0, D1)
                        alpha2P = alpha_i2P * alphaIO
                        alpha2P = System.Math.Max(alpha2, alpha2P)
                    End If


                    ' pBot is the peak pressure, and pTop is that peak scaled by alpha3. Both feed
                    ' p1_max and p2_bot below, and alpha3 also feeds pu_base.
                    Dim pBot As Double = Goda_p1(OMEGA, LAMDA1, alpha1, LAMDA2, alpha2P, Hinc, p)
                    Dim pTop As Double = alpha3 * pBot

                    If Not MyXML Is Nothing Then
                        MyXML.Add_TwoParameterMultiply("p", "o", GREEK_ALPHA, "3", "p", "1",
                                                       System.Math.Round(pTop, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)
                    End If

                    ' ho sets EL_MAX and EL_3 and is passed to the SainFlou p3 routine for the
                    ' low-wave pressure.
                    Dim ho = Return_ho(DesignMethod, Hinc, di, H, WaveLen, MyXML, d, DS.ProjectInfo)
                    '23 December 2016, sign of uplift pressure below EL SWL is negative by current convention. Must match current signed convention
                    Dim pU1 As Double = SainFlou_p3(p, ho, Hinc, Method_Seaward, MyXML, DS.ProjectInfo, "o")
                    ' In the Goda branch, p3_lowWave comes from the SainFlou routine, while p2_bot
                    ' reuses the alpha3-scaled Goda pressure.
                    p3_lowWave = pU1
                    Dim pU2 As Double = pTop
                    p2_bot = pU2

                    p2_seaward = SailFlou_p2bot_seaward(p, pU2,
                                                        Hinc, d, WaveLen, Method_Seaward, MyXML, DS.ProjectInfo, "d")

                    p1_max = pBot
                    ' Example: ELW = 5, nSTAR = 3, ho = 0.4 and Hinc = 2 give EL_TOP = 8, EL_MAX =
                    ' 5.4 and EL_3 = 5 - 2 + 0.4 = 3.4.
                    EL_TOP = ELW + nSTAR
                    EL_MAX = ELW + ho
                    EL_3 = ELW - Hinc + ho
                    ' A vertical wall (OMEGA = 0) makes the leading factor 0.5 * (1 + 1) = 1, so
                    ' pu_base = LAMDA3 * alpha1 * alpha3 * p * Hinc; a sloped wall lowers it.
                    pu_base = 0.5 * (1 + System.Math.Cos(OMEGA)) * LAMDA3 * alpha1 * alpha3 * p * Hinc
                    pu_base_seaward = p2_seaward
                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleEqual("p", "2.bot", System.Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure")
                        MyXML.Add_SimpleEqual("p", "1.max", System.Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " max pressure")
                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "n", "*", System.Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", "h", "o", System.Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_ThreeParameterMerge("EL", "3", "EL", "water", "", "-", "", "h", "d", "", "+", "h", "o", "", "", System.Math.Round(EL_3, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_ThreeParameterMerge("p", "u.base", "0.5 cos(" + GREEK_BETA + ") " + GREEK_Lamda,
                                                      "3", "", "", "", GREEK_ALPHA + "1 " + GREEK_ALPHA + "3 pg",
                                                      "water", "", "", "H", "d", "", "", System.Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)
                        MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot.seaward", System.Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure seaward")

                    End If
                Case 8 'Allsop towards wall, SainFlou seaward


                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleText("Calculate wave pressures with Allsop towards wall and SainFlou for seaward:")
                    End If
                    ' SetSainFlouValues is called first so that p2_seaward, p3_lowWave, EL_3 and
                    ' the other outputs hold SainFlou values. The lines after it replace p1_max,
                    ' p2_bot, EL_TOP and EL_MAX with Allsop values.
                    SetSainFlouValues(p,
                                      MyStage, DS, MyN, Nothing, WaveLen, ELW, d,
                                      EL_TOP, EL_MAX, ELBOT, p1_max, p2_bot, p3_lowWave, EL_3, MyXML, Method_Seaward,
                                      p2_seaward, Surface)
                    Dim slope As Double
                    ' The slope is the absolute rise over the signed run of the first two profile
                    ' points for SIDE <= 0, or of the last two otherwise, so the profile needs at
                    ' least two points. Example: points (0, 0) and (10, -2) give 0.2.
                    If SIDE <= 0 Then
                        slope = (System.Math.Abs((MyStage.LeftSurface(1).Y) - MyStage.LeftSurface(0).Y)) / (MyStage.LeftSurface(1).X - MyStage.LeftSurface(0).X)
                    Else
                        Dim iU As Integer = MyStage.LeftSurface.GetUpperBound(0)
                        slope = (System.Math.Abs((MyStage.LeftSurface(iU).Y) - MyStage.LeftSurface(iU - 1).Y)) / (MyStage.LeftSurface(iU).X - MyStage.LeftSurface(iU - 1).X)
                    End If
                    MyXML.Add_SimpleEqual("Slope", "surface", System.Math.Round(slope, 3), " (i.e. Delta EL/Delta X ratio)")

                    Dim F As Double = Qwh_Allsop(slope, p, Hsi, d, MyXML)

                    '******************Pressures 
                    Dim hinc As Double = Return_Hinc(MyXML, DS.ProjectInfo)
                    Dim nSTAR_ALl As Double = Goda_nStar(OMEGA, Goda_l1, hinc, MyXML)
                    'EQ. 5.1-9 MAX PRESSURE p1 Vol. 1
                    p1_max = F / (0.5 * nSTAR_ALl + 0.725 * d)
                    EL_TOP = ELW + nSTAR_ALl 'in line with ELh)
                    ' For Allsop the peak pressure sits at still water level, not above it.
                    EL_MAX = ELW

                    p2_bot = 0.45 * p1_max
                    pu_base = p2_bot
                    pu_base_seaward = p2_seaward

                    If Not MyXML Is Nothing Then
                        MyXML.Add_FractionOneByTwo("p", "1.max", "Q", "wh", "", "0.5 n", "*", "", " + 0.725 d", "water", "", System.Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " max pressure")
                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "n", "*", System.Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", "0", "", System.Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterMultiply("p", "2.bot", "0.45", "", "p", "1.max", System.Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure")
                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot", System.Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")
                        MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot.seaward", System.Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure seaward")
                    End If
                Case 10 'Cuomo 2010 impact pressures


                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleText("Calculate impact wave pressures with Cuomo 2010 towards wall, no seaward pressures:")
                    End If
                    'Use SainFlou equations for p3 and p2 pu_base and pU2_seaward
                    SetSainFlouValues(p,
                                      MyStage, DS, MyN, Nothing, WaveLen, ELW, d,
                                      EL_TOP, EL_MAX, ELBOT, p1_max, p2_bot, p3_lowWave, EL_3, MyXML, Method_Seaward,
                                      p2_seaward, Surface)
                    Dim range1 As Double = 1.3
                    Dim range2 As Double = 0.5
                    ' In English units both depth limits are scaled, giving about 4.265 and 1.640,
                    ' so that d can be compared in the project's length unit.
                    If DS.ProjectInfo.UnitSystem = eUnitSystem.English Then
                        range1 = range1 * 3.280839895013123
                        range2 = range2 * 3.280839895013123
                    End If
                    ' Both ends of the range are excluded. Exit Sub leaves the SainFlou values
                    ' from the call above in place and also skips the seaward uplift adjustments
                    ' after the Select.
                    If (d >= range1) Or (d <= range2) Then
                        If MyXML Is Nothing = False Then
                            MyXML.Add_SimpleEqual("d", "water", System.Math.Round(d, 3), DS.ProjectInfo.UnitL)
                            MyXML.Add_SimpleText("Cuomo method is applicable for water depths between 1.3 and 0.5m depth. Method aborted")
                        End If
                        Exit Sub
                    End If
                    If MyXML Is Nothing = False Then
                        MyXML.Add_SimpleEqual("T", "avg", System.Math.Round(Tavg, 3), " sec, average wave period")
                    End If
                    ''Range for wave period Tavg limits (see "Overtopping_Sperier_Cuomo_Type_Wave_Turbulence.pdf" page 10)
                    If (Tavg <= 2.0) Or (Tavg >= 3.7) Then
                        If MyXML Is Nothing = False Then
                            MyXML.Add_SimpleText("Cuomo method is applicable for average wave periods between 2 and 3.7 seconds. Method aborted")
                        End If
                        Exit Sub
                    End If
                    ' Example: L = 20 and Hmo = 1 give atan(1 / 2.8) = 0.343 rad, so the value is
                    ' 20 / 6.283 * 0.343 = 1.092.
                    Dim Mean_wave_length_Lavg As Double = L / (2 * Math.PI) * System.Math.Atan(Hmo / (0.14 * L))
                    If MyXML Is Nothing = False Then
                        MyXML.Add_SimpleEqual("H", "mo", System.Math.Round(Mean_wave_length_Lavg, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_OneParameterMergeTwoParameterFraction("h", "b", "L", "wave", "/(2" + GREEK_PI + ") + ATAN", "H", "mo", "0.14 L", "wave", System.Math.Round(Mean_wave_length_Lavg, 3), DS.ProjectInfo.UnitL)
                    End If


                    Dim FI As Double = Qwh_Cuomo_2010(p, Mean_wave_length_Lavg, d, Hmo, L, Cr, MyXML)
                    ' This simplifies to 0.78 * Hmo + 0.34 * d. Example: d = 1 and Hmo = 0.5 give
                    ' 0.39 + 0.34 = 0.73.
                    Dim lh = d * (0.78 * Hmo / d + 0.34)
                    Dim Pressure_Location_above_water_Level = 1.5 * Hmo
                    Dim Pressure_Triangle_Area = lh * FI
                    ' In this branch the bottom pressure is the hydrostatic pressure for a depth
                    ' of Hmo, independent of d.
                    p2_bot = Hmo * p
                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleEqual("L", "arm", "d.water (0.78 Hmo / d.water + 0.34)= " & System.Math.Round(lh, 3), DS.ProjectInfo.UnitL & " force location arm")
                        MyXML.Add_TwoParameterMultiply("n", "*", "1.5", "", "H", "mo", System.Math.Round(Pressure_Location_above_water_Level, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterMultiply("M", "total", "L", "arm", "Q", "wh", System.Math.Round(Pressure_Triangle_Area, 3), DS.ProjectInfo.UnitM)
                        MyXML.Add_TwoParameterMultiply("p", "2.bot", "H", "mo", "g", "water", System.Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure")
                    End If
                    'Integrate trapazoidal pressure distribution due to FI Total load located at lh centroid of the trapazoid
                    'Use Pmax for d + 0.2 Hmo
                    LinearSolver.loadReturn(lh, Hmo, FI, Pressure_Triangle_Area, d + 0.2 * Hmo, Pressure_Location_above_water_Level, p1_max)
                    EL_TOP = ELW + Pressure_Location_above_water_Level
                    EL_MAX = ELW + 0.2 * Hmo


                    pu_base = p2_bot 'Set to bottom pressure per Cuomo 2010

                    If Not MyXML Is Nothing Then


                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "n", "*",
                                      System.Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", "0.2 H", "mo",
                                      System.Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_SimpleEqual("p", "1.max", System.Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " from integrating trapezoidal pressures to give Qwh total load and force location")

                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot", System.Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")


                    End If
                Case 11 'Linear trapezoidal

                    ' The linear case needs no wave data. Example: d = 2, p = 10 and CP = 2.8 give
                    ' p1_max = 4.0 * 2 * 10 = 80 and p2_bot = 1.2 * 2 * 10 = 24.
                    EL_TOP = ELW + 1.2 * d
                    EL_MAX = ELW


                    Dim CP As Double = ReturnCP_ASCE7()
                    p1_max = (1.2 + CP) * d * p
                    p2_bot = 1.2 * d * p
                    pu_base = p2_bot
                    If Not MyXML Is Nothing Then


                        MyXML.Add_SimpleText("Calculate wave pressures ASCE 7-16 approach:")


                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "1.2 d", "water",
                                                  System.Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", " ", " ",
                                                  System.Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_SimpleEqual("C", "p", System.Math.Round(CP, 3), " According to ASCE 7-16 Risk category")


                        MyXML.Add_ThreeParameterMerge("p", "1.max", "(1.2 + C", "p", "", ") (", "", "d", "water", "", "", "g", "water", "", ")",
                                                      System.Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)

                        MyXML.Add_TwoParameterMultiply("p", "2.bot", "1.2 d", "water", "g", "water",
                                                       System.Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " bottom pressure")

                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot",
                                                       System.Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")
                    End If
                Case 12 'ASCE 7-22
                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleText("Calculate wave pressures ASCE 7-22 Addendum 2 approach:")
                    End If
                    Dim hinc As Double = Return_Hinc(MyXML, DS.ProjectInfo)
                    EL_TOP = ELW + hinc
                    EL_MAX = ELW
                    Dim CP As Double = ReturnCP_ASCE7()
                    Dim LL As Double = L
                    ' LL falls back to WaveLength_ASCE7_22 when L is zero or any wave-length
                    ' method is selected, so the divisions by LL below do not use a zero L.
                    If (LL = 0) Or (WaveLengthMethod > 0) Then
                        LL = WaveLength_ASCE7_22(DS.ProjectInfo, d, Tp)
                    End If
                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleEqual("H", "mo", "0", " user must specify water elevations in program")
                    End If
                    Dim alphaStar As Double = 0
                    ' alphaStar adds 0.8 to the pressure coefficient only when isASCEbreakingWave
                    ' is set, and adds nothing otherwise.
                    If isASCEbreakingWave = True Then
                        alphaStar = 0.8
                        If Not MyXML Is Nothing Then
                            MyXML.Add_SimpleEqual(GREEK_ALPHA, "*", "0.8", " for breaking waves")
                        End If
                    Else
                        If Not MyXML Is Nothing Then
                            MyXML.Add_SimpleEqual(GREEK_ALPHA, "*", "0", " for nonbreaking waves")
                        End If
                    End If

                    ' Example: d = 2 and LL = 40 give 4 * pi * d / LL = 0.628 and sinh = 0.670.
                    ' The ratio 0.937 squared is 0.879, and half of that is 0.439, so the
                    ' coefficient is 1.039 plus alphaStar, times Hs * p.
                    p1_max = (0.6 + 0.5 * ((4 * Math.PI * d / LL) / (sinh(4 * Math.PI * d / LL))) ^ 2 + alphaStar) * Hs * p 'EQ. 5.4-9 at SWL
                    ' cosh(2 * pi * 2 / 40) = cosh(0.314) = 1.05, so p2_bot is about 95 percent of
                    ' p1_max in that example. The ratio falls as depth grows relative to wave
                    ' length.
                    p2_bot = p1_max / System.Math.Cosh(2 * Math.PI * d / LL)
                    pu_base = p2_bot
                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleText("Calculate wave pressures ASCE 7-22 Addendum 2:")
                        MyXML.Add_TwoParameterAdd("EL", "wave.top", "EL", "water", "n", "*",
                                                   System.Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_TwoParameterAdd("EL", "wave.p.max", "EL", "water", "0.2 H", "mo",
                                       System.Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                        MyXML.Add_SimpleEqual("C", "p", System.Math.Round(CP, 3), " According to ASCE 7-16 Risk category")
                        MyXML.Add_SimpleEqual("L", "wave", System.Math.Round(LL, 3), DS.ProjectInfo.UnitL)

                        MyXML.Add_SimpleEqual("p", "1.max", "(0.6 + 0.5 ((4 " + GREEK_PI + "  d.water/Lwave) / (sinh(4 " + GREEK_PI + " d.water/Lwave)))^2 + a*) Hs  gwater =" & System.Math.Round(p1_max, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " EQ. 5.4-9")
                        MyXML.Add_FractionOneByTwo("p", "2.bot", "p", "1.max", "", "cosh(2 " + GREEK_PI + " d", "water", "", "/Lwave)", "", "", System.Math.Round(p2_bot, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " EQ. 5.4-11")
                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot", System.Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")

                    End If
                Case Else
                    If Not MyXML Is Nothing Then
                        MyXML.Add_SimpleText("Calculate wave pressures with SainFlou approach:")
                    End If
                    ' Every design method not listed above, including a negative PROVERBS result,
                    ' uses SainFlou. The base uplifts then copy the SainFlou bottom pressures on
                    ' each side.
                    SetSainFlouValues(p,
                                  MyStage, DS, MyN, Nothing, WaveLen, ELW, d,
                                  EL_TOP, EL_MAX, ELBOT, p1_max, p2_bot, p3_lowWave, EL_3, MyXML, Method_Seaward,
                                  p2_seaward, Surface)
                    pu_base = p2_bot
                    pu_base_seaward = p2_seaward
                    If Not MyXML Is Nothing Then
                        MyXML.Add_TwoParameterMultiply("p", "u.base", " ", "", "p", "2.bot", System.Math.Round(pu_base, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure")
                        MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot.seaward", System.Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure seaward")
                    End If

            End Select
            ' This override runs before the scaling below, so with both switches on, the result is
            ' p2_bot * lowWaveAdjust. Example: p2_bot = 20 and lowWaveAdjust = 0.5 give 10.
            If LowWaveBaseUplift_UseLandwardValue = True Then
                pu_base_seaward = p2_bot
                If Not MyXML Is Nothing Then
                    MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", " ", "", "p", "2.bot", System.Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " use landward value per user selection")
                End If
            End If
            If UseLowWaveAdjustment = True Then
                pu_base_seaward = pu_base_seaward * lowWaveAdjust
                MyXML.Add_TwoParameterMultiply("p", "u.base.seaward", System.Math.Round(lowWaveAdjust, 3), "", "p", "u.base.seaward", System.Math.Round(pu_base_seaward, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS & " base pressure for seaward adjusted times user factor.")
            End If
        End Sub

    End Class

#End Region


End Module
