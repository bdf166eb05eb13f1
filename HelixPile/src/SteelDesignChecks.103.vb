Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Computes the weak-axis moment value and writes each step to report. The checkMode test
        ''' chooses one of three paths: a section-type-specific reduction of plasticMoment, a
        ''' formula on section.Syy, or a fixed resource constant. All parameters are ByRef, but none
        ''' is assigned here, so the caller's variables come back unchanged. Math.Round only shapes
        ''' the printed text; the returned value is never rounded.
        ''' </summary>
        Private Function IS800_Moment_Mndy_weakAxis(ByRef section As SteelBeamXml.SteelBeamSection, ByRef yieldStress As Double, ByRef stressFactor As Double, ByRef steelCode As SteelCodes.SteelCode, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef checkMode As Integer, ByRef gammaM0 As Double, ByRef builder As FormulaFormatting.FractionBuilder, ByRef plasticMoment As Double, ByRef demand As Double) As Double
            'Local variables
            Dim Mndy As Double = Nothing
            ' Every Add_ call below goes through report, so the printed lines appear in exactly
            ' the order of these calls.
            Dim report As FormulaFormatting.FractionBuilder = builder
            Dim elasticModulus, yieldMoment As Double
            Dim text As String = "'weak axis moment capacity"
            report.Add_SimpleText(text)

            ' Only the RHS case and the ElseIf branch read elasticModulus. For example, Ratio 0.5
            ' and Span 4 give 2.
            elasticModulus = info.Ratio * info.Span
            ' yieldMoment is the divisor for Vmin. For example, A 10, yieldStress 250, Ratio 1 and
            ' gammaM0 1.25 give 2000. If A, yieldStress or Ratio is zero, this is 0, and Vmin
            ' becomes infinity or NaN through Double division rather than raising an exception.
            yieldMoment = section.A * yieldStress * info.Ratio / gammaM0
            report.Add_FractionTwoByOne(TextDecoder.Decode("", 62277), TextDecoder.Decode("", 57553), TextDecoder.Decode("", 59721), "", "", TextDecoder.Decode("", 63032), TextDecoder.Decode("", 62907), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60281), "", CStr(Math.Round(yieldMoment, info.Style)), info.Material)

            Dim Vmin As Double
            Dim hc As Double
            Dim D_t As Double
            ' This test takes every checkMode up to GetInt(3). The ElseIf can therefore match only
            ' when GetInt(2) is greater than GetInt(3); any other checkMode falls to the constant
            ' in the Else.
            If checkMode <= BinaryResources.GetInt(3) Then
                report.Add_SimpleText("'critical shear ratio")
                ' The ratio is taken as an absolute value, so demand 500 or -500 against
                ' yieldMoment 2000 both give 0.25. Every section type except 3 uses this ratio.
                Vmin = Math.Abs(demand / yieldMoment)

                report.Add_FractionSimple("x", "", "", TextDecoder.Decode("", 62277), TextDecoder.Decode("", 62864), "", "", TextDecoder.Decode("", 62277), TextDecoder.Decode("", 57553), "", "", CStr(Math.Round(Vmin, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57857))

                ' Types 5 and 6 share one formula, and types 0, 1, 2 and 3 each have their own.
                ' Any other Type skips every Case and returns 0.
                Select Case section.Type
                    Case 5, 6
                        report.Add_SimpleText("'flexural strength")
                        ' plasticMoment is reduced by a power of Vmin; both the leading constant
                        ' and the exponent come from BinaryResources.
                        Mndy = plasticMoment * (BinaryResources.GetDouble(9) - Math.Pow(Vmin, BinaryResources.GetDouble(11)))
                        report.Add_ThreeParameterMerge("M_{n-1}", TextDecoder.Decode("", 62638), "M_{n-1}", TextDecoder.Decode("", 59733), "", "", TextDecoder.Decode("", 60734), TextDecoder.Decode("", 61115), "", "", TextDecoder.Decode("", 61977), "x", "", TextDecoder.Decode("", 60876), TextDecoder.Decode("", 63054), CStr(Math.Round(Mndy, info.Flags)), info.Packaging)
                    Case 0
                        If section.IsWelded Then
                            report.Add_SimpleText("'continuous compression element for welded I-section")
                            ' hc is the area left after removing a constant times bf*tf, expressed
                            ' as a fraction of A. A zero A gives infinity or NaN here.
                            hc = (section.A - BinaryResources.GetDouble(11) * section.bf * section.tf) / section.A

                            report.Add_FractionTwoByOne(GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 57843), "", "", TextDecoder.Decode("", 63553), TextDecoder.Decode("", 63032), "", TextDecoder.Decode("", 59721), "", "", CStr(Math.Round(hc, BinaryResources.GetInt(2))), "")
                            ' The cap is applied after the uncapped hc has been printed, so the
                            ' report shows both values.
                            hc = Math.Min(hc, BinaryResources.GetDouble(17))

                            report.Add_TwoParameterMinComma(GeometryHelpers.ConfigTextSeven, "", GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 63418), "", CStr(Math.Round(hc, BinaryResources.GetInt(2))), "")

                            ' After this Max, Vmin is at least hc, so the difference Vmin - hc
                            ' used below is not negative.
                            Vmin = Math.Max(Vmin, hc)
                            report.Add_TwoParameterMaxComma("x", "", "x", "", GeometryHelpers.ConfigTextSeven, "", CStr(Math.Round(Vmin, BinaryResources.GetInt(2))), "")

                            ' V scales plasticMoment by the constant minus a power of (Vmin - hc)
                            ' taken relative to (GetDouble(9) - hc).
                            Dim V As Double = plasticMoment * (BinaryResources.GetDouble(9) - Math.Pow((Vmin - hc) / (BinaryResources.GetDouble(9) - hc), BinaryResources.GetDouble(11)))
                            report.Add_OneParameterMergeOneParamMergeTwoParameterFraction("M_{n-1}", TextDecoder.Decode("", 58537), "M_{n-1}", TextDecoder.Decode("", 61409), TextDecoder.Decode("", 61115), "", TextDecoder.Decode("", 61977), "", TextDecoder.Decode("", 58379) & GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 61153) & GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 60876), CStr(Math.Round(V, info.Flags)), info.Packaging)

                            ' This minimum keeps Mndy from exceeding plasticMoment; the report
                            ' shows V first and then the capped result.
                            Mndy = Math.Min(V, plasticMoment)
                            report.Add_TwoParameterMinComma("M_{n-1}", TextDecoder.Decode("", 58537), "M_{n-1}", TextDecoder.Decode("", 58537), "M_{n-1}", TextDecoder.Decode("", 61409), CStr(Math.Round(Mndy, info.Flags)), info.Packaging)
                        Else
                            report.Add_SimpleText("'suffiently compact section")
                            ' Vmin at or below the GetDouble(82) threshold keeps the full
                            ' plasticMoment. Only values strictly above it use the product
                            ' formula.
                            If Vmin <= BinaryResources.GetDouble(82) Then
                                Mndy = plasticMoment
                                report.Add_SimpleEqual("M_{n-1}", TextDecoder.Decode("", 58537), TextDecoder.Decode("", 63037) & CStr(Math.Round(Mndy, info.Flags)), info.Packaging & TextDecoder.Decode("", 61750))
                            Else
                                ' The result is the product of a constant, plasticMoment,
                                ' (GetDouble(9) - Vmin) and (Vmin + GetDouble(111)).
                                Mndy = BinaryResources.GetDouble(1008) * plasticMoment * (BinaryResources.GetDouble(9) - Vmin) * (Vmin + BinaryResources.GetDouble(111))
                                report.Add_ThreeParameterMerge("M_{n-1}", TextDecoder.Decode("", 58537), TextDecoder.Decode("", 59756), TextDecoder.Decode("", 61409), "", "", "", TextDecoder.Decode("", 58086), "", "", "", TextDecoder.Decode("", 59434), "", "", "", CStr(Math.Round(Mndy, info.Flags)), info.Packaging & TextDecoder.Decode("", 61641))
                            End If
                        End If

                    Case 2
                        report.Add_SimpleText("DUE TO LOCAL BUCKLING BDA =")
                        ' D_t takes the same form as hc, but uses section.D with tf; the next
                        ' lines cap it with GetDouble(17).
                        D_t = (section.A - BinaryResources.GetDouble(11) * section.D * section.tf) / section.A

                        report.Add_FractionTwoByOne(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63032), TextDecoder.Decode("", 57843), "", "", TextDecoder.Decode("", 60220), TextDecoder.Decode("", 63032), "", TextDecoder.Decode("", 59721), "", "", CStr(Math.Round(D_t, BinaryResources.GetInt(2))), "")
                        D_t = Math.Min(D_t, BinaryResources.GetDouble(17))

                        report.Add_TwoParameterMinComma(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63032), GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 63418), "", CStr(Math.Round(D_t, BinaryResources.GetInt(2))), "")

                        ' plasticMoment scales linearly with (GetDouble(9) - Vmin) and is divided
                        ' by (GetDouble(9) - GetDouble(17) * D_t).
                        Mndy = plasticMoment * (BinaryResources.GetDouble(9) - Vmin) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * D_t)
                        report.Add_OneParameterMergeTwoParameterFraction("M_{n-1}", TextDecoder.Decode("", 58537), "M_{n-1}", TextDecoder.Decode("", 61409), "", TextDecoder.Decode("", 61221), "", TextDecoder.Decode("", 59720) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 63032), CStr(Math.Round(Mndy, info.Flags)), info.Packaging)

                    Case 1 'CHS
                        report.Add_SimpleText("'circular hollow section")
                        ' This has the same shape as the type 5/6 formula, but uses coefficient
                        ' GetDouble(493) and exponent GetDouble(475).
                        Mndy = BinaryResources.GetDouble(493) * plasticMoment * (BinaryResources.GetDouble(9) - Math.Pow(Vmin, BinaryResources.GetDouble(475)))
                        report.Add_ThreeParameterMerge("M_{n-1}", TextDecoder.Decode("", 58537), "M_{n-1}", TextDecoder.Decode("", 61409), "", "", TextDecoder.Decode("", 60734), TextDecoder.Decode("", 61115), "", "", TextDecoder.Decode("", 61977), "x", "", TextDecoder.Decode("", 57820), TextDecoder.Decode("", 63054), CStr(Math.Round(Mndy, info.Flags)), info.Packaging)
                    Case 3  'RHS
                        report.Add_SimpleText("'rectangular hollow section")
                        ' This case ignores Vmin and uses the same formula as the ElseIf branch.
                        ' For example, Syy 100, stressFactor 2, elasticModulus 2 and gammaM0 1.25
                        ' give 320.
                        Mndy = section.Syy * stressFactor * elasticModulus / gammaM0
                        ' The extended call also passes the rounded inputs Syy, yieldStress and
                        ' gammaM0, so the report can show the substituted values next to the
                        ' result.
                        report.Add_FractionTwoByOneExtended("M_{n-1}", TextDecoder.Decode("", 58537), TextDecoder.Decode("", 59895), TextDecoder.Decode("", 59817), "", TextDecoder.Decode("", 57854), TextDecoder.Decode("", 62907), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58122), "", CStr(Math.Round(Mndy, info.Flags)), info.Packaging & TextDecoder.Decode("", 57857), Math.Round(section.Syy, info.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(yieldStress, info.Style), BinaryResources.GetDouble(9), Math.Round(gammaM0, BinaryResources.GetInt(2)))
                End Select

            ElseIf checkMode = BinaryResources.GetInt(2) Then
                ' The second checkMode path has no section-type dispatch and does not use Vmin;
                ' its printout differs from the RHS case in one label argument only.
                Mndy = section.Syy * stressFactor * elasticModulus / gammaM0
                report.Add_FractionTwoByOneExtended("M_{n-1}", TextDecoder.Decode("", 58537), TextDecoder.Decode("", 59895), TextDecoder.Decode("", 59817), "", TextDecoder.Decode("", 57854), TextDecoder.Decode("", 59548), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58122), "", CStr(Math.Round(Mndy, info.Flags)), info.Packaging & TextDecoder.Decode("", 57857), Math.Round(section.Syy, info.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(yieldStress, info.Style), BinaryResources.GetDouble(9), Math.Round(gammaM0, BinaryResources.GetInt(2)))
            Else
                ' All remaining checkMode values return a fixed resource constant, whatever the
                ' section or demand.
                Mndy = BinaryResources.GetDouble(8)
                report.Add_SimpleEqual("M_{n-1}", TextDecoder.Decode("", 58537), CStr(Math.Round(Mndy, info.Flags)), info.Packaging & TextDecoder.Decode("", 58546))
            End If
            Return Mndy

        End Function


    End Class

End Module
