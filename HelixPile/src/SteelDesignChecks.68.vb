Imports System.Math

Partial Module SteelDesignChecks


    Partial Public Class BeamChecker


#Region "A-13"

#End Region

#Region "A-12"

#End Region

#Region "A-11"

#End Region

#Region "A-10"

#End Region

#Region "A-9"

        ''' <summary>
        ''' Works out the biaxial interaction sum (|m_LT|/m_y)^Phiy + (|pcy|/pb)^Phix and returns
        ''' it, writing every step into ENNote as it goes. The two exponents depend on Profile.Type.
        ''' Through ByRef it also sets MbX and MBY, which mirror each other: each takes one term's
        ''' denominator and applies what is left of GetDouble(9) after the other term is subtracted.
        ''' ky and kLT feed only the ratio at the top of the note. unit supplies only the rounding
        ''' places and the unit suffix.
        ''' </summary>
        Private Function BS5950_Combined_Check_Class_1_2(ByRef Profile As SteelBeamXml.SteelBeamSection, ByRef ky As Double,
                                                         ByRef kLT As Double, ByRef m_LT As Double, ByRef m_y As Double,
                                                         ByRef pcy As Double, ByRef pb As Double, ByRef ENNote As FormulaFormatting.FractionBuilder,
                                                         ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef MbX As Double, ByRef MBY As Double) As Double


            ' The ratio is used only for the note and does not enter ans3. If kLT is zero, the
            ' note shows an infinite or NaN value.
            Dim As1 As Double = Abs(ky / kLT)
            With ENNote
                .Add_TwoParameterFraction(TextDecoder.Decode("", 58066), "", TextDecoder.Decode("", 62649), TextDecoder.Decode("", 62477),
                                          TextDecoder.Decode("", 62649), TextDecoder.Decode("", 60533), CStr(Round(As1, BinaryResources.GetInt(2))), "")
            End With
            ' These defaults matter only when Type holds a value outside the five enum members,
            ' because each member has its own Case below that overwrites both exponents.
            Dim Phiy, Phix As Double
            Phiy = BinaryResources.GetDouble(9)
            Phix = BinaryResources.GetDouble(9)


            Select Case Profile.Type

                ' I/H sections take Phiy from resource index 11 and keep Phix at index 9. Hollow
                ' sections use index 11 for both, so the two terms of ans3 get different exponent
                ' pairs for these two shapes.
                Case SteelProfileType.I_H_Shaped
                    Phiy = BinaryResources.GetDouble(11)
                    Phix = BinaryResources.GetDouble(9)
                    With ENNote
                        .Add_SimpleText(TextDecoder.Decode("", 62590))
                    End With
                Case SteelProfileType.HollowSection
                    Phiy = BinaryResources.GetDouble(11)
                    Phix = BinaryResources.GetDouble(11)
                    With ENNote
                        .Add_SimpleText(TextDecoder.Decode("", 57972))
                    End With
                ' Channel and Angle share one exponent pair from index 952. Their note also
                ' relates the ConfigTextSeven and CaptionText labels that appear later in the two
                ' rendered fractions.
                Case SteelProfileType.Channel, SteelProfileType.Angle
                    Phiy = BinaryResources.GetDouble(952)
                    Phix = BinaryResources.GetDouble(952)
                    With ENNote
                        .Add_SimpleText(TextDecoder.Decode("", 58536))
                    End With
                    With ENNote
                        .Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", GeometryHelpers.CaptionText, "")
                    End With
                ' T sections use the same index-9 pair as the defaults. The two extra notes tie
                ' each label to its text before the values are printed.
                Case SteelProfileType.Tsection
                    Phiy = BinaryResources.GetDouble(9)
                    Phix = BinaryResources.GetDouble(9)
                    With ENNote
                        .Add_SimpleText(TextDecoder.Decode("", 57347))
                    End With
                    With ENNote
                        .Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 61462), "")
                    End With
                    With ENNote
                        .Add_SimpleEqual(GeometryHelpers.CaptionText, "", TextDecoder.Decode("", 58846), "")
                    End With
            End Select

            ' The exponents are echoed after the Select, so the note always shows the pair that
            ' ans3, MbX and MBY actually use.
            With ENNote
                .Add_SimpleEqual(TextDecoder.Decode("", 60797), TextDecoder.Decode("", 58846), CStr(Round(Phiy, BinaryResources.GetInt(2))), "")
            End With
            With ENNote
                .Add_SimpleEqual(TextDecoder.Decode("", 60797), TextDecoder.Decode("", 61462), CStr(Round(Phix, BinaryResources.GetInt(2))), "")
            End With

            ' Holds the two rendered fractions at slots GetInt(1) and GetInt(0), in that order,
            ' for Add_GenericEquations to lay out as one equation.
            Dim data(BinaryResources.GetInt(3) - 1) As String

            ' m_y and pb are divisors, so a zero in either gives an infinite or NaN term. The
            ' absolute values make the sign of the moment and force irrelevant, but the
            ' denominators are not made absolute.
            Dim ans3 As Double = System.Math.Pow(Abs(m_LT) / m_y, Phiy) + System.Math.Pow(Abs(pcy) / pb, Phix)

            ' Seven parallel text arrays feed Return_FractionGeneric. Only slot GetInt(1) of
            ' Text2, Text3, Text6 and Text7 is filled, while Text1, Text4 and Text5 stay empty.
            ' Text4 is passed in two argument positions.
            Dim Text2(BinaryResources.GetInt(0) - 1) As String
            Dim Text3(BinaryResources.GetInt(0) - 1) As String
            Dim Text4(BinaryResources.GetInt(0) - 1) As String
            Dim Text1(BinaryResources.GetInt(0) - 1) As String
            Dim Text6(BinaryResources.GetInt(0) - 1) As String
            Dim Text7(BinaryResources.GetInt(0) - 1) As String
            Dim Text5(BinaryResources.GetInt(0) - 1) As String

            Text2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60420)
            Text3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63157)
            Text6(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60420)
            Text7(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57652)

            ' The first fraction must be rendered here, before Text3 and Text7 are overwritten
            ' below. The arrays are shared, so the second call sees the new contents.
            With ENNote
                data(BinaryResources.GetInt(1)) = .Return_FractionGeneric("", "", Text1, Text2, Text3, Text4, Text5, Text6, Text7, Text4, GeometryHelpers.ConfigTextSeven)
            End With

            ' Only the Text3 and Text7 entries change for the second fraction. Text2 and Text6
            ' carry over from the first, so both fractions share that part of their layout.
            Text3(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58256)
            Text7(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59372)

            With ENNote
                ' The second fraction carries its own leading text and the CaptionText label,
                ' where the first used ConfigTextSeven.
                data(BinaryResources.GetInt(0)) = .Return_FractionGeneric(TextDecoder.Decode("", 60719), "", Text1, Text2, Text3, Text4, Text5, Text6, Text7, Text4, GeometryHelpers.CaptionText)
            End With

            ' The rounded sum goes into the same equation line as both fractions, so the note
            ' shows the formula and its value together.
            With ENNote
                .Add_GenericEquations(TextDecoder.Decode("", 57877), TextDecoder.Decode("", 62013), data, CStr(Round(ans3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59969))
            End With

            ' MbX holds the pcy/pb term at its current value, subtracts it from GetDouble(9), and
            ' raises the remainder to GetDouble(9)/Phiy, scaled by m_y. It therefore depends on
            ' the axial ratio and on Phiy, but not on m_LT.
            MbX = m_y * System.Math.Pow(BinaryResources.GetDouble(9) - System.Math.Pow(Abs(pcy) / pb, Phix), BinaryResources.GetDouble(9) / Phiy)
            ' The Max keeps MbX from dropping below GetDouble(8) when the pcy term alone is large
            ' enough to make the base small or negative.
            MbX = Max(MbX, BinaryResources.GetDouble(8))

            With ENNote
                .Add_SimpleEqual(TextDecoder.Decode("", 62813), TextDecoder.Decode("", 61863), CStr(Round(MbX, unit.Flags)), unit.Packaging & TextDecoder.Decode("", 59969))
            End With
            ' MBY is the mirror of MbX: it holds the m_LT/m_y term, uses Phix in the exponent and
            ' scales by pb. It is floored the same way.
            MBY = pb * System.Math.Pow(BinaryResources.GetDouble(9) - System.Math.Pow(Abs(m_LT) / m_y, Phiy), BinaryResources.GetDouble(9) / Phix)
            MBY = Max(MBY, BinaryResources.GetDouble(8))
            With ENNote
                .Add_SimpleEqual(TextDecoder.Decode("", 59434), TextDecoder.Decode("", 59693), CStr(Round(MBY, unit.Flags)), unit.Packaging & TextDecoder.Decode("", 59969))
            End With
            ' MbX and MBY are already written back through ByRef. Only the interaction sum itself
            ' is returned.
            Return ans3

        End Function
        ''' <summary>
        ''' Combined check with an axial term amplified by GetDouble(9) + GetDouble(17)·|Mbcy|/MbLY.
        ''' It returns the sum and, through ByRef, ReturnMaxTF and ReturnMbcy. Each of those is
        ''' floored at GetDouble(8).
        ''' </summary>
        Public Function BS5950_CombinedCheck_Hsection_aXX_1(ByRef Mbcy As Double, ByRef MbLY As Double, ByRef Constant As Double, ByRef Max_tfFa As Double,
                                                            ByRef MaxTF As Double, ByRef ReturnMaxTF As Double, ByRef ReturnMbcy As Double) As Double
            ' Abs wraps only Mbcy in the amplifier, not MbLY, so a negative MbLY makes the
            ' amplifier differ from the first term's absolute ratio.
            Dim Result As Double = Abs(Mbcy / MbLY) + Constant * Abs(Max_tfFa) / MaxTF * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(17) * Abs(Mbcy) / MbLY)
            ' For positive MbLY, MaxTF and Constant, this is the Max_tfFa at which Result would
            ' equal GetDouble(9) with Mbcy held fixed. It follows from solving the Result line for
            ' Max_tfFa. A zero Constant gives an infinite value here.
            ReturnMaxTF = (BinaryResources.GetDouble(9) - Abs(Mbcy / MbLY)) / (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(17) * Abs(Mbcy) / MbLY) * MaxTF / Constant
            ReturnMaxTF = Max(ReturnMaxTF, BinaryResources.GetDouble(8))
            ' ReturnMbcy scales MbLY by what is left of GetDouble(9) after the axial term. That
            ' term still includes the current Mbcy through the amplifier, so it is not solved back
            ' for Mbcy alone.
            ReturnMbcy = (BinaryResources.GetDouble(9) - Constant * Abs(Max_tfFa) / MaxTF * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(17) * Abs(Mbcy) / MbLY)) * MbLY
            ReturnMbcy = Max(ReturnMbcy, BinaryResources.GetDouble(8))
            Return Result
        End Function
        ''' <summary>
        ''' Linear combined check: moment ratio plus scaled axial ratio. Example: Mbcy 30, MbLf 60,
        ''' Constant 1, Max_taFf 100 and MaxTF 400 give 0.5 + 0.25 = 0.75. Both ByRef outputs are
        ''' floored at GetDouble(8).
        ''' </summary>
        Public Function BS5950_CombinedCheck_Hsection_aXX_2(ByRef Mbcy As Double, ByRef MbLf As Double, ByRef Max_taFf As Double, ByRef MaxTF As Double,
                                                          ByRef Constant As Double, ByRef ReturnMaxTa As Double, ByRef ReturnMbLF As Double) As Double
            Dim Result As Double = Abs(Mbcy / MbLf) + Constant * Abs(Max_taFf) / MaxTF
            ' This is the axial value at which Result reaches GetDouble(9) with the moment ratio
            ' held. It comes from moving the moment term across and dividing by Constant/MaxTF.
            ReturnMaxTa = (BinaryResources.GetDouble(9) - Abs(Mbcy / MbLf)) * MaxTF / Constant
            ReturnMaxTa = Max(ReturnMaxTa, BinaryResources.GetDouble(8))
            ' This is the moment at which Result reaches GetDouble(9) with the axial term held,
            ' for positive MbLf. It comes from solving |Mbcy|/MbLf for Mbcy.
            ReturnMbLF = (BinaryResources.GetDouble(9) - Constant * Abs(Max_taFf) / MaxTF) * MbLf
            ReturnMbLF = Max(ReturnMbLF, BinaryResources.GetDouble(8))
            Return Result
        End Function
        ''' <summary>
        ''' Lateral-torsional moment capacity. A slenderness from BS5950_LamdaLT is compared with a
        ''' limit from BS5950_LamdaL0. If the slenderness exceeds the limit, fy is replaced by the
        ''' curve-fit strength, which cannot exceed fy. The result is pffx1 times that strength,
        ''' times unit.Ratio and unit.Span.
        ''' </summary>
        Private Function BS5950_Mbx_Buckling(ByRef Profile As SteelBeamXml.SteelBeamSection, ByRef MemberBucklingCurve As Integer,
                                             ByRef fy As Double, ByRef lamdaLT As Double, ByRef pffx1 As Double,
                                             ByRef unit As ProjectInfoHelper.ProjectInfo2) As Double

            ' pffx1 plays two parts. It enters BS5950_LamdaLT as mcrxxNew, divided by Zxx there
            ' when the curve index exceeds GetInt(3), and it is also the multiplier in the return
            ' below.
            Dim Lamda As Double = BS5950_LamdaLT(Profile, lamdaLT, unit, MemberBucklingCurve, pffx1)
            Dim LamdaLO As Double = 0
            ' The limit takes fy and the unit system, not the slenderness. BS5950_LamdaL0 rescales
            ' fy by the unit tables unless the system is GetInt(3).
            LamdaLO = BS5950_LamdaL0(fy, unit.UnitSystem)

            Dim Buckling As Double = fy
            ' The test is strict, so a slenderness exactly at the limit keeps the full fy.
            If Lamda > LamdaLO Then
                Buckling = BS5950_Return_Fy_from_Lamda(fy, Lamda)
            End If

            Return pffx1 * Buckling * unit.Ratio * unit.Span

        End Function


        ''' <summary>
        ''' Picks a curve index for the section and writes the reasoning into engnote. For I/H
        ''' shapes it branches on Axx_elient and AxisY, compares flange thickness tf with a
        ''' threshold, and shifts one step further for sections whose name starts with "TS". Other
        ''' shapes depend only on AxisX or take a fixed index. The returned index also looks up the
        ''' label printed at the end, so each value returned must be one of the Buckling slots
        ''' filled below.
        ''' </summary>
        Private Function BS5950_ReturnBucklingCurve(ByRef Profile As SteelBeamXml.SteelBeamSection, ByRef KL As Double, ByVal Axx_elient As Boolean,
                                                    ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef engnote As FormulaFormatting.FractionBuilder, ByRef AxisY As Boolean, ByRef AxisX As Boolean) As Integer
            ' An index of GetInt(0) is returned for any Type without a Case below.
            Dim ReturnCurve As Integer = BinaryResources.GetInt(0)
            ' Labels are keyed by resource indices. The return value picks one of them for the
            ' final note line.
            Dim Buckling(BinaryResources.GetInt(16) - 1) As String

            Buckling(BinaryResources.GetInt(1)) = "Curve a"

            Buckling(BinaryResources.GetInt(0)) = "Curve b"

            Buckling(BinaryResources.GetInt(3)) = "Curve c"

            Buckling(BinaryResources.GetInt(2)) = "Curve d"
            Buckling(BinaryResources.GetInt(15)) = "Interpolation between curve b and Curve c, <sup> p</sup> = 0.9887 bar"


            ' Both thresholds come from resources. The tf comparisons use Tflimitation1, and
            ' Tflimitation1a appears in some note lines.
            Dim Tflimitation1 As Double = BinaryResources.GetDouble(15)
            Dim Tflimitation1a As Double = BinaryResources.GetDouble(85)


            Dim Ratio1 As Double

            ' For any unit system other than GetInt(3), both thresholds are scaled by the ratio of
            ' the Dx entry at GetInt(0) to the entry at UnitSystem − GetInt(0). This puts them in
            ' the same length unit as Profile.tf. UnitSystem must keep that table index in range.
            If unit.UnitSystem <> BinaryResources.GetInt(3) Then

                Ratio1 = UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(unit.UnitSystem - BinaryResources.GetInt(0)).Dx

                Tflimitation1 = Tflimitation1 * Ratio1

                Tflimitation1a = Tflimitation1a * Ratio1

            End If

            With engnote
                .Add_SimpleText("According to Table 23, and Table 24 (Table 24) BS 5950 v1:")
            End With


            Select Case Profile.Type


                Case SteelProfileType.I_H_Shaped

                    ' With Axx_elient False the notes cite table 24. AxisY picks between the
                    ' perpendicular (Ra) and parallel (Rb) plate-bending branches.
                    If Axx_elient = False Then
                        If AxisY = False Then
                            With engnote
                                .Add_SimpleText("For plate bending perpendicular to major axis: (Ra table24)")
                            End With
                            ' A "TS" section name moves the choice one step: GetInt(0) becomes
                            ' GetInt(3) for the thin flange and GetInt(3) becomes GetInt(2) for
                            ' the thick flange. The name test is case-sensitive.
                            If Profile.tf <= Tflimitation1 Then
                                ReturnCurve = BinaryResources.GetInt(0)

                                If Profile.Section.StartsWith("TS") Then
                                    With engnote
                                        .Add_SimpleText(TextDecoder.Decode("", 63201))
                                    End With
                                    ReturnCurve = BinaryResources.GetInt(3)
                                End If

                                With engnote
                                    .Add_SimpleEqual("t<sub>f</sub>", TextDecoder.Decode("", 63047), CStr(Round(Profile.tf, unit.Alignment)), unit.Finish & "≤" & CStr(Round(Tflimitation1a, unit.Alignment)))
                                End With
                            Else
                                ReturnCurve = BinaryResources.GetInt(3)

                                If Profile.Section.StartsWith("TS") Then
                                    With engnote
                                        .Add_SimpleText(TextDecoder.Decode("", 63201))
                                    End With
                                    ReturnCurve = BinaryResources.GetInt(2)
                                End If

                                With engnote
                                    .Add_SimpleEqual("t<sub>f</sub>", TextDecoder.Decode("", 63047), CStr(Round(Profile.tf, unit.Alignment)), unit.Finish & ">" & CStr(Round(Tflimitation1a, unit.Alignment)))
                                End With
                            End If
                        Else
                            With engnote
                                .Add_SimpleText("For plate bending parallel to major axis: (Rb table24)")
                            End With
                            ' The parallel-bending branch has no "TS" shift. Only tf decides
                            ' between GetInt(3) and GetInt(2).
                            If Profile.tf <= Tflimitation1 Then
                                ReturnCurve = BinaryResources.GetInt(3)
                                With engnote
                                    .Add_SimpleEqual("t<sub>f</sub>", TextDecoder.Decode("", 63047), CStr(Round(Profile.tf, unit.Alignment)), unit.Finish & "≤" & CStr(Round(Tflimitation1a, unit.Alignment)))
                                End With
                            Else
                                ReturnCurve = BinaryResources.GetInt(2)
                                With engnote
                                    .Add_SimpleEqual("t<sub>f</sub>", TextDecoder.Decode("", 63047), CStr(Round(Profile.tf, unit.Alignment)), unit.Finish & ">" & CStr(Round(Tflimitation1a, unit.Alignment)))
                                End With
                            End If
                        End If
                    Else
                        ' With Axx_elient True the notes cite table 23, and every choice sits one
                        ' step further along than in the table 24 branch. "TS" names move
                        ' GetInt(3) to GetInt(2) and GetInt(2) to GetInt(15), the interpolation
                        ' label.
                        If AxisY = False Then
                            With engnote
                                .Add_SimpleText("For hot-rolled sections with S275,ÏS340,ÏS400 and ÏS460: (Ra table23)")
                            End With
                            If Profile.tf <= Tflimitation1 Then
                                ReturnCurve = BinaryResources.GetInt(3)
                                If Profile.Section.StartsWith("TS") Then
                                    With engnote
                                        .Add_SimpleText(TextDecoder.Decode("", 63201))
                                    End With
                                    ReturnCurve = BinaryResources.GetInt(2)
                                End If


                                With engnote
                                    .Add_SimpleEqual("t<sub>f</sub>", TextDecoder.Decode("", 63047), CStr(Round(Profile.tf, unit.Alignment)), unit.Finish & "≤" & CStr(Round(Tflimitation1, unit.Alignment)))
                                End With
                            Else
                                ReturnCurve = BinaryResources.GetInt(2)
                                If Profile.Section.StartsWith("TS") Then
                                    With engnote
                                        .Add_SimpleText(TextDecoder.Decode("", 63201))
                                    End With
                                    ReturnCurve = BinaryResources.GetInt(15)
                                End If
                                With engnote
                                    .Add_SimpleEqual("t<sub>f</sub>", TextDecoder.Decode("", 63047), CStr(Round(Profile.tf, unit.Alignment)), unit.Finish & ">" & CStr(Round(Tflimitation1, unit.Alignment)))
                                End With
                            End If
                        Else
                            ' The AxisY branch of the table 23 path has no "TS" shift. The thin
                            ' flange gives GetInt(2) and the thick flange gives GetInt(15).
                            With engnote
                                .Add_SimpleText(TextDecoder.Decode("", 58239))
                            End With
                            If Profile.tf <= Tflimitation1 Then
                                ReturnCurve = BinaryResources.GetInt(2)
                                With engnote
                                    .Add_SimpleEqual("t<sub>f</sub>", TextDecoder.Decode("", 63047), CStr(Round(Profile.tf, unit.Alignment)), unit.Finish & "≤" & CStr(Round(Tflimitation1, unit.Alignment)))
                                End With
                            Else
                                ReturnCurve = BinaryResources.GetInt(15)
                                With engnote
                                    .Add_SimpleEqual("t<sub>f</sub>", TextDecoder.Decode("", 63047), CStr(Round(Profile.tf, unit.Alignment)), unit.Finish & ">" & CStr(Round(Tflimitation1, unit.Alignment)))
                                End With
                            End If
                        End If
                    End If

                ' Hollow sections and channels ignore tf and add no explanation line. AxisX alone
                ' chooses between GetInt(2) and GetInt(0).
                Case SteelProfileType.HollowSection

                    If AxisX = True Then
                        ReturnCurve = BinaryResources.GetInt(2)
                    Else
                        ReturnCurve = BinaryResources.GetInt(0)
                    End If
                Case SteelProfileType.Channel
                    If AxisX = True Then
                        ReturnCurve = BinaryResources.GetInt(2)
                    Else
                        ReturnCurve = BinaryResources.GetInt(0)
                    End If
                ' T sections and angles always get GetInt(2), whatever the axis flags.
                Case SteelProfileType.Tsection

                    ReturnCurve = BinaryResources.GetInt(2)
                Case SteelProfileType.Angle

                    ReturnCurve = BinaryResources.GetInt(2)

            End Select

            ' The final note names the chosen curve by indexing Buckling with the returned value.
            With engnote
                .Add_SimpleText(TextDecoder.Decode("", 62976) & Buckling(ReturnCurve))
            End With
            Return ReturnCurve
        End Function


#End Region

#Region "A-8"

#End Region

    End Class


    ''' <summary>Profile shapes as SteelBeamSection.Type holds them (0 I section, 1 pipe, 2 channel, as the section readers set them)</summary>
    Private Enum SteelProfileType
        ''' <summary>
        ''' BS5950_LamdaLT matches CrossSection.Type against the raw numbers 0, 2 and 3 rather than
        ''' these names, so renumbering the members would change which slenderness formula it
        ''' applies.
        ''' </summary>
        I_H_Shaped = 0
        HollowSection = 1
        Channel = 2
        Angle = 3
        Tsection = 4
    End Enum
End Module
