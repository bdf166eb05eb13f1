Partial Friend Module WaveAnalysisModule

    Partial Public Class WaveAnalysisSettings
        ''' <summary>
        ''' Computes the design wave values for stage uid of section BB and returns them through the
        ''' ByRef outputs q1 to q7, p2, p3, s36 and z2, writing a formula trace to gen where one is
        ''' given. Method picks the formulation and is ByVal, so reassigning it below does not
        ''' change the caller's value. Any output a branch does not assign keeps the value the
        ''' caller passed in.
        ''' </summary>
        Public Sub GenerateWavePressureBaseValues(ByRef uid As Integer, ByRef BB As SummaryTableBuilder.DesignSection, ByRef SS As WallAnalysis.WallSolver, ByRef mwl As Double, ByRef crestLevel As Double, ByRef gen As FormulaFormatting.FractionBuilder, ByRef sea_land As Integer, ByRef q1 As Double, ByRef q4 As Double, ByRef z2 As Double, ByRef q3 As Double, ByRef q2 As Double, ByRef p3 As Double, ByRef q5 As Double, ByVal Method As Integer, ByRef p2 As Double, ByRef q7 As Double, ByRef s36 As Double, ByRef project As CountryLookup.ProjectModel, ByRef belta As Double)
            ' Method is an Integer, so Nothing compares as 0; a method code of 0 returns at once
            ' and leaves every output untouched.
            If Method = Nothing Then Return
            Dim mSTRUCTURE = BB.Stages(uid)
            ' The stage's significant wave height (its wave settings' Hs).
            Dim WaveHeightSignificant As Double = mSTRUCTURE.WaveSettings.Hs

            z2 = SS.RES.Top - SS.RES.L
            Dim Pt = SS.RES.Top
            ' z2 ends up as the value SurfaceCalculations.Y_SurfaceNoWalls gives at the wall
            ' position SS.RES.x for this stage, and this is the value returned to the caller.
            z2 = SurfaceCalculations.Y_SurfaceNoWalls(SS.RES.x, BB.Stages(uid))

            ' WS is mwl less that surface value and is traced as crest submergence; for example,
            ' mwl 5.0 and z2 2.0 give WS 3.0.
            Dim WS As Double = mwl - z2

            ' alpha scales the height-based results below into output values; in the Cuomo branch,
            ' for instance, q2 is simply Hmo * alpha.
            Dim alpha As Double = BB.Water().Height * BB.ProjectInfo.Gap

            Dim SP As Double
            ' belta is used as an angle in radians: Math.Cos takes it directly in the Goda q7
            ' term, and GeometryHelpers.DEG converts it only for the trace.
            SP = belta

            ' LL feeds the Goda coefficients and SetSainFlouValues, while the Cuomo and ASCE7-22
            ' formulas read WaveLength and Awl instead.
            Dim LL = ReturnWaveLength(WaveLengthMethod, BB.ProjectInfo, gen)

            ' DesignType keeps the seaward design method unless PROVERBS picks the formulation,
            ' and it is passed on to the Sainflou helpers.
            Dim DesignType As Integer = DesignMethod_Seaward

            ' When the caller asks PROVERBS to decide, Method is replaced by the code it returns.
            ' If that code is below GetInt(1), a message box is shown, but the run does not stop,
            ' so the Select below still acts on that code.
            If Method = BinaryResources.GetInt(20) Then
                Method = PROVERBS_METHOD(uid, BB, SS, mwl, crestLevel, gen, sea_land, project)
                DesignType = BinaryResources.GetInt(0)
                If Method < BinaryResources.GetInt(1) Then
                    MsgBox("Jalridor" & ": ProverbS Formulation Returned Error, Please Review Wave Parameters", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & "Error")
                End If
            End If

            ' These two trace lines are written for every branch. Trace values here and below are
            ' rounded only for display, and the ByRef outputs keep full precision.
            If gen IsNot Nothing Then
                gen.Add_SimpleEqual(GeometryHelpers.CaptionText, "", Math.Round(GeometryHelpers.DEG(belta), BinaryResources.GetInt(2)), TextDecoder.Decode("", 60793))
                gen.Add_SimpleEqual("Crest Submergence", "", Math.Round(WS, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
            End If

            ' Branches are chosen by Method's offset from the code at BinaryResources.GetInt(17);
            ' any offset not listed, including one produced by an unexpected PROVERBS code, lands
            ' in Case Else.
            Select Case Method - BinaryResources.GetInt(17)

                ' In this Goda branch gen is used without a Nothing check, so a trace builder must
                ' be supplied whenever a Goda method is chosen.
                Case 0, 1

                    Dim lambda1, lambda2, lambda3 As Double

                    ' At this point the high and low wave variants differ only in their trace
                    ' caption; the low variant's extra impulse term is added further down.
                    Select Case Method
                        Case BinaryResources.GetInt(17)
                            gen.Add_SimpleText("Goda, 1976 High Wave Height Correction Coefficients ")
                        Case BinaryResources.GetInt(18)
                            gen.Add_SimpleText("Goda, 1976 Low Wave Height Correction Coefficients")
                    End Select

                    Dim hInc = Return_Hinc(gen, BB.ProjectInfo)

                    ' The lambda factors start at the plain Goda values and may be replaced by the
                    ' rubble-mound reduction below.
                    lambda1 = Goda_l1
                    lambda2 = Goda_l2
                    lambda3 = Goda_l3

                    gen.Add_SimpleText(TextDecoder.Decode("", 61892))
                    gen.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", lambda1, TextDecoder.Decode("", 58270))
                    gen.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", lambda2, TextDecoder.Decode("", 58270))
                    gen.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", lambda3, TextDecoder.Decode("", 58270))

                    Dim nStar As Double
                    ' nStar is computed here with the unreduced lambda1, so a later Takahashi
                    ' reduction changes p1 but not nStar or the q1 level built from it.
                    nStar = Goda_nStar(SP, lambda1, hInc, gen)

                    Dim multWL, X_Distance, topX, baseX, WallHeightAtBase, WallHeightAtTop As Double

                    multWL = BinaryResources.GetDouble(101)
                    topX = BinaryResources.GetDouble(60)
                    WallHeightAtBase = mwl - crestLevel
                    WallHeightAtTop = WS

                    ' The evaluation point moves a distance multWL * LL away from the wall,
                    ' leftward when sea_land is -1, and is clamped to the surface extent. baseX
                    ' then sits a further topX * Hs beyond it. Seaward example: with the wall at x
                    ' 50 and multWL * LL of 30 the point is 20; if the LeftSurface point's X is 25
                    ' the clamp makes it 25, and topX * Hs of 4 puts baseX at 21.
                    If sea_land = -1 Then
                        'wall faces seaward
                        X_Distance = SS.RES.x
                        baseX = X_Distance
                        X_Distance -= multWL * LL

                        X_Distance = Math.Max(X_Distance, mSTRUCTURE.LeftSurface(BinaryResources.GetInt(1)).X)

                        baseX = X_Distance - topX * WaveHeightSignificant
                    Else
                        'wall faces landward
                        X_Distance = SS.RES.x
                        baseX = X_Distance
                        X_Distance += multWL * LL
                        ' The landward case mirrors the seaward one: the point may not pass the
                        ' stage's right X limit, and baseX lies beyond it to the right.
                        X_Distance = Math.Min(X_Distance, mSTRUCTURE.GetRightXLimit)

                        baseX = X_Distance + topX * WaveHeightSignificant

                    End If

                    gen.Add_SimpleEqual(TextDecoder.Decode("", 63722), "", Math.Round(X_Distance, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel & TextDecoder.Decode("", 61356))

                    gen.Add_SimpleEqual(TextDecoder.Decode("", 63722), "", Math.Round(baseX, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel & TextDecoder.Decode("", 62922))

                    ' x7 is the surface level at the offset point, and the depth hc there is mwl -
                    ' x7 (mwl 5.0 and x7 1.0 give hc 4.0); x9 is the depth at baseX and feeds
                    ' alpha1 and alpha3.
                    Dim x7 As Double = SurfaceCalculations.Y_SurfaceNoWalls(X_Distance, mSTRUCTURE)

                    gen.Add_SimpleEqual(TextDecoder.Decode("", 58519), TextDecoder.Decode("", 59009), Math.Round(x7, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel & TextDecoder.Decode("", 57969))

                    Dim hc As Double = mwl - x7
                    Dim x9 As Double = mwl - SurfaceCalculations.Y_SurfaceNoWalls(baseX, mSTRUCTURE)

                    gen.Add_TwoParameterSubtract("hc", "", TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), TextDecoder.Decode("", 59009), Math.Round(hc, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel & TextDecoder.Decode("", 57969))

                    ' The rubble-mound reduction applies only when the crest is above mwl and the
                    ' offset point's surface is below it, for example crest 7, mwl 5 and x7 1.
                    If crestLevel > mwl And mwl > x7 Then

                        ' Only the Takahashi option has a case; any other RubbleMoundReductions
                        ' value leaves the Goda lambdas as they were.
                        Select Case RubbleMoundReductions

                            Case BinaryResources.GetInt(0)
                                gen.Add_SimpleText("Takahashi Rubble Mound Reductions (1996)")
                                lambda1 = RoubleMount_Lamda1_Takahashi(hInc, hc, gen)
                                ' In this reduction lambda3 takes the plain Goda lambda1 value,
                                ' while lambda1 is replaced by the Takahashi value computed from
                                ' hInc and hc.
                                lambda3 = Goda_l1
                                lambda2 = RoubleMount_Lamda2_Takahashi()

                                gen.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", lambda1, TextDecoder.Decode("", 58270))
                                gen.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", lambda2, " From Goda")
                                gen.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "", lambda3, "")

                        End Select

                    End If
                    Dim alpha1 As Double

                    ' alpha1 depends on the baseX depth and the wave length; alpha2 on hc, hInc
                    ' and mwl - crestLevel; alpha3 on the baseX depth, WS and the wave length.
                    alpha1 = Goda_a1(x9, LL, gen)

                    Dim alpha2 As Double
                    alpha2 = Goda_a2(hc, hInc, WallHeightAtBase, gen)

                    Dim alpha3 As Double

                    alpha3 = Goda_a3(x9, WallHeightAtTop, LL, gen)

                    ' For the low-wave variant, Math.Max makes alphaStar the larger of alpha2 and
                    ' the Takahashi impulse term, so it is never below alpha2; the high-wave
                    ' variant keeps alpha2.
                    Dim alphaStar As Double = alpha2
                    If Method = BinaryResources.GetInt(18) Then ' if it is the small wave
                        Dim HC_Bar As Double = Return_BermWidthTop(uid, mSTRUCTURE, sea_land, SS.RES.x)

                        Dim Alpah_i0 As Double = Takahashi_alpha_i0(hInc, WS)
                        Dim Alpha_11 As Double = Takahashi_d11(HC_Bar, LL, hc, WS)
                        Dim alpha_1 As Double = Takahashi_d1(Alpha_11)
                        Takahashi_d22(HC_Bar, LL, hc, WS)
                        Dim Alpha_i0Bar As Double = Takahashi_alpha_i0(hc, WS)
                        ' Alpha_i2 is the factor built from the berm-based alpha_i0 and alpha_1,
                        ' multiplied by alpha_i0 taken at hInc.
                        Dim Alpha_i2 As Double = Takahash_alpha_i1(Alpha_i0Bar, alpha_1) * Alpah_i0

                        alphaStar = Math.Max(alpha2, Alpha_i2)
                    End If

                    Dim p1 As Double
                    p1 = Goda_p1(SP, lambda1, alpha1, lambda2, alphaStar, hInc, alpha)

                    ' q6 is p1 scaled by alpha3 and becomes q2; for example, p1 of 50 and alpha3
                    ' of 0.8 give 40.
                    Dim q6 As Double = (alpha3 * p1)

                    If gen IsNot Nothing Then
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), "", GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 59818), "", Math.Round(q6, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade)
                    End If

                    ' hb1 comes from Return_ho and sets two of the levels below: q4 = mwl + hb1
                    ' and q5 = mwl - hInc + hb1.
                    Dim hb1 As Double = Return_ho(DesignMethod, hInc, hc, WaveHeight, LL, gen, WS, BB.ProjectInfo)

                    p3 = SainFlou_p3(alpha, hb1, hInc, DesignType, gen, BB.ProjectInfo, "")

                    ' Goda outputs: with mwl 5.0, nStar 3.0, hb1 1.5 and hInc 2.0 the levels are
                    ' q1 8.0, q4 6.5 and q5 4.5. q2 and q3 carry q6 and p1, and s36 starts as the
                    ' Sainflou p2 value before the adjustments at the end.
                    q2 = (q6)
                    p2 = SailFlou_p2bot_seaward(alpha, q6, hInc, WS, LL, DesignType, gen, BB.ProjectInfo, "Crest Submergence")
                    q3 = p1
                    q1 = mwl + nStar
                    q4 = mwl + hb1
                    q5 = mwl - hInc + hb1
                    ' q7 multiplies lambda3, alpha1, alpha3, alpha and hInc by a factor that
                    ' depends on the wave angle through Math.Cos(SP), using constants from
                    ' BinaryResources.
                    q7 = BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(9) + Math.Cos(SP)) * lambda3 * alpha1 * alpha3 * alpha * hInc

                    s36 = p2

                    If gen IsNot Nothing Then
                        gen.Add_SimpleEqual(TextDecoder.Decode("", 59818), "", Math.Round(q2, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 59819))
                        gen.Add_SimpleEqual(TextDecoder.Decode("", 59818), "", Math.Round(q3, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 60202))
                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 60587), TextDecoder.Decode("", 60990), Math.Round(q1, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", "hc", "", Math.Round(q4, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_ThreeParameterMerge(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", "", TextDecoder.Decode("", 60797), "", "hc", "Crest Submergence", "", TextDecoder.Decode("", 62475), "hc", "", "", "", Math.Round(q5, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_ThreeParameterMerge(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 63096) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 62250) & GeometryHelpers.ConfigTextOne, "", "", "", "", GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63397) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59321), "", "", "", TextDecoder.Decode("", 59111), "Crest Submergence", "", "", Math.Round(q7, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade)
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), TextDecoder.Decode("", 57731), TextDecoder.Decode("", 58270), "", TextDecoder.Decode("", 59818), TextDecoder.Decode("", 62078), Math.Round(s36, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 59802))
                    End If

                ' Minikin branch: SetSainFlouValues first fills the Sainflou outputs, then q1, q2,
                ' q3 and q4 are overwritten, while z2, p3, q5 and p2 keep the Sainflou values.
                Case 2
                    If gen IsNot Nothing Then gen.Add_SimpleText("Minikin, 1949 Formulation For Cliff Sea Wall")

                    SetSainFlouValues(alpha, mSTRUCTURE, BB, uid, SS, LL, mwl, WS, q1, q4, z2, q3, q2, p3, q5, gen, DesignType, p2, project)

                    Dim slope As Double
                    ' The slope is rise over run between two surface points. When sea_land is at
                    ' or below GetInt(1) they are at the start of LeftSurface; otherwise they are
                    ' at its upper end, with the run measured to the stage's right X limit. A rise
                    ' of 2 over a run of 10 gives 0.2. Math.Abs applies to the rise only, so the
                    ' run's sign carries through.
                    If sea_land <= BinaryResources.GetInt(1) Then
                        slope = Math.Abs(mSTRUCTURE.LeftSurface(BinaryResources.GetInt(0)).Y - mSTRUCTURE.LeftSurface(BinaryResources.GetInt(1)).Y) / (mSTRUCTURE.LeftSurface(BinaryResources.GetInt(0)).X - mSTRUCTURE.LeftSurface(BinaryResources.GetInt(1)).X)
                    Else
                        slope = Math.Abs(mSTRUCTURE.LeftSurface(mSTRUCTURE.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y - mSTRUCTURE.LeftSurface(mSTRUCTURE.LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)).Y) / (mSTRUCTURE.GetRightXLimit - mSTRUCTURE.LeftSurface(mSTRUCTURE.LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)).X)
                    End If

                    If gen IsNot Nothing Then gen.Add_SimpleEqual(TextDecoder.Decode("", 59013), "", Math.Round(slope, BinaryResources.GetInt(2)), "° (Converted to Degrees)")

                    ' Qwh is the Allsop value computed from the slope, alpha, Hsi and WS.
                    Dim Qwh As Double = Qwh_Allsop(slope, alpha, Hsi, WS, gen)

                    Dim YY As Double = Return_Hinc(gen, BB.ProjectInfo)
                    ' nStar here uses the plain Goda lambda1 and the incident height from
                    ' Return_Hinc.
                    Dim nStar As Double = Goda_nStar(SP, Goda_l1, YY, gen)

                    ' q3 divides Qwh by a weighted sum of nStar and WS. q2 is then a fixed
                    ' multiple of q3, and q4 is mwl itself.
                    q3 = Qwh / (BinaryResources.GetDouble(17) * nStar + BinaryResources.GetDouble(2980) * WS)

                    q1 = mwl + nStar
                    q4 = mwl
                    q2 = BinaryResources.GetDouble(23) * q3

                    q7 = q2
                    s36 = p2

                    If gen IsNot Nothing Then
                        gen.Add_FractionOneByTwo(TextDecoder.Decode("", 59818), "", " * ( ", TextDecoder.Decode("", 59756), "", TextDecoder.Decode("", 59963), TextDecoder.Decode("", 60990), "", TextDecoder.Decode("", 58724), "", "", Math.Round(q3, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 60202))
                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 60587), TextDecoder.Decode("", 60990), Math.Round(q1, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", "MWL", "", Math.Round(q4, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 60566), "", TextDecoder.Decode("", 59818), "", Math.Round(q2, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 59819))
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 58270), "", TextDecoder.Decode("", 59818), "", Math.Round(q7, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 63652))
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), TextDecoder.Decode("", 57731), TextDecoder.Decode("", 58270), "", TextDecoder.Decode("", 59818), TextDecoder.Decode("", 62078), Math.Round(s36, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 60943))
                    End If

                ' Cuomo branch: the Sainflou values are filled first. If WS or Tavg fails its
                ' range test, the whole sub exits, so the outputs stay as SetSainFlouValues left
                ' them, s36 is not updated, and the low-wave steps at the end are skipped.
                Case 4
                    If gen IsNot Nothing Then gen.Add_SimpleText("Cuomo et. al (2010) Non Breaking Wave Impact Formulation")

                    SetSainFlouValues(alpha, mSTRUCTURE, BB, uid, SS, LL, mwl, WS, q1, q4, z2, q3, q2, p3, q5, gen, DesignType, p2, project)

                    Dim DMin, DMax As Double
                    DMin = BinaryResources.GetDouble(4)
                    DMax = BinaryResources.GetDouble(17)

                    ' For the unit system coded GetInt(0), both depth limits are multiplied by the
                    ' BinaryResources factor before the comparison.
                    If BB.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                        DMin *= BinaryResources.GetDouble(310)
                        DMax *= BinaryResources.GetDouble(310)
                    End If

                    ' Each If yields 1 when WS lies outside one limit, and that flag is compared
                    ' with GetInt(1); when either comparison holds, WS and a note go to the trace
                    ' and the sub is left.
                    If (If(Not (WS >= DMin), 1, 0) = BinaryResources.GetInt(1)) Or (If(Not (WS <= DMax), 1, 0) = BinaryResources.GetInt(1)) Then
                        If gen IsNot Nothing Then
                            gen.Add_SimpleEqual("Crest Submergence", "", Math.Round(WS, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                            gen.Add_SimpleText(TextDecoder.Decode("", 61618))
                        End If
                        Exit Sub
                    Else
                        If gen IsNot Nothing Then gen.Add_SimpleEqual(TextDecoder.Decode("", 61617), "", Math.Round(Tavg, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63218))
                    End If

                    ' The period Tavg gets the same two-sided test, with its limits taken from
                    ' BinaryResources at PowerExponent and 2981.
                    If (If(Not (Tavg <= BinaryResources.GetDouble(PowerExponent)), 1, 0) = BinaryResources.GetInt(1)) Or (If(Not (Tavg >= BinaryResources.GetDouble(2981)), 1, 0) = BinaryResources.GetInt(1)) Then
                        If gen IsNot Nothing Then
                            gen.Add_SimpleText("Cuomo et. al., 2010 Non-Breaking Wave Impact Formulation Recommends Only Periods Higher than 10s and lower than 70s ")
                        End If
                        Exit Sub
                    End If

                    ' f8 is WaveLength over a constant, times the arctangent of Hmo over a
                    ' constant multiple of WaveLength; it feeds Qwh_Cuomo_2010 and the trace.
                    Dim f8 As Double = (WaveLength / BinaryResources.GetDouble(397)) * Math.Atan(Hmo / (BinaryResources.GetDouble(2816) * WaveLength))

                    If gen IsNot Nothing Then
                        gen.Add_SimpleEqual(TextDecoder.Decode("", 59111), TextDecoder.Decode("", 62256), Math.Round(f8, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_OneParameterMergeTwoParameterFraction("hc", "", TextDecoder.Decode("", 62789), TextDecoder.Decode("", 60445), TextDecoder.Decode("", 60980) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 60433), TextDecoder.Decode("", 59111), TextDecoder.Decode("", 62256), TextDecoder.Decode("", 61250), TextDecoder.Decode("", 60445), Math.Round(f8, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)

                    End If

                    Dim QWh_Cuomo As Double = Qwh_Cuomo_2010(alpha, f8, WS, Hmo, WaveLength, Cr, gen)

                    ' Since WS cancels inside the first term, f9 reduces to a constant times Hmo
                    ' plus a constant times WS. f10 is a fixed multiple of Hmo and later sets q1 =
                    ' mwl + f10, and f11 is f9 times QWh_Cuomo.
                    Dim f9 As Double = WS * (BinaryResources.GetDouble(2982) * Hmo / WS + BinaryResources.GetDouble(1028))
                    Dim f10 As Double = BinaryResources.GetDouble(83) * Hmo

                    Dim f11 As Double = f9 * QWh_Cuomo

                    ' q2 is Hmo * alpha; with Hmo 2.0 and alpha 10 it is 20.
                    q2 = Hmo * alpha

                    If gen IsNot Nothing Then
                        gen.Add_SimpleEqual(TextDecoder.Decode("", 62789), "", TextDecoder.Decode("", 57645) & Math.Round(f9, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel & TextDecoder.Decode("", 61808))
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 60587), TextDecoder.Decode("", 60990), TextDecoder.Decode("", 60399), "", TextDecoder.Decode("", 59111), TextDecoder.Decode("", 62256), Math.Round(f10, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 61094), TextDecoder.Decode("", 59194), TextDecoder.Decode("", 62789), "", " * ( ", TextDecoder.Decode("", 59756), Math.Round(f11, BinaryResources.GetInt(2)), BB.ProjectInfo.Packaging)
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 59111), TextDecoder.Decode("", 62256), TextDecoder.Decode("", 58154), "", Math.Round(q2, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 59819))
                    End If

                    ' f9, Hmo, QWh_Cuomo, f11, WS plus a multiple of Hmo, and f10 go to
                    ' LinearSolver.loadReturn along with q3; after SetSainFlouValues, this branch
                    ' does not assign q3 itself.
                    LinearSolver.loadReturn(f9, Hmo, QWh_Cuomo, f11, WS + BinaryResources.GetDouble(82) * Hmo, f10, q3)
                    q1 = mwl + f10
                    q4 = mwl + BinaryResources.GetDouble(82) * Hmo
                    q7 = q2

                    If gen IsNot Nothing Then
                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 60587), TextDecoder.Decode("", 60990), Math.Round(q1, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 60407), TextDecoder.Decode("", 62256), Math.Round(q4, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_SimpleEqual(TextDecoder.Decode("", 59818), "", Math.Round(q3, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 62916))
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 58270), "", TextDecoder.Decode("", 59818), "", Math.Round(q7, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 63652))
                    End If

                ' Small-overtopping branch: SetSainFlouValues is not called, so z2 keeps the
                ' surface value from above, while p2, p3, q5 and s36 keep what the caller passed
                ' in unless the final flags change s36.
                Case 5

                    q1 = mwl + BinaryResources.GetDouble(51) * WS
                    q4 = mwl

                    Dim ReturnCP As Double = Me.ReturnCP_ASCE7()
                    ' q3 and q2 share the factor WS * alpha, and q3 adds Cp to the constant, so q3
                    ' - q2 = Cp * WS * alpha; for example, WS 3.0, alpha 10 and Cp 0.5 make q3
                    ' exceed q2 by 15.
                    q3 = (BinaryResources.GetDouble(51) + ReturnCP) * WS * alpha
                    q2 = BinaryResources.GetDouble(51) * WS * alpha
                    q7 = q2

                    If gen IsNot Nothing Then
                        gen.Add_SimpleText("Goda's Approximation for Small Overtopping (ASCE7-22)")

                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 57840), "", Math.Round(q1, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58270), TextDecoder.Decode("", 58270), Math.Round(q4, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_SimpleEqual("Cp ", TextDecoder.Decode("", 59818), Math.Round(ReturnCP, BinaryResources.GetInt(2)), ">= 0.40 for Stepped Slopes")
                        gen.Add_ThreeParameterMerge(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 62445), TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 58502), "", "Crest Submergence", "", "", "", TextDecoder.Decode("", 58154), "", "", TextDecoder.Decode("", 62261), Math.Round(q3, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade)
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 57840), "", TextDecoder.Decode("", 58154), "", Math.Round(q2, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 59819))
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 58270), "", TextDecoder.Decode("", 59818), "", Math.Round(q7, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 63652))
                    End If
                Case 6

                    If gen IsNot Nothing Then gen.Add_SimpleText("ASCE7 - 22 Formulation")

                    ' q1 is mwl plus the incident height; for example, mwl 5.0 and hInc 2.0 give
                    ' 7.0.
                    Dim hInc As Double = Return_Hinc(gen, BB.ProjectInfo)
                    q1 = mwl + hInc
                    q4 = mwl
                    Dim ReturnCP As Double = Me.ReturnCP_ASCE7()

                    Dim Awl As Double = WaveLength
                    ' The stored WaveLength is replaced by the ASCE7-22 wave length from WS and
                    ' PeakPeriod when it equals the value at BinaryResources.GetDouble(8) or when
                    ' WaveLengthMethod is above GetInt(1).
                    If Awl = BinaryResources.GetDouble(8) Or WaveLengthMethod > BinaryResources.GetInt(1) Then
                        Awl = WaveLength_ASCE7_22(BB.ProjectInfo, WS, PeakPeriod)
                    End If
                    If gen IsNot Nothing Then gen.Add_SimpleEqual(TextDecoder.Decode("", 59111), TextDecoder.Decode("", 62256), "MWL", TextDecoder.Decode("", 63715))

                    Dim h1 As Double = BinaryResources.GetDouble(8)

                    ' h1 contributes a breaking-wave value to q3 only when isASCEbreakingWave is
                    ' set; otherwise it keeps its starting value.
                    If isASCEbreakingWave Then
                        h1 = BinaryResources.GetDouble(155)
                        If gen IsNot Nothing Then gen.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60990), TextDecoder.Decode("", 58696), TextDecoder.Decode("", 62227))
                    Else
                        If gen IsNot Nothing Then gen.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 60990), "MWL", TextDecoder.Decode("", 61912))
                    End If

                    ' q3 is a bracket of a constant, a power of (k*WS/Awl)/sinh(k*WS/Awl) and h1,
                    ' scaled by Hs and alpha. q2 divides q3 by the cosh of a multiple of WS/Awl,
                    ' and since cosh is at least 1, q2 is never larger than q3 in size.
                    q3 = (BinaryResources.GetDouble(111) + BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(2855) * WS / Awl / GeometryHelpers.sinh(BinaryResources.GetDouble(2855) * WS / Awl)) ^ BinaryResources.GetDouble(PowerExponent) + h1) * WaveHeightSignificant * alpha
                    q2 = q3 / (Math.Cosh(BinaryResources.GetDouble(397) * WS / Awl))
                    q7 = q2

                    Dim spareQ4, spareZ2, spareQ3, spareQ2 As Double
                    ' q1 is wrapped in parentheses, so VB passes a copy and SetSainFlouValues
                    ' cannot overwrite it. The spare variables likewise absorb its q4, z2, q3 and
                    ' q2 results, so only p3, q5 and p2 come from the Sainflou calculation.
                    SetSainFlouValues(alpha, mSTRUCTURE, BB, uid, SS, LL, mwl, WS, (q1), spareQ4, spareZ2, spareQ3, spareQ2, p3, q5, gen, DesignType, p2, project)

                    If gen IsNot Nothing Then
                        gen.Add_SimpleText("ASCE7-22 Vertical Wave Spectrum")
                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 60587), TextDecoder.Decode("", 60990), Math.Round(q1, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_TwoParameterAdd(TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 58519), "", TextDecoder.Decode("", 60407), TextDecoder.Decode("", 62256), Math.Round(q4, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)
                        gen.Add_SimpleEqual("Cp ", TextDecoder.Decode("", 59818), Math.Round(ReturnCP, BinaryResources.GetInt(2)), ">= 0.40 for Stepped Slopes")

                        gen.Add_SimpleEqual(TextDecoder.Decode("", 62789), TextDecoder.Decode("", 60445), Math.Round(Awl, BinaryResources.GetInt(2)), BB.ProjectInfo.Panel)

                        gen.Add_SimpleEqual(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 61670) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 57710) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 60663) & Math.Round(q3, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 58222))
                        gen.Add_FractionOneByTwo(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 59818), "", "", TextDecoder.Decode("", 60783) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59361), "", "", TextDecoder.Decode("", 57430), "", "", Math.Round(q2, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 63428))
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 58270), "", TextDecoder.Decode("", 59818), "", Math.Round(q7, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 63652))
                    End If

                ' Fallback for any other code: the Sainflou values stand as computed, with q7 set
                ' to q2 and s36 set to p2.
                Case Else

                    If gen IsNot Nothing Then gen.Add_SimpleText("Large Scale Wave Impact Assessment ")

                    SetSainFlouValues(alpha, mSTRUCTURE, BB, uid, SS, LL, mwl, WS, q1, q4, z2, q3, q2, p3, q5, gen, DesignType, p2, project)

                    q7 = q2
                    s36 = p2

                    If gen IsNot Nothing Then
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), "", TextDecoder.Decode("", 58270), "", TextDecoder.Decode("", 59818), "", Math.Round(q7, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 63652))
                        gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), TextDecoder.Decode("", 57731), TextDecoder.Decode("", 58270), "", TextDecoder.Decode("", 59818), TextDecoder.Decode("", 62078), Math.Round(s36, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 60943))
                    End If

            End Select

            ' When this flag is set, s36 takes q2 instead of the branch's value. It runs before
            ' the adjustment below, so with both flags on s36 becomes q2 * lowWaveAdjust, for
            ' example 40 * 0.8 = 32.
            If LowWaveBaseUplift_UseLandwardValue Then

                s36 = q2

                If gen IsNot Nothing Then
                    gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), TextDecoder.Decode("", 57731), TextDecoder.Decode("", 58270), "", TextDecoder.Decode("", 59818), "", Math.Round(s36, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 59024))

                End If

            End If

            ' The adjustment multiplies whatever s36 holds at this point, including a value passed
            ' in unchanged by a branch that never sets it.
            If UseLowWaveAdjustment = True Then
                s36 = s36 * lowWaveAdjust

                If gen IsNot Nothing Then
                    gen.Add_TwoParameterMultiply(TextDecoder.Decode("", 59818), TextDecoder.Decode("", 57731), Math.Round(lowWaveAdjust, BinaryResources.GetInt(2)), "", TextDecoder.Decode("", 59818), TextDecoder.Decode("", 57731), Math.Round(s36, BB.ProjectInfo.Style + BinaryResources.GetInt(0)), BB.ProjectInfo.Grade & TextDecoder.Decode("", 62094))
                End If

            End If

        End Sub
    End Class
End Module
