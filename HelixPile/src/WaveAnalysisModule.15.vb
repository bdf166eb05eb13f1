Imports System.Math

Partial Friend Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings
        ''' <summary>
        ''' Computes the base wave pressures for one stage of one wall and returns them through the
        ''' ByRef outputs htm, hrm, hb, Pmu, Pmu2, mStar, PW0, PW1, q and r, appending each working
        ''' step to the formula builder Q2. It reads the stage from BW.Walls(X).Stages(SectionIndex)
        ''' and derives the depth ds above the wall bottom and the pressure multiplier wl. It then
        ''' branches on Direction to one method: a Goda calculation with optional Takahashi terms,
        ''' two "no BORM" trials, a Proverbs-style case, an ASCE-style case, or a fallback that
        ''' delegates to SetSainFlouValues. When Direction equals the value at resource index 20,
        ''' PROVERBS_METHOD chooses the branch first. After the branch, module flags may replace r
        ''' with Pmu2 and then scale it by lowWaveAdjust.
        ''' </summary>
        Public Sub GenerateWavePressureBaseValues(ByRef SectionIndex As Integer, ByRef BW As SummaryTableBuilder.DesignSection, ByRef X As Integer, ByRef Y As Double, ByRef Z2 As Double, ByRef Q2 As FormulaFormatting.FractionBuilder, ByRef Side As Integer,
                                 ByRef htm As Double, ByRef hrm As Double, ByRef hb As Double, ByRef Pmu As Double, ByRef Pmu2 As Double, ByRef mStar As Double, ByRef PW0 As Double, Direction As Integer, ByRef PW1 As Double, ByRef q As Double, ByRef r As Double, ByRef board As CountryLookup.ProjectModel)
            ' A zero Direction returns at once, so every ByRef output keeps whatever value the
            ' caller passed in.
            If Direction = 0 Then
                Exit Sub
            End If

            Dim BrW As StageListHelpers.StageSettings
            ' BrW is the selected stage; its active levels, its left and right surface points and
            ' its wave settings drive all the geometry below.
            BrW = BW.Walls(X).Stages(SectionIndex)
            ' The stage's significant wave height (its wave settings' Hs).
            Dim WaveHeightSignificant As Double = BrW.WaveSettings.Hs

            ' hb is an output. It is the stage's active wall bottom unless the wall does not use
            ' RT_Wall, in which case Z2 replaces it.
            hb = BrW.WallBottomActive

            If BW.Walls(X).MyWall.UseRT_Wall = False Then
                hb = Z2
            End If

            Dim htc = BrW.WallTopActive

            ' ds follows whichever hb was chosen above; for example Y = 5 and hb = 1.5 give ds =
            ' 3.5.
            Dim ds As Double = Y - hb
            ' wl uses the ground water height of wall 0 whatever X is, scaled by ProjectInfo.Gap;
            ' every pressure below is multiplied by it.
            Dim wl As Double = BW.Walls(0).GroundWater.Height * BW.ProjectInfo.Gap

            ' BETA is held in degrees and converted here for the Goda functions and for the cosine
            ' in q.
            Dim betaRad = GeometryHelpers.ToRadians(BETA)
            Dim L = ReturnWaveLength(WaveLengthMethod, BW.ProjectInfo, Q2)

            ' seaward starts from the module setting and is forced to 1 only when PROVERBS_METHOD
            ' picks the branch.
            Dim seaward As Integer = DesignMethod_Seaward

            ' Direction is passed ByVal, so replacing it here changes only the branch taken, not
            ' the caller's value. A negative result shows a message and then matches no literal
            ' case, so it falls to Case Else.
            If Direction = BinaryResources.GetInt(20) Then

                Direction = PROVERBS_METHOD(SectionIndex, BW, X, Y, Z2, Q2, Side, board)
                seaward = 1
                If Direction < 0 Then
                    MsgBox("", vbOKOnly, UnitConversions.AppTitle & "")
                End If
            End If

            If Q2 IsNot Nothing Then
                Q2.Add_SimpleEqual(GeometryHelpers.CaptionText, "", Math.Round(BETA, 3), "")
                Q2.Add_SimpleEqual("", "", Math.Round(ds, 3), BW.ProjectInfo.Panel)
            End If

            Select Case Direction

                Case 6, 7

                    Select Case Direction
                        Case 6
                            Q2.Add_SimpleText("borm tarafından pürüzlülük düşürülmeksizin hesaplanmıştır")
                        ' This inner case compares against the value at resource index 18, so the
                        ' second text is added only when Direction equals that value.
                        Case BinaryResources.GetInt(18)
                            Q2.Add_SimpleText("pürüzlülük düşürülressiz hesaplanmıştır")
                    End Select

                    ' hIng is the incident wave height; it feeds n_star, the alpha coefficients,
                    ' P1, d0 and q.
                    Dim hIng As Double = Return_Hinc(Q2, BW.ProjectInfo)
                    ' The three lambdas start from the module's Goda values and may be replaced by
                    ' Takahashi values in the rubble mound block below.
                    Dim lamda1 As Double = Goda_l1
                    Dim lamda2 As Double = Goda_l2
                    Dim lamda3 As Double = Goda_l3
                    Q2.Add_SimpleText("Goda (1974) parametreleri kullanılarak:")
                    Q2.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ", lamda1, "")
                    Q2.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ2", lamda2, "")
                    Q2.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ3", lamda3, "")
                    ' n_star is the elevation above Y used for htm.
                    Dim n_star As Double = Goda_nStar(betaRad, lamda1, hIng, Q2)
                    ' d1 scales the wave length and d2 scales the significant wave height;
                    ' together they locate two points seaward of the wall.
                    Dim d1 As Double = BinaryResources.GetDouble(101)
                    Dim d2 As Double = BinaryResources.GetDouble(60)
                    Dim ds0 As Double = Y - Z2
                    Dim hmax As Double = ds
                    Dim np As Double
                    Dim x1 As Double
                    Dim x01 As Double
                    ' On the left side (-1), x1 moves left from the wall X by d1*L but not past
                    ' the first left surface point. On the right, it moves right from the first
                    ' right surface point, capped at GetRightXLimit. x01 is offset from the
                    ' clamped x1: with wall X = 10, d1*L = 4 and the left surface starting at 8,
                    ' x1 = Max(6, 8) = 8 and x01 = 8 - d2*Hs.
                    If Side = -1 Then
                        x1 = BW.Walls(X).MyWall.X
                        x01 = x1
                        x1 = x1 - d1 * L
                        x1 = Max(x1, BrW.LeftSurface(0).X)
                        x01 = x1 - d2 * WaveHeightSignificant
                    Else
                        x1 = BrW.RightSurface(0).X
                        x01 = x1
                        x1 = x1 + d1 * L
                        x1 = Min(x1, BrW.GetRightXLimit)
                        x01 = x1 + d2 * WaveHeightSignificant
                    End If
                    Q2.Add_SimpleEqual("", "xw", Math.Round(x1, 3), BW.ProjectInfo.Panel & ".")
                    Q2.Add_SimpleEqual("", "x0", Math.Round(x01, 3), BW.ProjectInfo.Panel & ".")
                    ' np is the surface level at x1, so Y2 = Y - np is the water depth at that
                    ' point rather than at the wall.
                    np = SurfaceCalculations.Y_SurfaceGeneral(SectionIndex, x1, BW, board)
                    Q2.Add_SimpleEqual("", "nw", Math.Round(np, 3), BW.ProjectInfo.Panel & ".")
                    'calculate the water depth
                    Dim Y2 As Double = ds
                    Y2 = Y - np
                    ' x02 is a surface level (not a coordinate) at x01, and ds02 is the depth
                    ' there; it feeds alfa1 and alfa3.
                    Dim x02 As Double = SurfaceCalculations.Y_SurfaceGeneral(SectionIndex, x01, BW, board)
                    Dim ds02 As Double = Y - x02
                    Q2.Add_TwoParameterSubtract("", "", "", "", "", "", Math.Round(Y2, 3), BW.ProjectInfo.Panel & "")
                    ' The Takahashi reduction applies only when Z2 lies above Y, Y lies above np,
                    ' and RubbleMoundReductions is 1; lamda3 is then reset to the Goda_l1 value.
                    If Z2 > Y And Y > np Then
                        Select Case RubbleMoundReductions
                            Case 1
                                Q2.Add_SimpleText("Takahashi (2004) Parametrelerinden Kırılma Srasını Veren sayının pürüzlülük ile azaltılması yapılacaktır")
                                lamda1 = RoubleMount_Lamda1_Takahashi(hIng, Y2, Q2)
                                lamda3 = Goda_l1
                                lamda2 = RoubleMount_Lamda2_Takahashi()
                                Q2.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ", lamda1, "")
                                Q2.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ2", lamda2, "")
                                Q2.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ3", lamda3, "")
                        End Select

                    End If

                    ' alfa1 and alfa3 use the depth at x01, alfa2 uses the depth at x1 and ds0 = Y
                    ' - Z2, and alfa3 also takes hmax, which is ds.
                    Dim alfa1 As Double = Goda_a1(ds02, L, Q2)
                    Dim alfa2 As Double = Goda_a2(Y2, hIng, ds0, Q2)
                    Dim alfa3 As Double = Goda_a3(ds02, hmax, L, Q2)
                    ' alfastar stays alfa2 unless Direction equals the resource 18 value. In that
                    ' case it becomes the larger of alfa2 and a Takahashi impulsive coefficient
                    ' built from the berm top width on this side, L, Y2 and ds.
                    Dim alfastar As Double = alfa2
                    If Direction = BinaryResources.GetInt(18) Then
                        Dim d1w As Double = Return_BermWidthTop(BrW, Side)
                        Dim alfai0 As Double = Takahashi_alpha_i0(hIng, ds)
                        Dim d11 As Double = Takahashi_d11(d1w, L, Y2, ds)
                        Dim d1t As Double = Takahashi_d1(d11)
                        Dim d22 As Double = Takahashi_d22(d1w, L, Y2, ds)
                        Dim alfa_i0a As Double = Takahashi_alpha_i0(Y2, ds)
                        Dim alfai1 As Double = Takahash_alpha_i1(alfa_i0a, d1t) * alfai0
                        alfastar = Max(alfa2, alfai1)
                    End If
                    ' P1 takes alfastar, so any Takahashi increase reaches P1 and, through alfa3,
                    ' P2.
                    Dim P1 As Double = Goda_p1(betaRad, lamda1, alfa1, lamda2, alfastar, hIng, wl)

                    Dim P2 As Double = alfa3 * P1
                    If Q2 IsNot Nothing Then
                        Q2.Add_TwoParameterMultiply("", "", GeometryHelpers.ConfigTextSeven, "", "P2=", "", Math.Round(P2, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade)
                    End If

                    ' d0 from Return_ho sets both hrm and PW0; mStar comes from SainFlou_p3 using
                    ' d0 and the seaward flag.
                    Dim d0 As Double = Return_ho(DesignMethod, hIng, Y2, WaveHeight, L, Q2, ds, BW.ProjectInfo)
                    mStar = SainFlou_p3(wl, d0, hIng, seaward, Q2, BW.ProjectInfo, "")
                    Pmu2 = P2

                    ' PW1 is derived from P2 and later becomes r in this branch.
                    PW1 = SailFlou_p2bot_seaward(wl, P2, hIng, ds, L, seaward, Q2, BW.ProjectInfo, "")

                    Pmu = P1

                    htm = Y + n_star
                    hrm = Y + d0
                    PW0 = Y - hIng + d0
                    ' q is built only from constants, BETA, lamda3, alfa1, alfa3, wl and hIng; it
                    ' does not use P1 or P2.
                    q = BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(9) + Cos(betaRad)) * lamda3 * alfa1 * alfa3 * wl * hIng
                    r = PW1

                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleEqual("", "", Math.Round(Pmu2, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                        Q2.Add_SimpleEqual("", "", Math.Round(Pmu, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(htm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(hrm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_ThreeParameterMerge("", "", "", "", "", "", "", "", "", "", "", "", "", "", "", Math.Round(PW0, 3), BW.ProjectInfo.Panel)
                        Q2.Add_ThreeParameterMerge("", " = ", "" & GeometryHelpers.CaptionText & "" & GeometryHelpers.ConfigTextOne, "", "", "", "", GeometryHelpers.ConfigTextSeven & "" & GeometryHelpers.ConfigTextSeven & "", "", "", "", "", "", "", "", Math.Round(q, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade)
                        Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(r, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                    End If



                ' SetSainFlouValues runs first to fill every output, then the Allsop result
                ' overrides Pmu, Pmu2, htm, hrm and q; PW0, mStar and PW1 keep their
                ' SetSainFlouValues values.
                Case 8
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleText("no BORM - first trial")
                    End If
                    SetSainFlouValues(wl, BrW, BW, SectionIndex, X, L, Y, ds, htm, hrm, hb, Pmu, Pmu2, mStar, PW0, Q2, seaward, PW1, board)

                    Dim tb As Double
                    ' tb is the toe slope. On the left it uses the first two left surface points,
                    ' e.g. (0,0) and (4,2) give 0.5. On the right it uses the last two right
                    ' points, but the run ends at GetRightXLimit rather than at the last point's
                    ' X. Only the rise is taken as an absolute value.
                    If Side <= 0 Then
                        tb = Math.Abs(BrW.LeftSurface(1).Y - BrW.LeftSurface(0).Y) / (BrW.LeftSurface(1).X - BrW.LeftSurface(0).X)
                    Else
                        tb = Math.Abs(BrW.RightSurface(BrW.RightSurface.GetUpperBound(0)).Y - BrW.RightSurface(BrW.RightSurface.GetUpperBound(0) - 1).Y) / (BrW.GetRightXLimit - BrW.RightSurface(BrW.RightSurface.GetUpperBound(0) - 1).X)
                    End If
                    Q2.Add_SimpleEqual("tbr ", "", Math.Round(tb, 3), "")
                    Dim Qwh As Double = Qwh_Allsop(tb, wl, Hsi, ds, Q2)
                    Dim hIng As Double = Return_Hinc(Q2, BW.ProjectInfo)
                    ' lamda1 here holds the Goda_nStar result, so it acts as an elevation above Y
                    ' both in the Pmu divisor and in htm.
                    Dim lamda1 As Double = Goda_nStar(betaRad, Goda_l1, hIng, Q2)


                    ' Pmu turns the Allsop force Qwh into a pressure by dividing it by a weighted
                    ' sum of lamda1 and ds.
                    Pmu = Qwh / (BinaryResources.GetDouble(17) * lamda1 + BinaryResources.GetDouble(2980) * ds)
                    htm = Y + lamda1
                    hrm = Y
                    Pmu2 = BinaryResources.GetDouble(23) * Pmu
                    q = Pmu2
                    r = PW1
                    If Q2 IsNot Nothing Then
                        Q2.Add_FractionOneByTwo("", " = ", "", "", "", "", "", "", "", "", "", Math.Round(Pmu, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(htm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(hrm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_TwoParameterMultiply("", "=", "23", "", "=", "", Math.Round(Pmu2, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                        Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(q, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                        Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(r, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                    End If


                ' SetSainFlouValues runs before the validity checks, so an early exit below leaves
                ' its values in the outputs, while q and r keep whatever they held on entry.
                Case 10
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleText("no BORM - second trial")
                    End If
                    SetSainFlouValues(wl, BrW, BW, SectionIndex, X, L, Y, ds, htm, hrm, hb, Pmu, Pmu2, mStar, PW0, Q2, seaward, PW1, board)
                    Dim alfaf As Double = BinaryResources.GetDouble(4)
                    Dim alfa_s As Double = BinaryResources.GetDouble(17)
                    ' When UnitSystem is 1, both depth limits are scaled by the same resource
                    ' factor, so the valid range keeps its shape.
                    If BW.ProjectInfo.UnitSystem = 1 Then
                        alfaf *= BinaryResources.GetDouble(310)
                        alfa_s *= BinaryResources.GetDouble(310)
                    End If
                    ' The Cuomo method continues only when ds lies strictly between alfa_s and
                    ' alfaf; a depth equal to either limit also exits.
                    If ds >= alfaf Or ds <= alfa_s Then
                        If Q2 IsNot Nothing Then
                            Q2.Add_SimpleEqual("", "", Math.Round(ds, 3), BW.ProjectInfo.Panel)
                            Q2.Add_SimpleText("0.07n<1 or 0.23n>1 metre")
                        End If
                        Exit Sub
                    End If
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleEqual("", "", Math.Round(Tavg, 3), "")
                    End If


                    ' Tavg must likewise lie strictly between its two limits, or the branch exits.
                    If Tavg <= BinaryResources.GetDouble(PowerExponent) Or Tavg >= BinaryResources.GetDouble(2981) Then
                        If Q2 IsNot Nothing Then
                            Q2.Add_SimpleText("Tavg")
                        End If
                        Exit Sub
                    End If
                    ' thetab is derived from the module WaveLength and Hmo, not from the stage's
                    ' L, and it is passed on to Qwh_Cuomo_2010.
                    Dim thetab As Double = WaveLength / BinaryResources.GetDouble(397) * Atan(Hmo / (BinaryResources.GetDouble(2816) * WaveLength))
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleEqual("", "", Math.Round(thetab, 3), BW.ProjectInfo.Panel)
                        Q2.Add_OneParameterMergeTwoParameterFraction("", " = ", "", "", "" & GeometryHelpers.SecondaryLabel & "", "", "", "", "", Math.Round(thetab, 3), BW.ProjectInfo.Panel)
                    End If
                    ' PmuCuomo is the product of the lever c1, which grows with Hmo/ds, and the
                    ' Cuomo factor Phi.
                    Dim Phi As Double = Qwh_Cuomo_2010(wl, thetab, ds, Hmo, WaveLength, Cr, Q2)
                    Dim c1 As Double = ds * (BinaryResources.GetDouble(2982) * Hmo / ds + BinaryResources.GetDouble(1028))
                    Dim Pu3 As Double = BinaryResources.GetDouble(83) * Hmo


                    Dim PmuCuomo As Double = c1 * Phi
                    Pmu2 = Hmo * wl
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleEqual("", "", "" & Math.Round(c1, 3), BW.ProjectInfo.Panel & "")

                        Q2.Add_TwoParameterMultiply("", " = ", "11.3", "", "Hmo=", "", Math.Round(Pu3, 3), BW.ProjectInfo.Panel)
                        Q2.Add_TwoParameterMultiply("", " = ", "11.3", "", "Hmo=", "", Math.Round(PmuCuomo, 3), BW.ProjectInfo.Packaging)
                        Q2.Add_TwoParameterMultiply("", "", "", "", " =", "", Math.Round(Pmu2, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                    End If
                    ' loadReturn receives the Cuomo terms, the elevation ds plus a multiple of
                    ' Hmo, Pu3, and Pmu. Pmu is passed last, and this branch does not otherwise
                    ' reassign it after SetSainFlouValues.
                    Call LinearSolver.loadReturn(c1, Hmo, Phi, PmuCuomo, ds + BinaryResources.GetDouble(82) * Hmo, Pu3, Pmu)
                    ' hrm uses the same Hmo multiple as the elevation passed to loadReturn,
                    ' measured up from Y.
                    htm = Y + Pu3
                    hrm = Y + BinaryResources.GetDouble(82) * Hmo
                    q = Pmu2
                    If Q2 IsNot Nothing Then
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(htm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(hrm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_SimpleEqual("", "", Math.Round(Pmu, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                        Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(q, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")

                    End If


                ' The Proverbs case uses only ds, wl and cp: Pmu exceeds Pmu2 by exactly cp*ds*wl.
                ' r, PW0, PW1 and mStar are not assigned here.
                Case 11
                    htm = Y + BinaryResources.GetDouble(51) * ds
                    hrm = Y
                    Dim cp As Double = ReturnCP_ASCE7()
                    Pmu = (BinaryResources.GetDouble(51) + cp) * ds * wl
                    Pmu2 = BinaryResources.GetDouble(51) * ds * wl
                    q = Pmu2
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleText("Proverbs method")
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(htm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(hrm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_SimpleEqual("  CP=", "", Math.Round(cp, 3), " kN/m^2")
                        Q2.Add_ThreeParameterMerge("qpmu", "", "", " = ", "", " ", "", "(1/2)[", "3", "", "", " ,", "Pall1", "", "", Math.Round(Pmu, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade)
                        Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(Pmu2, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                        Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(q, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                    End If

                ' The ASCE case sets the top at Y + hIng, but its pressure uses the stage's
                ' significant height rather than hIng.
                Case 12
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleText("")
                    End If
                    Dim hIng As Double = Return_Hinc(Q2, BW.ProjectInfo)
                    htm = Y + hIng
                    hrm = Y
                    Dim cp As Double = ReturnCP_ASCE7()

                    Dim Lasce = WaveLength
                    ' The ASCE wave length replaces WaveLength when WaveLength equals the resource
                    ' 8 value or when any wave length method above zero is set.
                    If Lasce = BinaryResources.GetDouble(8) Or WaveLengthMethod > 0 Then
                        Lasce = WaveLength_ASCE7_22(BW.ProjectInfo, ds, PeakPeriod)
                    End If
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleEqual("", "", "", "")
                    End If
                    Dim fb As Double = BinaryResources.GetDouble(8)
                    ' fb adds a breaking-wave term only when isASCEbreakingWave is set; otherwise
                    ' it takes the resource 8 value.
                    If isASCEbreakingWave = True Then
                        fb = BinaryResources.GetDouble(155)
                        If Q2 IsNot Nothing Then
                            Q2.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", "", "")
                        End If
                    Else
                        If Q2 IsNot Nothing Then
                            Q2.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", "", "")
                        End If
                    End If
                    ' Pmu combines a constant, a depth term in ds/Lasce raised to a resource
                    ' power, and fb, all scaled by the significant height and wl. Pmu2 then
                    ' reduces it by a cosh of ds/Lasce.
                    Pmu = (BinaryResources.GetDouble(111) + BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(2855) * ds / Lasce / GeometryHelpers.sinh(BinaryResources.GetDouble(2855) * ds / Lasce)) ^ BinaryResources.GetDouble(PowerExponent) + fb) * WaveHeightSignificant * wl
                    Pmu2 = Pmu / Cosh(BinaryResources.GetDouble(397) * ds / Lasce)
                    q = Pmu2
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleText("")
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(htm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_TwoParameterAdd("", "", "", "", "=", "", Math.Round(hrm, 3), BW.ProjectInfo.Panel)
                        Q2.Add_SimpleEqual("  CP=", "", Math.Round(cp, 3), " kN/m^2")
                        Q2.Add_SimpleEqual("", "", Math.Round(Lasce, 3), BW.ProjectInfo.Panel)
                        Q2.Add_SimpleEqual("", "=", "0." & GeometryHelpers.SecondaryLabel & "" & GeometryHelpers.SecondaryLabel & "" & Math.Round(Pmu, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")

                        Q2.Add_FractionOneByTwo("", "=", "", "m", "", "" & GeometryHelpers.SecondaryLabel & "", "", "", "", "", "", Math.Round(Pmu2, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                        Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(q, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")

                    End If

                ' Any other Direction, including a negative one from PROVERBS_METHOD, uses the
                ' SetSainFlouValues outputs directly, with q taken from Pmu2 and r from PW1.
                Case Else
                    If Q2 IsNot Nothing Then
                        Q2.Add_SimpleText("others")
                    End If
                    SetSainFlouValues(wl, BrW, BW, SectionIndex, X, L, Y, ds, htm, hrm, hb, Pmu, Pmu2, mStar, PW0, Q2, seaward, PW1, board)


                    q = Pmu2
                    r = PW1
                    If Q2 IsNot Nothing Then
                        Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(q, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                        Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(r, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")

                    End If
            End Select

            ' These adjustments run after every branch. The landward flag replaces r with Pmu2
            ' before the low-wave factor scales it, so with Pmu2 = 20 and lowWaveAdjust = 0.5, r
            ' ends at 10.
            If LowWaveBaseUplift_UseLandwardValue = True Then
                r = Pmu2
                If Q2 IsNot Nothing Then
                    Q2.Add_TwoParameterMultiply("", "", "", "", "=", "", Math.Round(r, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
                End If
            End If
            If UseLowWaveAdjustment = True Then
                r = r * lowWaveAdjust
                Q2.Add_TwoParameterMultiply("", "", Math.Round(lowWaveAdjust, 3), "", " = ", "", Math.Round(r, BW.ProjectInfo.Style + 1), BW.ProjectInfo.Grade & "")
            End If
        End Sub


    End Class
End Module
