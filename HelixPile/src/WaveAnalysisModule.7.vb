Partial Friend Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Computes the wave pressures and plotting elevations for one stage and hands them back
        ''' through ByRef arguments: Zc, h, ZT, p3 and the pressure values ZH, n_, P1top, P1BOTL,
        ''' p3L and P1topL. CalcType selects the method. Each branch fills only some outputs, so any
        ''' output a branch does not touch keeps the caller's value. When rpt is not Nothing, each
        ''' step is also written to that report. CalcType is passed ByVal, so reassigning it here
        ''' never changes the caller's copy.
        ''' </summary>
        Sub GenerateWavePressureBaseValues(ByRef Stage As Integer, ByRef PP As SummaryTableBuilder.DesignSection, ByRef ZWL As MOD_Helical.Helical_Pile, ByRef Z_toe As Double, ByRef Hs As Double, ByRef rpt As FractionBuilder,
                                           ByRef L As Integer, ByRef h As Double,
                                           ByRef ZT As Double, ByRef Zc As Double, ByRef ZH As Double, ByRef n_ As Double, ByRef P1top As Double, ByRef p3 As Double, CalcType As Integer,
                                                     ByRef P1BOTL As Double, ByRef p3L As Double, ByRef P1topL As Double)

            ' A CalcType of zero returns before anything is computed. Every ByRef output,
            ' including Zc, keeps the value the caller passed in.
            If CalcType = 0 Then Exit Sub
            ' XS is the stage's settings object. Its wave settings supply the significant wave
            ' height, and its LeftSurface point array is used to place sample points and to
            ' measure slopes.
            Dim XS As StageSettings = PP.Stages(Stage)
            ' The stage's significant wave height (its wave settings' Hs).
            Dim WaveHeightSignificant As Double = XS.WaveSettings.Hs
            ' The list holds a single point copied from ZWL's coordinates. It is the point form
            ' passed on to PROVERBS_METHOD and SetSainFlouValues.
            Dim ZLs As New List(Of SlabPoint)
            ZLs.Add(New SlabPoint With {.X = ZWL.X, .Y = ZWL.Y, .Z = ZWL.Z})

            ' Zc is the surface elevation at the point's X. It is set before any branch runs, so
            ' every nonzero CalcType writes Zc back, even when a branch later exits early.
            Zc = SurfaceCalculations.Y_SurfaceNoWalls(Stage, ZLs(BinaryResources.GetInt(1)).X, PP.Stages(Stage))

            ' dw is the depth from the toe level down to that surface. For example, Z_toe 5.0 and
            ' Zc -3.0 give dw 8.0. Mammin is the water height times ProjectInfo.Gap, and every
            ' branch below uses it as a pressure multiplier. bet is BETA converted to radians.
            ' LBottom comes from ReturnWaveLength using the current WaveLengthMethod.
            Dim dw As Double = Z_toe - Zc, Mammin As Double = PP.Water.Height * PP.ProjectInfo.Gap, bet As Double = GeometryHelpers.ToRadians(BETA),
                LBottom As Double = ReturnWaveLength(WaveLengthMethod, PP.ProjectInfo, rpt)
            ' SeawardMethod starts as the module-level seaward design method. Only the
            ' PROVERBS_METHOD path below replaces it.
            Dim SeawardMethod As Integer = DesignMethod_Seaward
            ' When CalcType matches this code, PROVERBS_METHOD picks the actual method. The Select
            ' below then dispatches on that returned value instead of the requested one.
            If CalcType = BinaryResources.GetInt(20) Then
                CalcType = PROVERBS_METHOD(Stage, PP, Nothing, Z_toe, Hs, rpt, L, ZLs)
                SeawardMethod = BinaryResources.GetInt(0)
                ' A returned value below GetInt(1) only triggers a message box. No Exit Sub
                ' follows, so execution continues into the Select with that returned value.
                If CalcType < BinaryResources.GetInt(1) Then
                    Call MsgBox("Please Select Minimum Design Wave" & vbCrLf & "Ensure the Minimum Design Wave is the same as Designed in EXCEL" & vbCrLf & "Ensure Wave Height does not exceed 1.2 x Water Depth", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & "No Minimum Design Water Seelected")
                End If
            End If
            ''-----------
            If Not rpt Is Nothing Then
                ' The angle is reported in degrees from BETA, not from the radian value bet. Both
                ' values are rounded to GetInt(2) decimals.
                rpt.Add_SimpleEqual(GeometryHelpers.CaptionText, "", Math.Round(BETA, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58578))
                rpt.Add_SimpleEqual("d_w", "", Math.Round(dw, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
            End If
            ''''''''''''''''''''''''''''''''''
            Select Case CalcType - BinaryResources.GetInt(17)
                Case 0, 1
                    ' Within the shared path, CalcType only decides which heading is written here.
                    ' Later, CalcType equal to GetInt(18) also turns on the shoreward alpha
                    ' comparison.
                    Select Case CalcType
                        Case BinaryResources.GetInt(17)
                            rpt.Add_SimpleText("Minimum Design Wave")
                        Case BinaryResources.GetInt(18)
                            rpt.Add_SimpleText("Wave Envelope Values")
                    End Select
                    ' Hinc is the incident wave height for this path. w1 to w3 start from the
                    ' Goda_l1 to Goda_l3 factors and may be replaced by the rubble-mound
                    ' reductions below.
                    Dim Hinc As Double = Return_Hinc(rpt, PP.ProjectInfo),
                w1 As Double = Goda_l1, w2 As Double = Goda_l2, w3 As Double = Goda_l3
                    rpt.Add_SimpleText(TextDecoder.Decode("", 62401))
                    rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ1", w1, TextDecoder.Decode("", 62869))
                    rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ2", w2, TextDecoder.Decode("", 62869))
                    rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ3", w3, TextDecoder.Decode("", 62869))
                    ' nstar is computed from the unreduced w1. A later rubble-mound reduction
                    ' changes p1 but not nstar, nor the elevation h derived from it.
                    Dim nstar As Double = Goda_nStar(bet, w1, Hinc, rpt), Xwet As Double, Xdry As Double
                    ' DirA scales the wave length and DirB scales the significant wave height.
                    ' Together they offset the two sample points away from the structure point.
                    Dim DirA As Double = BinaryResources.GetDouble(101), DirB As Double = BinaryResources.GetDouble(60)
                    ' Aa (Z_toe less Hs) and BB (dw) are only used as inputs to Goda_a2 and
                    ' Goda_a3.
                    Dim Aa As Double = Z_toe - Hs, BB As Double = dw
                    ' This is the last index of LeftSurface along the dimension given by
                    ' GetInt(1). It serves as the far end of the surface when Xwet is clamped in
                    ' the increasing-X direction.
                    Dim UIOddFactor As Integer = XS.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    ' L equal to -1 steps toward smaller X, and any other L steps toward larger X.
                    ' Xwet moves DirA*LBottom and is clamped to the surface end. Xdry is then
                    ' offset a further DirB*Hs from the clamped Xwet and is not clamped itself.
                    ' Example: X 100, DirA*LBottom 30, surface start 80 and DirB*Hs 5 give Xwet 80
                    ' and Xdry 75.
                    If L = -1 Then
                        Xwet = ZLs(BinaryResources.GetInt(1)).X
                        Xdry = Xwet
                        Xwet -= DirA * LBottom
                        Xwet = Math.Max(Xwet, XS.LeftSurface(BinaryResources.GetInt(1)).X)
                        Xdry = Xwet - DirB * WaveHeightSignificant
                    Else
                        ' This mirrors the other branch toward larger X, with Math.Min against the
                        ' last surface point instead of Math.Max against the first. For example, X
                        ' 100, offset 30 and last X 120 give Xwet 120 and Xdry 120 + DirB*Hs.
                        Xwet = ZLs(BinaryResources.GetInt(0)).X
                        Xdry = Xwet
                        Xwet += DirA * LBottom
                        Xwet = Math.Min(Xwet, XS.LeftSurface(UIOddFactor).X)
                        Xdry = Xwet + DirB * WaveHeightSignificant
                    End If
                    If Not rpt Is Nothing Then
                        rpt.Add_SimpleEqual("X_{toe}", TextDecoder.Decode("", 58441), Math.Round(Xwet, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel & " From Toe X Coord")
                        rpt.Add_SimpleEqual("X_{toe}", TextDecoder.Decode("", 59125), Math.Round(Xdry, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel & " From Toe X Coord")
                    End If
                    '---------------------
                    Dim Z_SurFace_Top As Double = SurfaceCalculations.Y_Surface(Stage, Xwet, PP)
                    If Not rpt Is Nothing Then
                        rpt.Add_SimpleEqual(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 61900), Math.Round(Z_SurFace_Top, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel & TextDecoder.Decode("", 62284))
                    End If
                    Dim zAA As Double = dw
                    ' This replaces the initial dw, so zAA is the toe level minus the surface at
                    ' Xwet, not at the structure point. For example, Z_toe 5 and a surface at 1
                    ' give 4.
                    zAA = Z_toe - Z_SurFace_Top
                    ' T_DA is the same depth measured at the dry sample point. It drives Goda_a1
                    ' and Goda_a3 instead of zAA.
                    Dim Z_Surface_Base As Double = SurfaceCalculations.Y_Surface(Stage, Xdry, PP), T_DA As Double = Z_toe - Z_Surface_Base
                    If Not rpt Is Nothing Then
                        rpt.Add_TwoParameterSubtract(TextDecoder.Decode("", 61807), TextDecoder.Decode("", 58843),
                                    TextDecoder.Decode("", 57680), TextDecoder.Decode("", 59905), TextDecoder.Decode("", 57680), TextDecoder.Decode("", 61900), Math.Round(zAA, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel & TextDecoder.Decode("", 62284))
                    End If
                    ' The rubble-mound reductions apply only when Hs exceeds Z_toe, Z_toe is above
                    ' the wet-point surface, and RubbleMoundReductions equals GetInt(0). The
                    ' reduced w1 and w2, and the w3 reset to Goda_l1, then feed p1 and p3L.
                    If Hs > Z_toe And Z_toe > Z_SurFace_Top Then
                        If RubbleMoundReductions = BinaryResources.GetInt(0) Then
                            rpt.Add_SimpleText("Lambda Reduction Factors to Account for Rubble Mounds")
                            w1 = RoubleMount_Lamda1_Takahashi(Hinc, zAA, rpt)
                            w3 = Goda_l1
                            w2 = RoubleMount_Lamda2_Takahashi()
                            rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ1", w1, TextDecoder.Decode("", 62869))
                            rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ2", w2, TextDecoder.Decode("", 60583))
                            rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ3", w3, TextDecoder.Decode("", 60245))
                        Else
                            'Nothing Required as No Roubles Mounds where applied
                        End If
                    End If

                    ' a1 and a3 are based on the dry-point depth T_DA and LBottom, while a2 uses
                    ' zAA, Hinc and Aa. Because they use different depths, moving the sample
                    ' points changes these factors independently.
                    Dim a1 As Double = Goda_a1(T_DA, LBottom, rpt), a2 As Double = Goda_a2(zAA, Hinc, Aa, rpt), a3 As Double = Goda_a3(T_DA, BB, LBottom, rpt)
                    Dim a22 As Double = a2
                    ' In the envelope case, a shoreward alpha is built from the berm top width,
                    ' zAA and dw. The larger of a2 and that value is kept, so the envelope is
                    ' never below the standard a2.
                    If CalcType = BinaryResources.GetInt(18) Then
                        Dim a2_Top___ As Double = Return_BermWidthTop(Stage, XS, L, ZWL.X)
                        Dim ai0_Shore As Double = Takahashi_alpha_i0(Hinc, dw), d_T1__ As Double = Takahashi_d1(Takahashi_d11(a2_Top___, LBottom, zAA, dw))
                        Takahashi_d22(a2_Top___, LBottom, zAA, dw)
                        ' a2_shore is Takahash_alpha_i1 of the local alpha (from zAA and dw) and
                        ' d_T1__, scaled by the alpha from Hinc and dw.
                        Dim a2_shore As Double = Takahash_alpha_i1(Takahashi_alpha_i0(zAA, dw), d_T1__) * ai0_Shore

                        a22 = Math.Max(a2, a2_shore)
                    End If
                    ' p1 is the base pressure from the angle, the lambdas, a1, the possibly raised
                    ' a22, Hinc and Mammin. Pitop scales it by a3; for example, a3 0.8 and p1 50
                    ' give 40.
                    Dim p1 As Double = Goda_p1(bet, w1, a1, w2, a22, Hinc, Mammin), Pitop As Double = a3 * p1
                    If Not rpt Is Nothing Then
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60340), GeometryHelpers.ConfigTextSeven, "λ3", TextDecoder.Decode("", 61636),
                                        "λ1", Math.Round(Pitop, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade)
                    End If
                    '''SAIN FLOU
                    Dim Hi As Double = Return_ho(DesignMethod, Hinc, zAA, WaveHeight, LBottom, rpt, dw, PP.ProjectInfo)
                    ' Both pressure values here follow SeawardMethod, which PROVERBS_METHOD may
                    ' have changed. P1BOTL is derived from Pitop, so it must be computed after
                    ' Pitop.
                    P1top = SainFlou_p3(Mammin, Hi, Hinc, SeawardMethod, rpt, PP.ProjectInfo, TextDecoder.Decode("", 60340))
                    ' n_ receives the a3-scaled pressure Pitop, while ZH receives the unscaled p1,
                    ' so ZH is at least n_ whenever a3 is at most 1.
                    n_ = Pitop
                    P1BOTL = SailFlou_p2bot_seaward(Mammin, Pitop, Hinc, dw, LBottom, SeawardMethod, rpt, PP.ProjectInfo, "d_w")
                    ZH = p1
                    '''PLOT PRESSURES
                    h = Z_toe + nstar
                    ZT = Z_toe + Hi
                    p3 = Z_toe - Hinc + Hi
                    ' p3L is a product of fixed factors, a term in the cosine of bet, w3, a1, a3,
                    ' Mammin and Hinc. It therefore reflects any rubble-mound change to w3 made
                    ' above.
                    p3L = BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(9) + Math.Cos(bet)) * w3 * a1 * a3 * Mammin * Hinc
                    ' P1topL defaults to P1BOTL. The landward and low-wave steps after the Select
                    ' may still replace or scale it.
                    P1topL = P1BOTL
                    If Not rpt Is Nothing Then
                        rpt.Add_SimpleEqual(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), Math.Round(n_, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 58200))
                        rpt.Add_SimpleEqual(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60075), Math.Round(ZH, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 58039))
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 60273), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 62158), TextDecoder.Decode("", 63025), Math.Round(h, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 59185), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 61807), TextDecoder.Decode("", 60340), Math.Round(ZT, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_ThreeParameterMerge(TextDecoder.Decode("", 57680), "λ3", TextDecoder.Decode("", 57680), "", "", TextDecoder.Decode("", 63320), "", TextDecoder.Decode("", 61807), "d_w", "", TextDecoder.Decode("", 62407), TextDecoder.Decode("", 61807), TextDecoder.Decode("", 60340), "", "", Math.Round(p3, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_ThreeParameterMerge(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59186), TextDecoder.Decode("", 58438) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 63303) & GeometryHelpers.ConfigTextOne, "λ3", "", "", "", GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58030) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63482), "", "", "", "L", "d_w", "", "", Math.Round(p3L, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade)
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60516), TextDecoder.Decode("", 62869), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 61341), Math.Round(P1topL, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 61697))
                    End If

                Case 2 ''''''''''''''''''''''''''''''''''''''''''''''''''''NAVFAC UNIFIED
                    If Not rpt Is Nothing Then rpt.Add_SimpleText("Navfac 2-222 was consulted instead of NAVFAC UF")
                    ' SetSainFlouValues first fills all of its ByRef outputs. This branch then
                    ' overwrites ZH, h, ZT and n_, so only its Zc, P1top, p3 and P1BOTL results
                    ' remain.
                    Call SetSainFlouValues(Mammin, XS, PP, Stage, Nothing, LBottom, Z_toe, dw, h, ZT, Zc, ZH, n_, P1top, p3, rpt, SeawardMethod, P1BOTL, ZLs)

                    Dim w1 As Double
                    ' w1 here is a rise-over-run slope of the first or last LeftSurface segment,
                    ' chosen by L. Only the rise is made positive, so the run's direction sets the
                    ' sign. A zero run yields an infinite or NaN Double instead of an exception.
                    If L <= BinaryResources.GetInt(1) Then
                        w1 = (Math.Abs(XS.LeftSurface(BinaryResources.GetInt(0)).Y - XS.LeftSurface(BinaryResources.GetInt(1)).Y) / (XS.LeftSurface(BinaryResources.GetInt(0)).X - XS.LeftSurface(BinaryResources.GetInt(1)).X))
                    Else
                        ' ff is the last surface index, so this slope uses the final segment, from
                        ' ff minus the offset up to ff.
                        Dim ff As Integer = XS.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                        w1 = Math.Abs(XS.LeftSurface(ff).Y - XS.LeftSurface(ff - BinaryResources.GetInt(0)).Y) / (XS.LeftSurface(ff).X - XS.LeftSurface(ff - BinaryResources.GetInt(0)).X)
                    End If
                    If Not rpt Is Nothing Then rpt.Add_SimpleEqual("β_o", "", Math.Round(w1, BinaryResources.GetInt(2)), "degrees")
                    ' AM1 is the force from Qwh_Allsop using this slope, Mammin, Hsi and dw. It is
                    ' converted to a peak pressure below.
                    Dim AM1 As Double = Qwh_Allsop(w1, Mammin, Hsi, dw, rpt)
                    ' Hdim and wdims are recomputed from the unreduced Goda_l1, because this
                    ' branch has no lambda reduction.
                    Dim Hdim As Double = Return_Hinc(rpt, PP.ProjectInfo), wdims As Double = Goda_nStar(bet, Goda_l1, Hdim, rpt)
                    ' ZH spreads AM1 over a weighted sum of wdims and dw. Larger wdims or dw lower
                    ' the peak for the same force, and a zero sum gives an infinite ZH.
                    ZH = (AM1 / (BinaryResources.GetDouble(17) * wdims + BinaryResources.GetDouble(2980) * dw))
                    h = Z_toe + wdims
                    ZT = Z_toe 'MUST KEEP
                    ' n_ is a fixed fraction of ZH, and p3L equals it. P1topL keeps the P1BOTL
                    ' from SetSainFlouValues.
                    n_ = BinaryResources.GetDouble(23) * (ZH)
                    p3L = n_
                    P1topL = P1BOTL
                    If Not rpt Is Nothing Then
                        rpt.Add_FractionOneByTwo(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60075), TextDecoder.Decode("", 57943), TextDecoder.Decode("", 62554), "", TextDecoder.Decode("", 57599), TextDecoder.Decode("", 63025), "", TextDecoder.Decode("", 60085), "", "", Math.Round(ZH, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 58039))
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 60273), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 62158), TextDecoder.Decode("", 63025), Math.Round(h, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 59185), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 63601), "", Math.Round(ZT, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), TextDecoder.Decode("", 61697), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60075), Math.Round(n_, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 58200))
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59186), TextDecoder.Decode("", 62869), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), Math.Round(p3L, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 57948))
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60516), TextDecoder.Decode("", 62869), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 61341), Math.Round(P1topL, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 58322))
                    End If
                    '
                Case 4 ''''''''''''''''''''''''''''''''''''CUOMO
                    If Not rpt Is Nothing Then rpt.Add_SimpleText("Cuomo et al. (2007, 2009)")
                    ' SetSainFlouValues runs before the range checks. If a check fails, the
                    ' outputs it filled are what the caller receives.
                    Call SetSainFlouValues(Mammin, XS, PP, Stage, Nothing, LBottom, Z_toe, dw, h, ZT, Zc, ZH, n_, P1top, p3, rpt, SeawardMethod, P1BOTL, ZLs)

                    ' Both depth bounds are multiplied by the same factor when UnitSystem equals
                    ' GetInt(0), so the check compares dw against bounds in that setting's length
                    ' scale.
                    Dim dwMin As Double = BinaryResources.GetDouble(4), dwMax As Double = BinaryResources.GetDouble(17)
                    If PP.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                        dwMin *= BinaryResources.GetDouble(310)
                        dwMax *= BinaryResources.GetDouble(310)
                    End If
                    ' Each inline If yields 1 when its bound check fails and 0 otherwise. Or
                    ' evaluates both sides. A NaN dw fails both comparisons. Exit Sub also skips
                    ' the landward and low-wave adjustments at the end.
                    If If(Not (dw >= dwMin), 1, 0) = BinaryResources.GetInt(1) Or If(Not (dw <= dwMax), 1, 0) = BinaryResources.GetInt(1) Then
                        If Not rpt Is Nothing Then
                            rpt.Add_SimpleEqual("d_w", "", Math.Round(dw, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                            rpt.Add_SimpleText(TextDecoder.Decode("", 57772))
                        End If
                        Exit Sub
                    End If
                    If Not rpt Is Nothing Then
                        rpt.Add_SimpleEqual("T_{avg}", "", Math.Round(Tavg, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58688))
                    End If
                    ' Tavg is checked the same way against two bounds. Failing either one ends the
                    ' method without the later adjustments.
                    If If(Not (Tavg <= BinaryResources.GetDouble(PowerExponent)), 1, 0) = BinaryResources.GetInt(1) Or If(Not (Tavg >= BinaryResources.GetDouble(2981)), 1, 0) = BinaryResources.GetInt(1) Then
                        If Not rpt Is Nothing Then rpt.Add_SimpleText(TextDecoder.Decode("", 58823))
                        Exit Sub
                    End If
                    '
                    Dim r1 As Double = WaveLength / BinaryResources.GetDouble(397) * Math.Atan(Hmo / (BinaryResources.GetDouble(2816) * WaveLength))
                    If Not rpt Is Nothing Then
                        rpt.Add_SimpleEqual("L", "", Math.Round(r1, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61807), TextDecoder.Decode("", 58843), TextDecoder.Decode("", 58158), TextDecoder.Decode("", 60958), TextDecoder.Decode("", 61841) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 61802), "L", "", TextDecoder.Decode("", 62984), TextDecoder.Decode("", 60958), Math.Round(r1, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                    End If
                    '

                    Dim p__min As Double = Qwh_Cuomo_2010(Mammin, r1, dw, Hmo, WaveLength, Cr, rpt)

                    ' Expanding this gives a multiple of Hmo plus a multiple of dw. dw has already
                    ' passed the range check.
                    Dim HMO___ As Double = dw * (BinaryResources.GetDouble(2982) * Hmo / dw + BinaryResources.GetDouble(1028))
                    Dim Hmin As Double = BinaryResources.GetDouble(83) * Hmo
                    ' PBOTL, the bottom pressure, is HMO___ times the p__min returned by
                    ' Qwh_Cuomo_2010. Hmin sets the plotted h elevation below.
                    Dim PBOTL As Double = HMO___ * p__min
                    ' n_ here is Hmo times Mammin, independent of the earlier range results.
                    n_ = Hmo * Mammin
                    If Not rpt Is Nothing Then
                        rpt.Add_SimpleEqual(TextDecoder.Decode("", 58158), TextDecoder.Decode("", 63109), TextDecoder.Decode("", 61501) & Math.Round(HMO___, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel & TextDecoder.Decode("", 58680))
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 62158), TextDecoder.Decode("", 63025), TextDecoder.Decode("", 59045), "", "L", "", Math.Round(Hmin, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 62209), TextDecoder.Decode("", 63158), TextDecoder.Decode("", 58158), TextDecoder.Decode("", 63109), TextDecoder.Decode("", 57943), TextDecoder.Decode("", 62554), Math.Round(PBOTL, BinaryResources.GetInt(2)), PP.ProjectInfo.Packaging)
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), "L", "", TextDecoder.Decode("", 60866), "", Math.Round(n_, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 58200))
                    End If

                    ' HMO_l___ and ZT use the same Hmo factor, so the upper point handed to
                    ' loadReturn lies at the same height above the toe level as ZT.
                    Dim HMO_l___ As Double = dw + BinaryResources.GetDouble(82) * Hmo
                    ' loadReturn receives the two height and pressure pairs and the Hmin level,
                    ' with ZH as the last argument. ZH is reported afterward as the branch's peak
                    ' pressure.
                    LinearSolver.loadReturn(HMO___, Hmo, p__min, PBOTL, HMO_l___, Hmin, ZH)
                    h = Z_toe + Hmin
                    ZT = Z_toe + BinaryResources.GetDouble(82) * Hmo
                    ' p3L equals n_. P1topL is not set in this branch, so it keeps the caller's
                    ' value unless the adjustments after the Select change it.
                    p3L = n_
                    If Not rpt Is Nothing Then
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 60273), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 62158), TextDecoder.Decode("", 63025), Math.Round(h, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 59185), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 61068), "", Math.Round(ZT, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)

                        rpt.Add_SimpleEqual(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60075), Math.Round(ZH, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 59885))
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59186), TextDecoder.Decode("", 62869), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), Math.Round(p3L, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 57948))
                    End If
                    '=============================================================================ASCE
                Case 6 ''''''''''''''''''''''''''''''''''''ASCE 7-16
                    If Not rpt Is Nothing Then rpt.Add_SimpleText("ASCE7-16")
                    ' This branch does not call SetSainFlouValues, so P1top, p3, P1BOTL and P1topL
                    ' keep their incoming values before the final adjustments.
                    Dim Hinc As Double = Return_Hinc(rpt, PP.ProjectInfo)
                    h = Z_toe + Hinc
                    ZT = Z_toe
                    Dim CP As Double = ReturnCP_ASCE7()
                    Dim L_bottom As Double = WaveLength
                    ' The module's WaveLength is replaced by WaveLength_ASCE7_22 when it equals
                    ' GetDouble(8) or WaveLengthMethod exceeds GetInt(1). LBottom from the start
                    ' of the method is not used here.
                    If L_bottom = BinaryResources.GetDouble(8) Or WaveLengthMethod > BinaryResources.GetInt(1) Then L_bottom = WaveLength_ASCE7_22(PP.ProjectInfo, dw, PeakPeriod)
                    If Not rpt Is Nothing Then
                        rpt.Add_SimpleEqual("L", "", TextDecoder.Decode("", 63601), TextDecoder.Decode("", 63092))
                    End If
                    ' bt is an additive term in the ZH bracket. It switches to GetDouble(155) only
                    ' for a breaking wave.
                    Dim bt As Double = BinaryResources.GetDouble(8)
                    If isASCEbreakingWave Then
                        bt = BinaryResources.GetDouble(155)
                        If Not rpt Is Nothing Then rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63025), TextDecoder.Decode("", 59382), TextDecoder.Decode("", 62871))
                    Else
                        If Not rpt Is Nothing Then rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63025), TextDecoder.Decode("", 63601), TextDecoder.Decode("", 62987))
                    End If
                    ' With k = GetDouble(2855)*dw/L_bottom, ZH is a constant plus a scaled power
                    ' of k/sinh(k), plus bt, all times the significant height and Mammin. CP is
                    ' reported but not used here, and a zero L_bottom gives NaN.
                    ZH = (BinaryResources.GetDouble(111) + BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(2855) * dw / L_bottom / GeometryHelpers.sinh(BinaryResources.GetDouble(2855) * dw / L_bottom)) ^ BinaryResources.GetDouble(PowerExponent) + bt) * WaveHeightSignificant * Mammin
                    ' cosh is at least 1, so n_ never exceeds ZH in magnitude. The deeper the
                    ' water relative to L_bottom, the smaller n_ becomes.
                    n_ = ZH / Math.Cosh(BinaryResources.GetDouble(397) * dw / L_bottom)
                    p3L = n_
                    If Not rpt Is Nothing Then
                        rpt.Add_SimpleText("Determine Wave Pressures")
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 60273), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 62158), TextDecoder.Decode("", 63025), Math.Round(h, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 59185), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 61068), "", Math.Round(ZT, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_SimpleEqual("C_p", TextDecoder.Decode("", 61636), Math.Round(CP, BinaryResources.GetInt(2)), "-")
                        rpt.Add_SimpleEqual(TextDecoder.Decode("", 58158), TextDecoder.Decode("", 60958), Math.Round(L_bottom, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_SimpleEqual(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60075), TextDecoder.Decode("", 63280) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59878) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58893) & Math.Round(ZH, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 59706))
                        rpt.Add_FractionOneByTwo(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60075), "", TextDecoder.Decode("", 57649) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 61794), "", "", TextDecoder.Decode("", 62723), "", "", Math.Round(n_, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 63006))
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59186), TextDecoder.Decode("", 62869), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), Math.Round(p3L, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 57948))
                    End If
                Case 5
                    ' h sits a fixed multiple of dw above the toe level, while ZT stays at the toe
                    ' level.
                    h = Z_toe + BinaryResources.GetDouble(51) * dw
                    ZT = Z_toe
                    Dim CP As Double = ReturnCP_ASCE7()
                    ' ZH and n_ share the GetDouble(51)*dw*Mammin term, so ZH exceeds n_ by
                    ' exactly CP*dw*Mammin. With dw 2 and Mammin 10, the difference is 20*CP.
                    ZH = (BinaryResources.GetDouble(51) + CP) * dw * Mammin
                    n_ = BinaryResources.GetDouble(51) * dw * Mammin
                    p3L = n_
                    If Not rpt Is Nothing Then
                        rpt.Add_SimpleText("Determine Wave Pressures")
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 60273), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 58104), "", Math.Round(h, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_TwoParameterAdd(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 59185), TextDecoder.Decode("", 57680), "", TextDecoder.Decode("", 62869), TextDecoder.Decode("", 62869), Math.Round(ZT, BinaryResources.GetInt(2)), PP.ProjectInfo.Panel)
                        rpt.Add_SimpleEqual("C_p", TextDecoder.Decode("", 61636), Math.Round(CP, BinaryResources.GetInt(2)), "-")
                        rpt.Add_ThreeParameterMerge(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60075), TextDecoder.Decode("", 58266), TextDecoder.Decode("", 61636), "", TextDecoder.Decode("", 58132), "", "d_w", "", "", "", TextDecoder.Decode("", 60866), "", "", TextDecoder.Decode("", 62304), Math.Round(ZH, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade)

                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), TextDecoder.Decode("", 58104), "", TextDecoder.Decode("", 60866), "", Math.Round(n_, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 58200))

                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59186), TextDecoder.Decode("", 62869), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), Math.Round(p3L, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 57948))
                    End If
                Case Else

                    If Not rpt Is Nothing Then rpt.Add_SimpleText("Madrigal & Parga (1997)")
                    ' SetSainFlouValues supplies every base value here. The branch only copies n_
                    ' into p3L and P1BOTL into P1topL.
                    Call SetSainFlouValues(Mammin, XS, PP, Stage, Nothing, LBottom, Z_toe, dw, h, ZT, Zc, ZH, n_, P1top, p3, rpt, SeawardMethod, P1BOTL, ZLs)
                    p3L = n_
                    P1topL = P1BOTL
                    If Not rpt Is Nothing Then
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59186), TextDecoder.Decode("", 62869), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), Math.Round(p3L, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 57948))
                        rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60516), TextDecoder.Decode("", 62869), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 61341), Math.Round(P1topL, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 58322))
                    End If

                    Exit Select

            End Select
            ' When set, this flag replaces whatever P1topL a branch produced with n_. It runs
            ' before the low-wave factor, so that factor scales the substituted value.
            If LowWaveBaseUplift_UseLandwardValue Then
                P1topL = n_
                If Not rpt Is Nothing Then rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60516), TextDecoder.Decode("", 62869), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 59843), Math.Round(P1topL, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 61521))
            End If
            If UseLowWaveAdjustment Then
                ' This scales P1topL by lowWaveAdjust; for example, n_ 40 with a factor of 0.5
                ' gives 20. The range-check exits in the Cuomo branch never reach this step.
                P1topL = P1topL * lowWaveAdjust

                If Not rpt Is Nothing Then rpt.Add_TwoParameterMultiply(TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60516), Math.Round(lowWaveAdjust, BinaryResources.GetInt(2)), "", TextDecoder.Decode("", 61636), TextDecoder.Decode("", 60516), Math.Round(P1topL, PP.ProjectInfo.Style + BinaryResources.GetInt(0)), PP.ProjectInfo.Grade & TextDecoder.Decode("", 57647))
            End If
        End Sub


    End Class
End Module
