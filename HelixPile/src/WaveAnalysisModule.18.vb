Imports System.Math

Partial Friend Module WaveAnalysisModule

    Partial Public Class WaveAnalysisSettings



        ''' <summary>
        ''' ضریب اختلاط
        ''' </summary>
        ''' <param name="ALPHA"> جهت تصویر [رادیان]</param>
        ''' <param name="H"> ارتفاع موج شکسته [mm] </param>
        ''' <param name="L_0"> طول موج در ژرف آب [mm] </param>
        ''' <param name="Solution"> اگر مسئله ای را می خواهید حل و گزارش این قسمت از محاسبات در ان بیاید</param>
        Public Function Lamda_SL_GODA(ByRef ALPHA As Double, ByRef H As Double,
                                         ByRef L_0 As Double, ByRef Solution As FormulaFormatting.FractionBuilder) As Double

            ' ALPHA is in radians, as System.Math Sin and Cos expect. Visual Basic names are
            ' case-insensitive, so the local pi declared below hides Math.PI from the Imports for
            ' the rest of this method; pi here means the computed term.
            Dim eta As Double = Sin(ALPHA) ^ BinaryResources.GetDouble(PowerExponent)

            'PART 2

            Dim pi As Double = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(161) * Cos(ALPHA) ^ BinaryResources.GetDouble(PowerExponent) - BinaryResources.GetDouble(113) * Cos(Min((Abs(ALPHA * H / L_0)), BinaryResources.GetDouble(9))) ^ BinaryResources.GetDouble(PowerExponent)

            'RESULT

            Dim Lamda_SL As Double = Min(BinaryResources.GetDouble(9), Max(eta, pi))


            ' Lamda_SL is max(eta, pi) capped from above at the index-9 value. .NET Max and Min
            ' return NaN when an input is NaN, so L_0 = 0 with ALPHA·H = 0 gives a NaN that fails
            ' this test, and the method returns the index-9 value.
            If Lamda_SL > BinaryResources.GetDouble(8) Then    ' part 1

                ' The capped value is divided by eta itself. So when eta is the larger term, lies
                ' under the cap and passes the test above, the result is exactly 1; for example,
                ' eta 0.4 and pi 0.3 give 0.4 / 0.4. A sin(ALPHA) of 0 makes the divisor 0.
                Dim LAMDA_SL_TYPICAL As Double = Lamda_SL / Sin(ALPHA) ^ BinaryResources.GetDouble(PowerExponent)

                ' Both branches write the same opening entries: the angle, eta, pi, their maximum
                ' and the capped value. They differ only in the last entry, which shows the
                ' divided result here and a part-three marker in the other branch.
                If Solution IsNot Nothing Then
                    Solution.Add_SimpleText("<math>")
                    ' Degrees are rounded to GetInt(0) digits for display only; eta, pi and the
                    ' result use the raw angle.
                    Solution.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", Math.Round(GeometryHelpers.DEG(ALPHA), BinaryResources.GetInt(0)), "<degree>")

                    Solution.Add_SimpleEqual(TextDecoder.Decode("", 63298), TextDecoder.Decode("", 60571),
                                             TextDecoder.Decode("", 58834) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60990) & Math.Round(eta, BinaryResources.GetInt(2)),
                                             TextDecoder.Decode("", 60739))
                    Solution.Add_SimpleEqual(TextDecoder.Decode("", 63298), TextDecoder.Decode("", 60471),
                                             TextDecoder.Decode("", 57603) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60103) & GeometryHelpers.ConfigTextSeven &
                                             TextDecoder.Decode("", 58353) & Math.Round(pi, BinaryResources.GetInt(2)),
                                             TextDecoder.Decode("", 60739))

                    Solution.Add_TwoParameterMaxComma(TextDecoder.Decode("", 63298), TextDecoder.Decode("", 57919),
                          TextDecoder.Decode("", 63298), TextDecoder.Decode("", 60571),
                          TextDecoder.Decode("", 63298), TextDecoder.Decode("", 60471),
                          Math.Round(Math.Max(eta, pi), BinaryResources.GetInt(2)), "<Lamda>")

                    Solution.Add_TwoParameterMinComma(TextDecoder.Decode("", 63298), TextDecoder.Decode("", 62207),
                                                 TextDecoder.Decode("", 63742), "",
                                                 TextDecoder.Decode("", 63298), TextDecoder.Decode("", 57919),
                                                  Math.Round(Lamda_SL, BinaryResources.GetInt(2)),
                                                  TextDecoder.Decode("", 60739))

                    Solution.Add_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62784), "",
                                                TextDecoder.Decode("", 63298), TextDecoder.Decode("", 62207), "", "",
                                                TextDecoder.Decode("", 59367) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60103),
                                                "", TextDecoder.Decode("", 60471), "",
                                                Math.Round(LAMDA_SL_TYPICAL, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60739))
                End If

                ' Assigning to the function name sets the return value, which stands once the If
                ' ends, since no Return follows.
                Lamda_SL_GODA = LAMDA_SL_TYPICAL

            Else  'part 3

                If Solution IsNot Nothing Then
                    Solution.Add_SimpleText("<math>")
                    Solution.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", Math.Round(GeometryHelpers.DEG(ALPHA), BinaryResources.GetInt(0)), "<degree>")

                    Solution.Add_SimpleEqual(TextDecoder.Decode("", 63298), TextDecoder.Decode("", 60571),
                                             TextDecoder.Decode("", 58834) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60990) & Math.Round(eta, BinaryResources.GetInt(2)),
                                             TextDecoder.Decode("", 60739))
                    Solution.Add_SimpleEqual(TextDecoder.Decode("", 63298), TextDecoder.Decode("", 60471),
                                             TextDecoder.Decode("", 57603) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60103) & GeometryHelpers.ConfigTextSeven &
                                             TextDecoder.Decode("", 58353) & Math.Round(pi, BinaryResources.GetInt(2)),
                                             TextDecoder.Decode("", 60739))

                    Solution.Add_TwoParameterMaxComma(TextDecoder.Decode("", 63298), TextDecoder.Decode("", 57919),
                          TextDecoder.Decode("", 63298), TextDecoder.Decode("", 60571),
                          TextDecoder.Decode("", 63298), TextDecoder.Decode("", 60471),
                          Math.Round(Math.Max(eta, pi), BinaryResources.GetInt(2)), "<Lamda>")

                    Solution.Add_TwoParameterMinComma(TextDecoder.Decode("", 63298), TextDecoder.Decode("", 62207),
                                                 TextDecoder.Decode("", 63742), "",
                                                 TextDecoder.Decode("", 63298), TextDecoder.Decode("", 57919),
                                                  Math.Round(Lamda_SL, BinaryResources.GetInt(2)),
                                                  TextDecoder.Decode("", 60739))

                    Solution.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62784), TextDecoder.Decode("", 60571), "<part3>")
                End If
                ' The fallback is the same index-9 value that caps Lamda_SL, so this branch
                ' returns the cap regardless of eta and pi.
                Lamda_SL_GODA = BinaryResources.GetDouble(9)


            End If

        End Function


        ''' <summary>
        ''' ضریب اختلاط
        ''' </summary>
        ''' <param name="alpha_m"> پارامتر تلفیق در بخش شکسته</param>
        ''' <param name="h_h"> ارتفاع موج/ژرفای آب در محل شکستن موج</param>
        ''' <param name="L_0"> طول موج ایجاده شده در ژرف آب [mm] </param>
        ''' <param name="Solution"> اگر مسئله ای را می خواهید حل و گزارش این قسمت از محاسبات در ان بیاید</param>
        Public Function Lamda_Lv_GODA(ByRef alpha_m As Double, ByRef h_h As Double, ByRef L_0 As Double, ByRef Solution As FormulaFormatting.FractionBuilder) As Double
            ' Both terms scale with 1 / L_0, so an L_0 of 0 gives infinities or NaN rather than an
            ' exception.
            Dim Lamda_v1 As Double = BinaryResources.GetDouble(102) + BinaryResources.GetDouble(127) * alpha_m / L_0

            ' Max with the index-102 value equals that value plus max(0, index-127 factor times
            ' alpha_m / L_0). The alpha_m term can therefore only raise the base, never lower it,
            ' before the h_h term is subtracted.
            Dim Lamda_v As Double = Max(BinaryResources.GetDouble(102), Lamda_v1) - BinaryResources.GetDouble(60) * h_h / L_0   'عبارت بیشترین در رابطه قرار داده شد

            ' Inside the function, Lamda_Lv_GODA without arguments is the return variable, not a
            ' recursive call. This line caps it, and the next line reads it and may replace it.
            Lamda_Lv_GODA = Min(BinaryResources.GetDouble(9), Lamda_v)
            ' A value under the index-8 limit is replaced by the index-241 value. A NaN passes
            ' through Min and fails this test, so it is returned as NaN.
            If Lamda_Lv_GODA < BinaryResources.GetDouble(8) Then Lamda_Lv_GODA = BinaryResources.GetDouble(241)


            ' Report entries follow the calculation order: Lamda_v1, its maximum with the base,
            ' Lamda_v, then the capped final value.
            If Solution IsNot Nothing Then
                Solution.Add_SimpleText("<LamdaLvGODA>")
                Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 59837), TextDecoder.Decode("", 59911),
                                         TextDecoder.Decode("", 57914), "",
                                         TextDecoder.Decode("", 58280), TextDecoder.Decode("", 60151), TextDecoder.Decode("", 62646),
                                         TextDecoder.Decode("", 62573), TextDecoder.Decode("", 58485),
                                         Math.Round(Lamda_v1, BinaryResources.GetInt(2)), "<footer>")

                Solution.Add_TwoParameterMaxComma(TextDecoder.Decode("", 59837), TextDecoder.Decode("", 60211),
                                        TextDecoder.Decode("", 57914), "",
                                        TextDecoder.Decode("", 59837), TextDecoder.Decode("", 59911),
                                         Math.Round(Max(BinaryResources.GetDouble(102), Lamda_v1), BinaryResources.GetInt(2)),
                                         "<LamdaLvGODA>")


                Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 59837), TextDecoder.Decode("", 62279),
                                          TextDecoder.Decode("", 59837), TextDecoder.Decode("", 60211),
                                          TextDecoder.Decode("", 58972), TextDecoder.Decode("", 59779), TextDecoder.Decode("", 58485),
                                          TextDecoder.Decode("", 62573), TextDecoder.Decode("", 58485),
                                          Math.Round(Lamda_v, BinaryResources.GetInt(2)), "<footer>")

                Solution.Add_TwoParameterMinComma(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59837),
                                     TextDecoder.Decode("", 61289), "",
                                     TextDecoder.Decode("", 59837), TextDecoder.Decode("", 62279),
                                      Math.Round(Lamda_Lv_GODA, BinaryResources.GetInt(2)),
                                      "<LamdaLvGODA>")
            End If


        End Function


        ''' <summary>
        ''' ضریب اختلاط طبق پیشنهاد Takahashi   
        ''' </summary>
        ''' <param name="alpha_m"> پارامتر تلفیق در بخش شکسته</param>
        ''' <param name="h_h"> ارتفاع موج/ژرفای آب در محل شکستن موج</param>
        Public Function RoubleMount_Lamda1_Takahashi(ByRef alpha_m As Double, ByRef h_h As Double, ByRef Solution As FormulaFormatting.FractionBuilder) As Double
            ' tava is alpha_m over h_h, so alpha_m 1 and h_h 4 give 0.25. That value then falls
            ' into one of three ranges split at the index-5 and index-111 limits, and an h_h of 0
            ' yields infinity or NaN.
            Dim tava As Double = alpha_m / h_h
            If Solution IsNot Nothing Then
                Solution.Add_FractionSimple("<TavaTakahashi>", "", "", TextDecoder.Decode("", 62164), TextDecoder.Decode("", 61464),
                                           "", "", TextDecoder.Decode("", 58506), "<Ametar>", "",
                                           "", Math.Round(tava, BinaryResources.GetInt(2)), "_footer")
            End If
            ' Up to the index-5 limit the index-9 value is returned. The middle range is a
            ' straight line: the index-51 value minus the index-383 value times tava. Above it the
            ' index-155 value is returned, and a NaN tava fails both comparisons and lands in that
            ' last branch.
            If tava <= BinaryResources.GetDouble(5) Then
                If Solution IsNot Nothing Then
                    Solution.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59947), TextDecoder.Decode("", 59947), "<Ok>")
                End If
                RoubleMount_Lamda1_Takahashi = BinaryResources.GetDouble(9)
            ElseIf tava > BinaryResources.GetDouble(5) And tava <= BinaryResources.GetDouble(111) Then
                If Solution IsNot Nothing Then
                    ' The reported number is computed by the same expression as the value returned
                    ' just below, so the two must be edited together.
                    Solution.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59947),
                                             TextDecoder.Decode("", 59010) & Math.Round(BinaryResources.GetDouble(51) - BinaryResources.GetDouble(383) * tava, BinaryResources.GetInt(2)), "<Ok>")
                End If
                RoubleMount_Lamda1_Takahashi = BinaryResources.GetDouble(51) - BinaryResources.GetDouble(383) * tava
            Else
                If Solution IsNot Nothing Then
                    ' This entry writes fixed text rather than the returned value, so changing
                    ' what index 155 holds leaves the report line unchanged.
                    Solution.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 59947), "0.155", "<Ok>")
                End If
                RoubleMount_Lamda1_Takahashi = BinaryResources.GetDouble(155)

            End If
        End Function

        ''' <summary>
        ''' ضریب اختلاط طبق پیشنهاد Takahashi   
        ''' </summary>
        Public Function RoubleMount_Lamda2_Takahashi() As Double
            ' Takes no inputs and returns the entry at index 8 on every call.
            Return BinaryResources.GetDouble(8)
        End Function

    End Class

End Module
