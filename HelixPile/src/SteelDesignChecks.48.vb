Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' EN1993-1-5__5_1 Kc factor
        ''' </summary>
        Public Function EC7_EN1993_1_5_Buckling_Kc_Outstand(ByRef d1 As Double, ByRef d2 As Double, ByRef Builder As FormulaFormatting.FractionBuilder, ByVal Standard As String) As Double
            ' KC starts at GetDouble(1025). That value is returned unchanged when neither length
            ' block below assigns it, for example when the larger length fails its GetDouble(8)
            ' test and the two lengths are not equal.
            Dim KC As Double = BinaryResources.GetDouble(1025)
            Dim FC1times2 As Double
            ' First case, where d1 is the larger length. The ratio d2/d1 then lies below 1 for
            ' positive lengths. The fraction step shows d2 over d1, with the Standard text
            ' appended to the table reference.
            If d1 > BinaryResources.GetDouble(8) And d1 > d2 Then
                FC1times2 = d2 / d1
                Builder.Add_TwoParameterFractionExtended(GeometryHelpers.ConfigTextThree, "", GeometryHelpers.ConfigTextFour, "Table 4.1" & Standard, "", GeometryHelpers.ConfigTextFour, "Flange outstands under uniform compression (" & Standard, "", Round(FC1times2, BinaryResources.GetInt(2)), "", Round(d2, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Round(d1, BinaryResources.GetInt(2)))
                ' KC = GetDouble(472) − GetDouble(1026)·r + GetDouble(827)·r^GetDouble(11). The
                ' next step renders each of the three terms separately, rounded to GetInt(2)
                ' places, so this formula and the displayed terms must change together.
                KC = BinaryResources.GetDouble(472) - (BinaryResources.GetDouble(1026) * (FC1times2)) + (BinaryResources.GetDouble(827) * (FC1times2 ^ BinaryResources.GetDouble(11)))

                Builder.Add_ThreeParameterAdd(TextDecoder.Decode("", 59685), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58992), "", "", TextDecoder.Decode("", 60559), TextDecoder.Decode("", 61063) & GeometryHelpers.ConfigTextThree, "", "", TextDecoder.Decode("", 62289), TextDecoder.Decode("", 62490) & GeometryHelpers.ConfigTextThree, "", TextDecoder.Decode("", 60057), BinaryResources.GetDouble(472), Round(BinaryResources.GetDouble(1026) * FC1times2, BinaryResources.GetInt(2)), Round(BinaryResources.GetDouble(827) * FC1times2 ^ BinaryResources.GetDouble(11), BinaryResources.GetInt(2)), Round(KC, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57645))

                ' Max(Min(...)) clamps KC into the range GetDouble(8) to GetDouble(9). The extra
                ' step is emitted only when the value was actually outside that range.
                If KC > BinaryResources.GetDouble(9) Or KC < BinaryResources.GetDouble(8) Then
                    KC = Max(Min(KC, BinaryResources.GetDouble(9)), BinaryResources.GetDouble(8))
                    Builder.Add_SimpleEqual(TextDecoder.Decode("", 59685), GeometryHelpers.ConfigTextFour, Round(KC, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58744))
                End If
            End If
            ' This is a separate If, not an ElseIf. Because d1 > d2 and d2 > d1 exclude each
            ' other, at most one of the two blocks runs. The trailing ElseIf d2 = d1 belongs to
            ' this If, so equal lengths always get the fixed GetDouble(185), whatever the
            ' thresholds.
            If d2 > BinaryResources.GetDouble(8) And d2 > d1 Then
                ' The ratio is again d2/d1, so here it exceeds 1 for positive lengths, the inverse
                ' of the first case.
                FC1times2 = d2 / d1
                Builder.Add_TwoParameterFractionExtended(GeometryHelpers.ConfigTextThree, "", GeometryHelpers.ConfigTextFour, "Table 4.1" & Standard, "", GeometryHelpers.ConfigTextFour, "Angle flanges and plate outstands with one longitudinal stiffener at the free ends (" & Standard, "", Round(FC1times2, BinaryResources.GetInt(2)), "", Round(d2, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Round(d1, BinaryResources.GetInt(2)))
                ' Inclusive range test. Inside it, KC = GetDouble(1027)/(r + GetDouble(1028)).
                If FC1times2 >= BinaryResources.GetDouble(8) And FC1times2 <= BinaryResources.GetDouble(9) Then
                    KC = BinaryResources.GetDouble(1027) / (FC1times2 + BinaryResources.GetDouble(1028))
                    Builder.Add_TwoParameterFraction(TextDecoder.Decode("", 59685), GeometryHelpers.ConfigTextFour & "=" & Standard, TextDecoder.Decode("", 58360), "", TextDecoder.Decode("", 61761) & GeometryHelpers.ConfigTextThree, "", Round(KC, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57392) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 58718))
                End If
                ' This test is independent of the previous one, so it decides the final KC.
                ' Strictly between GetDouble(3) and GetDouble(8), the quadratic replaces KC. Below
                ' GetDouble(3), the current KC is only reported. Otherwise, including r exactly
                ' equal to GetDouble(3), the Else sets GetDouble(185) and replaces any fraction
                ' result.
                If BinaryResources.GetDouble(8) > FC1times2 And FC1times2 > BinaryResources.GetDouble(3) Then
                    KC = BinaryResources.GetDouble(475) - BinaryResources.GetDouble(60) * FC1times2 + BinaryResources.GetDouble(1029) * FC1times2 ^ BinaryResources.GetDouble(11)

                    Builder.Add_ThreeParameterAdd(TextDecoder.Decode("", 59685), GeometryHelpers.ConfigTextFour & "=" & Standard, TextDecoder.Decode("", 59315), "", "", TextDecoder.Decode("", 60559), TextDecoder.Decode("", 60070) & GeometryHelpers.ConfigTextThree, "", "", TextDecoder.Decode("", 62289), TextDecoder.Decode("", 60521) & GeometryHelpers.ConfigTextThree, "", TextDecoder.Decode("", 60057), BinaryResources.GetDouble(475), Round(BinaryResources.GetDouble(60) * FC1times2, BinaryResources.GetInt(2)), Round(BinaryResources.GetDouble(1029) * FC1times2 ^ BinaryResources.GetDouble(11), BinaryResources.GetInt(2)), Round(KC, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58511))

                    ' Reached only when the quadratic result lies below GetDouble(1025). The extra
                    ' step then records the value as it stands.
                    If KC < BinaryResources.GetDouble(1025) Then
                        KC = Min(KC, BinaryResources.GetDouble(1025))
                        Builder.Add_SimpleEqual(TextDecoder.Decode("", 59685), GeometryHelpers.ConfigTextFour & "=" & Standard, Round(KC, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58744))
                    End If
                ElseIf FC1times2 < BinaryResources.GetDouble(3) Then
                    ' KC still holds what was set before this test, either GetDouble(1025) or the
                    ' fraction result. It is only written into the steps here.
                    Builder.Add_SimpleEqual(TextDecoder.Decode("", 59685), GeometryHelpers.ConfigTextFour & "=" & Standard, Round(KC, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58744))
                Else
                    KC = BinaryResources.GetDouble(185)
                    Builder.Add_SimpleEqual(TextDecoder.Decode("", 59685), GeometryHelpers.ConfigTextFour & "=" & Standard, Round(KC, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58744))
                End If
            ElseIf d2 = d1 Then
                KC = BinaryResources.GetDouble(185)
                Builder.Add_SimpleEqual(TextDecoder.Decode("", 59685), GeometryHelpers.ConfigTextFour & "=" & Standard, Round(KC, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60046) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 60872))
            End If
            ' Builder collects all rendered steps as a side effect. d1 and d2 are ByRef but are
            ' never reassigned.
            Return KC
        End Function
        ''' <summary>
        ''' Returns the class code by assignment to the function name. ResultSTD, fyd and State are
        ''' only read.
        ''' </summary>
        Private Function EC7_Classify_Pipe(ByRef ResultSTD As SteelBeamXml.SteelBeamSection, ByRef fyd As Double, ByRef State As Integer, ByRef Builder As FormulaFormatting.FractionBuilder, ByRef Common_Template As ProjectInfoHelper.ProjectInfo2) As Integer
            Dim Epsilon, C1times2, C2times2, C3times2 As Double
            Dim k_modify As Double = BinaryResources.GetDouble(1017)
            ' Unless State equals GetInt(3), k_modify is scaled by MaterialTable(GetInt(0)).d /
            ' MaterialTable(State − GetInt(0)).d. State must therefore keep State − GetInt(0) a
            ' valid index into MaterialTable.
            If State <> BinaryResources.GetInt(3) Then
                k_modify *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(State - BinaryResources.GetInt(0)).d
            End If
            ' All three limits scale with Fraction_modify. The displayed "Radius factor" is its
            ' square root, but the limits use the ratio itself, not the root.
            Dim Fraction_modify = k_modify / fyd
            ' This default code survives only through the final Else.
            EC7_Classify_Pipe = BinaryResources.GetInt(0)
            Call Builder.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", "Fraction", "", "", _
                                                              TextDecoder.Decode("", 60869), "Radius factor", "", Round(Sqrt(Fraction_modify), BinaryResources.GetInt(2)), TextDecoder.Decode("", 57780), _
                                                              Round(k_modify, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), _
                                                              Round(fyd, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            ' Each limit is a constant times k_modify/fyd, so doubling fyd halves every limit. The
            ' branches below read them as ascending, C1 < C2 < C3.
            C1times2 = BinaryResources.GetDouble(87) * Fraction_modify
            C2times2 = BinaryResources.GetDouble(89) * Fraction_modify
            C3times2 = BinaryResources.GetDouble(198) * Fraction_modify
            Call Builder.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58638), TextDecoder.Decode("", 62478), TextDecoder.Decode("", 59088), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 59580), Round(C1times2, BinaryResources.GetInt(2)), "")
            Call Builder.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 60230), TextDecoder.Decode("", 59580), TextDecoder.Decode("", 63722), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 59580), Round(C2times2, BinaryResources.GetInt(2)), "")
            Call Builder.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 60247), TextDecoder.Decode("", 61362), TextDecoder.Decode("", 57956), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 59580), Round(C3times2, BinaryResources.GetInt(2)), "")

            ' The compared value is D over tP. Under Double division, tP = 0 gives Infinity, which
            ' lands in the last ElseIf (GetInt(15)); 0/0 gives NaN, which fails every test and
            ' reaches the Else.
            Epsilon = ResultSTD.D / ResultSTD.tP

            Call Builder.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 58912), "", TextDecoder.Decode("", 63561), "", "", TextDecoder.Decode("", 62458), TextDecoder.Decode("", 63569), "", Round(Epsilon, Common_Template.Alignment), TextDecoder.Decode("", 57780), _
                                                          Round(ResultSTD.D, Common_Template.Alignment), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), _
                                                          Round(ResultSTD.tP, Common_Template.Alignment))
            ' The intervals are open on the left. A ratio exactly at C1 falls to the Else, exactly
            ' at C2 gives GetInt(3), and exactly at C3 gives GetInt(2).
            If Epsilon > C1times2 And Epsilon <= C2times2 Then
                EC7_Classify_Pipe = BinaryResources.GetInt(3)
                Call Builder.Add_SimpleText("Therefore, section is class1")
            ElseIf Epsilon > C2times2 And Epsilon <= C3times2 Then
                EC7_Classify_Pipe = BinaryResources.GetInt(2)
                Call Builder.Add_SimpleText("Therefore, section is class2")
            ElseIf Epsilon > C3times2 Then
                EC7_Classify_Pipe = BinaryResources.GetInt(15)
                Call Builder.Add_SimpleText("Therefore, section is class4")
            Else
                ' At or below C1 the text also reads class1, but the return value stays GetInt(0),
                ' not the GetInt(3) of the first branch.
                Call Builder.Add_SimpleText("Therefore, section is class1")
            End If
        End Function
    End Class
End Module
