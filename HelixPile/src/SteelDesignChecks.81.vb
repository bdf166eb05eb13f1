Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Classifies a pipe section in bending by comparing D/tP with three limits. All three
        ''' limits scale with one stress ratio built from a stored reference stress and
        ''' profile_beta. Each quantity is appended to fy_memoria as a formatted formula line in the
        ''' order it is computed, so the report reads as a worked calculation. The returned integer
        ''' belongs to the same set of codes that EffectiveZxx and EffectiveZyy switch on, where
        ''' GetInt(2) and GetInt(15) select the interpolated and the GetDouble(8) results.
        ''' </summary>
        Private Function HK2021_Classify_PipeBending(ByRef pb As SteelBeamXml.SteelBeamSection, ByRef profile_beta As Double, ByRef mat_PRO As Integer,
                                                     ByRef fy_memoria As FormulaFormatting.FractionBuilder, ByRef nodo As ProjectInfoHelper.ProjectInfo2) As Integer

            Dim sigma_fy As Double :
            Dim f0 As Double
            Dim lambda_0 As Double :
            Dim landa_1 As Double
            Dim landa_2 As Double
            Dim landa_3 As Double

            ' flag starts at the GetInt(0) code and only the first three classification branches
            ' overwrite it, so a ratio that passes none of them returns this starting code.
            Dim flag As Integer = BinaryResources.GetInt(0)
            ' sigma_fy begins as a stored reference stress. For any material index other than
            ' GetInt(3), it is rescaled by the d entry of the MaterialTable row at GetInt(0)
            ' divided by the d entry of the row at mat_PRO offset by GetInt(0). mat_PRO must
            ' therefore map to an existing row of that table.
            sigma_fy = BinaryResources.GetDouble(1045)
            If mat_PRO <> BinaryResources.GetInt(3) Then
                sigma_fy *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(mat_PRO - BinaryResources.GetInt(0)).d
            End If

            ' All three limits below scale linearly with lambda_0, so doubling sigma_fy relative
            ' to profile_beta doubles every limit. A zero profile_beta gives an infinite ratio,
            ' because Double division does not throw.
            lambda_0 = sigma_fy / profile_beta
            ' Rounding to GetInt(2) places applies only to the printed values; the limits are
            ' computed from the unrounded lambda_0.
            fy_memoria.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 60106), "", "",
                                                                TextDecoder.Decode("", 58460), TextDecoder.Decode("", 58587), "",
                                                                CStr(Math.Round(Math.Sqrt(lambda_0), BinaryResources.GetInt(2))), TextDecoder.Decode("", 60837),
                                                                Math.Round(sigma_fy, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                                                                Math.Round(profile_beta, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            ' Each limit is a stored coefficient times lambda_0. The ElseIf chain below tests each
            ' band above the previous one, so it relies on landa_1, landa_2 and landa_3 being
            ' ascending.
            landa_1 = BinaryResources.GetDouble(359) * lambda_0
            landa_2 = BinaryResources.GetDouble(87) * lambda_0
            landa_3 = BinaryResources.GetDouble(109) * lambda_0

            ' The limits are rounded only for display. A ratio can therefore look equal to a limit
            ' in the report yet fall on either side of it in the comparison.
            fy_memoria.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58576), TextDecoder.Decode("", 62395), TextDecoder.Decode("", 60825), "",
                                                            GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 61688),
                                                            CStr(Math.Round(landa_1, BinaryResources.GetInt(2))), "")
            fy_memoria.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58171), TextDecoder.Decode("", 61688), TextDecoder.Decode("", 58790), "",
                                                            GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 61688),
                                                            CStr(Math.Round(landa_2, BinaryResources.GetInt(2))), "")
            fy_memoria.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 61999), TextDecoder.Decode("", 58208), TextDecoder.Decode("", 60954), "",
                                                            GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 61688),
                                                            CStr(Math.Round(landa_3, BinaryResources.GetInt(2))), "")

            ' Example: D = 168.3 and tP = 7.1 give f0 ≈ 23.70. A zero tP with a positive D gives
            ' positive infinity rather than an exception, and infinity compares greater than every
            ' finite limit.
            f0 = pb.D / pb.tP

            ' f0, D and tP are rounded to nodo.Alignment places instead of the fixed GetInt(2)
            ' used for the limits, so the project setting controls how geometry is printed.
            fy_memoria.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61958), "", TextDecoder.Decode("", 61047), "", "",
                                                        TextDecoder.Decode("", 61416), TextDecoder.Decode("", 63036), "",
                                                        CStr(Math.Round(f0, nodo.Alignment)), TextDecoder.Decode("", 60837),
                                                        Math.Round(pb.D, nodo.Alignment), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                                                        Math.Round(pb.tP, nodo.Alignment))
            ' Classification
            If f0 > landa_1 And If(Not (f0 <= landa_2), 1, 0) = BinaryResources.GetInt(1) Then
                ' This branch is reached when f0 exceeds landa_1 and the 1-or-0 value of "f0 above
                ' landa_2" equals GetInt(1). Comparison binds tighter than And, and And evaluates
                ' both operands. The branches are tried in order, and only the first match sets
                ' flag and writes its verdict text.
                flag = BinaryResources.GetInt(3)
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 63385))
            ElseIf f0 > landa_2 And If(Not (f0 <= landa_3), 1, 0) = BinaryResources.GetInt(1) Then
                ' This is the same band pattern one level up, bounded by landa_2 and landa_3.
                flag = BinaryResources.GetInt(2)
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 63643))
            ElseIf f0 > landa_3 Then
                ' Any ratio above landa_3 that no earlier branch caught receives the GetInt(15)
                ' code. EffectiveZxx and EffectiveZyy map that code straight to GetDouble(8).
                flag = BinaryResources.GetInt(15)
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 57403))
            Else
                ' No band matched, so flag keeps its starting GetInt(0) code and only the verdict
                ' text is added.
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 63154))
            End If

            Return flag

        End Function
        ''' <summary>
        ''' Compression variant of the pipe check. It uses the same reference-stress scaling and the
        ''' same D/tP ratio, but only a single limit. The outcome is therefore two-way: the
        ''' GetInt(15) code above the limit and the GetInt(2) code otherwise, so flag's starting
        ''' value is always overwritten.
        ''' </summary>
        Private Function HK2021_Classify_PipeCompression(ByRef pb As SteelBeamXml.SteelBeamSection, ByRef profile_beta As Double, ByRef mat_PRO As Integer,
                                                         ByRef fy_memoria As FormulaFormatting.FractionBuilder, ByRef nodo As ProjectInfoHelper.ProjectInfo2) As Integer

            Dim sigma_fy As Double :
            Dim f0 As Double
            Dim lambda_0 As Double :
            Dim landa_1 As Double

            Dim flag As Integer = BinaryResources.GetInt(0)
            sigma_fy = BinaryResources.GetDouble(1045)
            If mat_PRO <> BinaryResources.GetInt(3) Then
                ' The material rescaling is identical to the bending check, so both verdicts for
                ' one section rest on the same sigma_fy.
                sigma_fy *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(mat_PRO - BinaryResources.GetInt(0)).d
            End If

            lambda_0 = sigma_fy / profile_beta
            fy_memoria.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 60558), "", "",
                                                                TextDecoder.Decode("", 58829), TextDecoder.Decode("", 63301), "",
                                                                CStr(Math.Round(Math.Sqrt(lambda_0), BinaryResources.GetInt(2))), TextDecoder.Decode("", 58762),
                                                                Math.Round(sigma_fy, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                                                                Math.Round(profile_beta, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            ' One stored coefficient times lambda_0 gives the only limit this check uses.
            landa_1 = BinaryResources.GetDouble(324) * lambda_0

            fy_memoria.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 63421), TextDecoder.Decode("", 63570), TextDecoder.Decode("", 59147), "",
                                                            GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 60520),
                                                            CStr(Math.Round(landa_1, BinaryResources.GetInt(2))), "")

            ' This is the same D/tP ratio as the bending check, so identical geometry feeds both
            ' classifications.
            f0 = pb.D / pb.tP

            fy_memoria.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59473), "", TextDecoder.Decode("", 58753), "", "",
                                                        TextDecoder.Decode("", 57391), TextDecoder.Decode("", 57351), "",
                                                        CStr(Math.Round(f0, nodo.Alignment)), TextDecoder.Decode("", 58762),
                                                        Math.Round(pb.D, nodo.Alignment), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                                                        Math.Round(pb.tP, nodo.Alignment))
            ' Classification
            If f0 > landa_1 Then
                ' A ratio exactly equal to landa_1 is not greater and takes the Else branch. A NaN
                ' ratio, which arises when D and tP are both zero, also lands there, because every
                ' comparison with NaN is false.
                flag = BinaryResources.GetInt(15)
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 58376))
            Else
                flag = BinaryResources.GetInt(2)
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 62613))
            End If

            Return flag

        End Function
        ''' <summary>
        ''' Classifies an RHS web by its T/tw ratio against three limits. flexion picks one of two
        ''' coefficient sets. Unlike the pipe checks, the stress ratio is square-rooted before
        ''' scaling, so the limits grow with the root of sigma_fy/profile_beta. The flange is
        ''' classified separately by HK2021_Classify_RHS_FlangeClass, with the same return codes.
        ''' </summary>
        Private Function HK2021_Classify_RHS_WebClass(ByRef pb As SteelBeamXml.SteelBeamSection, ByRef profile_beta As Double, ByRef mat_PRO As Integer,
                                                      ByRef fy_memoria As FormulaFormatting.FractionBuilder, ByRef nodo As ProjectInfoHelper.ProjectInfo2, ByRef flexion As Boolean) As Integer

            Dim sigma_fy As Double :
            Dim f0 As Double
            Dim lambda_0 As Double :
            Dim landa_1 As Double
            Dim landa_2 As Double
            Dim landa_3 As Double

            Dim flag As Integer = BinaryResources.GetInt(0)
            sigma_fy = BinaryResources.GetDouble(1045)
            If mat_PRO <> BinaryResources.GetInt(3) Then
                sigma_fy *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(mat_PRO - BinaryResources.GetInt(0)).d
            End If

            ' Example: sigma_fy four times profile_beta gives lambda_0 = 2, so each limit is twice
            ' its coefficient. A negative quotient gives NaN, which makes every later comparison
            ' false and sends the result to the Else branch.
            lambda_0 = Math.Sqrt(sigma_fy / profile_beta)
            fy_memoria.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63178), "", "",
                                                                TextDecoder.Decode("", 62454), TextDecoder.Decode("", 58865), "",
                                                                CStr(Math.Round(lambda_0, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60171),
                                                                Math.Round(sigma_fy, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                                                                Math.Round(profile_beta, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            ' Both branches must assign all three limits, because the classification reads them
            ' all. The report lines in the two branches share their leading labels and differ only
            ' in their label and trailing texts.
            If flexion Then
                landa_1 = BinaryResources.GetDouble(1046) * lambda_0
                landa_2 = BinaryResources.GetDouble(89) * lambda_0
                landa_3 = BinaryResources.GetDouble(1047) * lambda_0

                fy_memoria.Add_TwoParameterMultiply(TextDecoder.Decode("", 59713), TextDecoder.Decode("", 62778), TextDecoder.Decode("", 61366), "",
                                                    GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(landa_1, BinaryResources.GetInt(2))),
                                                    TextDecoder.Decode("", 63119))
                fy_memoria.Add_TwoParameterMultiply(TextDecoder.Decode("", 63027), TextDecoder.Decode("", 62015), TextDecoder.Decode("", 62077), "",
                                                    GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(landa_2, BinaryResources.GetInt(2))),
                                                    TextDecoder.Decode("", 63119))
                fy_memoria.Add_TwoParameterMultiply(TextDecoder.Decode("", 61957), TextDecoder.Decode("", 62970), TextDecoder.Decode("", 57816), "",
                                                    GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(landa_3, BinaryResources.GetInt(2))),
                                                    TextDecoder.Decode("", 63119))

            Else
                ' This is the coefficient set used when flexion is False. The chain below still
                ' assumes landa_1 < landa_2 < landa_3.
                landa_1 = BinaryResources.GetDouble(244) * lambda_0
                landa_2 = BinaryResources.GetDouble(324) * lambda_0
                landa_3 = BinaryResources.GetDouble(99) * lambda_0

                fy_memoria.Add_TwoParameterMultiply(TextDecoder.Decode("", 59713), TextDecoder.Decode("", 62778), TextDecoder.Decode("", 62182), "",
                                                    GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(landa_1, BinaryResources.GetInt(2))),
                                                    TextDecoder.Decode("", 59149))
                fy_memoria.Add_TwoParameterMultiply(TextDecoder.Decode("", 63027), TextDecoder.Decode("", 62015), TextDecoder.Decode("", 57931), "",
                                                    GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(landa_2, BinaryResources.GetInt(2))),
                                                    TextDecoder.Decode("", 59149))
                fy_memoria.Add_TwoParameterMultiply(TextDecoder.Decode("", 61957), TextDecoder.Decode("", 62970), TextDecoder.Decode("", 60479), "",
                                                    GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(landa_3, BinaryResources.GetInt(2))),
                                                    TextDecoder.Decode("", 59149))

            End If


            ' Web depth to thickness
            f0 = pb.T / pb.tw

            ' T/tw is the only geometry this web check uses. Example: T = 200 and tw = 8 give f0 =
            ' 25. The ratio is printed to GetInt(2) places, while T and tw follow nodo.Alignment.
            fy_memoria.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 62803), "", TextDecoder.Decode("", 57594), "", "",
                                                        TextDecoder.Decode("", 61590), TextDecoder.Decode("", 59687), "",
                                                        CStr(Math.Round(f0, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60171),
                                                        Math.Round(pb.T, nodo.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9),
                                                        Math.Round(pb.tw, nodo.Alignment))
            ' Classification
            If f0 > landa_1 And If(Not (f0 <= landa_2), 1, 0) = BinaryResources.GetInt(1) Then
                ' This is the same ordered three-band test as the pipe bending check, applied to
                ' T/tw.
                flag = BinaryResources.GetInt(3)
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 62352))
            ElseIf f0 > landa_2 And If(Not (f0 <= landa_3), 1, 0) = BinaryResources.GetInt(1) Then
                flag = BinaryResources.GetInt(2)
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 61006))
            ElseIf f0 > landa_3 Then
                ' Above landa_3 the GetInt(15) code is returned, which the modulus selectors turn
                ' into GetDouble(8).
                flag = BinaryResources.GetInt(15)
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 60829))
            Else
                ' No band matched, so flag stays at its GetInt(0) start value.
                fy_memoria.Add_SimpleText(TextDecoder.Decode("", 61886))
            End If

            Return flag

        End Function
    End Class
End Module
