Imports System.Math

Partial Module SteelDesignChecks



    Partial Public Class BeamChecker

#Region "ENUMS"




#End Region
#Region "EUROCODE 7 Clause 10.4 LATERAL TORSIONAL BUCKLING (Quick Calculation)"


        ''' <summary>
        ''' Returns the elastic critical moment as EulerTerm times (square root of RootTerm less
        ''' C_2*z_g), divided by Mat_Concrete.Scale. Each intermediate value is appended to report
        ''' in the order it is calculated, so the report lines follow the arithmetic. The parameters
        ''' are ByRef, but none is assigned here, so the caller gets its values back unchanged.
        ''' </summary>
        Private Function EC7_Mcr_ElasticCritMoment_LateralTorsionalBuckling(ByRef Materials As SteelBeamXml.SteelBeamSection, ByRef LamdaLT As Double, ByRef Mat_Concrete As ProjectInfoHelper.ProjectInfo2,
                             ByRef Section As SteelBeamXml.BeamCheckData, ByRef fcd As Double, ByRef report As FormulaFormatting.FractionBuilder) As Double

            Dim C_2 As Double, EulerTerm As Double, RootTerm As Double, WarpingConst As Double
            ' G_o is derived from E by a fixed factor from BinaryResources. It enters the result
            ' only through the torsion part G_o*J of RootTerm.
            Dim G_o As Double = BinaryResources.GetDouble(1033) * Materials.E
            ' Effective length is the span Lb times Kx, multiplied by Scale; for example Lb 6, Kx
            ' 1 and Scale 1000 give 6000. The same l_w feeds both EulerTerm and the torsion part
            ' of RootTerm.
            Dim l_w As Double = Mat_Concrete.Scale * Section.Lb * Section.Kx
            Dim k_w As Double, z_g As Double, Mcr As Double

            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58005), TextDecoder.Decode("", 62703), TextDecoder.Decode("", 58005), TextDecoder.Decode("", 57710), TextDecoder.Decode("", 58432), TextDecoder.Decode("", 62784), CStr(Round(l_w, Mat_Concrete.Alignment)), Mat_Concrete.Finish)
            report.Add_SimpleEqual(TextDecoder.Decode("", 63510), TextDecoder.Decode("", 62241), CStr(Round(fcd, BinaryResources.GetInt(2))), "")
            C_2 = BinaryResources.GetDouble(9)
            report.Add_SimpleEqual(TextDecoder.Decode("", 63510), TextDecoder.Decode("", 63124), CStr(Round(C_2, BinaryResources.GetInt(2))), "")
            ' EulerTerm grows with fcd, E, Iyy and the Width/Spacing ratio, and falls with l_w
            ' raised to the resource exponent. All values are Double, so a zero l_w or Spacing
            ' gives Infinity or NaN rather than an exception.
            EulerTerm = fcd * BinaryResources.GetDouble(953) * Materials.E * Mat_Concrete.Width / Mat_Concrete.Spacing * Materials.Iyy / l_w ^ BinaryResources.GetDouble(11)
            report.Add_FractionTwoByOne(TextDecoder.Decode("", 62041), TextDecoder.Decode("", 62241), TextDecoder.Decode("", 57825), TextDecoder.Decode("", 63379), "", GeometryHelpers.SecondaryLabel, "", TextDecoder.Decode("", 63124), TextDecoder.Decode("", 58005), TextDecoder.Decode("", 62703), TextDecoder.Decode("", 63124), CStr(Round(EulerTerm, Mat_Concrete.Alignment)), Mat_Concrete.Material)
            k_w = BinaryResources.GetDouble(9)
            report.Add_SimpleEqual(TextDecoder.Decode("", 58432), TextDecoder.Decode("", 62899), CStr(Round(k_w, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60581))
            WarpingConst = Materials.Cw
            report.Add_SimpleEqual(TextDecoder.Decode("", 59066), TextDecoder.Decode("", 62804), CStr(Round(z_g, BinaryResources.GetInt(2))), "")
            ' RootTerm sums three parts: (Kx/k_w) to the power times Cw/Iyy for warping, l_w to
            ' the power times G_o*J over (constant to the power times E*Iyy) for torsion, and
            ' (C_2*z_g) to the power. Iyy sits in two denominators, so a zero Iyy gives Infinity
            ' or NaN.
            RootTerm = (Section.Kx / k_w) ^ BinaryResources.GetDouble(11) * (WarpingConst / Materials.Iyy) + l_w ^ BinaryResources.GetDouble(11) * G_o * Materials.J / (BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11) * Materials.E * Materials.Iyy) + (C_2 * z_g) ^ BinaryResources.GetDouble(11)
            report.Add_SimpleEqual(TextDecoder.Decode("", 60737), TextDecoder.Decode("", 63124), TextDecoder.Decode("", 60291) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 63482) & CStr(Round(RootTerm, BinaryResources.GetInt(2))), Mat_Concrete.Finish & TextDecoder.Decode("", 63124))
            ' C_2*z_g is subtracted after the root is taken. A negative RootTerm makes Sqrt return
            ' NaN, and that NaN flows into both the report and the return value.
            Mcr = EulerTerm * (Sqrt(RootTerm) - C_2 * z_g)
            ' Mcr is divided by the same Scale that multiplied l_w, before it is reported and
            ' returned.
            Mcr /= Mat_Concrete.Scale
            report.Add_ThreeParameterMerge(TextDecoder.Decode("", 63170), TextDecoder.Decode("", 62862), TextDecoder.Decode("", 58472), TextDecoder.Decode("", 62241), "", "", TextDecoder.Decode("", 61306), TextDecoder.Decode("", 58472), TextDecoder.Decode("", 63124), TextDecoder.Decode("", 59701), TextDecoder.Decode("", 57680), TextDecoder.Decode("", 60456), TextDecoder.Decode("", 62804), "", TextDecoder.Decode("", 63471), CStr(Round(Mcr, Mat_Concrete.Flags)), Mat_Concrete.Packaging)

            EC7_Mcr_ElasticCritMoment_LateralTorsionalBuckling = Mcr
        End Function


        ''' <summary>
        ''' Result is the square root of Kxx*L*Ratio over fy*Scale; for example Kxx 2, L 8, Ratio 1,
        ''' fy 16 and Scale 1 give the square root of 1, which is 1. A zero denominator yields
        ''' Infinity, and a negative quotient yields NaN from Sqrt, with no exception.
        ''' </summary>
        Private Function EC7_LateralTorsional_Buck_LamdaLT(ByRef Kxx As Double, ByRef L As Double, ByRef fy As Double, ByRef Mat_Concrete As ProjectInfoHelper.ProjectInfo2) As Double


            '  It returns the relative slenderness for lateral-torsional buckling, λ LT - BS EN 1993-1-1 clause 6.3.2.2

            '  INPUTS:
            ' 
            ' (a) Kxx is a factor used to take into account the buckling length of the compression flange for lateral torsional buckling.
            ' 
            ' (b) L  is the span length.
            ' 
            ' (c) Fy is the yield strength of the member.


            EC7_LateralTorsional_Buck_LamdaLT = Sqrt(Kxx * L * Mat_Concrete.Ratio / (fy * Mat_Concrete.Scale))

        End Function

        ''' <summary>
        ''' PHI_LT is a resource factor times the sum of three parts: a resource constant, LamdaLT
        ''' times (Betta less a resource offset), and Betta raised to the resource exponent. It is
        ''' therefore linear in LamdaLT and grows with a power of Betta. Neither argument is changed
        ''' despite ByRef.
        ''' </summary>
        Private Function EC7_LateralTorsional_Buck_PHI_LT(ByRef LamdaLT As Double, ByRef Betta As Double) As Double

            Return BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(9) + LamdaLT * (Betta - BinaryResources.GetDouble(82)) + Betta ^ BinaryResources.GetDouble(11))

        End Function


#End Region


    End Class



End Module
