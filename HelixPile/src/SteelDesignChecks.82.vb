Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' Classifies an RHS flange by bf/tf against three limits scaled by epsilon, the square
        ''' root of reference stress over yieldStrength. The first two limits can be lowered by caps
        ''' that subtract a multiple of the web ratio D/tw, so a more slender web tightens the
        ''' flange limits; limitThree is never capped. useFirstLimits chooses between two
        ''' coefficient sets. The result uses the same codes as the other classifiers.
        ''' </summary>
        Private Function HK2021_Classify_RHS_FlangeClass(ByRef section As SteelBeamXml.SteelBeamSection, ByRef yieldStrength As Double, ByRef gradeIndex As Integer, ByRef report As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2, ByVal useFirstLimits As Boolean) As Integer
            Dim limitOne As Double
            Dim limitTwo As Double
            Dim limitThree As Double
            Dim cappedOne As Double
            Dim cappedTwo As Double
            Dim ratio As Double
            ' referenceStrength starts from the same stored value used by the other classifiers.
            Dim referenceStrength As Double = BinaryResources.GetDouble(1045)
            Dim epsilon As Double
            Dim result As Integer = BinaryResources.GetInt(0)
            ' The rescaling uses the d column of MaterialTable, with gradeIndex offset by
            ' GetInt(0), and is skipped when gradeIndex equals GetInt(3).
            If gradeIndex <> BinaryResources.GetInt(3) Then
                referenceStrength *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(gradeIndex - BinaryResources.GetInt(0)).d
            End If
            ' Example: a yieldStrength 2.25 times referenceStrength gives epsilon = 1/1.5 ≈ 0.67.
            ' Every limit below then shrinks to two thirds of its coefficient.
            epsilon = Math.Sqrt(referenceStrength / yieldStrength)
            report.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 59646), "", "", TextDecoder.Decode("", 60562), TextDecoder.Decode("", 59157), "", CStr(Math.Round(epsilon, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62876), Math.Round(referenceStrength, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(yieldStrength, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            ' This first coefficient set is reported both before and after the caps are computed,
            ' each time with different label text.
            If useFirstLimits Then
                limitOne = BinaryResources.GetDouble(1048) * epsilon
                limitTwo = BinaryResources.GetDouble(367) * epsilon
                limitThree = BinaryResources.GetDouble(316) * epsilon
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58115), TextDecoder.Decode("", 60082), TextDecoder.Decode("", 57900), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(limitOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61309), TextDecoder.Decode("", 62412), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(limitTwo, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61720), TextDecoder.Decode("", 59412), TextDecoder.Decode("", 62906), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(limitThree, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                ' Each cap is a coefficient times epsilon minus the web slenderness, and the
                ' second cap scales D/tw by GetDouble(17). Example: if the coefficient times
                ' epsilon is 40 and D/tw is 30, cappedOne is 10.
                cappedOne = BinaryResources.GetDouble(1018) * epsilon - section.D / section.tw
                cappedTwo = BinaryResources.GetDouble(698) * epsilon - BinaryResources.GetDouble(17) * section.D / section.tw
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58115), TextDecoder.Decode("", 60082), TextDecoder.Decode("", 62412), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(limitOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61309), TextDecoder.Decode("", 60461), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(limitTwo, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61720), TextDecoder.Decode("", 59412), TextDecoder.Decode("", 58446), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(limitThree, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                ' A cap only ever lowers a limit, never raises it, and a report line records the
                ' new value. A large D/tw can make a cap negative, after which any positive bf/tf
                ' exceeds that limit.
                If (limitOne > cappedOne) Then
                    limitOne = cappedOne
                    report.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60212), TextDecoder.Decode("", 60082), TextDecoder.Decode("", 57425) & GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63653), TextDecoder.Decode("", 59137), "", TextDecoder.Decode("", 62960), TextDecoder.Decode("", 62443), CStr(Math.Round(limitOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                End If
                ' limitTwo is capped independently of limitOne, so either, both or neither may
                ' change.
                If (limitTwo > cappedTwo) Then
                    limitTwo = cappedTwo
                    report.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57720), TextDecoder.Decode("", 61309), TextDecoder.Decode("", 63098) & GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63653), TextDecoder.Decode("", 61521), "", TextDecoder.Decode("", 62960), TextDecoder.Decode("", 62443), CStr(Math.Round(limitTwo, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                End If

            Else
                ' This second coefficient set has the same structure. Its three limits are
                ' reported once, after the caps are computed and before they are applied.
                limitOne = BinaryResources.GetDouble(367) * epsilon
                limitTwo = BinaryResources.GetDouble(135) * epsilon
                limitThree = BinaryResources.GetDouble(359) * epsilon
                cappedOne = BinaryResources.GetDouble(324) * epsilon - section.D / section.tw
                cappedTwo = BinaryResources.GetDouble(376) * epsilon - BinaryResources.GetDouble(17) * section.D / section.tw
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58115), TextDecoder.Decode("", 60082), TextDecoder.Decode("", 62412), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(limitOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62181), TextDecoder.Decode("", 61309), TextDecoder.Decode("", 60461), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(limitTwo, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 61720), TextDecoder.Decode("", 59412), TextDecoder.Decode("", 58446), "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(limitThree, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                ' The capping rule is the same as above, with different label text in the report.
                If (limitOne > cappedOne) Then
                    limitOne = cappedOne
                    report.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60212), TextDecoder.Decode("", 60082), TextDecoder.Decode("", 62301) & GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63653), TextDecoder.Decode("", 59137), "", TextDecoder.Decode("", 62960), TextDecoder.Decode("", 62443), CStr(Math.Round(limitOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                End If
                If (limitTwo > cappedTwo) Then
                    limitTwo = cappedTwo
                    report.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57720), TextDecoder.Decode("", 61309), TextDecoder.Decode("", 58983) & GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63653), TextDecoder.Decode("", 61521), "", TextDecoder.Decode("", 62960), TextDecoder.Decode("", 62443), CStr(Math.Round(limitTwo, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62300))
                End If
            End If
            ' Example: bf = 150 and tf = 10 give ratio = 15. That value is tested against the
            ' possibly capped limits.
            ratio = section.bf / section.tf
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 62495), "", TextDecoder.Decode("", 63417), "", "", TextDecoder.Decode("", 62960), TextDecoder.Decode("", 58693), "", CStr(Math.Round(ratio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62876), Math.Round(section.bf, project.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(section.tf, project.Alignment))
            ' The bands are tried in order and the first match wins. Each ElseIf covers the band
            ' above the previous one, using the same "And If(...) = GetInt(1)" pattern as the web
            ' classifier.
            If ratio > limitOne And If(Not (ratio <= limitTwo), 1, 0) = BinaryResources.GetInt(1) Then
                result = BinaryResources.GetInt(3)
                report.Add_SimpleText(TextDecoder.Decode("", 63296))
            ElseIf ratio > limitTwo And If(Not (ratio <= limitThree), 1, 0) = BinaryResources.GetInt(1) Then
                result = BinaryResources.GetInt(2)
                report.Add_SimpleText(TextDecoder.Decode("", 61215))
            ElseIf (ratio > limitThree) Then
                ' Above limitThree, the GetInt(15) code is returned.
                result = BinaryResources.GetInt(15)
                report.Add_SimpleText(TextDecoder.Decode("", 61730))
            Else
                ' No band matched, so result keeps its GetInt(0) start value.
                report.Add_SimpleText(TextDecoder.Decode("", 63087))
            End If
            Return result
        End Function
        ''' <summary>
        ''' Turns a class code into the modulus for x-axis bending. Codes below GetInt(2) take the
        ''' tabulated Zxx, and GetInt(15) yields GetDouble(8). GetInt(2) dispatches on section.Type:
        ''' Type 3 returns Sxx directly, and the other known types go to their interpolation
        ''' routines. project.UnitSystem is what reaches those routines as their material index. A
        ''' code or Type that no case matches ends the function without Return, which in VB yields
        ''' the Double default, zero.
        ''' </summary>
        Private Function EffectiveZxx(ByRef section As SteelBeamXml.SteelBeamSection, ByRef yieldStrength As Double, ByRef gradeIndex As Integer, ByRef report As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef sectionClass As Integer, ByVal optionOne As Boolean, ByVal optionTwo As Boolean) As Double
            ' Cases are tested top to bottom and the first match wins.
            Select Case sectionClass
                Case BinaryResources.GetInt(2)
                    Select Case section.Type
                        Case 0
                            ' Only the I-section routine receives optionOne and optionTwo, which
                            ' select its flange limit set.
                            Return HK2021_ZxEff_Isection_Class3(section, yieldStrength, project.UnitSystem, report, project, optionOne, optionTwo)
                        Case 3
                            Return section.Sxx
                        Case 2
                            Return HK2021_ZxEff_RSSsection_Class3(section, yieldStrength, project.UnitSystem, report, project)
                        Case 1
                            Return HK2021_ZxEff_CHSsection_Class3(section, yieldStrength, project.UnitSystem, report, project)
                    End Select
                Case Is < BinaryResources.GetInt(2)
                    Return section.Zxx
                Case BinaryResources.GetInt(15)
                    Return BinaryResources.GetDouble(8)
            End Select
        End Function

        ''' <summary>
        ''' This is the y-axis counterpart of EffectiveZxx. It returns Zyy, Syy, GetDouble(8) or the
        ''' y-axis interpolation routines under the same case layout. optionOne and optionTwo are
        ''' ByRef here and are passed straight through to HK2021_ZyEff_Isection_Class3.
        ''' </summary>
        Private Function EffectiveZyy(ByRef section As SteelBeamXml.SteelBeamSection, ByRef yieldStrength As Double, ByRef gradeIndex As Integer, ByRef report As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef sectionClass As Integer, ByRef optionOne As Boolean, ByRef optionTwo As Boolean) As Double
            Select Case sectionClass
                Case BinaryResources.GetInt(2)
                    Select Case section.Type
                        Case 0
                            'I-SECTION
                            Return HK2021_ZyEff_Isection_Class3(section, yieldStrength, project.UnitSystem, report, project, optionOne, optionTwo)
                        Case 3
                            'RHS
                            Return section.Syy
                        Case 2
                            'RSS
                            Return HK2021_ZyEff_RSSsection_Class3(section, yieldStrength, project.UnitSystem, report, project)
                        Case 1
                            'CHS
                            Return HK2021_ZyEff_CHSsection_Class3(section, yieldStrength, project.UnitSystem, report, project)
                    End Select
                ' Codes below GetInt(2) use the tabulated Zyy without interpolation.
                Case Is < BinaryResources.GetInt(2)
                    Return section.Zyy
                Case BinaryResources.GetInt(15)
                    Return BinaryResources.GetDouble(8)
            End Select
        End Function

    End Class
End Module
