' Checks a steel beam section under axial force combined with bending about both axes. It forms
' three demand-to-capacity ratios and feeds them into one of three interaction expressions, chosen
' by the axial ratio alone. Results reach the caller through ByRef arguments: Cal_Details gains a
' step-by-step log, kind names the interaction case used, and Shear_Capacity_Ratio receives a
' value scaled from Beam_Sec.SlendernessRatio. The returned interaction value is the one the
' closing pass/fail step compares against the limit from BinaryResources.GetDouble(9). Every
' numeric constant and message text is fetched at run time from BinaryResources and TextDecoder.
Imports System.Math

Partial Friend Module SteelDesignChecks

    Partial Public Class BeamChecker

        ''' <summary>
        ''' STEEL and Beam_Sec are only read here; the values written back to the caller are kind,
        ''' the entries appended to Cal_Details, and Shear_Capacity_Ratio.
        ''' </summary>
        Public Function Check_SteelBeam_LRFD_13(ByRef STEEL As SteelBeamXml.SteelBeamSection, ByRef Beam_Sec As SteelBeamXml.BeamCheckData, ByRef Beam_Design_Pri As SteelCodes.SteelCode, ByRef kind As String,
                                                ByVal Axial_Force As Double, ByVal MajorBending_Moment As Double, ByVal MinorBendingerec_Moment As Double,
                                                ByRef Cal_Details As List(Of String), ByRef Shear_Capacity_Ratio As Double) As Double

            Cal_Details.Add(TextDecoder.Decode("参考NSCP 2010 Specification for the Structural Steel Buildings,AISC 360-10", 58881))

            ' Double division does not throw, so a zero area gives Infinity, or NaN when the force
            ' is also zero, and that value is what gets logged.
            Dim Fa As Double = Abs(Axial_Force / STEEL.A)
            ' Both bending stresses scale the moment by the factor from GetDouble(95) before
            ' dividing by the section modulus. Fa, Fbx and Fby are only written to the log and
            ' play no part in the interaction check.
            Dim Fbx As Double = Abs(MajorBending_Moment * BinaryResources.GetDouble(95) / STEEL.Sxx)
            Dim Fby As Double = Abs(MinorBendingerec_Moment * BinaryResources.GetDouble(95) / STEEL.Syy)

            Cal_Details.Add(TextDecoder.Decode("计算设计点轴力:Axial_Force=", 59765) & Math.Round(Axial_Force, BinaryResources.GetInt(3)) & TextDecoder.Decode("kN", 63552))
            Cal_Details.Add(TextDecoder.Decode("计算设计点绕x轴弯曲力矩:Major Bend Moment=", 62288) & Math.Round(MajorBending_Moment, BinaryResources.GetInt(3)) & TextDecoder.Decode("kN*m", 59507))
            Cal_Details.Add(TextDecoder.Decode("计算设计点绕y轴弯曲力矩:Minor Bend Moment=", 60754) & Math.Round(MinorBendingerec_Moment, BinaryResources.GetInt(3)) & TextDecoder.Decode("kN*m", 59507))
            Cal_Details.Add(TextDecoder.Decode("", 61005) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("轴向应力: fa=P/Ag=", 61917) & Math.Round(Fa, BinaryResources.GetInt(2)) & TextDecoder.Decode(" N/mm^2", 59156))
            Cal_Details.Add(TextDecoder.Decode("", 61005) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("绕XX轴弯曲应力: fbx=Mx*c/Ix=", 60991) & Math.Round(Fbx, BinaryResources.GetInt(2)) & TextDecoder.Decode(" N/mm^2", 61377))
            Cal_Details.Add(TextDecoder.Decode("", 61005) & GeometryHelpers.ConfigTextFour & TextDecoder.Decode("绕YY轴弯曲应力: fby=My*c/Iy=", 57882) & Math.Round(Fby, BinaryResources.GetInt(2)) & TextDecoder.Decode(" N/mm^2", 62371))

            '计算轴力与载荷的组合比值
            Dim Pr_Pc As Double = Abs(Axial_Force / Beam_Sec.Pa)
            ' Only the numerators are made absolute, so a negative denominator in Beam_Sec gives a
            ' negative ratio, and a zero denominator gives Infinity or NaN.
            Dim Mrx_Mcx As Double = Abs(MajorBending_Moment) / Beam_Sec.SlendernessRatio
            Dim Mry_Mcy As Double = Abs(MinorBendingerec_Moment) / Beam_Sec.TorsionalDemand

            '进行强度判定
            Dim Sign_1 As Double
            ' This is the default result, so the caller receives Beam_Sec.SlendernessRatio
            ' unchanged unless one of the branch guards below passes.
            Shear_Capacity_Ratio = Beam_Sec.SlendernessRatio

            Cal_Details.Add(TextDecoder.Decode("根据AISC Manual表6-7，分母; ", 62553) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("Pa=", 59602) & Math.Round(Abs(Axial_Force), BinaryResources.GetInt(3)) _
                            & TextDecoder.Decode("kN；Pa+M1x=", 58031) & Math.Round(Beam_Sec.Pa, BinaryResources.GetInt(3)) _
                            & TextDecoder.Decode("kN;比值Pr/Pc=", 58100) & Math.Round(Pr_Pc, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59987))
            Cal_Details.Add(TextDecoder.Decode("根据AISC Manual表6-7，分母; ", 60784) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("M1x=", 62381) & Math.Round(Abs(MajorBending_Moment), BinaryResources.GetInt(3)) _
                            & TextDecoder.Decode("kN;M1x=", 60624) & Math.Round(Beam_Sec.SlendernessRatio, BinaryResources.GetInt(3)) _
                            & TextDecoder.Decode("kN;比值Mrx/Mcx=", 58122) & Math.Round(Mrx_Mcx, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58823))
            Cal_Details.Add(TextDecoder.Decode("根据AISC Manual表6-7，分母; ", 57677) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("M1y=", 62178) & Math.Round(Abs(MinorBendingerec_Moment), BinaryResources.GetInt(3)) _
                            & TextDecoder.Decode("kN;M1y=", 60624) & Math.Round(Beam_Sec.TorsionalDemand, BinaryResources.GetInt(3)) _
                            & TextDecoder.Decode("kN;比值Mry/Mcy=", 58122) & Math.Round(Mry_Mcy, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60207))
            ' The branch depends only on Pr_Pc. The first branch takes values from GetDouble(82)
            ' up to GetDouble(9) inclusive, and the second takes anything below GetDouble(82). The
            ' Else branch gets the rest, including values above GetDouble(9) and NaN, because NaN
            ' fails both comparisons.
            If Pr_Pc >= BinaryResources.GetDouble(82) And Pr_Pc <= BinaryResources.GetDouble(9) Then
                Cal_Details.Add(TextDecoder.Decode("因为：Pr/Pc= ", 62652) & Math.Round(Pr_Pc, BinaryResources.GetInt(2)) & TextDecoder.Decode("，使用H1-1方程式", 60287))
                Sign_1 = Pr_Pc + BinaryResources.GetDouble(93) * Mrx_Mcx / BinaryResources.GetDouble(690) + BinaryResources.GetDouble(93) * Mry_Mcy / BinaryResources.GetDouble(690)
                Cal_Details.Add(TextDecoder.Decode("检查方程式: Pr/Pc + ", 58798) & Math.Round(Sign_1, BinaryResources.GetInt(2)) & TextDecoder.Decode("<1.0，满足H1-1方程式，抗力折减系数为： ", 60764))

                kind = TextDecoder.Decode("轴压、弯曲组合应力计算   H1-1", 57976)
                If Pr_Pc + BinaryResources.GetDouble(93) * Mry_Mcy / BinaryResources.GetDouble(690) <= BinaryResources.GetDouble(9) Then
                    ' Solves the expression for the Mrx_Mcx that would make it exactly equal the
                    ' limit: d*(L - Pr_Pc - k*Mry_Mcy/d)/k, where k = GetDouble(93), d =
                    ' GetDouble(690) and L = GetDouble(9). It then multiplies by the same
                    ' denominator used for Mrx_Mcx, giving the major-axis moment that would use up
                    ' the remaining margin.
                    Shear_Capacity_Ratio = BinaryResources.GetDouble(690) * (BinaryResources.GetDouble(9) - (Pr_Pc + BinaryResources.GetDouble(93) * Mry_Mcy / BinaryResources.GetDouble(690))) / BinaryResources.GetDouble(93) * Beam_Sec.SlendernessRatio
                End If

            ElseIf Pr_Pc < BinaryResources.GetDouble(82) Then
                Cal_Details.Add(TextDecoder.Decode("因为：Pr/Pc= ", 62652) & Math.Round(Pr_Pc, BinaryResources.GetInt(2)) & TextDecoder.Decode("，使用H1-2方程式", 58870))
                ' Here the axial ratio is divided by GetDouble(11), while both moment ratios enter
                ' at full weight.
                Sign_1 = Pr_Pc / BinaryResources.GetDouble(11) + Mrx_Mcx + Mry_Mcy
                Cal_Details.Add(TextDecoder.Decode("检查方程式: Pr/Pc + ", 60865) & Math.Round(Sign_1, BinaryResources.GetInt(2)) & TextDecoder.Decode("<1.0，满足H1-2方程式，抗力折减系数为： ", 60764))
                kind = TextDecoder.Decode("轴压、弯曲组合应力计算   H1-2", 60941)
                ' The guard uses strict less-than, so a margin of exactly zero leaves the default
                ' from the start of the method in place.
                If BinaryResources.GetDouble(17) * Pr_Pc + Mry_Mcy < BinaryResources.GetDouble(9) Then
                    ' The margin left after the axial and minor-axis terms, multiplied by the
                    ' major-axis denominator, becomes the reported value.
                    Shear_Capacity_Ratio = (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * Pr_Pc - Mry_Mcy) * Beam_Sec.SlendernessRatio
                End If
            Else
                ' For example, ratios of 0.5, 0.3 and 0.1 give Sign_1 = 0.9.
                Sign_1 = Pr_Pc + Mrx_Mcx + Mry_Mcy
                Cal_Details.Add(TextDecoder.Decode("因为：Pr/Pc= ", 62652) & Math.Round(Pr_Pc, BinaryResources.GetInt(2)) & TextDecoder.Decode(", 使用H1-1方程式", 57984))
                Cal_Details.Add(TextDecoder.Decode("检查方程式: Pr/Pc + ", 63678) & Math.Round(Sign_1, BinaryResources.GetInt(2)) & TextDecoder.Decode("<1.0，满足H1-3方程式，抗力折减系数为： ", 60764))
                kind = TextDecoder.Decode("轴压、弯曲组合应力计算   H1-3", 59935)
                If Pr_Pc + Mry_Mcy < BinaryResources.GetDouble(9) Then
                    ' Continuing that example, Shear_Capacity_Ratio becomes (GetDouble(9) - 0.6) *
                    ' Beam_Sec.SlendernessRatio, provided that difference is positive.
                    Shear_Capacity_Ratio = (BinaryResources.GetDouble(9) - Pr_Pc - Mry_Mcy) * Beam_Sec.SlendernessRatio
                End If

            End If

            ' A NaN Sign_1 fails this comparison, so the failure message is logged.
            If Sign_1 <= BinaryResources.GetDouble(9) Then
                Cal_Details.Add(TextDecoder.Decode("检查结果：满足轴压、弯曲组合应力方程式", 62804))
            Else
                Cal_Details.Add(TextDecoder.Decode("检查结果:不满足轴压、弯曲组合应力方程式", 59261))
            End If

            ' The unrounded interaction value is returned, while the log shows it rounded to
            ' GetInt(2) digits.
            Return Sign_1

        End Function

    End Class

End Module
