Partial Module SteelDesignChecks

    Partial Public Class BeamChecker

        ''' <summary>
        ''' Axial buckling resistance about both axes. A curve is chosen per axis, the imperfection
        ''' factor and the slenderness from effective length are derived, then the reduction factor
        ''' capped at GetDouble(9) and the resistance factor·A·Fy·Mat.Ratio/gamma_M0. Both axis
        ''' results go back through ByRef along with their slendernesses and factors, and the
        ''' smaller resistance is returned. Every step appends lines to report in order: X before Y
        ''' within each stage.
        ''' </summary>
        Private Function BS5950_Design_CompressionBuckling_NbRd(ByRef CrossSec As SteelBeamXml.SteelBeamSection,
                                                        ByRef Member As SteelBeamXml.BeamCheckData,
                                                        ByRef Lamda As Double,
                                                        ByRef Fy As Double,
                                                        ByRef Mat As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef gamma_M0 As Double,
                                                        ByRef NbRdX As Double,
                                                        ByRef NbRdY As Double,
                                                        ByRef Lamda_DashX As Double,
                                                        ByRef Lamda_DashY As Double,
                                                        ByRef xfactor As Double,
                                                        ByRef yfactor As Double,
                                                        ByRef report As FormulaFormatting.FractionBuilder,
                                                        ByRef bNB_Plat_Fy1 As Boolean,
                                                        ByRef bNB_Plat_Fy2 As Boolean
                                                        ) As Double
            Dim phi_x As Double
            Dim phi_y As Double
            Dim Bx As Double
            Dim By As Double
            Dim PHI_Bx As Double
            Dim PHI_By As Double
            Dim Lx_Ex As Double
            Dim Ly_Ex As Double
            Dim Lamda1 As Double

            ' The two curve selections differ only in the Boolean passed as Axx_elient, taken from
            ' whether resource ints 1 and 0 are nonzero. Fy fills the unused KL slot. Each call
            ' appends its own table notes to report, so the curve text appears twice.
            Dim ibuckling_return_X As Integer = BS5950_ReturnBucklingCurve(CrossSec,
                                                                           Fy,
                                                                           BinaryResources.GetInt(1) <> 0,
                                                                           Mat, report,
                                                                           bNB_Plat_Fy1, bNB_Plat_Fy2)

            Dim ibuckling_return_Y As Integer = BS5950_ReturnBucklingCurve(CrossSec,
                                                                           Fy,
                                                                           BinaryResources.GetInt(0) <> 0,
                                                                           Mat, report,
                                                                           bNB_Plat_Fy1, bNB_Plat_Fy2)

            ' The curve index is mapped to the factor used as the first argument of the PHI step
            ' below. The X value is reported before the Y one is even computed.
            phi_x = EC7_ReturnImperfectionFactor_Alpha(ibuckling_return_X)

            report.Add_SimpleEqual(TextDecoder.Decode("", 58123) + GeometryHelpers.ConfigTextSeven,
                               TextDecoder.Decode("", 59049),
                               Math.Round(phi_x, BinaryResources.GetInt(2)),
                               "")

            phi_y = EC7_ReturnImperfectionFactor_Alpha(ibuckling_return_Y)
            report.Add_SimpleEqual(TextDecoder.Decode("", 63078) + GeometryHelpers.ConfigTextSeven,
                               TextDecoder.Decode("", 63727),
                               Math.Round(phi_y, BinaryResources.GetInt(2)),
                               "")

            ' Effective lengths are the member lengths times their factors per axis. Both the
            ' Euler lines and the slenderness use these products.
            Lx_Ex = Member.Lx * Member.Kx
            Ly_Ex = Member.Ly * Member.Ky

            ' Adds the Euler-load lines for each axis, using Ixx with the X length and Iyy with
            ' the Y length.
            Euler_Buckling_Load(CrossSec.E, CrossSec.Ixx, Lx_Ex, Mat, report, TextDecoder.Decode("", 58443), TextDecoder.Decode("", 62967), TextDecoder.Decode("", 58516), TextDecoder.Decode("", 58779))
            Euler_Buckling_Load(CrossSec.E, CrossSec.Iyy, Ly_Ex, Mat, report, TextDecoder.Decode("", 58451), TextDecoder.Decode("", 63727), TextDecoder.Decode("", 57476), TextDecoder.Decode("", 58779))

            ' Lamda1 depends only on E and Fy, so it is computed once and shared by both axis
            ' slenderness calls.
            Lamda1 = EC7_Compression_FlexuralBuckling_Lamda1(CrossSec.E, Fy, Mat, report)
            Bx = EC7_Compression_Bucling_LamdaDash(CrossSec.A, Lx_Ex, CrossSec.rX, Lamda1, Mat, report, TextDecoder.Decode("", 58086))
            By = EC7_Compression_Bucling_LamdaDash(CrossSec.A, Ly_Ex, CrossSec.rY, Lamda1, Mat, report, TextDecoder.Decode("", 59263))
            ' The slendernesses are copied out through ByRef before the PHI and reduction steps,
            ' so callers get them even though only the factors enter NbRd.
            Lamda_DashX = Bx
            Lamda_DashY = By

            PHI_Bx = EC7_Compression_Buckling_PHIfactor(phi_x, Bx, report, TextDecoder.Decode("", 58086))
            PHI_By = EC7_Compression_Buckling_PHIfactor(phi_y, By, report, TextDecoder.Decode("", 59263))

            xfactor = EC7_Compression_Bucling_Xfactor(PHI_Bx, Bx, report, TextDecoder.Decode("", 59989))
            ' The cap keeps the reduction factor from exceeding GetDouble(9), whatever the helper
            ' returns at very low slenderness.
            xfactor = Math.Min(xfactor, BinaryResources.GetDouble(9))
            yfactor = EC7_Compression_Bucling_Xfactor(PHI_By, By, report, TextDecoder.Decode("", 61096))
            yfactor = Math.Min(yfactor, BinaryResources.GetDouble(9))

            ' Resistance per axis: factor × area × Fy, converted by Mat.Ratio and divided by
            ' gamma_M0. A zero gamma_M0 gives an infinite value.
            NbRdX = xfactor * CrossSec.A * Fy * Mat.Ratio / gamma_M0
            NbRdY = yfactor * CrossSec.A * Fy * Mat.Ratio / gamma_M0

            ' Each axis gets one fraction line showing the rounded product factor·A, Fy and
            ' gamma_M0 next to the result, rounded with the Mat precision settings.
            report.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 58779), TextDecoder.Decode("", 60912), TextDecoder.Decode("", 59582), TextDecoder.Decode("", 59989), "", TextDecoder.Decode("", 58654), TextDecoder.Decode("", 59049), "",
                                    GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 62382), "", Math.Round(NbRdX, Mat.Style), Mat.Material,
                                    Math.Round(xfactor * CrossSec.A, Mat.Precision), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9),
                                    Math.Round(Fy, Mat.Style), BinaryResources.GetDouble(9), Math.Round(gamma_M0, BinaryResources.GetInt(2)))

            report.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 58779), TextDecoder.Decode("", 61839), TextDecoder.Decode("", 59582), TextDecoder.Decode("", 61096), "", TextDecoder.Decode("", 58654), TextDecoder.Decode("", 59049), "",
                                    GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 62382), "", Math.Round(NbRdY, Mat.Style), Mat.Material,
                                    Math.Round(yfactor * CrossSec.A, Mat.Precision), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9),
                                    Math.Round(Fy, Mat.Style), BinaryResources.GetDouble(9), Math.Round(gamma_M0, BinaryResources.GetInt(2)))

            ' The governing resistance is the smaller axis value. Both individual values stay
            ' available through NbRdX and NbRdY.
            BS5950_Design_CompressionBuckling_NbRd = Math.Min(NbRdX, NbRdY)
        End Function
        ''' <summary>
        ''' Equivalent slenderness for lateral-torsional checks. The base ratio Leff/(rY·Span) is
        ''' multiplied by a shape-specific factor and by kfc, which is GetDouble(9) up to curve
        ''' index GetInt(3) and mcrxxNew/Zxx above it. Type 0 and 3 use a factor built from D and k;
        ''' Type 2 and GetInt(21) use one built from Iyy/Ixx, J, Sxx and A. Any other Type returns
        ''' 0.
        ''' </summary>
        Private Function BS5950_LamdaLT(ByRef CrossSection As SteelBeamXml.SteelBeamSection, ByRef Leff As Double, ByRef Des_Para As ProjectInfoHelper.ProjectInfo2, ByRef iBucklingCurve As Integer, ByRef mcrxxNew As Double) As Double
            Dim lamda_LT As Double
            Dim Alpha_LT As Double = BinaryResources.GetDouble(247)
            Dim phi_LT As Double
            Dim DinhNgha2_v_A As Double
            ' Des_Para.Span converts Leff into the same units as rY. A zero rY or Span makes the
            ' ratio infinite.
            DinhNgha2_v_A = Leff / (CrossSection.rY * Des_Para.Span)

            Dim kfc As Double
            ' Above curve index GetInt(3), kfc brings in the supplied moment through mcrxxNew/Zxx.
            ' At or below it, kfc is neutral.
            If iBucklingCurve <= BinaryResources.GetInt(3) Then
                kfc = BinaryResources.GetDouble(9)
            Else
                kfc = mcrxxNew / CrossSection.Zxx
            End If
            DinhNgha2_v_A = Leff / (CrossSection.rY * Des_Para.Span)
            Dim eta As Double
            Select Case CrossSection.Type
                Case 0, 3
                    ' eta depends only on D and k. If D equals GetDouble(11)·k, the division fails
                    ' to an infinite or NaN value.
                    eta = CrossSection.D / (CrossSection.D - BinaryResources.GetDouble(11) * CrossSection.k)
                    ' phi_LT reduces as the ratio of the base slenderness to eta grows, through
                    ' the resource coefficient at 69 and the resource powers.
                    phi_LT = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(69) * (DinhNgha2_v_A / eta) ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(1)
                    lamda_LT = Alpha_LT * phi_LT * DinhNgha2_v_A * Math.Sqrt(kfc)
                Case 2, BinaryResources.GetInt(21)
                    Dim u As Double
                    ' K1K2 combines the stiffness ratio Iyy/Ixx with J/(constant·Ixx). u folds it
                    ' together with Sxx, A and J, and the result enters lamda_LT under the power
                    ' GetDouble(17), scaled by the index-138 constant.
                    Dim K1K2 As Double = (BinaryResources.GetDouble(9) - CrossSection.Iyy / CrossSection.Ixx) * (BinaryResources.GetDouble(9) - CrossSection.J / (BinaryResources.GetDouble(104) * CrossSection.Ixx))
                    u = ((CrossSection.Sxx ^ BinaryResources.GetDouble(11)) * K1K2 / (CrossSection.A * CrossSection.J)) ^ BinaryResources.GetDouble(17)
                    lamda_LT = BinaryResources.GetDouble(138) * (u * DinhNgha2_v_A * kfc) ^ BinaryResources.GetDouble(17)
            End Select

            ' For any Type not listed, lamda_LT keeps its initial 0, so callers comparing it with
            ' a limit see the lowest slenderness.
            BS5950_LamdaLT = lamda_LT
        End Function
        ''' <summary>
        ''' Limiting slenderness as a curve of one input. The first argument is first rescaled by
        ''' the ratio of the d entries at GetInt(0) and at iBucklingCurve − GetInt(0) unless
        ''' iBucklingCurve equals GetInt(3). BS5950_Mbx_Buckling passes fy and the unit system here.
        ''' </summary>
        Private Function BS5950_LamdaL0(ByRef Lamda As Double, ByRef iBucklingCurve As Integer) As Double

            Dim LamdaLT = Lamda
            If iBucklingCurve <> BinaryResources.GetInt(3) Then
                ' This rescaling mirrors the Tflimitation scaling in BS5950_ReturnBucklingCurve
                ' but uses the d column. The second argument must keep the table index in range.
                LamdaLT *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(iBucklingCurve - BinaryResources.GetInt(0)).d
            End If
            Dim lamda_LT = LamdaLT
            ' The limit is a sum of resource-held powers of the scaled value, each with its own
            ' resource coefficient, plus a constant term. The signs alternate as written.
            BS5950_LamdaL0 = BinaryResources.GetDouble(1050) * (lamda_LT ^ BinaryResources.GetDouble(60)) + BinaryResources.GetDouble(1051) * (lamda_LT ^ BinaryResources.GetDouble(15)) - BinaryResources.GetDouble(1052) * (lamda_LT ^ BinaryResources.GetDouble(43)) + BinaryResources.GetDouble(1053) * (lamda_LT ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(1054) * lamda_LT + BinaryResources.GetDouble(1055)

        End Function
        ''' <summary>
        ''' Reduced strength for a given slenderness. Fy selects one of fifteen coefficient sets,
        ''' and each set is a sum of resource-held powers of Lamda. An Fy matching no key returns Fy
        ''' itself, and the final Min ensures the result never exceeds Fy.
        ''' </summary>
        Private Function BS5950_Return_Fy_from_Lamda(ByRef Fy As Double, ByRef Lamda As Double) As Double
            BS5950_Return_Fy_from_Lamda = Fy

            Dim y As Double = Lamda
            ' Select Case compares the Double Fy for exact equality with each key, top to bottom.
            ' An Fy that differs from a key only by rounding falls through to the default. If two
            ' keys were equal, the first one would win.
            Select Case Fy
                Case BinaryResources.GetDouble(1017)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1056) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1057) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1058) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1059) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1060) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1061) * y + BinaryResources.GetDouble(1062)
                Case BinaryResources.GetDouble(1063)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1064) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1065) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1066) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1067) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1068) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1069) * y + BinaryResources.GetDouble(1070)
                Case BinaryResources.GetDouble(669)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1071) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1072) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1073) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1074) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1075) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1076) * y + BinaryResources.GetDouble(1077)
                Case BinaryResources.GetDouble(1078)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1079) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1080) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1081) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1082) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1083) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1084) * y + BinaryResources.GetDouble(1085)
                Case BinaryResources.GetDouble(1045)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1086) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1087) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1088) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1089) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1090) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1091) * y + BinaryResources.GetDouble(1092)
                Case BinaryResources.GetDouble(1093)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1094) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1095) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1096) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1097) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1098) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1099) * y + BinaryResources.GetDouble(1100)
                Case BinaryResources.GetDouble(1101)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1102) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1103) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1104) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1105) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1106) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1107) * y + BinaryResources.GetDouble(1108)
                Case BinaryResources.GetDouble(1109)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1110) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1111) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1112) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1113) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1114) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1115) * y + BinaryResources.GetDouble(1116)
                Case BinaryResources.GetDouble(1117)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1118) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1119) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1120) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1121) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1122) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1123) * y + BinaryResources.GetDouble(1124)
                Case BinaryResources.GetDouble(1125)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1126) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1127) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1128) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1129) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1130) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1131) * y + BinaryResources.GetDouble(1132)
                Case BinaryResources.GetDouble(674)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1133) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1134) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1135) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1136) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1137) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1138) * y + BinaryResources.GetDouble(1139)
                Case BinaryResources.GetDouble(1140)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1141) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1142) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1143) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1144) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1145) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1146) * y + BinaryResources.GetDouble(1147)
                Case BinaryResources.GetDouble(1148)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1149) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1150) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1151) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1152) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1153) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1154) * y + BinaryResources.GetDouble(1155)
                Case BinaryResources.GetDouble(1156)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1157) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1158) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1159) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1160) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1161) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1162) * y + BinaryResources.GetDouble(1163)
                Case BinaryResources.GetDouble(1164)
                    BS5950_Return_Fy_from_Lamda = BinaryResources.GetDouble(1165) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1166) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1167) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1168) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1169) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1170) * y + BinaryResources.GetDouble(1171)
            End Select

            ' This cap applies to every branch, so the curve fit cannot report a strength above
            ' the input Fy, even at low slenderness.
            BS5950_Return_Fy_from_Lamda = Math.Min(Fy, BS5950_Return_Fy_from_Lamda)
        End Function
        ''' <summary>
        ''' Compressive strength from slenderness b. For Type up to GetInt(2), b goes straight to
        ''' BS5950_Return_pc. For Type equal to GetInt(15), b is first scaled by √(Fy/A). The pc
        ''' found is multiplied by Fy and Mat.Ratio. Any other Type returns 0. report is accepted
        ''' but not written here.
        ''' </summary>
        Public Function BS5950_Pc_Force_BasicEquation(ByRef CrossSection As SteelBeamXml.SteelBeamSection, ByRef b As Double, ByRef Fy As Double, ByRef C1 As Double, ByRef Type As Integer, ByRef iBucklingcurve As Integer, ByRef Mat As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double
            BS5950_Pc_Force_BasicEquation = 0
            Dim pc As Double
            If Type <= BinaryResources.GetInt(2) Then
                pc = BS5950_Return_pc(b, C1, iBucklingcurve, Mat)
                BS5950_Pc_Force_BasicEquation = Fy * pc * Mat.Ratio

            ElseIf Type = BinaryResources.GetInt(15) Then
                ' The scaling uses the section area and Fy. A zero area gives an infinite value,
                ' and a negative Fy/A gives NaN from Sqrt.
                Dim b1 As Double
                b1 = b * Math.Sqrt(Fy / CrossSection.A)
                pc = BS5950_Return_pc(b1, C1, iBucklingcurve, Mat)
                BS5950_Pc_Force_BasicEquation = Fy * pc * Mat.Ratio

            End If

        End Function
        ''' <summary>
        ''' Slenderness about each axis is effective length × Mat.Scale / radius of gyration, each
        ''' run through BS5950_Pc_Force_BasicEquation with its own curve index. Both results go out
        ''' through pcx and pcy, and the smaller one is returned. C1, Type and Fy are shared by both
        ''' axes.
        ''' </summary>
        Public Function BS5950_Pc_Force(ByRef CrossSection As SteelBeamXml.SteelBeamSection, ByRef Fy As Double, ByRef C1 As Double, ByRef Type As Integer, ByRef iBucklingcurveX As Integer, ByRef iBucklingcurveY As Integer, ByRef Mat As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef Member As SteelBeamXml.BeamCheckData, ByRef pcx As Double, ByRef pcy As Double) As Double
            Dim bx As Double
            Dim by As Double
            ' Example: Lx 4, Kx 1, a Mat.Scale of 1000 and rX 100 give bx = 4 × 1 × 1000 / 100 =
            ' 40. Mat.Scale must bring the lengths into the units of rX.
            bx = Member.Lx * Member.Kx * Mat.Scale / CrossSection.rX
            by = Member.Ly * Member.Ky * Mat.Scale / CrossSection.rY
            pcx = BS5950_Pc_Force_BasicEquation(CrossSection, bx, Fy, C1, Type, iBucklingcurveX, Mat, report)
            pcy = BS5950_Pc_Force_BasicEquation(CrossSection, by, Fy, C1, Type, iBucklingcurveY, Mat, report)
            ' The governing strength is the lower axis value. Because a Type outside both branches
            ' gives 0 for each axis, this then returns 0 as well.
            BS5950_Pc_Force = Math.Min(pcx, pcy)
        End Function
        ''' <summary>
        ''' Same structure as BS5950_Return_Fy_from_Lamda, with the same fifteen Fy keys and
        ''' exact-match rule, but its own coefficient block from index 1172 onward. An unmatched Fy
        ''' returns Fy, and the result is capped at Fy.
        ''' </summary>
        Private Function BS5950_Return_pc_from_Lamda_Curve_A(ByRef Fy As Double, ByRef Lamda As Double) As Double
            BS5950_Return_pc_from_Lamda_Curve_A = Fy

            Dim y As Double = Lamda
            Select Case Fy
                Case BinaryResources.GetDouble(1017)
                    ' In the first two keyed cases the second power term is subtracted, while
                    ' every later case adds it. This sign pattern is part of each fit and must
                    ' stay as it is.
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1172) * (y ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(1173) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1174) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1175) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1176) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1177) * y + BinaryResources.GetDouble(1178)
                Case BinaryResources.GetDouble(1063)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1179) * (y ^ BinaryResources.GetDouble(92)) - BinaryResources.GetDouble(1180) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1181) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1182) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1183) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1184) * y + BinaryResources.GetDouble(1185)
                Case BinaryResources.GetDouble(669)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1186) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1187) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1188) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1189) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1190) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1191) * y + BinaryResources.GetDouble(1192)
                Case BinaryResources.GetDouble(1078)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1193) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1194) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1195) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1196) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1197) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1198) * y + BinaryResources.GetDouble(1199)
                Case BinaryResources.GetDouble(1045)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1200) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1201) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1202) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1203) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1204) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1205) * y + BinaryResources.GetDouble(1206)
                Case BinaryResources.GetDouble(1093)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1207) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1208) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1209) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1210) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1211) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1212) * y + BinaryResources.GetDouble(1213)
                Case BinaryResources.GetDouble(1101)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1214) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1215) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1216) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1217) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1218) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1219) * y + BinaryResources.GetDouble(1220)
                Case BinaryResources.GetDouble(1109)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1221) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1222) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1223) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1224) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1225) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1226) * y + BinaryResources.GetDouble(1227)
                Case BinaryResources.GetDouble(1117)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1228) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1229) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1230) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1231) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1232) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1233) * y + BinaryResources.GetDouble(1234)
                Case BinaryResources.GetDouble(1125)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1235) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1236) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1237) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1238) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1239) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1240) * y + BinaryResources.GetDouble(1241)
                Case BinaryResources.GetDouble(674)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1242) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1243) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1244) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1245) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1246) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1247) * y + BinaryResources.GetDouble(1248)
                Case BinaryResources.GetDouble(1140)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1249) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1250) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1251) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1252) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1253) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1254) * y + BinaryResources.GetDouble(1255)
                Case BinaryResources.GetDouble(1148)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1256) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1257) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1258) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1259) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1260) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1261) * y + BinaryResources.GetDouble(1262)
                Case BinaryResources.GetDouble(1156)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1263) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1264) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1265) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1266) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1267) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1268) * y + BinaryResources.GetDouble(1269)
                Case BinaryResources.GetDouble(1164)
                    BS5950_Return_pc_from_Lamda_Curve_A = BinaryResources.GetDouble(1270) * (y ^ BinaryResources.GetDouble(92)) + BinaryResources.GetDouble(1271) * (y ^ BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(1272) * (y ^ BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(1273) * (y ^ BinaryResources.GetDouble(43)) - BinaryResources.GetDouble(1274) * (y ^ BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(1275) * y + BinaryResources.GetDouble(1276)
            End Select

            ' As in the strength curve, the Min stops the fit from exceeding Fy, so low
            ' slenderness cannot raise the value above the input.
            BS5950_Return_pc_from_Lamda_Curve_A = Math.Min(Fy, BS5950_Return_pc_from_Lamda_Curve_A)
        End Function

    End Class
End Module
