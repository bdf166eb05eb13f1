Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ' The combined axial and bending checks that the BS 5950, HK 2021 and IS 800 analyses call:
        ' each returns the utilisation (1 at the limit) and gives back, in the last ByRef arguments,
        ' the capacities that the analyses store with the check.

        ''' <summary>
        ''' Linear interaction N / Nc + m1 M1 / Mc1 + m2 M2 / Mc2 (BS 5950-1 4.8.3.3.1, the
        ''' simplified method: the cross-section and member checks, and with the lateral torsional
        ''' moment and Mb the second one). A1 and A2 are the moment and its equivalent uniform
        ''' moment factor, in either order. ResX and ResY are the largest moments, ResP the largest
        ''' axial force, that meet the check with the other actions as they are.
        ''' </summary>
        Private Function CombinedCheck_Linear(ByVal N As Double, ByVal Nc As Double, ByVal A1 As Double, ByVal A2 As Double, ByVal Mc1 As Double,
                                              ByVal B1 As Double, ByVal B2 As Double, ByVal Mc2 As Double,
                                              ByRef ResX As Double, ByRef ResY As Double, ByRef ResP As Double) As Double
            Dim TermP As Double = If(Nc > 0, Math.Abs(N) / Nc, 0)
            Dim TermX As Double = If(Mc1 > 0, Math.Abs(A1 * A2) / Mc1, 0)
            Dim TermY As Double = If(Mc2 > 0, Math.Abs(B1 * B2) / Mc2, 0)
            Dim mx As Double = If(Math.Abs(A1) <= Math.Abs(A2), Math.Abs(A1), Math.Abs(A2))
            Dim my As Double = If(Math.Abs(B1) <= Math.Abs(B2), Math.Abs(B1), Math.Abs(B2))
            ResP = Math.Max(Nc * (1 - TermX - TermY), 0)
            ResX = If(mx > 0, Math.Max((1 - TermP - TermY) * Mc1 / mx, 0), 0)
            ResY = If(my > 0, Math.Max((1 - TermP - TermX) * Mc2 / my, 0), 0)
            Return TermP + TermX + TermY
        End Function

        Private Function BS5950_CombinedCheck_General_1(ByVal Fc As Double, ByVal Pc As Double, ByVal A1 As Double, ByVal A2 As Double, ByVal Mcx As Double,
                                                        ByVal B1 As Double, ByVal B2 As Double, ByVal Mcy As Double,
                                                        ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef ResX As Double, ByRef ResY As Double, ByRef ResP As Double,
                                                        ByVal py As Double, ByVal Zx As Double, ByVal Zy As Double) As Double
            Return CombinedCheck_Linear(Fc, Pc, A1, A2, Mcx, B1, B2, Mcy, ResX, ResY, ResP)
        End Function

        Private Function BS5950_CombinedCheck_General_2(ByVal Fc As Double, ByVal Pcy As Double, ByVal A1 As Double, ByVal A2 As Double, ByVal Mb As Double,
                                                        ByVal B1 As Double, ByVal B2 As Double, ByVal Mcy As Double,
                                                        ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef ResX As Double, ByRef ResY As Double, ByRef ResP As Double,
                                                        ByVal py As Double, ByVal Zx As Double, ByVal Zy As Double) As Double
            Return CombinedCheck_Linear(Fc, Pcy, A1, A2, Mb, B1, B2, Mcy, ResX, ResY, ResP)
        End Function

        Private Function HK2021_CombinedCheck_General_1(ByVal Fc As Double, ByVal Pc As Double, ByVal A1 As Double, ByVal A2 As Double, ByVal Mcx As Double,
                                                        ByVal B1 As Double, ByVal B2 As Double, ByVal Mcy As Double,
                                                        ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef ResX As Double, ByRef ResY As Double, ByRef ResP As Double,
                                                        ByVal py As Double, ByVal Zx As Double, ByVal Zy As Double) As Double
            Return CombinedCheck_Linear(Fc, Pc, A1, A2, Mcx, B1, B2, Mcy, ResX, ResY, ResP)
        End Function

        ''' <summary>
        ''' IS 800 9.3.1.1: N / Nd + My / Mdy + Mz / Mdz; MzRes, MyRes and NRes as in
        ''' CombinedCheck_Linear.
        ''' </summary>
        Private Function IS800_CombinedCheck_Simplified(ByVal N As Double, ByVal Nd As Double, ByVal M1 As Double, ByVal Md1 As Double, ByVal M2 As Double, ByVal Md2 As Double,
                                                        ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef MzRes As Double, ByRef MyRes As Double, ByRef NRes As Double) As Double
            Return CombinedCheck_Linear(N, Nd, 1, M1, Md1, 1, M2, Md2, MzRes, MyRes, NRes)
        End Function

        ''' <summary>
        ''' IS 800 9.3.2.2, member buckling under compression and bending: the larger of
        ''' P / Pdy + Ky My / Mdy + Mz / Mdz and P / Pdz + 0.6 Ky My / Mdy + Kz Mz / Mdz, with the
        ''' design compressive strengths Pd = chi A fy / 1.10 of the two axes (chiZ, chiY) and the
        ''' upper bounds of the interaction factors, K = 1 + 0.8 P / Pd; the equivalent moment
        ''' factors are 1. MzRd, MyRd and NRd are the moment strengths and the smaller compressive
        ''' strength.
        ''' </summary>
        Private Function IS800_CombinedCheck_CompressionBucklingAndBending_9322(ByRef Section As SteelBeamXml.SteelBeamSection, ByVal fy As Double, ByVal SectionClass As Integer,
                                                                                ByVal P As Double, ByVal chiZ As Double, ByVal chiY As Double,
                                                                                ByVal Mz As Double, ByVal Mdz As Double, ByVal My As Double, ByVal Mdy As Double,
                                                                                ByRef Report As FormulaFormatting.FractionBuilder, ByRef Info As ProjectInfoHelper.ProjectInfo2,
                                                                                ByRef MzRd As Double, ByRef MyRd As Double, ByRef NRd As Double,
                                                                                ByRef Check As SteelBeamXml.BeamCheckData, ByVal LtbEndFactor As Double, ByVal ChiLT As Double) As Double
            Const GammaM0 As Double = 1.1
            Dim Pdz As Double = chiZ * Section.A * fy * Info.Ratio / GammaM0
            Dim Pdy As Double = chiY * Section.A * fy * Info.Ratio / GammaM0
            Dim TermMz As Double = If(Mdz > 0, Math.Abs(Mz) / Mdz, 0)
            Dim TermMy As Double = If(Mdy > 0, Math.Abs(My) / Mdy, 0)
            Dim ny As Double = If(Pdy > 0, Math.Abs(P) / Pdy, 0)
            Dim nz As Double = If(Pdz > 0, Math.Abs(P) / Pdz, 0)
            Dim Ky As Double = 1 + 0.8 * ny
            Dim Kz As Double = 1 + 0.8 * nz
            MzRd = Mdz
            MyRd = Mdy
            NRd = Math.Min(Pdy, Pdz)
            Return Math.Max(ny + Ky * TermMy + TermMz, nz + 0.6 * Ky * TermMy + Kz * TermMz)
        End Function

        ''' <summary>
        ''' Compressive strength pc at slenderness Lamda for a steel of design strength py, from the
        ''' strut curve chosen (BS 5950-1 Table 24), numbered as BS5950_ReturnBucklingCurve gives
        ''' them; its interpolation between curves b and c takes the mean of the two.
        ''' </summary>
        Private Function BS5950_Return_pc(ByVal Lamda As Double, ByVal py As Double, ByVal BucklingCurve As Integer, ByRef Info As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case BucklingCurve
                Case BinaryResources.GetInt(1)
                    Return BS5950_Return_pc_from_Lamda_Curve_A(py, Lamda)
                Case BinaryResources.GetInt(0)
                    Return BS5950_Return_pc_from_Lamda_Curve_B(py, Lamda)
                Case BinaryResources.GetInt(3)
                    Return BS5950_Return_pc_from_Lamda_Curve_C(py, Lamda)
                Case BinaryResources.GetInt(2)
                    Return BS5950_Return_pc_from_Lamda_Curve_D(py, Lamda)
                Case BinaryResources.GetInt(15)
                    Return (BS5950_Return_pc_from_Lamda_Curve_B(py, Lamda) + BS5950_Return_pc_from_Lamda_Curve_C(py, Lamda)) / 2
            End Select
            Return BS5950_Return_pc_from_Lamda_Curve_D(py, Lamda)
        End Function
    End Class
End Module
