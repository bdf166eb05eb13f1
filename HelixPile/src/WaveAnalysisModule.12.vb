Option Compare Text
Imports System.Math

Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' متد محاسبه نرخ سرریز دریایی موج شکن قائم(امواج زیر شکست)
        ''' </summary>
        Public Function OvertopFlowRate(ByRef sakht As Integer, ByRef Slice As SummaryTableBuilder.DesignSection, ByRef SliceIndex As Integer,
                                  ByRef H_Overtooping_Point As Double, ByRef WL_Overtooping_Point As Double, ByRef rpt As FormulaFormatting.FractionBuilder, ByRef workingDepthLevelIndex As Integer, ByRef OverToppingMethod As Integer, ByRef XX As CountryLookup.ProjectModel) As Double
            ' OverToppingMethod is set before any early exit, so even a skipped or aborted
            ' calculation leaves it holding a defined code. It is replaced with the chosen code
            ' near the end.
            OverToppingMethod = BinaryResources.GetInt(1)
            ' An EuroTopEquation at or below the GetInt(1) threshold disables the calculation. The
            ' resource value is then returned before anything is written to the report.
            If EuroTopEquation <= BinaryResources.GetInt(1) Then Return BinaryResources.GetDouble(3)
            Dim hs As Double
            Dim Sp As Double
            Dim Rc As Double
            Dim B As Double
            Dim TA As Double
            Dim Temp As Double
            Dim LW_HW As Double
            rpt.Add_SimpleText(TextDecoder.Decode("", 59312))
            ' The stage comes from wall SliceIndex at index sakht. hs starts as the stage's active
            ' wall bottom, but is replaced by the overtopping water level when that wall's
            ' UseRT_Wall is False.
            Dim wss_N_1 = Slice.Walls(SliceIndex).Stages(sakht)
            hs = wss_N_1.WallBottomActive
            If Slice.Walls(SliceIndex).MyWall.UseRT_Wall = False Then
                hs = WL_Overtooping_Point
            End If
            '计算总水深和静水面以上水深
            Dim d As Double = wss_N_1.WallTopActive
            ' TA is the overtopping point level minus hs. LW_HW is the same level minus the water
            ' level; for example, 5.0 - 3.0 gives 2.0, and it later serves as the numerator of
            ' depthRatio. Both report lines that follow print TA.
            TA = H_Overtooping_Point - hs
            LW_HW = H_Overtooping_Point - WL_Overtooping_Point
            rpt.Add_SimpleEqual(TextDecoder.Decode("", 61618), TextDecoder.Decode("", 60450), System.Math.Round(TA, BinaryResources.GetInt(2)), Slice.ProjectInfo.pan & TextDecoder.Decode("", 59623))
            rpt.Add_SimpleEqual(TextDecoder.Decode("", 61618), TextDecoder.Decode("", 62035), System.Math.Round(TA, BinaryResources.GetInt(2)), Slice.ProjectInfo.pan & TextDecoder.Decode("", 60937))

            GeometryHelpers.ToRadians(BETA)
            '计算平台高度和宽度以及静水面以上的高度
            Return_BermHeightAndBaseWidth(wss_N_1, workingDepthLevelIndex, Rc, B, Sp, Slice.ProjectInfo)

            rpt.Add_SimpleEqual(TextDecoder.Decode("", 63646), TextDecoder.Decode("", 63209), System.Math.Round(Rc, BinaryResources.GetInt(2)), Slice.ProjectInfo.pan & TextDecoder.Decode("", 59579))
            rpt.Add_SimpleEqual(TextDecoder.Decode("", 63646), TextDecoder.Decode("", 60588), System.Math.Round(Sp, BinaryResources.GetInt(2)), Slice.ProjectInfo.pan & TextDecoder.Decode("", 59674))
            rpt.Add_SimpleEqual(TextDecoder.Decode("", 59565), TextDecoder.Decode("", 58354), System.Math.Round(Sp, BinaryResources.GetInt(2)), Slice.ProjectInfo.pan & TextDecoder.Decode("", 59736))
            '计算静水面以上的斜边长度,R
            Dim R As Double = BinaryResources.GetDouble(17) * (Sp + Rc)
            rpt.Add_FractionTwoByOne(TextDecoder.Decode("", 63646), TextDecoder.Decode("", 58611), TextDecoder.Decode("", 63646), TextDecoder.Decode("", 63209), "", TextDecoder.Decode("", 63646), TextDecoder.Decode("", 60588), "", TextDecoder.Decode("", 63104), "", "", System.Math.Round(R, BinaryResources.GetInt(2)), Slice.ProjectInfo.pan & TextDecoder.Decode("", 58897))
            ' ToeDepth is the overtopping level minus the general surface height at B for stage
            ' sakht, using the XX model. It is the divisor of depthRatio and the DVbottom-style
            ' argument of the last four equations.
            Dim ToeDepth As Double = H_Overtooping_Point - SurfaceCalculations.Y_SurfaceGeneral(sakht, B, Slice, XX)

            Dim Ll As Double = ReturnWaveLength(WaveLengthMethod, Slice.ProjectInfo, rpt)
            ' The steepness is Hmo over the returned wave length; for example, 1.5 / 60 gives
            ' 0.025. Only the last four equation routines use it.
            Dim Steepness As Double = Hmo / Ll
            rpt.Add_SimpleEqual(TextDecoder.Decode("", 63525), TextDecoder.Decode("", 61127), System.Math.Round(Hmo, BinaryResources.GetInt(2)), Slice.ProjectInfo.pan)
            rpt.Add_FractionSimple(TextDecoder.Decode("", 60725), TextDecoder.Decode("", 61127), "", TextDecoder.Decode("", 63525), TextDecoder.Decode("", 61127), "", "", TextDecoder.Decode("", 59653), TextDecoder.Decode("", 59065), "", "", System.Math.Round(Steepness, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60286))
            Dim EuroTopEquation_Para As Integer = EuroTopEquation
            ' TA_SWL is the active wall top minus the overtopping level; for example, 7.0 - 5.0
            ' gives 2.0. It is the freeboard passed to every equation and the numerator of
            ' beta_VU_WallCoefficient.
            Dim TA_SWL As Double = wss_N_1.WallTopActive - H_Overtooping_Point
            rpt.Add_TwoParameterSubtract(TextDecoder.Decode("", 59883), TextDecoder.Decode("", 59755), TextDecoder.Decode("", 61258), TextDecoder.Decode("", 59630), TextDecoder.Decode("", 61258), TextDecoder.Decode("", 60450), System.Math.Round(TA_SWL, BinaryResources.GetInt(2)), Slice.ProjectInfo.pan)
            ' CBool gives True for any nonzero resource integer. cjq plays the role openBerm plays
            ' in the other overload, gating the sub-branches of automatic selection.
            Dim cjq As Boolean = CBool(BinaryResources.GetInt(0)) '是否进入空气夹带
            Select Case AlphaMode

                Case 0
                    Dim alphaFound As Boolean
                    ' As in the other overload, the flag passed to the angle search depends on
                    ' whether workingDepthLevelIndex is at or below the GetInt(1) threshold. The
                    ' angle comes back through Temp.
                    If workingDepthLevelIndex <= BinaryResources.GetInt(1) Then
                        alphaFound = SoilSpringSetup.SingleStageSurfaceAlpha(Temp, wss_N_1, CBool(BinaryResources.GetInt(0)))
                    Else
                        alphaFound = SoilSpringSetup.SingleStageSurfaceAlpha(Temp, wss_N_1, CBool(BinaryResources.GetInt(1)))
                    End If
                    If alphaFound Then
                        rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62606), System.Math.Round(GeometryHelpers.DEG(Temp), BinaryResources.GetInt(3)), TextDecoder.Decode("", 59457))
                        ' A rounded angle matching the resource value sets cjq from GetInt(1). A
                        ' non-matching angle whose tangent magnitude exceeds the resource limit
                        ' returns a fallback value, leaving OverToppingMethod at its initial code.
                        If System.Math.Round(Temp, BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) Then
                            cjq = CBool(BinaryResources.GetInt(1))
                            rpt.Add_SimpleText(TextDecoder.Decode("", 61166))
                        Else
                            rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62606), System.Math.Round(GeometryHelpers.DEG(Temp), BinaryResources.GetInt(3)), TextDecoder.Decode("", 57642))
                            If System.Math.Abs(System.Math.Tan(Temp)) <= BinaryResources.GetDouble(16) Then
                                rpt.Add_SimpleText(TextDecoder.Decode("", 57955))
                                cjq = CBool(BinaryResources.GetInt(0))
                            Else
                                rpt.Add_SimpleText(TextDecoder.Decode("", 61957))
                                Return BinaryResources.GetDouble(192)
                            End If
                        End If
                    Else
                        rpt.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62606), System.Math.Round(GeometryHelpers.DEG(Temp), BinaryResources.GetInt(3)), TextDecoder.Decode("", 62392))
                        rpt.Add_SimpleText(TextDecoder.Decode("", 63729))
                        cjq = CBool(BinaryResources.GetInt(0))
                    End If

                ' This mode sets cjq without any angle lookup. An AlphaMode matching neither case
                ' leaves cjq at its initial value.
                Case BinaryResources.GetInt(3)
                    cjq = CBool(BinaryResources.GetInt(1))
                    rpt.Add_SimpleText(TextDecoder.Decode("", 60325))
            End Select
            ' Automatic selection starts from code GetInt(3). The beta_VU_WallCoefficient ratio
            ' later chooses between the small and standard variants, for example 2.0 / 1.5 ≈ 1.33.
            If EuroTopEquation = BinaryResources.GetInt(0) Then
                EuroTopEquation_Para = BinaryResources.GetInt(3)
                rpt.Add_SimpleText(TextDecoder.Decode("", 58033))
                Dim beta_VU_WallCoefficient = TA_SWL / Hmo

                rpt.Add_FractionSimple(TextDecoder.Decode("", 62829), TextDecoder.Decode("", 63104), TextDecoder.Decode("", 59883), TextDecoder.Decode("", 59755), TextDecoder.Decode("", 63525), TextDecoder.Decode("", 61127), System.Math.Round(beta_VU_WallCoefficient, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58596))
                If cjq Then
                    rpt.Add_SimpleText(TextDecoder.Decode("", 58717))
                    ' depthRatio = LW_HW / ToeDepth; for example, 2.0 / 8.0 gives 0.25. A zero
                    ' ToeDepth gives an infinite or NaN ratio rather than an exception.
                    Dim depthRatio = LW_HW / ToeDepth
                    rpt.Add_FractionSimple(TextDecoder.Decode("", 62829), TextDecoder.Decode("", 61290), TextDecoder.Decode("", 61618), TextDecoder.Decode("", 62035), TextDecoder.Decode("", 63525), TextDecoder.Decode("", 61127), System.Math.Round(depthRatio, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58596))
                    If depthRatio > BinaryResources.GetDouble(111) Then
                        rpt.Add_SimpleText(TextDecoder.Decode("", 60592))
                        ' s_ds uses the WaveLength field and a resource exponent on ToeDepth.
                        ' Below its threshold, beta_VU_WallCoefficient selects code CodeFifteen or
                        ' 16; otherwise code 2 applies.
                        Dim s_ds = ToeDepth ^ BinaryResources.GetDouble(PowerExponent) / (Hmo * WaveLength)
                        rpt.Add_FractionOneByTwo(TextDecoder.Decode("", 61749), TextDecoder.Decode("", 63104), TextDecoder.Decode("", 59565), TextDecoder.Decode("", 57502), TextDecoder.Decode("", 63104), TextDecoder.Decode("", 63525), TextDecoder.Decode("", 61127), "", TextDecoder.Decode("", 59653), "", "", System.Math.Round(s_ds, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58596))
                        If s_ds < BinaryResources.GetDouble(618) Then
                            If beta_VU_WallCoefficient < BinaryResources.GetDouble(897) Then
                                EuroTopEquation_Para = BinaryResources.GetInt(CodeFifteen)
                                rpt.Add_SimpleText(TextDecoder.Decode("", 59504))
                            Else
                                EuroTopEquation_Para = BinaryResources.GetInt(16)
                                rpt.Add_SimpleText(TextDecoder.Decode("", 60192))
                            End If
                        Else
                            EuroTopEquation_Para = BinaryResources.GetInt(2)
                            rpt.Add_SimpleText(TextDecoder.Decode("", 59186))
                        End If
                    Else
                        rpt.Add_SimpleText(TextDecoder.Decode("", 62173))
                        ' hj = ToeDepth * LW_HW / (Hmo * WaveLength). Below its threshold code 2
                        ' applies; otherwise the wall coefficient selects code 17 or 18.
                        Dim hj = ToeDepth * LW_HW / (Hmo * WaveLength)
                        rpt.Add_FractionTwoByTwo(TextDecoder.Decode("", 61749), TextDecoder.Decode("", 63104), TextDecoder.Decode("", 59565), TextDecoder.Decode("", 57502), "", TextDecoder.Decode("", 61618), TextDecoder.Decode("", 62035), "", TextDecoder.Decode("", 63525), TextDecoder.Decode("", 61127), "", TextDecoder.Decode("", 59653), "", "", System.Math.Round(hj, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58596))
                        If hj < BinaryResources.GetDouble(58) Then
                            EuroTopEquation_Para = BinaryResources.GetInt(2)
                            rpt.Add_SimpleText(TextDecoder.Decode("", 61370))
                        Else
                            If beta_VU_WallCoefficient < BinaryResources.GetDouble(897) Then
                                EuroTopEquation_Para = BinaryResources.GetInt(17)
                                rpt.Add_SimpleText(TextDecoder.Decode("", 59193))
                            Else
                                EuroTopEquation_Para = BinaryResources.GetInt(18)
                                rpt.Add_SimpleText(TextDecoder.Decode("", 57491))
                            End If
                        End If
                    End If
                End If

            End If
            ' The final code is handed back through OverToppingMethod, and its text is reported
            ' only when OverTopMethodString returns a non-empty string.
            OverToppingMethod = EuroTopEquation_Para
            Dim S84 As String = OverTopMethodString(EuroTopEquation_Para)
            If S84 <> "" Then rpt.Add_SimpleText(S84)
            ' Cases 0 to 5 after the offset pick the equation. LW_HW and ToeDepth fill the
            ' positions that the other overload fills with DVtop and DVbottom.
            Select Case EuroTopEquation_Para - BinaryResources.GetInt(3)
                Case 0
                    Return q_EQ_6_49(Hmo, TA_SWL, Slice.ProjectInfo, rpt)
                Case 1
                    Return q_EQ_6_50(Hmo, TA_SWL, Slice.ProjectInfo, rpt)
                Case 2
                    Return q_EQ_6_51(Hmo, TA_SWL, ToeDepth, Steepness, Slice.ProjectInfo, rpt)
                Case 3
                    Return q_EQ_6_52(Hmo, TA_SWL, ToeDepth, Steepness, Slice.ProjectInfo, rpt)
                Case 4
                    Return q_EQ_6_53(Hmo, TA_SWL, Steepness, LW_HW, ToeDepth, Slice.ProjectInfo, rpt)
                Case 5
                    Return q_EQ_6_54(Hmo, TA_SWL, Steepness, LW_HW, ToeDepth, Slice.ProjectInfo, rpt)
            End Select
            ' Reached when the offset code lies outside 0 to 5, for example a configured
            ' EuroTopEquation above the dispatch range. The method then returns zero flow.
            Return 0

        End Function

    End Class

End Module
