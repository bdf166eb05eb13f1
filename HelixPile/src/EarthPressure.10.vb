Partial Module EarthPressure

    ''' <summary>
    ''' Returns a value interpolated linearly in DR between CN2 (at DR = 0) and CN1 (at DR = 1). For
    ''' example, DR 0.5 with CN1 10 and CN2 4 gives 0.5 × 6 + 4 = 7. DR is ByRef, so the caller sees
    ''' the computed and capped value. If neither depth block runs, CN1 and CN2 stay at their
    ''' default 0 and the result is 0.
    ''' </summary>
    Function Soil_EST_GT_Nspt(ByRef Nspt As Double, ByVal FieldTest As Integer,
                              ByRef depth As Double, ByRef DR As Double, ByRef report As FormulaFormatting.FractionBuilder,
                              ByVal showproc As Boolean, ByRef sptcorr As ProjectInfoHelper.ProjectInfo2) As Double
        Dim CN1, CN2 As Double
        Dim verbose As Integer = BinaryResources.GetInt(0)

        ' When showproc is False, DR is derived here from Nspt; when it is True, the caller's DR
        ' is used as passed.
        If showproc = False Then
            If FieldTest = BinaryResources.GetInt(3) Then
                ' For the field test that matches GetInt(3), DR is Nspt divided by a table
                ' constant, and the step is written to the report.
                DR = Nspt / BinaryResources.GetDouble(195)
                report.Add_FractionSimple(TextDecoder.Decode("", 58737), "", "", "DR = N<sub>55</sub>",
                    "/", "", "", "√", "", "", "", DR, "N<sub>55</sub>")
            Else
                ' Other field tests use the sand estimate from Soil_EST_DR_Sand_Nspt, which also
                ' receives the report, divided by GetDouble(88).
                DR = Soil_EST_DR_Sand_Nspt(Nspt, report) / BinaryResources.GetDouble(88)
            End If
        End If


        ' A depth at or above the threshold selects CN1 and CN2 for field test 0, 1 or 2 and caps
        ' DR. Any other FieldTest leaves both coefficients at 0.
        If depth >= BinaryResources.GetDouble(Eleven) Then
            verbose = BinaryResources.GetInt(0)
            Select Case FieldTest
                Case 0
                    CN1 = BinaryResources.GetDouble(1034) : CN2 = BinaryResources.GetDouble(377)
                    ' Each field test caps DR at its own table maximum, so the DR written back can
                    ' be lower than the one derived above.
                    DR = Math.Min(DR, BinaryResources.GetDouble(102))
                Case 1
                    CN1 = BinaryResources.GetDouble(1034) : CN2 = BinaryResources.GetDouble(377)
                    DR = Math.Min(DR, BinaryResources.GetDouble(9))
                Case 2
                    CN1 = BinaryResources.GetDouble(306) : CN2 = BinaryResources.GetDouble(831)
                    DR = Math.Min(DR, BinaryResources.GetDouble(9))
            End Select
            ' Both coefficients are scaled by the ratio of Gravity in the first MaterialTable
            ' entry to Gravity in the entry indexed by CInt(depth minus a constant). The lookup
            ' index therefore moves with depth.
            CN1 *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / (UnitConversions.MaterialTable(CInt(depth - BinaryResources.GetDouble(9))).Gravity)
            CN2 *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Gravity / (UnitConversions.MaterialTable(CInt(depth - BinaryResources.GetDouble(9))).Gravity)
        End If

        ' An exact equality test on a Double, so this block runs only when depth matches the
        ' constant exactly. If the block above also ran, this one overwrites its coefficients
        ' without the Gravity scaling. This block also writes CN1 and CN2 to the report.
        If depth = BinaryResources.GetDouble(9) Then
            Select Case FieldTest
                Case 0
                    CN1 = BinaryResources.GetDouble(691) : CN2 = BinaryResources.GetDouble(1047)
                    DR = Math.Min(DR, BinaryResources.GetDouble(102))
                Case 1
                    CN1 = BinaryResources.GetDouble(109) : CN2 = BinaryResources.GetDouble(88)
                    DR = Math.Min(DR, BinaryResources.GetDouble(9))
                Case 2
                    CN1 = BinaryResources.GetDouble(109) : CN2 = BinaryResources.GetDouble(1047)
                    DR = Math.Min(DR, BinaryResources.GetDouble(9))
            End Select

            report.Add_SimpleEqual("DR" & GeometryHelpers.ConfigTextNine, "=", CStr(Math.Round(CN1, ApplicationBase.iNumbersAfterComma + BinaryResources.GetInt(0))), "")
            report.Add_SimpleEqual("DRNP" & GeometryHelpers.ConfigTextNine, "=", CStr(Math.Round(CN2, ApplicationBase.iNumbersAfterComma + BinaryResources.GetInt(0))), "")
        End If

        ' Rounded to verbose digits, which both assignments set to GetInt(0). The report line
        ' below uses ApplicationBase.iNumbersAfterComma instead.
        Soil_EST_GT_Nspt = Math.Round(DR * (CN1 - CN2) + CN2, verbose)

        report.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextNine, "D<sub class='r'>r</sub>", TextDecoder.Decode("", 57932) & GeometryHelpers.ConfigTextNine, "=", "",
                                  TextDecoder.Decode("", 61880), "", GeometryHelpers.ConfigTextNine, "=", "", TextDecoder.Decode("", 61616), GeometryHelpers.ConfigTextNine, "=", "", "",
                                  CStr(Math.Round(Soil_EST_GT_Nspt, ApplicationBase.iNumbersAfterComma)), "")
        Return Soil_EST_GT_Nspt
    End Function

    ''' <summary>
    ''' Scales n60 by the ratio of two factors, each the square root of a table constant over a
    ''' stress, capped at LimitRange (default 2). When neither factor is capped the constant
    ''' cancels, giving n60 × √(Sigma_ref / Sigma_o). For example, n60 20 with Sigma_o four times
    ''' Sigma_ref gives 10.
    ''' </summary>
    Function AdjustN60ByStress(n60 As Double, Sigma_o As Double, Sigma_ref As Double, Optional LimitRange As Double = 2) As Double
        ' Each stress becomes a 0/1 flag by comparison with the same table constant, and each flag
        ' is checked against GetInt(1). An n60 below that constant also throws ArgumentException.
        If (If(Not (Sigma_o <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) Or (If(Not (Sigma_ref <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) Or n60 < BinaryResources.GetDouble(8) Then
            Throw New ArgumentException(TextDecoder.Decode("", 58574))
        End If

        Dim _cn1 As Double = Math.Sqrt(BinaryResources.GetDouble(88) / Sigma_o)
        Dim _cn2 As Double = Math.Sqrt(BinaryResources.GetDouble(88) / Sigma_ref)
        ' Each factor is capped separately. A zero stress gives an infinite root, which the cap
        ' turns into LimitRange.
        If _cn1 > LimitRange Then _cn1 = LimitRange
        If _cn2 > LimitRange Then _cn2 = LimitRange
        Return n60 * _cn1 / _cn2
    End Function
    ''' <summary>
    ''' Returns efficiency × (depth_m / constant) × (D_b_bar_m / displace) raised to a table
    ''' exponent. D_b_bar_m is ByRef and is overwritten with PA_Bar × D_b_pa before the Try.
    ''' </summary>
    Function Soil_EST_N60_LiaoWhitman(ByRef efficiency As Double,
                                ByRef displace As Double, ByRef depth_m As Double,
                                   ByRef D_b_bar As Integer, ByRef D_b_bar_m As Double) As Double
        Dim PA_Bar = BinaryResources.GetDouble(3373)
        Dim D_b_pa As Double = BinaryResources.GetDouble(9)
        ' D_b_pa keeps its default unless D_b_bar differs from GetInt(3). In that case it becomes
        ' the SectionModulus ratio of the first table entry to the entry for D_b_bar. This lookup
        ' sits outside the Try, so its exceptions reach the caller.
        If D_b_bar <> BinaryResources.GetInt(3) Then D_b_pa = UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(D_b_bar - BinaryResources.GetInt(0)).SectionModulus
        D_b_bar_m = PA_Bar * D_b_pa
        Try


            ' Exceptions in the formula return the GetDouble(8) fallback. Double division by zero
            ' does not throw, so displace = 0 does not lead to the fallback.
            Return efficiency * (depth_m / BinaryResources.GetDouble(98)) * (((D_b_bar_m) / displace) ^ BinaryResources.GetDouble(ColorSwatchHeight))
        Catch ex As Exception
            Return BinaryResources.GetDouble(8)
        End Try
    End Function

    ''' <summary>
    ''' Same computation as the overload above, and it also writes the formula and its value to
    ''' report. On failure it records ERROR and returns the fallback.
    ''' </summary>
    Function Soil_EST_N60_LiaoWhitman(ByRef efficiency As Double, ByRef displace As Double, ByRef depth_m As Double,
                                   ByRef D_b_bar As Integer, ByRef D_b_bar_m As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double
        Dim PA_Bar = BinaryResources.GetDouble(3373)
        Dim D_b_pa As Double = BinaryResources.GetDouble(9)
        If D_b_bar <> BinaryResources.GetInt(3) Then D_b_pa = UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(D_b_bar - BinaryResources.GetInt(0)).SectionModulus
        D_b_bar_m = PA_Bar * D_b_pa
        Try

            Soil_EST_N60_LiaoWhitman = efficiency * (depth_m / BinaryResources.GetDouble(98)) * (((D_b_bar_m) / displace) ^ BinaryResources.GetDouble(ColorSwatchHeight))

            ' These string arrays of GetInt(Seventeen) slots are filled at a few indices with
            ' fixed HTML labels. Slots that are not set stay Nothing and are passed that way to
            ' Add_MergeGeneric.
            Dim From1(BinaryResources.GetInt(Seventeen) - 1) As String
            Dim From2(BinaryResources.GetInt(Seventeen) - 1) As String
            Dim From3(BinaryResources.GetInt(Seventeen) - 1) As String
            Dim From4(BinaryResources.GetInt(Seventeen) - 1) As String
            Dim From5(BinaryResources.GetInt(Seventeen) - 1) As String

            From1(BinaryResources.GetInt(1)) = "N<sub class=""r"">60</sub>"
            From2(BinaryResources.GetInt(1)) = "N<sub class=""r"">m</sub>"

            From1(BinaryResources.GetInt(0)) = "N<sub class=""r"">m</sub>" & GeometryHelpers.ConfigTextFour
            From2(BinaryResources.GetInt(0)) = "N<sup class=""r"">1</sup><sub class=""r"">m</sub>"

            From1(BinaryResources.GetInt(3)) = "0.771&times;8.5"
            From2(BinaryResources.GetInt(3)) = ""

            From1(BinaryResources.GetInt(2)) = "N<sup class=""r"">1</sup><sub class=""r"">m</sub>"
            From2(BinaryResources.GetInt(2)) = "18.5<sub class=""r"">m</sub> + 7.4N<sub class=""r"">m</sub>"

            From1(BinaryResources.GetInt(Fifteen)) = "-3.8" & GeometryHelpers.ConfigTextFour
            From2(BinaryResources.GetInt(Fifteen)) = "σ<sub class=""r"">o</sub>"

            From1(BinaryResources.GetInt(Sixteen)) = "Eh"
            From3(BinaryResources.GetInt(Sixteen)) = "g<sub class=""r"">HB</sub>"


            ' Only the result, rounded to GetInt(2) digits, depends on the inputs; the label text
            ' is the same on every call.
            report.Add_MergeGeneric("N<sub class=""r"">60</sub>", "=", From4, From1, From2, From5,
                                   CStr(Math.Round(Soil_EST_N60_LiaoWhitman, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62737))

        Catch ex As Exception
            Soil_EST_N60_LiaoWhitman = BinaryResources.GetDouble(8)

            report.Add_SimpleEqual("N<sub class=""r"">60</sub>", "=", "ERROR", TextDecoder.Decode("", 62619))
        End Try

    End Function
    ''' <summary>
    ''' Uses the same expression and fallback as the reportless Soil_EST_N60_LiaoWhitman, including
    ''' the write to D_b_bar_m.
    ''' </summary>
    Function Soil_EST_N60_Jamiolkowski(ByRef efficiency As Double, ByRef displace As Double, ByRef depth_m As Double,
                                        ByRef D_b_bar As Integer, ByRef D_b_bar_m As Double) As Double
        Dim PA_Bar = BinaryResources.GetDouble(3373)
        Dim D_b_pa As Double = BinaryResources.GetDouble(9)
        If D_b_bar <> BinaryResources.GetInt(3) Then D_b_pa = UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(D_b_bar - BinaryResources.GetInt(0)).SectionModulus
        D_b_bar_m = PA_Bar * D_b_pa
        Try

            Return efficiency * (depth_m / BinaryResources.GetDouble(98)) * (((D_b_bar_m) / displace) ^ BinaryResources.GetDouble(ColorSwatchHeight))
        Catch ex As Exception
            Return BinaryResources.GetDouble(8)
        End Try
    End Function

    ''' <summary>
    ''' NL is converted by a d ratio unless AnchorType equals GetInt(3). Then Qp = constant × NL ×
    ''' (second constant − NL), a parabola that is zero at NL = 0 and at NL equal to the second
    ''' constant and peaks midway. Qp is then floored at GetDouble(8).
    ''' </summary>
    Function Soil_EST_BondPL_FHWA2003(ByRef NLmean As Double, ByVal AnchorType As Integer) As Double
        Dim NL, Qp As Double
        Try
            NL = NLmean
            If AnchorType <> BinaryResources.GetInt(3) Then NL *= UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d
            Qp = BinaryResources.GetDouble(368) * NL * (BinaryResources.GetDouble(92) - NL)
            Qp = Math.Max(Qp, BinaryResources.GetDouble(8))
            ' Types above GetInt(3) get a SectionModulus conversion, with one extra factor for the
            ' Sixteen type. The GetInt(0) type gets its own conversion plus two fixed factors.
            ' Other types keep Qp as computed.
            If AnchorType > BinaryResources.GetInt(3) Then
                Qp *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).SectionModulus
                If AnchorType = BinaryResources.GetInt(Sixteen) Then
                    Qp *= BinaryResources.GetDouble(426)
                End If
            ElseIf AnchorType = BinaryResources.GetInt(0) Then
                Qp *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).SectionModulus
                Qp *= BinaryResources.GetDouble(86)
                Qp *= BinaryResources.GetDouble(892)
            End If
        Catch ex As Exception : End Try
        ' Exceptions inside the Try are swallowed, and Qp keeps its last value, or 0 if nothing
        ' was assigned. The rounding digits come from the table entry for AnchorType, read outside
        ' the Try; Math.Round throws if that count is outside 0 to 15.
        Return Math.Round(Qp, UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).o)
    End Function

    ''' <summary>
    ''' Converts QlDs_mean the same way as the FHWA method, then selects a curve by drillingmethod.
    ''' A method that matches no branch leaves Qp at 0, so the result is 0.
    ''' </summary>
    Function Soil_EST_BondPL_FranceProject62(ByRef QlDs_mean As Double, ByVal AnchorType As Integer, ByVal drillingmethod As Integer) As Double
        Dim NL, Qp As Double
        Try
            NL = QlDs_mean
            If AnchorType <> BinaryResources.GetInt(3) Then NL *= UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d

            ' This branch needs both 0/1 flags to equal GetInt(1). Inside it, coef1 is
            ' proportional to drillingmethod and coef2 is linear in it. With x = NL / coef2,
            ' values of x below the threshold give the parabola coef1 × x × (constant − x); at or
            ' above the threshold, Qp is held at coef1.
            If (If(drillingmethod < BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1)) And (If(drillingmethod > BinaryResources.GetInt(Fifteen), 1, 0) = BinaryResources.GetInt(1)) Then
                Dim coef1 As Double = drillingmethod * BinaryResources.GetDouble(1043)
                Dim coef2 As Double = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(Seventeen) * drillingmethod
                If (NL / coef2) < BinaryResources.GetDouble(9) Then
                    Qp = coef1 * (NL / coef2) * (BinaryResources.GetDouble(Eleven) - (NL / coef2))
                Else
                    Qp = coef1
                End If

            ElseIf drillingmethod = BinaryResources.GetInt(Sixteen) Then
                ' NL is floored first, so NL minus the constant in the first expression is never
                ' negative. Qp is the lower of two straight lines in NL.
                NL = Math.Max(BinaryResources.GetDouble(82), NL)
                Qp = Math.Min((NL - BinaryResources.GetDouble(82)) / BinaryResources.GetDouble(690), (NL + BinaryResources.GetDouble(2734)) / BinaryResources.GetDouble(135))

            ElseIf drillingmethod = BinaryResources.GetInt(Seventeen) Then
                NL = Math.Max(BinaryResources.GetDouble(9), NL)
                Qp = Math.Min((NL + BinaryResources.GetDouble(ElementCount22)) / BinaryResources.GetDouble(690), (NL + BinaryResources.GetDouble(Fifteen)) / BinaryResources.GetDouble(135))

            ElseIf drillingmethod = BinaryResources.GetInt(Eighteen) Then
                ' A single straight line in NL, floored at GetDouble(8).
                Qp = Math.Max((NL + BinaryResources.GetDouble(ElementCount22)) / BinaryResources.GetDouble(85), BinaryResources.GetDouble(8))

            End If

            ' Every method shares this final conversion: a fixed factor, then either a
            ' PressureRatio ratio for types above GetInt(3), or two factors and a d ratio for the
            ' GetInt(0) type.
            Qp *= BinaryResources.GetDouble(86)
            If AnchorType > BinaryResources.GetInt(3) Then
                Qp *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).PressureRatio / UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).PressureRatio
            ElseIf AnchorType = BinaryResources.GetInt(0) Then
                Qp *= BinaryResources.GetDouble(240)
                Qp *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).d * BinaryResources.GetDouble(86)
            End If
        Catch ex As Exception : End Try
        Return Math.Round(Qp, UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).o)
    End Function
    ''' <summary>
    ''' Selects one of eight expressions by drillingmethod offset by GetInt(0). Cases 0, 1 and 4 to
    ''' 7 are linear in NL; cases 2 and 3 are polynomials whose exponents are also table values. An
    ''' unmatched method leaves v0 at 0 and the result at 0. The conversion after the Select is the
    ''' same as in Soil_EST_BondPL_FranceProject62.
    ''' </summary>
    Function Soil_EST_BondPL_Bustamante(ByRef QlDs_mean As Double, ByVal AnchorType As Integer, ByVal drillingmethod As Integer) As Double
        Dim NL, v0, Qp As Double
        Try
            NL = QlDs_mean
            If AnchorType <> BinaryResources.GetInt(3) Then NL *= UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d
            Select Case drillingmethod - BinaryResources.GetInt(0)
                Case 0
                    v0 = BinaryResources.GetDouble(Sixteen) * NL + BinaryResources.GetDouble(69)
                Case 1
                    v0 = BinaryResources.GetDouble(Sixteen) * NL
                Case 2
                    v0 = BinaryResources.GetDouble(2935) * NL ^ BinaryResources.GetDouble(Fifteen) + BinaryResources.GetDouble(2936) * NL ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(2937) * NL ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(2938) * NL + BinaryResources.GetDouble(2939)
                Case 3
                    v0 = BinaryResources.GetDouble(2940) * NL ^ BinaryResources.GetDouble(Fifteen) + BinaryResources.GetDouble(2941) * NL ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(2942) * NL ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(2943) * NL - BinaryResources.GetDouble(480)
                Case 4
                    v0 = BinaryResources.GetDouble(2944) * NL + BinaryResources.GetDouble(2945)
                Case 5
                    v0 = BinaryResources.GetDouble(2946) * NL + BinaryResources.GetDouble(2947)
                Case 6
                    v0 = BinaryResources.GetDouble(2948) * NL + BinaryResources.GetDouble(2949)
                Case 7
                    v0 = BinaryResources.GetDouble(2950) * NL + BinaryResources.GetDouble(2951)
            End Select

            Qp = v0 * BinaryResources.GetDouble(86)
            If AnchorType > BinaryResources.GetInt(3) Then
                Qp *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).PressureRatio / UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).PressureRatio
            ElseIf AnchorType = BinaryResources.GetInt(0) Then
                Qp *= BinaryResources.GetDouble(240)
                Qp *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).d * BinaryResources.GetDouble(86)
            End If
        Catch ex As Exception : End Try
        Return Math.Round(Qp, UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).o)
    End Function
    ''' <summary>
    ''' Each drilling case first caps NL at its own table limit, so v0 stays constant once NL passes
    ''' that limit. It then evaluates a × NL^e + b × NL. Methods outside cases 0 to 5 give 0.
    ''' </summary>
    Function Soil_EST_BondPL_Xp_P_94_240(ByRef QlDs_mean As Double, ByVal AnchorType As Integer, ByVal drillingmethod As Integer) As Double
        Dim NL, v0, Qp As Double
        Try
            NL = QlDs_mean
            If AnchorType <> BinaryResources.GetInt(3) Then NL *= UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d
            Select Case drillingmethod - BinaryResources.GetInt(0)
                Case 0
                    NL = Math.Min(NL, BinaryResources.GetDouble(2952))
                    v0 = BinaryResources.GetDouble(2953) * NL ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(2954) * NL
                Case 1
                    NL = Math.Min(NL, BinaryResources.GetDouble(60))
                    v0 = BinaryResources.GetDouble(2955) * NL ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(1644) * NL
                Case 2
                    NL = Math.Min(NL, BinaryResources.GetDouble(Fifteen))
                    v0 = BinaryResources.GetDouble(2956) * NL ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(1881) * NL
                Case 3
                    NL = Math.Min(NL, BinaryResources.GetDouble(43))
                    v0 = BinaryResources.GetDouble(2957) * NL ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(2958) * NL
                Case 4
                    NL = Math.Min(NL, BinaryResources.GetDouble(43))
                    v0 = BinaryResources.GetDouble(2959) * NL ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(2960) * NL
                Case 5
                    NL = Math.Min(NL, BinaryResources.GetDouble(Fifteen))
                    v0 = BinaryResources.GetDouble(2961) * NL ^ BinaryResources.GetDouble(Eleven) + BinaryResources.GetDouble(2962) * NL
            End Select

            Qp = v0 * BinaryResources.GetDouble(86)
            If AnchorType > BinaryResources.GetInt(3) Then
                Qp *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).PressureRatio / UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).PressureRatio
            ElseIf AnchorType = BinaryResources.GetInt(0) Then
                Qp *= BinaryResources.GetDouble(240)
                Qp *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).d * BinaryResources.GetDouble(86)
            End If
        Catch ex As Exception : End Try
        Return Math.Round(Qp, UnitConversions.MaterialTable(AnchorType - BinaryResources.GetInt(0)).o)
    End Function
    ''' <summary>
    ''' cvmin and cvmax are each a polynomial in PlasticIndex built from table coefficients, and
    ''' cvmed is their sum divided by another table constant. The default returns cvmin;
    ''' usesensitive True returns cvmed, so cvmax matters only through cvmed.
    ''' </summary>
    Function Soil_EST_FRcvClays(ByRef PlasticIndex As Double, Optional ByVal usesensitive As Boolean = False) As Double
        Dim cvmin As Double = BinaryResources.GetDouble(361) * PlasticIndex ^ BinaryResources.GetDouble(Eleven) - BinaryResources.GetDouble(362) * PlasticIndex + BinaryResources.GetDouble(363)
        Dim cvmax As Double = BinaryResources.GetDouble(364) * PlasticIndex ^ BinaryResources.GetDouble(Eleven) - BinaryResources.GetDouble(365) * PlasticIndex + BinaryResources.GetDouble(366)
        Dim cvmed As Double = (cvmin + cvmax) / BinaryResources.GetDouble(Eleven)
        Dim ans As Double = cvmin

        If usesensitive Then
            ans = cvmed
        End If
        Return ans
    End Function
End Module
