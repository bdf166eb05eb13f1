Option Compare Text
Imports DeepEngine.Units
Imports DeepEngine.Utilities

Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' Classifies a sheet pile from its flange width-to-thickness ratio divided by lambda,
        ''' rendering each step. Z sections return 0 when the rotation check passes and 3 otherwise,
        ''' or 2 or 15 by ratio. U sections return 3, 2 or 15, and other shapes return 2. When tr is
        ''' at or below GetDouble(8), the rotation check is skipped.
        ''' </summary>
        Public Function GetEurocodeClassSheetPile(section As SheetPileTools.SheetPileSection, fy As Double, ByRef steps As FormulaFormatting.FractionBuilder, Optional tr As Double = 0) As Integer
            ' lambda = sqrt(235/fy). For fy = 355 it is about 0.814, and for fy = 235 it is
            ' exactly 1. A zero or negative fy gives Infinity or NaN here.
            Dim lambda As Double = Math.Sqrt(235 / fy)
            steps.Add_SimpleEqual(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 61117) & CStr(Math.Round(lambda, 3)), "")
            Dim w As Double = GetSheetPileFlangeWidth(section)
            ' c/t uses section.Tf. Dividing by lambda raises the ratio for stronger steel: c_t_1 =
            ' 20 with fy = 355 gives 20/0.814 ≈ 24.6.
            Dim c_t_1 As Double = w / section.Tf
            steps.Add_FractionSimple(TextDecoder.Decode("", 58974), TextDecoder.Decode("", 58900), TextDecoder.Decode("", 58215), TextDecoder.Decode("", 62665), TextDecoder.Decode("", 62275), TextDecoder.Decode("", 60438), CStr(Math.Round(c_t_1, 3)), TextDecoder.Decode("", 61229))
            Dim c_t_1_Elab As Double = c_t_1 / lambda
            steps.Add_FractionSimple(TextDecoder.Decode("", 58215), GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("", 62864), TextDecoder.Decode("", 58900), GeometryHelpers.ConfigTextTwelve, "",
                                      CStr(Math.Round(c_t_1_Elab, 3)), "")
            ' UCase(Shape) is compared with "Z" and "U". Option Compare Text already makes these
            ' string comparisons case-insensitive.
            Select Case UCase(section.Shape)
                Case = EN_1993_1_5.z
                    steps.Add_SimpleText("Z Shape:")
                    If c_t_1_Elab <= 309 Then
                        steps.Add_SimpleText("Flanges subject to compression:")
                        ' A positive tr runs the rotation check on the normalised ratio. Without
                        ' it, the section is reported and returned as 3.
                        If tr > BinaryResources.GetDouble(8) Then
                            If PerformClass1RotationCheck(section, c_t_1_Elab, tr, EN_1993_1_5.z) Then
                                steps.Add_SimpleEqual(EN_1993_1_5.Class1, "Cross-section is", "Satisfied", TextDecoder.Decode("", 60087))
                                Return 0
                            Else
                                steps.Add_SimpleEqual(EN_1993_1_5.Class1, "Cross-section is", TextDecoder.Decode("", 62991), TextDecoder.Decode("", 60087))
                                Return 3
                            End If
                        Else
                            steps.Add_SimpleEqual(EN_1993_1_5.Class1, "Cross-section is", TextDecoder.Decode("", 62991), EN_1993_1_5.Class3)
                            Return 3
                        End If
                    ElseIf c_t_1_Elab <= 291 Then
                        steps.Add_SimpleEqual(EN_1993_1_5.Class1, "Cross-section is", EN_1993_1_5.Class2, EN_1993_1_5.Class2)
                        Return 2
                    Else
                        ' Returns 15 without adding a step, unlike the U branch, which records
                        ' Class4.
                        Return 15
                    End If

                Case = EN_1993_1_5.u
                    steps.Add_SimpleText("U Shape:")
                    ' U sections up to 878 return 3 here without a rotation check, even when tr is
                    ' given. GetEurocodeClassWithRotationCheck does check U sections.
                    If c_t_1_Elab <= 878 Then
                        steps.Add_SimpleEqual(EN_1993_1_5.Class1, "Cross-section is", TextDecoder.Decode("", 62991), EN_1993_1_5.Class3)
                        Return 3
                    ElseIf c_t_1_Elab <= 117 Then
                        steps.Add_SimpleEqual(EN_1993_1_5.Class1, "Cross-section is", EN_1993_1_5.Class2, EN_1993_1_5.Class2)
                        Return 2
                    Else
                        steps.Add_SimpleEqual(EN_1993_1_5.Class1, "Cross-section is", EN_1993_1_5.Class4, EN_1993_1_5.Class4)
                        Return 15
                    End If

                Case Else
                    ' Shapes other than Z and U return 2 with no step, while
                    ' GetEurocodeClassWithRotationCheck returns 15 for the same input.
                    Return 2
            End Select
        End Function
        ''' <summary>
        ''' alpha = (180 − section.Alpha)·10/90, and Math.Tan reads it as radians. For example,
        ''' Alpha = 171 gives 1, and tan(1) ≈ 1.557. With FlangeWidth = 110 and Height = 10, Z gives
        ''' (110 − 15.57)/11 ≈ 8.58. U multiplies the Height term by 11 before the division, giving
        ''' 10 − 15.57 ≈ −5.57, so a negative width is possible.
        ''' </summary>
        Private Function GetSheetPileFlangeWidth(section As SheetPileTools.SheetPileSection) As Double
            Dim alpha As Double = (180 - section.Alpha) * 10 / 90
            Select Case UCase(section.Shape)
                Case EN_1993_1_5.z
                    Return (section.FlangeWidth - section.Height * Math.Tan(alpha)) / 11

                Case EN_1993_1_5.u
                    Return (section.FlangeWidth - section.Height * Math.Tan(alpha) * 11) / 11

                Case Else
                    Return (section.FlangeWidth) / 11
            End Select
        End Function
        ''' <summary>
        ''' Computes the same normalised ratio as GetEurocodeClassSheetPile, but renders no steps.
        ''' It runs the rotation check for both Z and U when tr &gt; GetDouble(8), and returns 15
        ''' for other shapes. The two methods therefore differ for U sections and unknown shapes.
        ''' </summary>
        Public Function GetEurocodeClassWithRotationCheck(section As SheetPileTools.SheetPileSection, fy As Double, Optional tr As Double = 0) As Integer
            Dim lambda As Double = Math.Sqrt(235 / fy)
            Dim w As Double = GetSheetPileFlangeWidth(section)
            Dim c_t_1 As Double = w / section.Tf
            Dim c_t_1_Elab As Double = c_t_1 / lambda
            Select Case UCase(section.Shape)
                Case = EN_1993_1_5.z
                    If c_t_1_Elab <= 309 Then
                        If tr > BinaryResources.GetDouble(8) Then
                            If PerformClass1RotationCheck(section, c_t_1_Elab, tr, EN_1993_1_5.z) Then
                                Return 0
                            Else
                                Return 3
                            End If
                        Else
                            Return 3
                        End If
                    ElseIf c_t_1_Elab <= 291 Then
                        Return 2
                    Else
                        Return 15
                    End If

                Case = EN_1993_1_5.u
                    If c_t_1_Elab <= 878 Then
                        If tr > BinaryResources.GetDouble(8) Then
                            If PerformClass1RotationCheck(section, c_t_1_Elab, tr, EN_1993_1_5.u) Then
                                Return 0
                            Else
                                Return 3
                            End If
                        Else
                            Return 3
                        End If
                    ElseIf c_t_1_Elab <= 117 Then
                        Return 2
                    Else
                        Return 15
                    End If

                Case Else
                    Return 15
            End Select
        End Function
        Private Function PerformClass1RotationCheck(section As SheetPileTools.SheetPileSection, c_t As Double, tr As Double, type As String) As Boolean
            ' True only when the capacity is strictly below tr. A capacity equal to tr gives
            ' False.
            Return Not (CalculatePlasticRotationCapacity(c_t, type) >= tr)
        End Function
        ''' <summary>
        ''' Piecewise in c_t. Z holds 11.5 up to GetDouble(97), then falls linearly with slope
        ''' 15/781 (878 − 97) up to 878, and is GetDouble(8) beyond. U holds 11.5 up to 288, then
        ''' falls with slope 15/GetDouble(97) up to 309, and is GetDouble(8) beyond. Other types
        ''' return GetDouble(8).
        ''' </summary>
        Private Function CalculatePlasticRotationCapacity(c_t As Double, type As String) As Double
            Select Case UCase(type)
                Case = EN_1993_1_5.z
                    If c_t <= BinaryResources.GetDouble(97) Then
                        Return 11.5
                    ElseIf c_t <= 878 Then
                        Return 11.5 - (c_t - BinaryResources.GetDouble(97)) * 15 / (878 - 97)
                    Else
                        Return BinaryResources.GetDouble(8)
                    End If

                Case = EN_1993_1_5.u
                    If c_t <= 288 Then
                        Return 11.5
                    ElseIf c_t <= 309 Then
                        Return 11.5 - (c_t - 288) * 15 / BinaryResources.GetDouble(97)
                    Else
                        Return BinaryResources.GetDouble(8)
                    End If

                Case Else
                    Return BinaryResources.GetDouble(8)
            End Select
        End Function

        Public Function CalculateDesignPlasticRotation(section As SheetPileTools.SheetPileSection, c_t As Double, theta_pl As Double, epsilon As Double, Optional gammaM0 As Double = 1) As Double
            ' Computes 11·c_t·theta_pl/(43·gammaM0·epsilon). For example, c_t = 20, theta_pl =
            ' 0.5, epsilon = 1 and gammaM0 = 1 give 110/43 ≈ 2.56. An epsilon of 0 gives Infinity.
            Return 11 * c_t * theta_pl / (43 * gammaM0 * epsilon)
        End Function

        Private Function EC7_Tension_NplRD(ByRef section As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef gammaM0 As SteelCodes.SteelCode, ByRef un As ProjectInfoHelper.ProjectInfo2, ByRef steps As FormulaFormatting.FractionBuilder) As Double
            ' N = A·fy·un.Ratio/gammaM0.Lower. For example, A = 1000, fy = 355, Ratio = 0.001 and
            ' Lower = 1 give 355. Rounding to un.Style places applies only to the displayed text.
            Dim NplRD = section.A * fy * un.Ratio / gammaM0.Lower
            steps.Add_FractionTwoByOne(npl_Rd, TextDecoder.Decode("", 60930), TextDecoder.Decode("", 60697), "", "", TextDecoder.Decode("", 63037), TextDecoder.Decode("", 59252), "", GeometryHelpers.ConfigTextNine, k, "", CStr(Math.Round(NplRD, un.Style)), un.Material)
            Return NplRD
        End Function
        Private Function EC7_Comp_NcRD(ByRef section As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef gammaM0 As SteelCodes.SteelCode, ByRef un As ProjectInfoHelper.ProjectInfo2) As Double
            ' Same expression as EC7_Tension_NplRD, without steps, so the two must change
            ' together.
            Return section.A * fy * un.Ratio / gammaM0.Lower

        End Function
        Private Function EC7_Moment_Mcrd_XX(ByRef section As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef gammaM0 As SteelCodes.SteelCode, ByRef un As ProjectInfoHelper.ProjectInfo2, ByRef cls As Integer, ByRef AlphaMomentEdge As Double, ByRef steps As FormulaFormatting.FractionBuilder, ByRef Num As String, Den As String) As Double
            ' unitFactor = un.Ratio·un.Span scales the moment. For cls ≤ 3 the result is
            ' Zxx·fy·unitFactor/AlphaMomentEdge; for example, Zxx = 1000, fy = 355, unitFactor =
            ' 1e-6 and AlphaMomentEdge = 1 give 0.355. Classes above 3 get GetDouble(8) with a
            ' plain step.
            Dim unitFactor As Double = un.Ratio * un.Span
            If cls <= 3 Then
                EC7_Moment_Mcrd_XX = section.Zxx * fy * unitFactor / AlphaMomentEdge
                steps.Add_FractionTwoByOneExtended(Mcrd, Num & TextDecoder.Decode("", 60317) & Den, TextDecoder.Decode("", 59012), TextDecoder.Decode("", 57862), "", TextDecoder.Decode("", 59477), TextDecoder.Decode("", 57808), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58499), "", CStr(Math.Round(EC7_Moment_Mcrd_XX, un.Flags)), un.Packaging & TextDecoder.Decode("", 62288), Math.Round(section.Zxx, un.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(fy, un.Style), BinaryResources.GetDouble(9), Math.Round(AlphaMomentEdge, 2))
            ElseIf cls = 2 Then
                EC7_Moment_Mcrd_XX = section.Sxx * fy * unitFactor / AlphaMomentEdge
                steps.Add_FractionTwoByOneExtended(Mcrd, Num & TextDecoder.Decode("", 60317) & Den, TextDecoder.Decode("", 59012), TextDecoder.Decode("", 58702), "", TextDecoder.Decode("", 59477), TextDecoder.Decode("", 57808), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58499), "", CStr(Math.Round(EC7_Moment_Mcrd_XX, un.Flags)), un.Packaging & TextDecoder.Decode("", 62288), Math.Round(section.Sxx, un.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(fy, un.Style), BinaryResources.GetDouble(9), Math.Round(AlphaMomentEdge, 2))
            Else
                EC7_Moment_Mcrd_XX = BinaryResources.GetDouble(8)
                steps.Add_SimpleEqual(Mcrd, Num & TextDecoder.Decode("", 60317) & Den, CStr(Math.Round(EC7_Moment_Mcrd_XX, un.Flags)), un.Packaging & TextDecoder.Decode("", 60973))
            End If
        End Function
        Private Function EC7_Moment_Mcrd_YY(ByRef section As SteelBeamXml.SteelBeamSection, ByRef fy As Double, ByRef gammaM0 As SteelCodes.SteelCode, ByRef un As ProjectInfoHelper.ProjectInfo2, ByRef cls As Integer, ByRef AlphaMomentEdge As Double,
                                           ByRef steps As FormulaFormatting.FractionBuilder, ByRef Num As String, ByRef Den As String) As Double

            Dim unitFactor As Double = un.Ratio * un.Span
            If cls <= 3 Then
                ' Here the value is Zyy·fy·unitFactor. AlphaMomentEdge appears only in the
                ' rendered step, not in the result, unlike the XX method.
                EC7_Moment_Mcrd_YY = section.Zyy * fy * unitFactor

                steps.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 62445), Num & TextDecoder.Decode("", 62998) & Den, TextDecoder.Decode("", 63194), TextDecoder.Decode("", 57685), "", TextDecoder.Decode("", 63679), TextDecoder.Decode("", 61743), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58579), "", CStr(Math.Round(EC7_Moment_Mcrd_YY, un.Flags)), un.Packaging & TextDecoder.Decode("", 61027), Math.Round(section.Zyy, un.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(fy, un.Style), BinaryResources.GetDouble(9), Math.Round(AlphaMomentEdge, 2))

            ElseIf cls = 2 Then
                EC7_Moment_Mcrd_YY = section.Syy * fy * unitFactor


                steps.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 62445), Num & TextDecoder.Decode("", 62998) & Den, TextDecoder.Decode("", 63194), TextDecoder.Decode("", 62331), "", TextDecoder.Decode("", 63679), TextDecoder.Decode("", 61743), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 58579), "", CStr(Math.Round(EC7_Moment_Mcrd_YY, un.Flags)), un.Packaging & TextDecoder.Decode("", 61027), Math.Round(section.Syy, un.Decimals), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(fy, un.Style), BinaryResources.GetDouble(9), Math.Round(AlphaMomentEdge, 2))
            Else
                ' Classes above 3 get GetDouble(8) and a plain equality step.
                EC7_Moment_Mcrd_YY = BinaryResources.GetDouble(8)
                steps.Add_SimpleEqual(TextDecoder.Decode("", 62445), Num & TextDecoder.Decode("", 62998) & Den, CStr(Math.Round(EC7_Moment_Mcrd_YY, un.Flags)), un.Packaging & TextDecoder.Decode("", 62235))

            End If
        End Function
    End Class
    ''' <summary>Sheet pile shapes of EN 1993-5 as SheetPileSection.Shape holds them</summary>
    Private NotInheritable Class EN_1993_1_5
        ''' <summary>
        ''' These constants are compared against UCase(Shape), so they must stay upper-case.
        ''' </summary>
        Public Const z As String = "Z"
        Public Const u As String = "U"
        ' EN 1993-1-1 cross-section classes, as the classification steps name them
        Public Const Class1 As String = "Class 1"
        Public Const Class2 As String = "Class 2"
        Public Const Class3 As String = "Class 3"
        Public Const Class4 As String = "Class 4"
    End Class
End Module
