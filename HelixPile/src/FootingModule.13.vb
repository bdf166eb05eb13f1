Partial Module FootingModule
    Partial Public Class Footing


        ''' <summary>
        ''' 地下水系数
        ''' </summary>
        Public Function FOOT_Fgd(IntelType As Integer, ByRef InfluenceDepth As Double, ByRef Kw As Double, DewaterDepth As Double, ByRef printer As FormulaFormatting.FractionBuilder) As Double

            ' The coefficient starts at the stored base value. Case 0 and the Case Else branch
            ' both keep it and differ only in the note they print.
            Dim fgd As Double = BinaryResources.GetDouble(9)
            ' This initial scaling of DewaterDepth is overwritten before use in the only branch
            ' that reads u.
            Dim u As Double = DewaterDepth * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Select Case IntelType
                Case 0
                    fgd = BinaryResources.GetDouble(9)
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 63023), "地下水系数", TextDecoder.Decode("", 58102), "取fgs=1")
                ' The label comes from the stored integer table at run time. Because Case 0 is
                ' tested first, this branch is reachable only when that value is not 0.
                Case BinaryResources.GetInt(0)
                    ' Depths below the stored threshold keep the base value. The printed note
                    ' states the threshold and the value taken.
                    If DewaterDepth < BinaryResources.GetDouble(85) Then
                        fgd = BinaryResources.GetDouble(9)
                        printer.Add_SimpleEqual(TextDecoder.Decode("", 63023), "地下水系数", TextDecoder.Decode("", 58102), "Sw<8.5，取fgs=1.0")
                    Else
                        u = BinaryResources.GetDouble(309) + DewaterDepth / BinaryResources.GetDouble(11)
                        u = u * BinaryResources.GetDouble(242)
                        ' Above the threshold, the correction grows with Kw/InfluenceDepth times
                        ' tan of the shifted half-angle. The tangent is not squared here, unlike
                        ' the similar branches in FOOT_Fqs and FOOT_Fgs. A zero InfluenceDepth
                        ' gives an infinite Double, not an exception.
                        fgd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * (Kw / InfluenceDepth) * Math.Tan(u)
                        printer.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 63023), "地下水系数", TextDecoder.Decode("", 58102), "", "fgd=1+", "tan" & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63601), "", TextDecoder.Decode("", 60595), "",
                                                           Math.Round(fgd, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57451))
                    End If
                Case Else
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 63023), "地下水系数", TextDecoder.Decode("", 58102), "取fgs=1")
            End Select
            Return fgd
        End Function

        ''' <summary>
        ''' Computes the correction factor FCi without printing. The Hm test splits the code into
        ''' two identical Select blocks, so the result depends only on MallType, and an unmatched
        ''' MallType returns the stored base value. Unlike the printing overload, the result is not
        ''' floored.
        ''' </summary>
        Public Function FOOT_Fci(MallType As Integer, ByRef Bk As Double, ByRef BP1 As Double, ByRef HP As Double, ByRef Hm As Double,
                                 ByRef Qi As Double, ByRef Gi As Double, ByRef Gid As Double, ByRef Gp1 As Double, ByRef Ei As Double) As Double
            Dim FCi As Double = BinaryResources.GetDouble(9)
            If Hm = BinaryResources.GetDouble(8) Then
                Select Case MallType
                    Case 0, 2, 3
                        ' For MallType 0, 2 and 3, the factor is (BP1·HP − k)/(HP − k), so an HP
                        ' equal to that constant divides by zero.
                        FCi = (BP1 * HP - BinaryResources.GetDouble(9)) / (HP - BinaryResources.GetDouble(9))
                    Case 1
                        ' MallType 1 subtracts Bk divided by a stored constant from the base and
                        ' raises the result to a stored power with the VB ^ operator. Qi, Gi, Gid,
                        ' Gp1 and Ei are not read by this overload.
                        FCi = (BinaryResources.GetDouble(9) - Bk / BinaryResources.GetDouble(198)) ^ BinaryResources.GetDouble(11)
                End Select
                Return FCi
            End If
            Select Case MallType
                Case 0, 2, 3
                    FCi = (BP1 * HP - BinaryResources.GetDouble(9)) / (HP - BinaryResources.GetDouble(9))
                Case 1
                    FCi = (BinaryResources.GetDouble(9) - Bk / BinaryResources.GetDouble(198)) ^ BinaryResources.GetDouble(11)
            End Select
            Return FCi
        End Function

        ''' <summary>
        ''' Printing variant of FOOT_Fci. When Hm equals the stored constant, it first writes a
        ''' caption and then uses per-MallType formulas that differ from the overload above, reading
        ''' Qi, Gi, Gid, Gp1 and Ei. Otherwise it matches the overload above. Either way, the final
        ''' Math.Max holds the returned value at or above a stored floor.
        ''' </summary>
        Public Function FOOT_Fci(MallType As Integer, ByRef Bk As Double, ByRef BP1 As Double, ByRef HP As Double, ByRef Hm As Double,
                                 ByRef Qi As Double, ByRef Gi As Double, ByRef Gid As Double, ByRef Gp1 As Double, ByRef Ei As Double, ByRef OutTexter As FormulaFormatting.FractionBuilder) As Double
            Dim FCi As Double = BinaryResources.GetDouble(9)
            If Hm = BinaryResources.GetDouble(8) Then
                OutTexter.Add_SimpleText("到顶")
                Select Case MallType
                    Case 3
                        FCi = (BP1 * HP - BinaryResources.GetDouble(9)) / (HP - BinaryResources.GetDouble(9))
                        OutTexter.Add_FractionTwoByTwo(TextDecoder.Decode("", 57416), "修正系数", TextDecoder.Decode("", 60792), TextDecoder.Decode("", 58526), "",
                                                       TextDecoder.Decode("", 58461), "", TextDecoder.Decode("", 58656), TextDecoder.Decode("", 58526), "", "",
                                                       TextDecoder.Decode("", 58461), "", "",
                                                       Math.Round(FCi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60698))
                    Case 2
                        ' The catch resets FCi to the floor value and prints an alternative
                        ' caption. Division by zero and Math.Sqrt of a negative number do not
                        ' throw for Double; they produce infinity or NaN instead.
                        Try
                            FCi = BinaryResources.GetDouble(17) - Math.Sqrt(BinaryResources.GetDouble(9) - Gi / Qi)
                            OutTexter.Add_SimpleEqual(TextDecoder.Decode("", 57416), "修正系数", TextDecoder.Decode("", 62558) & Math.Round(FCi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62637))
                        Catch ex As Exception
                            FCi = BinaryResources.GetDouble(8)
                            OutTexter.Add_SimpleEqual(TextDecoder.Decode("", 57416), "修正系数", "Gi>Ei", TextDecoder.Decode("", 62637))
                        End Try
                    Case 0
                        ' kmw is a ratio built from Gid/Gp1 and two stored constants. It is
                        ' printed as θ on its own line before the FCi formula that uses it.
                        Dim kmw As Double = (BinaryResources.GetDouble(11) + Gid / Gp1) / (BinaryResources.GetDouble(9) + Gid / Gp1)
                        OutTexter.Add_SimpleEqual(TextDecoder.Decode("", 60666), "", "θ=" & Math.Round(kmw, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58617))
                        Try
                            ' A zero product Qi·Ei gives an infinite or NaN Double. Math.Max with
                            ' a NaN argument returns NaN, so the floor at the end of the method
                            ' does not replace it.
                            FCi = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * kmw * Gi / (Qi * Ei)
                            OutTexter.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57416), "修正系数", TextDecoder.Decode("", 60559), "",
                                                                                TextDecoder.Decode("", 60649), TextDecoder.Decode("", 57416), TextDecoder.Decode("", 58238),
                                                                                TextDecoder.Decode("", 60402), TextDecoder.Decode("", 58128),
                                                                                Math.Round(FCi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58519))
                        Catch ex As Exception
                            ' If this path throws, FCi drops to the floor value, and nothing is
                            ' printed for the formula.
                            FCi = BinaryResources.GetDouble(8)
                        End Try
                    Case 1
                        FCi = (BinaryResources.GetDouble(9) - Bk / BinaryResources.GetDouble(198)) ^ BinaryResources.GetDouble(11)
                        OutTexter.Add_SimpleEqual(TextDecoder.Decode("", 57416), "修正系数", "FC=" & "(1-(" & GeometryHelpers.CaptionText & "/99))=" & Math.Round(FCi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63161))
                    ' For an unmatched MallType, FCi stays at the base value and a fixed caption
                    ' is printed.
                    Case Else
                        OutTexter.Add_SimpleEqual(TextDecoder.Decode("", 57416), "修正系数", TextDecoder.Decode("", 60559), "小于两级时取1.0")
                End Select
            Else
                Select Case MallType
                    Case 0, 2, 3
                        FCi = (BP1 * HP - BinaryResources.GetDouble(9)) / (HP - BinaryResources.GetDouble(9))
                        OutTexter.Add_FractionTwoByTwo(TextDecoder.Decode("", 57416), "修正系数", TextDecoder.Decode("", 63426), TextDecoder.Decode("", 59685), "",
                                                       TextDecoder.Decode("", 58656), TextDecoder.Decode("", 58526), "", TextDecoder.Decode("", 58656), TextDecoder.Decode("", 58526), "",
                                                       TextDecoder.Decode("", 58461), "", "",
                                                       Math.Round(FCi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57358))
                    Case 1
                        FCi = (BinaryResources.GetDouble(9) - Bk / BinaryResources.GetDouble(198)) ^ BinaryResources.GetDouble(11)
                        OutTexter.Add_SimpleEqual(TextDecoder.Decode("", 57416), "修正系数", "FC=" & "(1-(" & GeometryHelpers.CaptionText & "/99))=" & Math.Round(FCi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63161))
                    Case Else
                        OutTexter.Add_SimpleEqual(TextDecoder.Decode("", 57416), "修正系数", TextDecoder.Decode("", 60559), "小于两级时取1.0")
                End Select
            End If
            ' Floors the result at a stored minimum for every branch of this overload. A NaN
            ' passes through unchanged, because Math.Max propagates NaN.
            FCi = Math.Max(FCi, BinaryResources.GetDouble(8))
            Return FCi
        End Function



        ''' <summary>
        ''' Soil-water interaction factor (named fci here) for the scheme in IntelType, without
        ''' printing. Cases 0, 2 and 3 raise a reduced base to the exponent k_mwi, while case 1 uses
        ''' a fixed stored exponent. An unmatched IntelType returns the base value.
        ''' </summary>
        Public Function FOOT_Fqi(IntelType As Integer, ByRef Qi As Double, ByRef ydcc As Double, ByRef Hi As Double, ByRef Gi As Double, ByRef Ei As Double, ByRef Gidxi As Double, ByRef KirVi As Double) As Double
            Dim fci As Double = BinaryResources.GetDouble(9)
            Select Case IntelType
                Case 0
                    ' k_mwi is a ratio of two stored constants, each offset by Hi/Gi. It is
                    ' computed the same way in cases 0, 2 and 3.
                    Dim k_mwi As Double = (BinaryResources.GetDouble(11) + Hi / Gi) / (BinaryResources.GetDouble(9) + Hi / Gi)
                    fci = (BinaryResources.GetDouble(9) - Math.Tan(ydcc)) ^ k_mwi
                Case 2
                    Dim k_mwi As Double = (BinaryResources.GetDouble(11) + Hi / Gi) / (BinaryResources.GetDouble(9) + Hi / Gi)
                    ' Case 2 clamps k_mwi between two stored bounds before using it as the
                    ' exponent.
                    k_mwi = Math.Min(Math.Max(k_mwi, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(60))
                    fci = (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * Math.Tan(ydcc)) ^ k_mwi
                Case 1
                    fci = (BinaryResources.GetDouble(9) - Qi / BinaryResources.GetDouble(198)) ^ BinaryResources.GetDouble(11)
                Case 3
                    Dim k_mwi As Double = (BinaryResources.GetDouble(11) + Hi / Gi) / (BinaryResources.GetDouble(9) + Hi / Gi)
                    ' Case 3 floors the base with Math.Max before exponentiation, so a negative
                    ' base cannot reach the fractional power. A zero sum Gidxi + KirVi gives an
                    ' infinite ratio, which the floor then absorbs.
                    fci = Math.Max(BinaryResources.GetDouble(9) - Ei / (Gidxi + KirVi), BinaryResources.GetDouble(8)) ^ k_mwi
            End Select
            ' Math.Max leaves a NaN unchanged, so the separate IsNaN test is what maps an
            ' undefined result to the floor value. Such a result comes, for example, from a
            ' negative base such as 1 − tan(ydcc) raised to a non-integer k_mwi.
            fci = Math.Max(fci, BinaryResources.GetDouble(8))
            If Double.IsNaN(fci) Then
                fci = BinaryResources.GetDouble(8)
            End If
            Return fci
        End Function

        ''' <summary>
        ''' Printing variant of FOOT_Fqi with identical arithmetic. Each case prints θ (where used),
        ''' the substituted formula and the rounded result. An unmatched IntelType prints a fixed
        ''' note and keeps the base value. The same floor and NaN handling runs afterwards.
        ''' </summary>
        Public Function FOOT_Fqi(IntelType As Integer, ByRef Qi As Double, ByRef ydcc As Double, ByRef Hi As Double, ByRef Gi As Double, ByRef Ei As Double, ByRef Gidxi As Double, ByRef KirVi As Double, ByRef printer As FormulaFormatting.FractionBuilder) As Double
            Dim fqi As Double = BinaryResources.GetDouble(9)
            Select Case IntelType
                Case 0
                    Dim k_mwi As Double = (BinaryResources.GetDouble(11) + Hi / Gi) / (BinaryResources.GetDouble(9) + Hi / Gi)
                    fqi = (BinaryResources.GetDouble(9) - Math.Tan(ydcc)) ^ k_mwi
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 60116), "", "θ=" & Math.Round(k_mwi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62455))
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 62342), "水土共同作用修正系数", "FQ=(1-tanδi)θ=" & GeometryHelpers.ConfigTextThirteen & "=" & Math.Round(fqi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62455))
                Case 2
                    Dim k_mwi As Double = (BinaryResources.GetDouble(11) + Hi / Gi) / (BinaryResources.GetDouble(9) + Hi / Gi)
                    k_mwi = Math.Min(Math.Max(k_mwi, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(60))
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 60116), "", "θ=" & Math.Round(k_mwi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62143))
                    fqi = (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * Math.Tan(ydcc)) ^ k_mwi
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 62342), "水土共同作用修正系数", "FQ=(1-tanδi)θ=" & GeometryHelpers.ConfigTextThirteen & "=" & Math.Round(fqi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61839))
                Case 1
                    fqi = (BinaryResources.GetDouble(9) - Qi / BinaryResources.GetDouble(198)) ^ BinaryResources.GetDouble(11)
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 62342), "水土共同作用修正系数", "FQ=(1-q/198)^11=(1-" & GeometryHelpers.CaptionText & "/198)^11=" & Math.Round(fqi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60759))
                Case 3
                    Dim k_mwi As Double = (BinaryResources.GetDouble(11) + Hi / Gi) / (BinaryResources.GetDouble(9) + Hi / Gi)
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 60116), "", "θ=" & Math.Round(k_mwi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58119))
                    ' Before the power is taken, the ratio Ei/(Gidxi + KirVi) is printed as a
                    ' rounded one-by-two fraction.
                    printer.Add_FractionOneByTwo(TextDecoder.Decode("", 60116), TextDecoder.Decode("", 62760), TextDecoder.Decode("", 62342), TextDecoder.Decode("", 61828),
                                           "", TextDecoder.Decode("", 62342), TextDecoder.Decode("", 62947), "",
                                           GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62884), "",
                                           Math.Round(Ei / (Gidxi + KirVi), BinaryResources.GetInt(2)), TextDecoder.Decode("", 58119))
                    fqi = Math.Max(BinaryResources.GetDouble(9) - Ei / (Gidxi + KirVi), BinaryResources.GetDouble(8)) ^ k_mwi
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 62342), "水土共同作用修正系数", TextDecoder.Decode("", 57518) & Math.Round(fqi, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58119))
                Case Else
                    printer.Add_SimpleEqual(TextDecoder.Decode("", 62342), "水土共同作用修正系数", TextDecoder.Decode("", 62760), TextDecoder.Decode("", 62515))
            End Select
            fqi = Math.Max(fqi, BinaryResources.GetDouble(8))
            If Double.IsNaN(fqi) Then
                fqi = BinaryResources.GetDouble(8)
            End If
            Return fqi
        End Function

        ''' <summary>
        ''' Factor Figi. The scheme formulas run only when ydcc is strictly greater than the stored
        ''' constant; otherwise the base value is returned. The exponent is k_mwi plus a stored
        ''' constant, and the tangent is of Ei rather than ydcc. Unlike FOOT_Fqi, no floor or NaN
        ''' check is applied to the result.
        ''' </summary>
        Public Function FOOT_Fgi(IntelType As Integer, ByRef Qi As Double, ydcc As Double, ByRef Hi As Double, ByRef Gi As Double, ByRef Ei As Double, ByRef Gidxi As Double, ByRef KirVi As Double, ByRef Gidiiy As Double) As Double
            Dim Figi As Double = BinaryResources.GetDouble(9)
            If ydcc > BinaryResources.GetDouble(8) Then
                Select Case IntelType
                    Case 1
                        ' The outer If has already required ydcc to be greater than the stored
                        ' constant before this divides Qi by it.
                        Figi = (BinaryResources.GetDouble(9) - Qi / ydcc) ^ BinaryResources.GetDouble(11)
                    Case 0
                        Dim k_mwi As Double = (BinaryResources.GetDouble(11) + Hi / Gi) / (BinaryResources.GetDouble(9) + Hi / Gi)
                        Figi = (BinaryResources.GetDouble(9) - Math.Tan(Ei)) ^ (k_mwi + BinaryResources.GetDouble(9))
                    Case 2
                        Dim k_mwi As Double = (BinaryResources.GetDouble(11) + Hi / Gi) / (BinaryResources.GetDouble(9) + Hi / Gi)
                        ' k_mwi is clamped between the same stored bounds used in FOOT_Fqi case 2
                        ' before the stored constant is added to form the exponent.
                        k_mwi = Math.Min(Math.Max(k_mwi, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(60))
                        Figi = (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(2) * Math.Tan(Ei)) ^ (k_mwi + BinaryResources.GetDouble(9))
                    Case 3
                        Try
                            Dim k_mwi As Double = (BinaryResources.GetDouble(11) + Hi / Gi) / (BinaryResources.GetDouble(9) + Hi / Gi)
                            ' The magnitudes of Gidxi and KirVi are taken, but Gidiiy is added as
                            ' given. The catch returns the stored constant for any exception
                            ' thrown in this branch.
                            Figi = (BinaryResources.GetDouble(9) - Math.Abs(Gidxi) / (Math.Abs(KirVi) + Gidiiy)) ^ (k_mwi + BinaryResources.GetDouble(9))
                        Catch ex As Exception
                            Figi = BinaryResources.GetDouble(8)
                        End Try
                End Select
            End If
            Return Figi
        End Function
    End Class

End Module
