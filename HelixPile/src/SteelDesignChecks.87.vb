Imports System.Math
Partial Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' This calculates the buckling resistance of an axial compressed members
        ''' </summary>
        Private Function HK2021_Design_CompressionBuckling_NbRd(ByRef rstrSection As SteelBeamXml.SteelBeamSection, ByRef strBMStar As SteelBeamXml.BeamCheckData, ByRef d_LenBR As Double, ByRef d_EffLenFactor_k As Double, ByRef seedM As ProjectInfoHelper.ProjectInfo2, ByRef ds As Double,
                                       ByRef dNbRdX As Double, ByRef dNbRdY As Double, ByRef d_Lamda_0 As Double, ByRef d_Lamda_T As Double, ByRef d_ChiX As Double, ByRef d_ChiY As Double,
              ByRef fyM As FormulaFormatting.FractionBuilder, ByRef bIgnoreTFlangBuckling As Boolean, ByRef bIgnoreWebBuckling As Boolean) As Double
            ' Computes axial compression and lateral buckling quantities for steel members and
            ' writes each step into the FractionBuilder fyM.
            ' HK2021_Design_CompressionBuckling_NbRd runs per axis from buckling curve to
            ' imperfection factor, then slenderness, reduction factor and resistance, and returns
            ' the smaller axis resistance. HK2021_Pc_Force instead forms slenderness as
            ' L·K·Scale/r and calls HK_CompressiveBucklingStrenthPC. For types 1 and 2 it caps the
            ' X value with HK_bendingBucklingStrength, and it hands type 3 to BS5950_Pc_Force.
            ' HK2021_LamdaLT, HK2021_LamdaL0 and HK2021_Return_Fy_from_Lamda evaluate closed
            ' formulas whose coefficients come from BinaryResources. Per-axis values are returned
            ' through ByRef parameters alongside the function result.
            Dim dNcr As Double
            Dim dLamda0 As Double
            Dim dLamda1 As Double

            ' Both axes use HK2021_ReturnBucklingCurve. d_EffLenFactor_k goes in the fy position,
            ' bIgnoreTFlangBuckling in the Is_F_Curve position and bIgnoreWebBuckling in the
            ' IsTubeSection position.
            Dim i_bucklingCurve_a0_a_b_c_d_Type_x As Integer = HK2021_ReturnBucklingCurve(rstrSection, d_EffLenFactor_k,
                                                                                       BinaryResources.GetInt(1) <> 0, seedM, fyM, bIgnoreTFlangBuckling, bIgnoreWebBuckling)

            ' This call differs from the X call only in the rolled/welded flag (GetInt(0) <> 0
            ' versus GetInt(1) <> 0). For type 0 sections the two axes can therefore land on
            ' different curves.
            Dim i_bucklingCurve_a0_a_b_c_d_Type_y As Integer = HK2021_ReturnBucklingCurve(rstrSection, d_EffLenFactor_k,
                                                                                       BinaryResources.GetInt(0) <> 0, seedM, fyM, bIgnoreTFlangBuckling, bIgnoreWebBuckling)
            ' The curve index is turned into an imperfection factor, which is shown rounded to
            ' GetInt(2) places but passed on unrounded.
            Dim d_x As Double = EC7_ReturnImperfectionFactor_Alpha(i_bucklingCurve_a0_a_b_c_d_Type_x)
            fyM.Add_SimpleEqual(TextDecoder.Decode("", 59099) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58096), Math.Round(d_x, BinaryResources.GetInt(2)), "")

            Dim d_y As Double = EC7_ReturnImperfectionFactor_Alpha(i_bucklingCurve_a0_a_b_c_d_Type_y)
            fyM.Add_SimpleEqual(TextDecoder.Decode("", 57732) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 61747), Math.Round(d_y, BinaryResources.GetInt(2)), "")
            '(b) Euler load
            Dim dLE_X As Double = strBMStar.Lx * strBMStar.Kx
            ' The effective lengths are member length times effective-length factor from
            ' strBMStar, per axis. They feed both the Euler load lines and the slenderness calls.
            Dim dLE_Y As Double = strBMStar.Ly * strBMStar.Ky

            Euler_Buckling_Load(rstrSection.E, rstrSection.Ixx, dLE_X, seedM, fyM, TextDecoder.Decode("", 59962), TextDecoder.Decode("", 60731), TextDecoder.Decode("", 57723), TextDecoder.Decode("", 62325))
            Euler_Buckling_Load(rstrSection.E, rstrSection.Iyy, dLE_Y, seedM, fyM, TextDecoder.Decode("", 63101), TextDecoder.Decode("", 61747), TextDecoder.Decode("", 58559), TextDecoder.Decode("", 62325))
            ' dNcr depends only on E and d_EffLenFactor_k, so one value serves both axis
            ' slenderness calculations.
            dNcr = EC7_Compression_FlexuralBuckling_Lamda1(rstrSection.E, d_EffLenFactor_k, seedM, fyM)

            '(c) Non-dimensional slenderness
            dLamda0 = EC7_Compression_Bucling_LamdaDash(rstrSection.A, dLE_X, rstrSection.rX, dNcr, seedM, fyM, TextDecoder.Decode("", 59765))
            dLamda1 = EC7_Compression_Bucling_LamdaDash(rstrSection.A, dLE_Y, rstrSection.rY, dNcr, seedM, fyM, TextDecoder.Decode("", 59719))
            ' The slenderness values are copied out by reference for callers that report or reuse
            ' them.
            d_Lamda_0 = dLamda0
            d_Lamda_T = dLamda1

            '(d) Reduction factor
            Dim dFy_X As Double = EC7_Compression_Buckling_PHIfactor(d_x, dLamda0, fyM, TextDecoder.Decode("", 59765))
            Dim dFy_Y As Double = EC7_Compression_Buckling_PHIfactor(d_y, dLamda1, fyM, TextDecoder.Decode("", 59719))

            d_ChiX = EC7_Compression_Bucling_Xfactor(dFy_X, dLamda0, fyM, TextDecoder.Decode("", 62492))
            ' Each reduction factor is capped from above at the GetDouble(9) constant before it
            ' scales the resistance.
            d_ChiX = Min(d_ChiX, BinaryResources.GetDouble(9))
            d_ChiY = EC7_Compression_Bucling_Xfactor(dFy_Y, dLamda1, fyM, TextDecoder.Decode("", 59989))
            d_ChiY = Min(d_ChiY, BinaryResources.GetDouble(9))
            '(e) buckling resistance
            dNbRdX = d_ChiX * rstrSection.A * d_EffLenFactor_k * seedM.Ratio / ds
            dNbRdY = d_ChiY * rstrSection.A * d_EffLenFactor_k * seedM.Ratio / ds

            ' The report shows Chi·A rounded to seedM.Precision and the resistance rounded to
            ' seedM.Style, with seedM.Material as the unit text.
            fyM.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 62325), TextDecoder.Decode("", 58442), TextDecoder.Decode("", 57736), TextDecoder.Decode("", 62492), "", TextDecoder.Decode("", 60037), TextDecoder.Decode("", 58096), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 63722), "", Math.Round(dNbRdX, seedM.Style), seedM.Material,
                                             Math.Round(d_ChiX * rstrSection.A, seedM.Precision),
                                             BinaryResources.GetDouble(9),
                                             BinaryResources.GetDouble(9),
                                             Math.Round(d_EffLenFactor_k, seedM.Style),
                                             BinaryResources.GetDouble(9),
                                             Math.Round(ds, BinaryResources.GetInt(2)))
            fyM.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 62325), TextDecoder.Decode("", 59974), TextDecoder.Decode("", 57736), TextDecoder.Decode("", 59989), "", TextDecoder.Decode("", 60037), TextDecoder.Decode("", 58096), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 63722), "", Math.Round(dNbRdY, seedM.Style), seedM.Material,
                                             Math.Round(d_ChiY * rstrSection.A, seedM.Precision),
                                             BinaryResources.GetDouble(9),
                                             BinaryResources.GetDouble(9),
                                             Math.Round(d_EffLenFactor_k, seedM.Style),
                                             BinaryResources.GetDouble(9),
                                             Math.Round(ds, BinaryResources.GetInt(2)))
            'get the smallest capacity of the 2 buckling curves.
            Return Min(dNbRdX, dNbRdY)

        End Function

        ''' <summary>
        ''' Returns a lateral-torsional slenderness for section types 0, 2 and 3. For type 1 or any
        ''' other type no branch assigns the result, so the Double default of 0 is returned.
        ''' TorF_st_or_Welded chooses whether the modulus ratio dWif is the GetDouble(9) constant or
        ''' dZxx_st/Zxx.
        ''' </summary>
        Private Function HK2021_LamdaLT(ByRef rstrSection As SteelBeamXml.SteelBeamSection, ByRef dLEi As Double, ByRef strData As ProjectInfoHelper.ProjectInfo2, ByRef TorF_st_or_Welded As Integer, ByRef dZxx_st As Double) As Double
            Dim d_Lamda1 As Double = BinaryResources.GetDouble(247)
            Dim dLamdaLT As Double
            ' rstrSection.rY·strData.Span must be nonzero, because dLEi is divided by their
            ' product.
            Dim dLamda1 As Double = dLEi / (rstrSection.rY * strData.Span)
            Dim dWif As Double

            If TorF_st_or_Welded <= BinaryResources.GetInt(3) Then

                dWif = BinaryResources.GetDouble(9)
            Else

                ' Above the GetInt(3) threshold, the supplied modulus is taken relative to the
                ' section's Zxx, so Zxx must be nonzero on this branch.
                dWif = dZxx_st / rstrSection.Zxx

            End If

            dLamda1 = dLEi / (rstrSection.rY * strData.Span)

            Select Case rstrSection.Type
                Case 0, 3
                    ' This ratio compares the full depth D with D reduced by a multiple of k, and
                    ' it scales dLamda1 inside the bracket below. D − c·k must therefore be
                    ' nonzero.
                    Dim dhcc_tw As Double = rstrSection.D / (rstrSection.D - BinaryResources.GetDouble(11) * rstrSection.k)
                    dLamdaLT = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(69) * (dLamda1 / dhcc_tw) ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(1)
                    HK2021_LamdaLT = d_Lamda1 * dLamdaLT * dLamda1 * Sqrt(dWif)

                Case 2
                    Dim dN As Double
                    Dim dFactor As Double = (BinaryResources.GetDouble(9) - rstrSection.Iyy / rstrSection.Ixx) * (BinaryResources.GetDouble(9) - rstrSection.J / (BinaryResources.GetDouble(104) * rstrSection.Ixx))
                    ' The bracketed value is raised to the GetDouble(17) power. If dFactor is
                    ' negative and that power is not a whole number, ^ yields NaN.
                    dN = (rstrSection.Sxx ^ BinaryResources.GetDouble(11) * dFactor / (rstrSection.A * rstrSection.J)) ^ BinaryResources.GetDouble(17)
                    HK2021_LamdaLT = BinaryResources.GetDouble(138) * (dN * dLamda1 * dWif) ^ BinaryResources.GetDouble(17)
            End Select
        End Function

        ''' <summary>
        ''' Scales dLamda0 into the GetInt(3) unit system, using the MaterialTable d ratio in the
        ''' same way HK2021_ReturnBucklingCurve scales thickness limits. It then evaluates a
        ''' polynomial in the scaled value. Torf_Strong_Weak_Axis serves only as the unit-system
        ''' index.
        ''' </summary>
        Private Function HK2021_LamdaL0(ByRef dLamda0 As Double, ByRef Torf_Strong_Weak_Axis As Integer) As Double
            Dim dLamda0_All As Double = dLamda0

            If Torf_Strong_Weak_Axis <> BinaryResources.GetInt(3) Then

                dLamda0_All = dLamda0_All * (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(Torf_Strong_Weak_Axis - BinaryResources.GetInt(0)).d)

            End If

            Return BinaryResources.GetDouble(1050) * dLamda0_All ^ BinaryResources.GetDouble(60) + BinaryResources.GetDouble(1051) * dLamda0_All ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(1052) * dLamda0_All ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(1053) * dLamda0_All ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(1054) * dLamda0_All + BinaryResources.GetDouble(1055)
        End Function

        ''' <summary>
        ''' Maps a slenderness to a strength using the polynomial selected by dFy, with coefficients
        ''' and powers all taken from BinaryResources. The final Min ensures the result never
        ''' exceeds dFy.
        ''' </summary>
        Private Function HK2021_Return_Fy_from_Lamda(ByRef dFy As Double, ByRef dLamda_f As Double) As Double

            HK2021_Return_Fy_from_Lamda = dFy

            ' Select Case compares Doubles for exact equality. A dFy that differs from a listed
            ' value even by rounding, for example after a unit conversion, matches no Case and
            ' keeps the initial dFy.
            Select Case dFy
                Case BinaryResources.GetDouble(1017)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1056) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1057) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1058) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1059) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1060) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1061) * dLamda_f + BinaryResources.GetDouble(1062)
                Case BinaryResources.GetDouble(1063)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1064) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1065) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1066) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1067) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1068) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1069) * dLamda_f + BinaryResources.GetDouble(1070)
                Case BinaryResources.GetDouble(669)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1071) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1072) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1073) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1074) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1075) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1076) * dLamda_f + BinaryResources.GetDouble(1077)
                Case BinaryResources.GetDouble(1078)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1079) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1080) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1081) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1082) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1083) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1084) * dLamda_f + BinaryResources.GetDouble(1085)
                Case BinaryResources.GetDouble(1045)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1086) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1087) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1088) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1089) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1090) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1091) * dLamda_f + BinaryResources.GetDouble(1092)
                Case BinaryResources.GetDouble(1093)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1094) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1095) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1096) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1097) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1098) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1099) * dLamda_f + BinaryResources.GetDouble(1100)
                Case BinaryResources.GetDouble(1101)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1102) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1103) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1104) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1105) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1106) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1107) * dLamda_f + BinaryResources.GetDouble(1108)
                Case BinaryResources.GetDouble(1109)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1110) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1111) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1112) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1113) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1114) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1115) * dLamda_f + BinaryResources.GetDouble(1116)
                Case BinaryResources.GetDouble(1117)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1118) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1119) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1120) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1121) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1122) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1123) * dLamda_f + BinaryResources.GetDouble(1124)
                Case BinaryResources.GetDouble(1125)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1126) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1127) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1128) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1129) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1130) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1131) * dLamda_f + BinaryResources.GetDouble(1132)
                Case BinaryResources.GetDouble(674)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1133) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1134) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1135) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1136) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1137) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1138) * dLamda_f + BinaryResources.GetDouble(1139)
                Case BinaryResources.GetDouble(1140)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1141) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1142) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1143) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1144) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1145) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1146) * dLamda_f + BinaryResources.GetDouble(1147)
                Case BinaryResources.GetDouble(1148)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1149) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1150) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1151) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1152) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1153) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1154) * dLamda_f + BinaryResources.GetDouble(1155)
                Case BinaryResources.GetDouble(1156)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1157) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1158) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1159) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1160) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1161) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1162) * dLamda_f + BinaryResources.GetDouble(1163)
                Case BinaryResources.GetDouble(1164)
                    HK2021_Return_Fy_from_Lamda = BinaryResources.GetDouble(1165) * dLamda_f ^ BinaryResources.GetDouble(92) + BinaryResources.GetDouble(1166) * dLamda_f ^ BinaryResources.GetDouble(60) - BinaryResources.GetDouble(1167) * dLamda_f ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(1168) * dLamda_f ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(1169) * dLamda_f ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(1170) * dLamda_f + BinaryResources.GetDouble(1171)
            End Select
            ' For example, with dFy = 250, a polynomial value of 200 is returned as 200 and a
            ' value of 300 is capped to 250.
            HK2021_Return_Fy_from_Lamda = Min(dFy, HK2021_Return_Fy_from_Lamda)

        End Function

        ''' <summary>
        ''' Returns the smaller axis compressive capacity and stores the per-axis values in dPc_X
        ''' and dPc_Y. Each axis value is A times the strength from HK_CompressiveBucklingStrenthPC
        ''' times seedM.Ratio. For types 1 and 2 the X value is also capped by
        ''' HK_bendingBucklingStrength, and type 3 is passed on to BS5950_Pc_Force.
        ''' </summary>
        Public Function HK2021_Pc_Force(ByRef rstrSection As SteelBeamXml.SteelBeamSection, ByRef dFy As Double, ByRef ds As Double, ByRef i_Torf_fy_DR_issue As Integer, ByRef i_Torf_SE_Issue As Integer, ByRef TorfLrstarIsRecrtoing1_Braced_2_SWAY As Integer, ByRef seedM As ProjectInfoHelper.ProjectInfo2, ByRef fyM As FormulaFormatting.FractionBuilder, ByRef strBMStar As SteelBeamXml.BeamCheckData,
  ByRef dPc_X As Double, ByRef dPc_Y As Double, ByRef dLe_Y As Double, ByRef d_LTB_factor_for_fbc As Double) As Double
            Dim dPc As Double

            ' Axis X is the strong axis and axis Y is the weak axis
            Dim Lambda_strong As Double = strBMStar.Lx * strBMStar.Kx * seedM.Scale / rstrSection.rX
            ' For example, Ly = 3, Ky = 1, Scale = 1000 and rY = 30 give 3·1·1000/30 = 100.
            Dim Lambda_Weak As Double = strBMStar.Ly * strBMStar.Ky * seedM.Scale / rstrSection.rY

            fyM.Add_FractionTwoByOne(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62192), TextDecoder.Decode("", 59449), TextDecoder.Decode("", 62192), "", TextDecoder.Decode("", 62979), TextDecoder.Decode("", 62192), "",
                                         TextDecoder.Decode("", 63509), TextDecoder.Decode("", 62192), "", Math.Round(Lambda_strong, BinaryResources.GetInt(2)), "")
            fyM.Add_FractionTwoByOne(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 62448), TextDecoder.Decode("", 59449), TextDecoder.Decode("", 62448), "", TextDecoder.Decode("", 62979), TextDecoder.Decode("", 62448), "",
                                             TextDecoder.Decode("", 63509), TextDecoder.Decode("", 62448), "", Math.Round(Lambda_Weak, BinaryResources.GetInt(2)), "")

            ' Both axes pass dLe_Y as the second argument. Only the axis flag (GetInt(1) <> 0
            ' versus GetInt(0) <> 0) and the slenderness differ between the two calls.
            dPc_X = rstrSection.A * HK_CompressiveBucklingStrenthPC(rstrSection, dLe_Y, ds, seedM, BinaryResources.GetInt(1) <> 0, fyM, Lambda_strong) * seedM.Ratio
            fyM.Add_TwoParameterMultiply(TextDecoder.Decode("", 58133), TextDecoder.Decode("", 58017), TextDecoder.Decode("", 58356), "", TextDecoder.Decode("", 61504), TextDecoder.Decode("", 58017), Math.Round(dPc_X, seedM.Style), seedM.Material)

            dPc_Y = rstrSection.A * HK_CompressiveBucklingStrenthPC(rstrSection, dLe_Y, ds, seedM, BinaryResources.GetInt(0) <> 0, fyM, Lambda_Weak) * seedM.Ratio

            fyM.Add_TwoParameterMultiply(TextDecoder.Decode("", 58133), TextDecoder.Decode("", 58318), TextDecoder.Decode("", 58356), "", TextDecoder.Decode("", 61504), TextDecoder.Decode("", 58318), Math.Round(dPc_Y, seedM.Style), seedM.Material)

            If rstrSection.Type = BinaryResources.GetInt(1) Or rstrSection.Type = BinaryResources.GetInt(2) Then      'CFRHS / CFCHS
                ' dLe_Y is passed in the position named dFy, and i_Torf_fy_DR_issue in the
                ' position named Torf_st_Buckling.
                Dim dMox As Double = HK_bendingBucklingStrength(rstrSection, dLe_Y, ds, seedM, rstrSection.IsWelded, fyM, strBMStar, i_Torf_fy_DR_issue, d_LTB_factor_for_fbc)
                dPc_X = Min(dMox, dPc_X)

                fyM.Add_TwoParameterMinComma(TextDecoder.Decode("", 58133), TextDecoder.Decode("", 58017), TextDecoder.Decode("", 58133), TextDecoder.Decode("", 62739), TextDecoder.Decode("", 58133), TextDecoder.Decode("", 58017), Math.Round(dPc_X, seedM.Style), seedM.Material)
                ''Only dPc_X is limited by the bending buckling, no such limit is added for dPc_Y

            ElseIf rstrSection.Type = BinaryResources.GetInt(3) Then
                fyM.Add_SimpleText(TextDecoder.Decode("", 63300))

                ' dPc_X and dPc_Y are passed by reference, so whatever BS5950_Pc_Force leaves in
                ' them is what the minimum below uses.
                BS5950_Pc_Force(rstrSection, dFy, ds, i_Torf_fy_DR_issue, i_Torf_SE_Issue, TorfLrstarIsRecrtoing1_Braced_2_SWAY, seedM, fyM, strBMStar, dPc_X, dPc_Y)
            End If

            '' Use the smaller of the two axis capacities as Pc.
            dPc = Min(dPc_X, dPc_Y)

            ' The report line lists both axis values beside the governing minimum.
            fyM.Add_TwoParameterMinComma(TextDecoder.Decode("", 58133), TextDecoder.Decode("", 57981), TextDecoder.Decode("", 58133), TextDecoder.Decode("", 58017), TextDecoder.Decode("", 58133), TextDecoder.Decode("", 58318), Math.Round(dPc, seedM.Style), seedM.Material)

            Return dPc
        End Function


        ''' <summary>
        ''' Bending lateral buckling capacity reduction + axis bending capacity
        ''' </summary> 
        Public Function HK_bendingBucklingStrength(ByRef rstrSection As SteelBeamXml.SteelBeamSection, ByRef dFy As Double, ByRef ds As Double, ByRef seedM As ProjectInfoHelper.ProjectInfo2, isWelded As Boolean, ByRef fyM As FormulaFormatting.FractionBuilder, ByRef strBMStar As SteelBeamXml.BeamCheckData, ByRef Torf_st_Buckling As Integer, ByRef d_LTB_factor_for_fbc As Double) As Double
            ' Only types 1 and 2 are calculated here. Any other type returns the Double default of
            ' 0, and HK2021_Pc_Force calls this method only for types 1 and 2. The slenderness
            ' comes from HK_Lamda_Lt using strBMStar.Lb, which also receives d_LTB_factor_for_fbc
            ' by reference. The buckling stress then comes from HK_pbuckingStress8_1.
            If (rstrSection.Type = BinaryResources.GetInt(1) Or rstrSection.Type = BinaryResources.GetInt(2)) Then
                'Pbx =A·pbc 

                fyM.Add_SimpleText(TextDecoder.Decode("", 63467))

                Dim dLamda_LT As Double = HK_Lamda_Lt(rstrSection, strBMStar.Lb, seedM, Torf_st_Buckling, d_LTB_factor_for_fbc, fyM)
                ' The stress call takes rstrSection.IsWelded rather than the isWelded parameter.
                Dim dpbc As Double = HK_pbuckingStress8_1(dLamda_LT, dFy, ds, seedM, rstrSection.IsWelded, fyM)
                ' A·pbc·Ratio is returned unrounded. Only the report value is rounded, to
                ' seedM.Style.
                HK_bendingBucklingStrength = rstrSection.A * dpbc * seedM.Ratio

                fyM.Add_TwoParameterMultiply(TextDecoder.Decode("", 60311), TextDecoder.Decode("", 63047), TextDecoder.Decode("", 63345), "", TextDecoder.Decode("", 57577), TextDecoder.Decode("", 63012), Math.Round(HK_bendingBucklingStrength, seedM.Style), seedM.Material)
            End If
        End Function

    End Class
End Module
