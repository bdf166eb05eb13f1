Partial Module WaveAnalysisModule

    Partial Public Class WaveAnalysisSettings
        Public Const ModeSeven As Integer = 7
        ''' <summary>
        ''' PowerExponent is passed to BinaryResources.GetDouble as an index, so the exponent and
        ''' cap values used in Goda_a1, Goda_a2, Goda_p1, Takahashi_alpha_i0 and ReturnWaveLength
        ''' all come from that one stored entry, and changing this constant changes every one of
        ''' them at once.
        ''' </summary>
        Public Const PowerExponent As Integer = 11
        Public Const DefaultZero As Integer = 0


        ''' <summary>
        ''' For the unit system matched by BinaryResources.GetInt(0), the pressure is computed from
        ''' HMAXima, DAVE_S, depth h and som, with depth entering through a 1/cosh decay. Every
        ''' other unitsyst value skips the formula and returns HS unchanged, so HS matters only in
        ''' that fallback. The result is computed before it is reported, and rounding to z.Style
        ''' plus the resource offset affects only the text written to exc.
        ''' </summary>
        Public Function SailFlou_p2bot_seaward(ByRef HMAXima As Double, ByRef HS As Double, ByRef DAVE_S As Double, ByRef h As Double, ByRef som As Double, ByRef unitsyst As Integer, ByRef exc As FormulaFormatting.FractionBuilder, ByRef z As ProjectInfoHelper.ProjectInfo2, ByRef pan As String) As Double
            Dim result As Double

            Select Case unitsyst
                Case BinaryResources.GetInt(0)
                    result = BinaryResources.GetDouble(2976) * HMAXima * DAVE_S / Math.Cosh(BinaryResources.GetDouble(397) * h / som)
                    If Not exc Is Nothing Then
                        exc.Add_FractionTwoByTwo(TextDecoder.Decode("", 62445), TextDecoder.Decode("", 61912), TextDecoder.Decode("", 63038), TextDecoder.Decode("", 60479), "", TextDecoder.Decode("", 57893), pan, "", TextDecoder.Decode("", 57902) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59232), TextDecoder.Decode("", 60479), "", TextDecoder.Decode("", 62421), "", "", CStr(Math.Round(result, z.Style + BinaryResources.GetInt(0))), z.Grade & TextDecoder.Decode("", 63681))
                    End If
                    Return result
                Case Else
                    If Not exc Is Nothing Then
                        ' The fallback branch still writes an equation, so the report shows the
                        ' value taken over from HS even though nothing is calculated.
                        exc.Add_SimpleEqual(TextDecoder.Decode("", 62445), TextDecoder.Decode("", 61912), CStr(Math.Round(HS, z.Style + BinaryResources.GetInt(0))), z.Material & TextDecoder.Decode("", 61672))
                    End If
                    Return HS
            End Select

        End Function

        ''' <summary>
        ''' The result is the product of a stored factor, (stored constant + cos beta), lambda1 and
        ''' height, so it is linear in lambda1 and in height. Assigning to the function name sets
        ''' the return value, and the report step afterwards only reads it.
        ''' </summary>
        Public Function Goda_nStar(ByRef beta As Double, ByRef lambda1 As Double, ByRef height As Double, ByRef exc As FormulaFormatting.FractionBuilder) As Double
            Goda_nStar = BinaryResources.GetDouble(234) * (BinaryResources.GetDouble(9) + Math.Cos(beta)) * lambda1 * height

            If Not exc Is Nothing Then
                exc.Add_ThreeParameterMerge(TextDecoder.Decode("", 57461), TextDecoder.Decode("", 62155), TextDecoder.Decode("", 61385) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 60443), "", "", "", "", GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62578), "", "", TextDecoder.Decode("", 57415), TextDecoder.Decode("", 58000), "", "", CStr(Math.Round(Goda_nStar, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62551))

            End If
        End Function

        Public Function Goda_a1(ByRef H As Double, ByRef L As Double, ByRef exc As FormulaFormatting.FractionBuilder) As Double
            ' H and L enter only through ratio, so doubling H with L fixed gives the same result
            ' as halving L. An L of zero makes the Double division yield infinity or NaN rather
            ' than throw.
            Dim baseCoef As Double = BinaryResources.GetDouble(111), slopeCoef As Double = BinaryResources.GetDouble(17), ratio As Double = BinaryResources.GetDouble(2855) * H / L

            ' The term ratio/sinh(ratio) is raised to the stored power, scaled by slopeCoef and
            ' offset by baseCoef.
            Goda_a1 = baseCoef + slopeCoef * Math.Pow(ratio / GeometryHelpers.sinh(ratio), BinaryResources.GetDouble(PowerExponent))


            If Not exc Is Nothing Then
                exc.Add_OneParameterMergeTwoParameterFractionWithExponent(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62474), TextDecoder.Decode("", 58041), "", TextDecoder.Decode("", 57975), TextDecoder.Decode("", 59933) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58228), TextDecoder.Decode("", 62586), TextDecoder.Decode("", 61958) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58338), "", CStr(Math.Round(Goda_a1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57475), TextDecoder.Decode("", 62503))

            End If

        End Function

        ''' <summary>
        ''' Returns the smaller of two candidates. One is a breaking term that grows with (hb/hc)
        ''' raised to the stored power and shrinks as hc approaches h. The other is a limit term
        ''' proportional to hc/hb. For example, a breakingCoef of 0.8 and a limitCoef of 0.5 give
        ''' 0.5.
        ''' </summary>
        Public Function Goda_a2(ByRef h As Double, ByRef hb As Double, ByRef hc As Double, ByRef exc As FormulaFormatting.FractionBuilder) As Double
            ' An hc, hb or h of zero makes these Double divisions yield infinity or NaN instead of
            ' throwing, and Math.Min returns NaN when either input is NaN.
            Dim breakingCoef As Double = (h - hc) / (BinaryResources.GetDouble(43) * h) * Math.Pow(hb / hc, BinaryResources.GetDouble(PowerExponent)),
                limitCoef As Double = BinaryResources.GetDouble(PowerExponent) * hc / hb
            Goda_a2 = Math.Min(breakingCoef, limitCoef)

            ' Both candidates are written to the report before the chosen minimum, so the reader
            ' sees the comparison that produced it.
            If Not exc Is Nothing Then
                exc.Add_OneParameterMergeTwoParameterFractionWithExponent(TextDecoder.Decode("", 58578), TextDecoder.Decode("", 60912), TextDecoder.Decode("", 61075), "", "", TextDecoder.Decode("", 63308), TextDecoder.Decode("", 61284), TextDecoder.Decode("", 61284), TextDecoder.Decode("", 58953), CStr(Math.Round(breakingCoef, BinaryResources.GetInt(2))), "", TextDecoder.Decode("", 61174))
                exc.Add_FractionSimple(TextDecoder.Decode("", 58578), TextDecoder.Decode("", 61174), "", TextDecoder.Decode("", 61284), TextDecoder.Decode("", 58953), "", "", TextDecoder.Decode("", 63308), TextDecoder.Decode("", 61284), "", "", CStr(Math.Round(limitCoef, BinaryResources.GetInt(2))), "")
                exc.Add_TwoParameterMinComma(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61174), TextDecoder.Decode("", 58578), TextDecoder.Decode("", 60912), TextDecoder.Decode("", 58578), TextDecoder.Decode("", 61174), CStr(Math.Round(Goda_a2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58345))
            End If
        End Function

        ''' <summary>
        ''' hc/h scales the gap between the stored constant and that constant divided by
        ''' cosh(c·h/L). At hc = 0 the result is just the constant, and the reduction grows linearly
        ''' with hc/h.
        ''' </summary>
        Public Function Goda_a3(ByRef h As Double, ByRef hc As Double, ByRef L As Double, ByRef exc As FormulaFormatting.FractionBuilder) As Double
            Goda_a3 = BinaryResources.GetDouble(9) - hc / h * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(9) / Math.Cosh(BinaryResources.GetDouble(397) * h / L))
            If Not exc Is Nothing Then
                exc.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62293), TextDecoder.Decode("", 62730) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58351) & CStr(Math.Round(Goda_a3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61160))
            End If
        End Function

        ''' <summary>
        ''' Only depths strictly greater than hc use the constant minus hc/h; for example h = 10 and
        ''' hc = 4 give the constant minus 0.4. Any h at or below hc returns the stored value
        ''' GetDouble(8) instead, so h = 0 reaches the division only when hc is negative.
        ''' </summary>
        Public Function Goda_a4(ByRef h As Double, ByRef hc As Double, ByRef exc As FormulaFormatting.FractionBuilder) As Double
            Dim result As Double
            If h > hc Then
                result = BinaryResources.GetDouble(9) - hc / h
                If Not exc Is Nothing Then
                    exc.Add_OneParameterMergeTwoParameterFraction(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62477), TextDecoder.Decode("", 59455), "", TextDecoder.Decode("", 61734), TextDecoder.Decode("", 59656), TextDecoder.Decode("", 61800), TextDecoder.Decode("", 60088), TextDecoder.Decode("", 58432), CStr(Math.Round(result, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61324))
                End If
                Return result
            Else
                If Not exc Is Nothing Then
                    exc.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62477), TextDecoder.Decode("", 63731), TextDecoder.Decode("", 63004))
                End If
                Return BinaryResources.GetDouble(8)
            End If

        End Function
        ''' <summary>
        ''' Unlike the other Goda helpers, this one takes no report builder and writes nothing.
        ''' cos(alfa) appears both as an additive term and raised to the stored power, and the whole
        ''' product scales linearly with w and Alfa3.
        ''' </summary>
        Public Function Goda_p1(ByRef alfa As Double, ByRef H As Double, ByRef depth As Double, ByRef alfa1 As Double, ByRef Alfa2 As Double, ByRef Alfa3 As Double, ByRef w As Double) As Double
            Return BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(9) + Math.Cos(alfa)) * (H * depth + alfa1 * Alfa2 * Math.Pow(Math.Cos(alfa), BinaryResources.GetDouble(PowerExponent))) * w * Alfa3
        End Function

        ''' <summary>
        ''' For a positive b1 this is min(a1/b1, k), where k is the stored value. For example, a1 =
        ''' 3k·b1 returns k rather than 3k. The test a1 &lt;= k·b1 matches a1/b1 &lt;= k only while
        ''' b1 is positive.
        ''' </summary>
        Public Function Takahashi_alpha_i0(ByRef a1 As Double, ByRef b1 As Double) As Double
            If a1 <= BinaryResources.GetDouble(PowerExponent) * b1 Then
                Return a1 / b1
            Else
                Return BinaryResources.GetDouble(PowerExponent)
            End If
        End Function
        ''' <summary>
        ''' The formula switches at the stored threshold: at or below it the numerator is cos(a1),
        ''' and above it cosh(a1) raised to a stored power joins the denominator. Both branches
        ''' divide by cosh(b1), which is never below 1 for real b1, so b1 alone cannot cause a
        ''' division by zero.
        ''' </summary>
        Public Function Takahash_alpha_i1(ByRef a1 As Double, ByRef b1 As Double) As Double
            If a1 <= BinaryResources.GetDouble(8) Then
                Return Math.Cos(a1) / Math.Cosh(b1)
            Else
                Return BinaryResources.GetDouble(9) / (Math.Cosh(b1) * Math.Pow(Math.Cosh(a1), BinaryResources.GetDouble(17)))
            End If
        End Function
        ''' <summary>
        ''' Takahashi_d1 and Takahashi_d2 are both linear in caf, with a slope picked by comparing
        ''' caf to the same stored threshold. d1 uses &lt;= and d2 uses &gt;, so at exactly the
        ''' threshold d1 takes its first slope and d2 its second.
        ''' </summary>
        Public Function Takahashi_d1(ByRef caf As Double) As Double
            If caf <= BinaryResources.GetDouble(8) Then
                Return BinaryResources.GetDouble(97) * caf
            Else
                Return BinaryResources.GetDouble(96) * caf
            End If
        End Function

        Public Function Takahashi_d2(ByRef caf As Double) As Double
            If caf > BinaryResources.GetDouble(8) Then
                Return BinaryResources.GetDouble(43) * caf
            Else
                Return BinaryResources.GetDouble(2977) * caf
            End If
        End Function

        ''' <summary>
        ''' Sums two weighted offsets, the relative width Bh/h and the relative height (hc -
        ''' hbc)/hc, each minus a stored reference value. Takahashi_d22 uses the same two offsets
        ''' with different weights, so changing a reference value shifts both methods. An h or hc of
        ''' zero gives infinite or NaN Double results rather than an exception.
        ''' </summary>
        Public Function Takahashi_d11(ByRef Bh As Double, ByRef h As Double, ByRef hc As Double, ByRef hbc As Double) As Double
            Return BinaryResources.GetDouble(2978) * (Bh / h - BinaryResources.GetDouble(469)) + BinaryResources.GetDouble(489) * ((hc - hbc) / hc - BinaryResources.GetDouble(111))
        End Function

        Public Function Takahashi_d22(ByRef Bh As Double, ByRef h As Double, ByRef hc As Double, ByRef hbc As Double) As Double
            Return BinaryResources.GetDouble(2979) * (Bh / h - BinaryResources.GetDouble(469)) + BinaryResources.GetDouble(2978) * ((hc - hbc) / hc - BinaryResources.GetDouble(111))
        End Function


        ''' <summary>
        ''' Either returns the stored WaveLength as it is, or derives a length from one of three
        ''' stored periods as constMult·T^p divided by a stored constant. The chosen period only
        ''' changes which field feeds theT and which label the report shows; the formula itself is
        ''' shared.
        ''' </summary>
        Public Function ReturnWaveLength(ByRef setlocation As Integer, ByRef z As ProjectInfoHelper.ProjectInfo2, ByRef exc As FormulaFormatting.FractionBuilder) As Double
            Dim theT As Double, constMult As Double = BinaryResources.GetDouble(1642)

            ' The unit-system rescaling happens before the Select, so both the returned length and
            ' the reported constMult use the rescaled value.
            If z.UnitSystem = BinaryResources.GetInt(0) Then
                constMult = constMult * BinaryResources.GetDouble(310)
            End If

            Select Case setlocation
                ' This case returns before the period formula, so no L1 is computed or reported
                ' for it.
                Case WaveSetting.L
                    If Not exc Is Nothing Then
                        exc.Add_SimpleEqual(TextDecoder.Decode("", 62604), TextDecoder.Decode("", 57512), CStr(Math.Round(WaveLength, BinaryResources.GetInt(2))), z.Panel & TextDecoder.Decode("", 61249))
                    End If

                    Return WaveLength
                Case WaveSetting.T1_3
                    theT = SignificantPeriod
                    If Not exc Is Nothing Then
                        exc.Add_TwoParameterMultiply(TextDecoder.Decode("", 60967), TextDecoder.Decode("", 57512), TextDecoder.Decode("", 60937), "", TextDecoder.Decode("", 60967), TextDecoder.Decode("", 58333), CStr(Math.Round(theT, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57902))
                    End If
                Case WaveSetting.Tavg
                    theT = Tavg
                    If Not exc Is Nothing Then
                        exc.Add_TwoParameterMultiply(TextDecoder.Decode("", 60967), TextDecoder.Decode("", 57512), TextDecoder.Decode("", 60937), "", TextDecoder.Decode("", 60967), TextDecoder.Decode("", 58739), CStr(Math.Round(theT, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57902))
                    End If

                Case WaveSetting.Tp
                    theT = PeakPeriod
                    If Not exc Is Nothing Then
                        exc.Add_TwoParameterMultiply(TextDecoder.Decode("", 60967), TextDecoder.Decode("", 57512), TextDecoder.Decode("", 60937), "", TextDecoder.Decode("", 60967), TextDecoder.Decode("", 57499), CStr(Math.Round(theT, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57902))
                    End If
            End Select

            ' A setlocation outside the four members reaches this line with theT still at its
            ' Double default of zero, so the length is computed from a zero period.
            Dim L1 As Double = constMult * theT ^ BinaryResources.GetDouble(PowerExponent) / BinaryResources.GetDouble(397)

            If Not exc Is Nothing Then
                exc.Add_SimpleEqual(TextDecoder.Decode("", 62505), "", CStr(Math.Round(constMult, BinaryResources.GetInt(3))), z.Panel & TextDecoder.Decode("", 60201))
                exc.Add_FractionTwoByOne(TextDecoder.Decode("", 62604), TextDecoder.Decode("", 57512), TextDecoder.Decode("", 62505), "", "", TextDecoder.Decode("", 60967), TextDecoder.Decode("", 57512), TextDecoder.Decode("", 62844), TextDecoder.Decode("", 62844) & GeometryHelpers.SecondaryLabel, "", "", CStr(Math.Round(L1, BinaryResources.GetInt(2))), z.Panel)

            End If
            Return L1
        End Function

    End Class
    ''' WaveLengthMethod: the given length L (0), or the length from the peak period Tp (1), the
    ''' significant period T1/3 (2) or the average period (3), as MOD_WavePressures reads them.
    Public Enum WaveSetting As Integer
        ''' <summary>
        ''' L is the only member for which ReturnWaveLength returns the stored length directly; the
        ''' other three only pick which period feeds the shared formula.
        ''' </summary>
        L = 0
        Tp = 1
        T1_3 = 2
        Tavg = 3
    End Enum
End Module
