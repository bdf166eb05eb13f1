Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Returns a class code by comparing a flange ratio of steelSection with three limits built
        ''' from c, the square root of 235/fy and KC. Each step is appended to myReport in call
        ''' order. A ratio that meets no limit keeps the starting value 1.
        ''' </summary>
        Public Function IS800_Classify_FlangeWeakAxialAndBending(ByRef steelSection As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef eps As Double, ByRef HwallTot As Double, ByRef h_sCrt As Double, ByRef GroupOfMaterial As ProjectInfoHelper.ProjectInfo2, ByRef myReport As FormulaFormatting.FractionBuilder) As Integer

            Dim ReportWanted As Integer = 1
            Dim c As Double
            Dim ClassOfSection As Double

            myReport.Add_SimpleText("")
            myReport.Add_SimpleText("")

            ' c comes from the weak-axis plastic helper and sets the denominator of both ratio
            ' limits below. The report shows it rounded to two places, while the arithmetic keeps
            ' the full value.
            c = EC7_Return_Hbeam_WeakNA_Plastic(steelSection, eps, h_sCrt, GroupOfMaterial, ClassOfSection)


            myReport.Add_SimpleEqual("c" & GeometryHelpers.ConfigTextSeven, "=", CStr(Math.Round(c, 2)), "")

            Dim ProtectionFromDivideByZero As Double

            ' The denominator is never zero. For c of 17 or more it is 9 - c, which is at most -8.
            ' Below 17 it is 17 - c, which is always positive; c = 10 gives 7.
            If c >= 17 Then
                ProtectionFromDivideByZero = 9 - c
                myReport.Add_TwoParameterSubtract("9" & " - " & GeometryHelpers.ConfigTextSeven, "<sub>cy</sub>", "", "", GeometryHelpers.ConfigTextSeven, "=", CStr(Math.Round(ProtectionFromDivideByZero, 2)), "")
            Else
                ProtectionFromDivideByZero = 17 - c
                myReport.Add_TwoParameterSubtract("17" & " - " & GeometryHelpers.ConfigTextSeven, "<sub>cy</sub>", "", "", GeometryHelpers.ConfigTextSeven, "=", CStr(Math.Round(ProtectionFromDivideByZero, 2)), "")
            End If

            'βάλω μια ασπιρίνη ότι το fy προς το παρόν είναι Mpa

            Dim Response As Integer = 1
            Dim FormulasDisplay_UnitSystem As Integer = GroupOfMaterial.UnitSystem
            Dim _235Mpa As Double = 235
            Dim KT As Double


            ' Only unit system 3 keeps 235 unchanged. Any other system scales it by DensityFactor
            ' of table row 1 over that of row UnitSystem - 1, so system 2 leaves it at 235.
            ' UnitSystem must be at least 1 for the index to be valid.
            If FormulasDisplay_UnitSystem <> 3 Then _235Mpa = _235Mpa * UnitConversions.MaterialTable(1).DensityFactor / UnitConversions.MaterialTable(FormulasDisplay_UnitSystem - 1).DensityFactor

            ' With fy = 235 and 235 unscaled, KT is 1. An fy of 0 makes it infinite, and a
            ' negative fy gives NaN.
            KT = Math.Sqrt(_235Mpa / fy)  'έτσι για την ώρα να μην τσιτώνω την Fy που δεν ξέρω από πού έρχεται

            Dim c_Divided_e1 As Double
            Dim c_Divided_e2 As Double

            ' ReportWanted is 1 here, so the limits are 690·KT and 85·KT over the denominator.
            ' With KT = 1 and denominator 7 they come to 98.57 and 12.14.
            If ReportWanted <> 0 Then
                c_Divided_e1 = 690 * KT / ProtectionFromDivideByZero
                c_Divided_e2 = 85 * KT / ProtectionFromDivideByZero
                myReport.Add_TwoParameterFractionExtended("690", "", "e<sub>ult</sub>" & GeometryHelpers.ConfigTextTwelve, "", "", GeometryHelpers.ConfigTextSeven, "<sub>cy</sub>", "",
                                                     CStr(Math.Round(c_Divided_e1, 2)), "", Math.Round(690 * KT, 2), 8, 8, Math.Round(ProtectionFromDivideByZero, 1))
                myReport.Add_TwoParameterFractionExtended("85", "General yielding", "e<sub>r</sub>" & GeometryHelpers.ConfigTextTwelve, "", "", GeometryHelpers.ConfigTextSeven, "<sub>cy</sub>", "",
                                CStr(Math.Round(c_Divided_e2, 2)), "", Math.Round(85 * KT, 2), 8, 8, Math.Round(ProtectionFromDivideByZero, 1))

            Else
                c_Divided_e1 = 690 * KT / (ProtectionFromDivideByZero * Math.Sqrt(ProtectionFromDivideByZero))
                c_Divided_e2 = 85 * KT / (ProtectionFromDivideByZero * Math.Sqrt(ProtectionFromDivideByZero))

                myReport.Add_FractionOneByTwoExtended("690", "", "e<sub>ult</sub>" & GeometryHelpers.ConfigTextTwelve, "", "", GeometryHelpers.ConfigTextSeven, "<sub>cy</sub>", "",
                                                     GeometryHelpers.ConfigTextSeven, "<sub>cy</sub>", "", CStr(Math.Round(c_Divided_e1, 2)), "", Math.Round(690 * KT, 2), 8, 8, Math.Round(ProtectionFromDivideByZero, 2),
                                                     17, Math.Round(ProtectionFromDivideByZero, 2))
                myReport.Add_FractionOneByTwoExtended("85", "General yielding", "e<sub>r</sub>" & GeometryHelpers.ConfigTextTwelve, "", "", GeometryHelpers.ConfigTextSeven, "<sub>cy</sub>", "",
                                                     GeometryHelpers.ConfigTextSeven, "<sub>cy</sub>", "", CStr(Math.Round(c_Divided_e2, 2)), "", Math.Round(85 * KT, 2), 8, 8, Math.Round(ProtectionFromDivideByZero, 2),
                                                     17, Math.Round(ProtectionFromDivideByZero, 2))
            End If

            ' EC7_Return_FlangeKc also writes to myReport, so its lines fall between the limit
            ' fractions and the KC limit. With KT = 1 and KC = 1 that limit is 326.
            Dim KC As Double = EC7_Return_FlangeKc(steelSection, h_sCrt, eps, HwallTot, GroupOfMaterial, myReport)

            Dim c_ε_KC As Double = 326 * KT * Math.Sqrt(KC)

            myReport.Add_TwoParameterMultiplyLastParenthesesPower("C", "", "ε", "", GeometryHelpers.ConfigTextTwelve, "", "", "", "K",
                                            GeometryHelpers.ConfigTextFour, "", CStr(Math.Round(c_ε_KC, 2)), "")

            Dim Dif_of_Family As Double

            ' Type 2 uses (bf - (k - tf) - tw) / tf, so bf = 200, k = 30, tf = 10 and tw = 8 give
            ' 17.2. Other types multiply bf and tw by 17. A zero tf makes the ratio infinite or
            ' NaN.
            If steelSection.Type = 2 Then
                Dif_of_Family = (steelSection.bf - (steelSection.k - steelSection.tf) - steelSection.tw) / steelSection.tf
                myReport.Add_SimpleText("cy = by = (bf - (hζ - tf) - r) / tf = " & Math.Round(Dif_of_Family, 2))
            Else
                Dif_of_Family = (17 * steelSection.bf - (steelSection.k - steelSection.tf) - 17 * steelSection.tw) / steelSection.tf
                myReport.Add_SimpleText("for e<0.86, c/tf =  9bf - (hζ - tf) - 9tw / tf = " & Math.Round(Dif_of_Family, 2))
            End If

            ' Branches are tried in order and the first match wins. A NaN ratio fails every
            ' comparison and ends in the general-yielding text with Response still 1. With the
            ' numbers above, 17.2 is not above 98.57 but lies above 12.14 and below 326, so the
            ' result is ClassTwo.
            If Dif_of_Family > c_Divided_e1 And Dif_of_Family <= c_Divided_e2 Then
                Response = ClassThree
                myReport.Add_SimpleText("Class 3")
            ElseIf Dif_of_Family > c_Divided_e2 And Dif_of_Family <= c_ε_KC Then
                Response = ClassTwo
                myReport.Add_SimpleText("Class 2")
            ElseIf Dif_of_Family > c_ε_KC Then
                Response = ClassOne
                myReport.Add_SimpleText("Class 1")
            Else
                myReport.Add_SimpleText("General yielding")

            End If

            Return Response
        End Function

    End Class
End Module
