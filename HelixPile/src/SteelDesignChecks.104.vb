Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Computes the strong-axis counterpart of the weak-axis moment method. It takes the same
        ''' checkMode-style branching on sectionClass, uses criticalMoment as the demand and
        ''' momentCapacity as the quantity being reduced, and uses section.Sxx in the elastic
        ''' formula. The result is assigned to the function name, which starts at 0, so an unmatched
        ''' section.Type returns 0. No ByRef parameter is assigned.
        ''' </summary>
        Private Function IS800_Moment_Mndz_StrongAxis(ByRef section As SteelBeamXml.SteelBeamSection, ByRef yieldStrength As Double, ByRef strengthFactor As Double,
                                                          ByRef steelCode As SteelCodes.SteelCode, ByRef info As ProjectInfoHelper.ProjectInfo2,
                                                          ByRef sectionClass As Integer, ByRef safetyFactor As Double,
                                                          ByRef report As FormulaFormatting.FractionBuilder, ByRef momentCapacity As Double, ByRef criticalMoment As Double) As Double
            ' The heading is written before any formula, so the steps that follow appear under it
            ' in the report.
            report.Add_SimpleText("Bending Moment Capacity, M<sub>ndz</sub>")
            ' Only case 3 and the sectionClass ElseIf read scaledRatio. For example, Ratio 0.5 and
            ' Span 4 give 2.
            Dim scaledRatio As Double = info.Ratio * info.Span
            ' elasticMoment is the divisor for slenderness. For example, A 10, yieldStrength 250,
            ' Ratio 1 and safetyFactor 1.25 give 2000; a zero factor makes slenderness infinity or
            ' NaN.
            Dim elasticMoment As Double = section.A * yieldStrength * info.Ratio / safetyFactor
            report.Add_FractionTwoByOne(TextDecoder.Decode("", 62170), TextDecoder.Decode("", 63254), TextDecoder.Decode("", 57930), "", "", TextDecoder.Decode("", 62149), TextDecoder.Decode("", 58320), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58614), "", CStr(Math.Round(elasticMoment, info.Style)), info.Material)
            ' sectionClass values up to GetInt(3) enter this branch. The ElseIf therefore matches
            ' only when GetInt(2) is greater than GetInt(3); everything else returns the constant.
            If sectionClass <= BinaryResources.GetInt(3) Then
                report.Add_SimpleText("Elastic Lateral Buckling Stress:")
                ' Taking the absolute value means criticalMoment -500 or 500 against 2000 both
                ' give 0.25. Rounding applies to the printed value only.
                Dim slenderness As Double = Math.Abs(criticalMoment / elasticMoment)
                report.Add_FractionSimple(TextDecoder.Decode("", 62510), "", "", TextDecoder.Decode("", 62170), TextDecoder.Decode("", 57479), "", "", TextDecoder.Decode("", 62170), TextDecoder.Decode("", 63254), "", "", CStr(Math.Round(slenderness, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58252))
                ' Types 5/6, 0, 2, 1 and 3 are handled below. Any other type leaves the result at
                ' 0.
                Select Case section.Type
                    Case 5, 6
                        report.Add_SimpleText("Reduction Factor:")
                        ' The ^ operator on Doubles gives the same power as the Math.Pow form used
                        ' in the weak-axis method.
                        IS800_Moment_Mndz_StrongAxis = momentCapacity * (BinaryResources.GetDouble(9) - slenderness ^ BinaryResources.GetDouble(11))
                        report.Add_ThreeParameterMerge(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 63342), TextDecoder.Decode("", 59256), "", "", TextDecoder.Decode("", 63394), TextDecoder.Decode("", 59936), "", "", TextDecoder.Decode("", 58431), TextDecoder.Decode("", 62510), "", TextDecoder.Decode("", 63649), TextDecoder.Decode("", 62604), CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging)
                    Case 0
                        If section.IsWelded Then
                            report.Add_SimpleText("Roll Buckling Modifier:")
                            ' alphaY removes a constant times bf*tf from A, as a fraction of A.
                            ' Unlike case 2, it is not passed through Math.Min before use.
                            Dim alphaY As Double = (section.A - BinaryResources.GetDouble(11) * section.bf * section.tf) / section.A
                            report.Add_FractionTwoByOne(GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 57802), "", "", TextDecoder.Decode("", 60062), TextDecoder.Decode("", 62149), "", TextDecoder.Decode("", 57930), "", "", CStr(Math.Round(alphaY, BinaryResources.GetInt(2))), "")
                            ' Raising slenderness to at least alphaY bounds the numerator
                            ' (GetDouble(9) - slenderness) by (GetDouble(9) - alphaY).
                            slenderness = Math.Max(slenderness, alphaY)
                            report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 62510), "", TextDecoder.Decode("", 62510), "", GeometryHelpers.ConfigTextSeven, "", CStr(Math.Round(slenderness, BinaryResources.GetInt(2))), "")
                            ' The result is linear in slenderness and divided by (GetDouble(9) -
                            ' GetDouble(17) * alphaY). The uncapped value is printed next, before
                            ' the minimum is taken.
                            IS800_Moment_Mndz_StrongAxis = momentCapacity * (BinaryResources.GetDouble(9) - slenderness) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * alphaY)
                            report.Add_FractionTwoByOne(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 63342), TextDecoder.Decode("", 59256), "", TextDecoder.Decode("", 58949), "", "", TextDecoder.Decode("", 60786) & GeometryHelpers.ConfigTextSeven, "", "", CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging)
                            ' The minimum keeps the welded result at or below momentCapacity.
                            IS800_Moment_Mndz_StrongAxis = Math.Min(IS800_Moment_Mndz_StrongAxis, momentCapacity)
                            report.Add_TwoParameterMinComma(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 63342), TextDecoder.Decode("", 59256), CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging)
                        Else 'I section plastic bending
                            report.Add_SimpleText("Nonlinear Reduction Factor:")
                            ' The result is linear in slenderness with coefficient GetDouble(845),
                            ' followed by the same cap against momentCapacity.
                            IS800_Moment_Mndz_StrongAxis = BinaryResources.GetDouble(845) * momentCapacity * (BinaryResources.GetDouble(9) - slenderness)
                            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 57442), TextDecoder.Decode("", 59708), TextDecoder.Decode("", 59256), TextDecoder.Decode("", 58949), "", CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging)
                            IS800_Moment_Mndz_StrongAxis = Math.Min(IS800_Moment_Mndz_StrongAxis, momentCapacity)
                            report.Add_TwoParameterMinComma(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 63342), TextDecoder.Decode("", 59256), CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging)
                        End If
                    Case 2  '(Clause 8.2.2) 
                        report.Add_SimpleText("Roll Buckling Modifier:")
                        ' This is the same expression as the welded alphaY, but here it is capped
                        ' with GetDouble(17), and the case ends with no final Math.Min against
                        ' momentCapacity.
                        Dim alphaYLimited As Double = (section.A - BinaryResources.GetDouble(11) * section.bf * section.tf) / section.A
                        report.Add_FractionTwoByOne(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62149), TextDecoder.Decode("", 57802), "", "", TextDecoder.Decode("", 60062), TextDecoder.Decode("", 62149), "", TextDecoder.Decode("", 57930), "", "", CStr(Math.Round(alphaYLimited, BinaryResources.GetInt(2))), "")
                        alphaYLimited = Math.Min(alphaYLimited, BinaryResources.GetDouble(17))
                        report.Add_TwoParameterMinComma(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62149), GeometryHelpers.ConfigTextSeven, "", TextDecoder.Decode("", 58953), "", CStr(Math.Round(alphaYLimited, BinaryResources.GetInt(2))), "")
                        IS800_Moment_Mndz_StrongAxis = momentCapacity * (BinaryResources.GetDouble(9) - slenderness) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * alphaYLimited)
                        report.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 63342), TextDecoder.Decode("", 59256), "", TextDecoder.Decode("", 59907), "", TextDecoder.Decode("", 59937) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62149), CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging)
                    Case 1
                        report.Add_SimpleText("Nonlinear Reduction Factor:")
                        ' The power form uses coefficient GetDouble(493) and exponent
                        ' GetDouble(475), matching the weak-axis circular case.
                        IS800_Moment_Mndz_StrongAxis = BinaryResources.GetDouble(493) * momentCapacity * (BinaryResources.GetDouble(9) - slenderness ^ BinaryResources.GetDouble(475))
                        report.Add_ThreeParameterMerge(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 63342), TextDecoder.Decode("", 59256), "", "", TextDecoder.Decode("", 63394), TextDecoder.Decode("", 59936), "", "", TextDecoder.Decode("", 58431), TextDecoder.Decode("", 62510), "", TextDecoder.Decode("", 60467), TextDecoder.Decode("", 62604), CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging)
                    Case 3
                        report.Add_SimpleText(TextDecoder.Decode("", 57349))
                        ' Case 3 ignores slenderness. For example, Sxx 100, strengthFactor 2,
                        ' scaledRatio 2 and safetyFactor 1.25 give 320.
                        IS800_Moment_Mndz_StrongAxis = section.Sxx * strengthFactor * scaledRatio / safetyFactor
                        report.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 61874), TextDecoder.Decode("", 57744), "", TextDecoder.Decode("", 62934), TextDecoder.Decode("", 58320), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59963), "", CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging & TextDecoder.Decode("", 58252),
                                                            Math.Round(section.Sxx, info.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(yieldStrength, info.Style), BinaryResources.GetDouble(9), Math.Round(safetyFactor, BinaryResources.GetInt(2)))
                End Select
            ElseIf sectionClass = BinaryResources.GetInt(2) Then 'Plastic capacity
                ' This is the same formula as case 3, used here without any section-type dispatch;
                ' the printout differs from case 3 in one label only.
                IS800_Moment_Mndz_StrongAxis = section.Sxx * strengthFactor * scaledRatio / safetyFactor
                report.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), TextDecoder.Decode("", 61874), TextDecoder.Decode("", 57744), "", TextDecoder.Decode("", 62934), TextDecoder.Decode("", 62640), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59963), "", CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging & TextDecoder.Decode("", 58252),
                                                    Math.Round(section.Sxx, info.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(yieldStrength, info.Style), BinaryResources.GetDouble(9), Math.Round(safetyFactor, BinaryResources.GetInt(2)))
            Else
                ' All other sectionClass values return a fixed resource constant.
                IS800_Moment_Mndz_StrongAxis = BinaryResources.GetDouble(8)
                report.Add_SimpleEqual(TextDecoder.Decode("", 63342), TextDecoder.Decode("", 61448), CStr(Math.Round(IS800_Moment_Mndz_StrongAxis, info.Flags)), info.Packaging & TextDecoder.Decode("", 58810))
            End If
        End Function

        ''' <summary>
        ''' Returns a shear-dependent factor with two regimes, split at GetDouble(111) times
        ''' shearCapacity. The axis argument only enters the label strings and never changes the
        ''' number.
        ''' </summary>
        Private Function IS800_ReductionInMomentCap_DueToShear(ByRef shearForce As Double, ByRef shearCapacity As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef axis As String) As Double
            IS800_ReductionInMomentCap_DueToShear = BinaryResources.GetDouble(8)
            report.Add_SimpleText("Design Strength of Beam, M<sub>dv</sub>")
            ' shearForce is compared signed, not as an absolute value. The comparison is strictly
            ' less-than, so a force exactly at the threshold takes the formula branch.
            If shearForce < BinaryResources.GetDouble(111) * shearCapacity Then
                ' Below the threshold the result is a fixed constant, independent of both forces.
                IS800_ReductionInMomentCap_DueToShear = BinaryResources.GetDouble(8)
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59262), TextDecoder.Decode("", 62807) & axis, TextDecoder.Decode("", 59747), "", TextDecoder.Decode("", 62774), TextDecoder.Decode("", 62514) & axis & TextDecoder.Decode("", 61794), CStr(BinaryResources.GetInt(1)), "")
            Else
                ' The result is (GetDouble(11) * shearForce / shearCapacity - GetDouble(9)) raised
                ' to the power GetDouble(11). A zero shearCapacity with a non-negative shearForce
                ' reaches this line and gives infinity or NaN.
                IS800_ReductionInMomentCap_DueToShear = (BinaryResources.GetDouble(11) * shearForce / shearCapacity - BinaryResources.GetDouble(9)) ^ BinaryResources.GetDouble(11)
                ' The factor is rounded to GetInt(2) decimals only for the report text.
                report.Add_ParenthesesTwoParameterFractionMergeParameterParPower(TextDecoder.Decode("", 58334), TextDecoder.Decode("", 62300) & axis, TextDecoder.Decode("", 62911), TextDecoder.Decode("", 62807) & axis, "", TextDecoder.Decode("", 62774), TextDecoder.Decode("", 62514) & axis & TextDecoder.Decode("", 60725), "", TextDecoder.Decode("", 59215), TextDecoder.Decode("", 60494), "", TextDecoder.Decode("", 60304), CStr(Math.Round(IS800_ReductionInMomentCap_DueToShear, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57971))
            End If
        End Function

    End Class
End Module
