Partial Module EarthPressure
    ' SoilLayer2.Model: 0 linear elastic, 1 the stress-dependent (exponential) model the users are
    ' offered for non-rock soils, 2 the other power-law model (the FE export writes 0 and 2 alike).
    Private Enum SoilModels
        ''' <summary>
        ''' SoilModel_ReturnE compares SoilLayer2.Model with these values. Hyperbolic and
        ''' RambergOsgood both give ElasticModulus·(Sig/Pref)^ModulusExponent there, and any other
        ''' Model value leaves the returned modulus at 0.
        ''' </summary>
        ElasticIsotropic = 0
        Hyperbolic = 1
        RambergOsgood = 2
    End Enum

#Region "SOils"

    ''' <summary>
    ''' Picks a divisor by SoilType: 97 for types 1 and 3, 2 for type 2. Type 4 and any other value
    ''' leave the estimate at 0. Example: SoilType 2 with a factor of 10 gives 5, which PL0 = 2
    ''' returns unchanged.
    ''' </summary>
    Public Function EstimatePLfromSPT(ByRef TotalCalibratingFactor_SPT_PL As Double, ByRef PL0 As Integer, ByVal SoilType As Integer) As Double
        Dim fqu As Double = 0
        Select Case SoilType
            Case 1 : fqu = TotalCalibratingFactor_SPT_PL / 97
            Case 2 : fqu = TotalCalibratingFactor_SPT_PL / 2
            Case 3 : fqu = TotalCalibratingFactor_SPT_PL / 97
            Case 4
        End Select
        Dim EnergyRatio As Double = 1
        ' PL0 is a 1-based index into MaterialTable. PL0 = 2 already points at MaterialTable(1),
        ' so skipping the scale equals a ratio of exactly 1; any other PL0 rescales by the Area
        ' ratio.
        If PL0 <> 2 Then
            EnergyRatio = UnitConversions.MaterialTable(1).Area / UnitConversions.MaterialTable(PL0 - 1).Area
            fqu *= EnergyRatio
        End If
        EstimatePLfromSPT = fqu
    End Function


    ''' <summary>
    ''' Computes atan((N60 / (27.883 + 3.989·Pa/σ3))^0.346), with σ3 = 1.3 in the reference unit
    ''' system. The result stays in radians when k0Known is True and is returned in degrees
    ''' otherwise. Example: N60 = 20, Pa = 1 and σ3 = 1.3 give a denominator of 30.95, a ratio of
    ''' 0.646, 0.860 after the power, and about 40.7°.
    ''' </summary>
    Public Function EstimateFrictionFromSPT_Ftc(ByRef N60 As Double, ByRef Pa As Double, ByRef s1 As ProjectInfoHelper.ProjectInfo2, ByRef k0Known As Boolean) As Double
        Const K0 As Double = 1.3
        Dim s3_v As Double = K0
        ' Unit system 2 maps to MaterialTable(1), the reference here, so its ratio would be 1.
        ' Every other system scales σ3 by the SectionModulus ratio.
        If s1.UnitSystem <> 2 Then
            s3_v *= (UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(s1.UnitSystem - 1).SectionModulus)
        End If
        Dim phi_trans As Double = (N60 / (27.883 + 3.989 * Pa / s3_v)) ^ 0.346

        phi_trans = Math.Atan(phi_trans)

        If k0Known = False Then
            phi_trans *= 180 / Math.PI
        End If

        EstimateFrictionFromSPT_Ftc = phi_trans
    End Function

    ''' <summary>
    ''' Returns the same value as the overload without bMy_Calcs and also appends the intermediate
    ''' ratio and the angle to the report. The report always shows degrees, even when the returned
    ''' value is in radians.
    ''' </summary>
    Public Function EstimateFrictionFromSPT_Ftc(ByRef N60 As Double, ByRef Pa As Double, ByRef s1 As ProjectInfoHelper.ProjectInfo2, ByRef k0Known As Boolean, ByRef bMy_Calcs As FormulaFormatting.FractionBuilder) As Double
        Const K0 As Double = 1.3
        Dim s3_v As Double = K0
        If s1.UnitSystem <> 2 Then
            s3_v *= (UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(s1.UnitSystem - 1).SectionModulus)
        End If
        Dim phi_trans As Double = (N60 / (27.883 + 3.989 * Pa / s3_v)) ^ 0.346

        bMy_Calcs.Add_FractionOneByTwo("ϕ", "=", "=", "(", "", ")" & GeometryHelpers.ConfigTextFour, "^", "", "σ'3" & CStr(Math.Round(s3_v, 3)), "", "", CStr(Math.Round(N60 / (27.883 + 3.989 * Pa / s3_v), 3)), "0.346")
        phi_trans = Math.Atan(phi_trans)
        bMy_Calcs.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextTwo, "tan-1", "(", "", "", "", "", "ϕ", "=", "=", "", ")", "", "", "", CStr(Math.Round(phi_trans * 180 / Math.PI, 2)), "°")
        If k0Known = False Then
            phi_trans *= 180 / Math.PI
        End If

        EstimateFrictionFromSPT_Ftc = phi_trans
    End Function

    ''' <summary>
    ''' Returns 28.75 + 31.01·log10(N60) in degrees, or in radians when k0Known is True. N60 = 10
    ''' gives 59.76°. An N60 of 0 or below makes Log10 return negative infinity or NaN.
    ''' </summary>
    Public Function EstimateFrictionFromSPT_KullhawyChen_2007(ByRef N60 As Double, ByRef k0Known As Boolean) As Double
        'For Non-Normalized Soils
        EstimateFrictionFromSPT_KullhawyChen_2007 = 28.75 + 31.01 * Math.Log10(N60)
        If k0Known Then
            EstimateFrictionFromSPT_KullhawyChen_2007 *= Math.PI / 180
        End If
    End Function

    ''' <summary>
    ''' Same value as the overload above. The logged value is in degrees, taken before the optional
    ''' radian conversion.
    ''' </summary>
    Public Function EstimateFrictionFromSPT_KullhawyChen_2007(ByRef N60 As Double, ByRef k0Known As Boolean, ByRef bMy_Calcs As FormulaFormatting.FractionBuilder) As Double
        'For Non-Normalized Soils
        EstimateFrictionFromSPT_KullhawyChen_2007 = 28.75 + 31.01 * Math.Log10(N60)
        bMy_Calcs.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextTwo, "", "ϕ =", "", "", "28.75 +", "", "31.01", "", "", "", "log10", "N60", "", "=", CStr(Math.Round(EstimateFrictionFromSPT_KullhawyChen_2007, 3)), "°")
        If k0Known Then
            EstimateFrictionFromSPT_KullhawyChen_2007 *= Math.PI / 180
        End If
    End Function

    ''' <summary>
    ''' Takes the arctangent of N60 / (27.883 + 3.989·CE/CB), raises that angle to 0.346, then
    ''' converts to degrees unless k0Known is True. Example: N60 = 20 and CE = CB = 1 give 0.628, an
    ''' arctangent of 0.560, 0.818 after the power, and about 46.9 after conversion.
    ''' </summary>
    Public Function EstimateFrictionFromSPT_Kullhawy_Mayne_1990(ByRef N60 As Double, ByRef k0Known As Boolean, ByRef CE As Double, ByRef bMy_Calcs As FormulaFormatting.FractionBuilder, ByRef CB As Double) As Double
        'For Non-Normalized Soils
        '63 < D < 115 mm: CB = 1.05 - 0.05D.  For a 65 mm borehole, CB = 1.0; and for 115 mm borehole, CB = 1.05.
        EstimateFrictionFromSPT_Kullhawy_Mayne_1990 = (Math.Atan(N60 / (27.883 + 3.989 * (CE / CB)))) ^ 0.346

        ' Denom and Frac only feed the report lines; the returned value is already computed above.
        Dim Denom As Double = 27.883 + 3.989 * (CE / CB)
        Dim Frac As Double = N60 / Denom

        bMy_Calcs.Add_OneParameterMergeTwoParameterFraction("(", "N60", "/", "", "(27.883", GeometryHelpers.ConfigTextFour, "3.989", "*", "(Ce / CB)", CStr(Math.Round(Denom, 3)), "")
        bMy_Calcs.Add_ParenthesesTwoParameterFractionExternalPower("(", ")", "0.346", "=", "(", "N60", "", Frac, "")

        ' The report's degree sign is dropped when the value stays in radians.
        Dim s As String = "°"
        If k0Known Then
            s = ""
        End If
        If k0Known = False Then
            EstimateFrictionFromSPT_Kullhawy_Mayne_1990 *= (180 / Math.PI)
        End If
        bMy_Calcs.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextTwo, "", "57.369", "", "*", "[", "", "(", ")", "", "]", "", "", "=", "", CStr(Math.Round(EstimateFrictionFromSPT_Kullhawy_Mayne_1990, 3)), s)

    End Function


    '(σ′1k/Patm)0.80 = 52.2NcsP0.74, 
    'Nc is the equivalent clay blow count determined as 1.25N60 and N60 the energy-corrected N
    Public Function EstimateFrictionFromSPT_Clays_Perry_1977(ByRef N60 As Double, ByRef SigCerm As Double, ByRef s1 As ProjectInfoHelper.ProjectInfo2, ByRef k0Known As Boolean, ByRef bMYcalcs As FormulaFormatting.FractionBuilder) As Double
        'FOR WET CLAY
        'Kg/Cm2
        Dim Patma As Double = 307
        ' Patma starts at 307. For unit systems above 1 it is divided by coeff, the SectionModulus
        ' ratio of MaterialTable(0) to the current system; system 1 keeps 307.
        If s1.UnitSystem > 1 Then
            Dim coeff As Double = UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(s1.UnitSystem - 1).SectionModulus
            Patma *= 1 / coeff
        End If
        ' The result is 288 + 367·√(N60 / (Patma·σ'pm)). A SigCerm of 0 divides by zero. The
        ' report lines below record this value before the optional radian conversion.
        EstimateFrictionFromSPT_Clays_Perry_1977 = 288 + 367 * Math.Sqrt(N60 / (Patma * SigCerm))
        bMYcalcs.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextTwo, "", "ϕ", "", "", "=", "", "288", "", "", "", "+ 367", "[", "", ")", CStr(Math.Round(EstimateFrictionFromSPT_Clays_Perry_1977, 3)), "0,33")
        bMYcalcs.Add_OneParameterMergeOneParamTimesOneParameterByTwoFraction(GeometryHelpers.ConfigTextTwo, "[", "ϕ", "", "N60", "", "=", "+ 367", "[", GeometryHelpers.ConfigTextOne, GeometryHelpers.ConfigTextTwo, GeometryHelpers.ConfigTextFour, "σ'pm", ")]", CStr(Math.Round(EstimateFrictionFromSPT_Clays_Perry_1977, 3)), "0.33")
        ' s1.Grade is appended after the value in both report lines.
        bMYcalcs.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, "σ'pm", CStr(Math.Round(SigCerm, 3)), s1.Grade)
        bMYcalcs.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, GeometryHelpers.ConfigTextTwo, CStr(Math.Round(Patma, 4)), " " & s1.Grade)

        ' True means radians, the same convention as every other SPT friction estimate in this
        ' file.
        If k0Known Then
            EstimateFrictionFromSPT_Clays_Perry_1977 *= (Math.PI / 180)
        End If

    End Function
    ''' <summary>
    ''' Returns √(116·N60) + 97, converted to radians when bDegress_Or_Radians is True. N60 = 10
    ''' gives √1160 + 97 ≈ 131.06 before conversion.
    ''' </summary>
    Public Function EstimateFrictionFromSPT_Sabatini_2002(ByRef N60 As Double, ByRef bDegress_Or_Radians As Boolean, ByRef m As Double, ByRef bMYcalcs As FormulaFormatting.FractionBuilder, ByRef fq1 As Double) As Double
        'The results obtained by Sabatini et al. (2002) show that, when N value is corrected for energy, soil overburden stress, and grain size, only minor additional correction is needed for the fine grain content.
        EstimateFrictionFromSPT_Sabatini_2002 = (116 * N60) ^ 0.5 + 97
        Dim s As String = ""
        If bDegress_Or_Radians Then
            EstimateFrictionFromSPT_Sabatini_2002 *= Math.PI / 180
            s = "=27.528°"
        End If

        bMYcalcs.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextTwo, "", "ϕ =", "", "(", "", "", "116", "* N60", "(", "^ 0.5", "+ 97 =", "", "", "", CStr(Math.Round(EstimateFrictionFromSPT_Sabatini_2002, 3)), s)

    End Function

    ''' <summary>
    ''' bDegreesOrRadians is a Double. A value of 0 means fi arrives in degrees and is turned into
    ''' radians before Math.Tan; any other value means fi is already in radians.
    ''' </summary>
    Public Function Estimate_KreeseFromFrictionAngle(ByVal fi As Double, ByRef bDegreesOrRadians As Double, ByRef UnitSystem As Integer) As Double
        Dim fi_In_Degrees = fi 'Degrees
        If bDegreesOrRadians = 0 Then fi_In_Degrees *= Math.PI / 180
        Estimate_KreeseFromFrictionAngle = 61.69 * Math.Tan(fi_In_Degrees) - 92.69 'Kreise, R.L. (1990): Norfork Lake - South Abutment Settlements. Disc. Settlement of Shallow Foundations on Cohesionless Soils.  SM-ROLLA 1
        ' The floor of 85 wins for most angles. 61.69·tan(fi) − 92.69 only exceeds 85 when tan(fi)
        ' > 2.88, that is for fi above about 70.9°. At 45° the formula gives −31 and the function
        ' returns 85.
        Estimate_KreeseFromFrictionAngle = Math.Max(Estimate_KreeseFromFrictionAngle, 85)  '85-100 MPA

        ' The rescale for unit systems above 1 uses the E ratio and comes after the floor, so the
        ' floor is applied in the reference system.
        If UnitSystem > 1 Then Estimate_KreeseFromFrictionAngle *= UnitConversions.MaterialTable(0).E / UnitConversions.MaterialTable(UnitSystem - 1).E
    End Function
    ''' <summary>
    ''' Converts Su into the reference system for unit systems above 1, then looks up e50 in the
    ''' paired tables through GeometryHelpers.Find_VALatX, which receives this function's return
    ''' variable as its fourth argument. If the lookup reports failure, the result becomes 0.134.
    ''' </summary>
    Public Function Estimate_e50_FromSu(ByRef Su As Double, ByRef UnitSystem As Integer) As Double
        'Very soft (Su<10kPa): e50=0.007-0.02
        'Soft (10<Su<40kPa): e50=0.02
        'Medium (40<Su<200kPa): e50=0.01
        'Stiff (200<Su<500kPa): e50=0.005
        'Very stiff (500<Su<2000kPa): e50=0.001-0.004
        Dim aSuArray() As Double
        ' Both arrays hold eight entries, indexes 0 to 7. Entry n of aSuArray pairs with entry n
        ' of aE50Array, so the two must stay the same length.
        ReDim aSuArray(7)
        Dim aE50Array() As Double
        ReDim aE50Array(7)
        Dim Su_kPa As Double = Su
        If UnitSystem > 1 Then
            Su_kPa *= UnitConversions.MaterialTable(0).CohesionCoefficient / UnitConversions.MaterialTable(UnitSystem - 1).CohesionCoefficient
        End If
        aSuArray(0) = 0 : aE50Array(0) = 0.134
        aSuArray(1) = 0.137 : aE50Array(1) = 0.134
        aSuArray(2) = 0.476 : aE50Array(2) = 0.456
        aSuArray(3) = 0.675 : aE50Array(3) = 0.241
        aSuArray(4) = 2.92 : aE50Array(4) = 2.921
        aSuArray(5) = 0.871 : aE50Array(5) = 0.249
        aSuArray(6) = 2.922 : aE50Array(6) = 0.28
        aSuArray(7) = 2.923 : aE50Array(7) = 0.28
        If GeometryHelpers.Find_VALatX(aSuArray, aE50Array, Su_kPa, Estimate_e50_FromSu, 0) <> True Then
            Estimate_e50_FromSu = 0.134
        End If

    End Function
#End Region

#Region "SOil Model"

    Public Function Estimate_KoOCR_FrictionalSoils_Mayne_SPT(ByRef N60 As Double, ByRef phiDEgrees As Double, ByRef SoilBoring As SoilLayer2,
                                                      ByRef phiOCR As Double, ByRef bDegrees_Or_Radians As Boolean, ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2) As Double
        ' OCR comes from the SoilLayer2 overload, with phiOCR as its divisor. It then goes with
        ' phiDEgrees to Ko_MayneKullhawy_1982_Sands, where the flag decides whether the angle is
        ' converted first.
        Dim OCR As Double = Estimate_OCR_FrictionalSoils_Mayne_SPT(N60, SoilBoring, phiOCR, UnitSystem)
        Estimate_KoOCR_FrictionalSoils_Mayne_SPT = Ko_MayneKullhawy_1982_Sands(OCR, phiDEgrees, bDegrees_Or_Radians)


    End Function

    ''' <summary>
    ''' OCR is the preconsolidation stress from Estimate_SigmaPast_FromSPT divided by the third
    ''' argument, floored at 1. It stays 1 when that argument is 0 or negative. Example: a past
    ''' stress of 50 and an argument of 20 give 2.5; 15 and 20 give 0.75, which is raised to 1.
    ''' </summary>
    Public Function Estimate_OCR_FrictionalSoils_Mayne_SPT(ByRef N60 As Double, ByRef iSoilType As Integer,
                                              ByRef phiDEgrees As Double) As Double
        'When the silt tends to be underconsolidated (e.g., Holocene silts of Texas coast) the silt may behave as a clay with cohesion 
        'Pre-consolidation stress (ksf)
        Estimate_OCR_FrictionalSoils_Mayne_SPT = 1
        Dim SigCerm As Double = Estimate_SigmaPast_FromSPT(N60, iSoilType)
        If phiDEgrees > 0 Then
            Estimate_OCR_FrictionalSoils_Mayne_SPT = SigCerm / (phiDEgrees)  '22(1-Sin phi)
            Estimate_OCR_FrictionalSoils_Mayne_SPT = Math.Max(Estimate_OCR_FrictionalSoils_Mayne_SPT, 1)
        End If
    End Function

    ''' <summary>
    ''' Same rule as the integer overload, except that the soil type is taken from the layer through
    ''' Estimate_SigmaPast_FromSPT(N60, SoilLayer2).
    ''' </summary>
    Public Function Estimate_OCR_FrictionalSoils_Mayne_SPT(ByRef N60 As Double, ByRef iSoilType As SoilLayer2,
                                              ByRef phiDEgrees As Double, ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2) As Double
        'When the silt tends to be underconsolidated (e.g., Holocene silts of Texas coast) the silt may behave as a clay with cohesion 
        'Pre-consolidation stress (ksf)
        Estimate_OCR_FrictionalSoils_Mayne_SPT = 1
        Dim SigCerm As Double = Estimate_SigmaPast_FromSPT(N60, iSoilType)
        If phiDEgrees > 0 Then
            Estimate_OCR_FrictionalSoils_Mayne_SPT = SigCerm / (phiDEgrees)  '22(1-Sin phi)
            Estimate_OCR_FrictionalSoils_Mayne_SPT = Math.Max(Estimate_OCR_FrictionalSoils_Mayne_SPT, 1)
        End If
    End Function

    ''' <summary>
    ''' Passes the layer's SoilType on to the integer overload below.
    ''' </summary>
    Public Function Estimate_SigmaPast_FromSPT(ByRef N60 As Double, ByRef s As SoilLayer2) As Double
        Return Estimate_SigmaPast_FromSPT(N60, s.SoilType)
    End Function

    'Gravel 49,000 pa N m^-0.49,Sand 304,000 pa N m^-0.41;soft ground  
    Public Function Estimate_SigmaPast_FromSPT(ByRef N60 As Double, ByRef iSoilType As Integer) As Double
        ' Patm is 1 in unit system 1 and is rescaled by the SectionModulus ratio for any other
        ' system. The system is read from the global CountryLookup settings, not from a project
        ' argument.
        Dim Patm As Double = 1
        If CountryLookup.GeneralInfo().UnitSystem <> 1 Then
            Patm *= (UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).SectionModulus)
        End If
        ' The exponent is 0.7 by default and 0.41 for type 2. Type 3 uses the linear gravel
        ' formula, and types 0 and 2 use the power formula. Any other type returns 0, because no
        ' branch assigns a value. With Patm = 1 and N60 = 10: type 0 gives 27.81·10^0.7 ≈ 139.4,
        ' type 2 about 71.5, type 3 28.6.
        Dim m = 0.7
        If iSoilType = 2 Then
            m = 0.41
        End If
        If iSoilType = 3 Then
            'Gravel 49,000 pa N m^-0.49,Sand 304,000 pa N m^-0.41
            Return (Estimate_SigmaPast_FromSPT_Gravel(N60, Patm))

        ElseIf iSoilType = 0 Or iSoilType = 2 Then
            Return (Estimate_SigmaPast_FromSPT(N60, m, Patm))

        End If
    End Function


    ''' <summary>
    ''' Power law 27.81·Patm·N60^m. The caller supplies m, which the overload above sets to 0.7 or
    ''' 0.41.
    ''' </summary>
    Public Function Estimate_SigmaPast_FromSPT(ByRef N60 As Double, ByRef m As Double, ByRef Patm As Double) As Double
        '.m = 0.7 '0.41-0.49 for gravels and 0.69-0.73 for sands
        Estimate_SigmaPast_FromSPT = 27.81 * Patm * N60 ^ m
    End Function

    ''' <summary>
    ''' Linear in N60, so doubling the blow count doubles the stress.
    ''' </summary>
    Public Function Estimate_SigmaPast_FromSPT_Gravel(ByRef N60 As Double, ByRef Patm As Double) As Double
        Estimate_SigmaPast_FromSPT_Gravel = 2.86 * Patm * N60
    End Function

#End Region


    ''' <summary>
    ''' Normalizes a blow count for overburden as nVAl·(√(Patm/σ))^m, which is an exponent of 0.25
    ''' on Patm/σ, or 0.5 for SoilType 1. σ is UnitWeightDry·Gap·25, converted to the project's unit
    ''' system. Example: N = 20, Patm = 1 and σ = 4 give 20·0.5^0.5 ≈ 14.1, or 10 for SoilType 1.
    ''' </summary>
    Public Function SPT_N1_60(ByRef SoilBoring As SoilLayer2, ByRef nVAl As Integer,
                              ByRef MyPa As Double,
                              ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2) As Double
        Dim Patm As Double = 1 'ATM pressure by default in ton,t/sf,lb/in2
        Dim m As Double = 0.5

        If SoilBoring.SoilType = 1 Then m = 1
        Dim AvgDepth As Double = SoilBoring.UnitWeightDry * UnitSystem.Gap * 25 'Average DEPTH IN TONS
        If UnitSystem.UnitSystem <> 1 Then
            Patm *= (UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(UnitSystem.UnitSystem - 1).SectionModulus)
            AvgDepth *= (UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(UnitSystem.UnitSystem - 1).SectionModulus)
        End If
        ' The floor at MyPa keeps σ from falling below that pressure. When MyPa is positive, it
        ' also keeps the division by σ away from zero.
        AvgDepth = Math.Max(AvgDepth, MyPa)
        SPT_N1_60 = nVAl * (Math.Sqrt(Patm / AvgDepth)) ^ m
    End Function



    ''' <summary>
    ''' Same normalization without a layer. σ is fixed at 25 reference units before the unit
    ''' conversion and the MyPa floor, so only SoilBoringSoilType = 1 changes the result, by
    ''' switching the exponent.
    ''' </summary>
    Public Function SPT_N1_60(ByRef SoilBoringSoilType As Integer, ByRef nVAl As Integer,
                              ByRef MyPa As Double,
                              ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2) As Double
        Dim Patm As Double = 1 'ATM pressure by default in ton,t/sf,lb/in2
        Dim m As Double = 0.5

        If SoilBoringSoilType = 1 Then m = 1
        Dim AvgDepth As Double = 1 * 25 'Average DEPTH IN TONS
        If UnitSystem.UnitSystem <> 1 Then
            Patm *= (UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(UnitSystem.UnitSystem - 1).SectionModulus)
            AvgDepth *= (UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(UnitSystem.UnitSystem - 1).SectionModulus)
        End If
        AvgDepth = Math.Max(AvgDepth, MyPa)
        SPT_N1_60 = nVAl * (Math.Sqrt(Patm / AvgDepth)) ^ m
    End Function


    ''' <summary>
    ''' SoilType 5 always takes ElasticModulus, whatever its Model. Other types are scaled by
    ''' (Sig/Pref)^ModulusExponent under models 1 and 2. Example: E = 10000, Sig = 200, Pref = 100
    ''' and exponent 0.5 give about 14142. A Pref of 0 divides by zero.
    ''' </summary>
    Public Function SoilModel_ReturnE(ByRef sMat As SoilLayer2, ByRef Sig As Double, ByVal iBR_Or_Side As Boolean) As Double
        If sMat.SoilType = 5 Then
            SoilModel_ReturnE = sMat.ElasticModulus
        Else
            Select Case sMat.Model
                Case SoilModels.ElasticIsotropic
                    SoilModel_ReturnE = sMat.ElasticModulus
                Case SoilModels.Hyperbolic
                    SoilModel_ReturnE = sMat.ElasticModulus * (Sig / sMat.Pref) ^ sMat.ModulusExponent
                Case SoilModels.RambergOsgood
                    SoilModel_ReturnE = sMat.ElasticModulus * (Sig / sMat.Pref) ^ sMat.ModulusExponent
            End Select
        End If

        ' With iBR_Or_Side True, a SoilType 5 layer with a positive RatioErock_Side is multiplied
        ' by that ratio. All other layers ignore the flag.
        If iBR_Or_Side = True Then
            If sMat.SoilType = 5 Then
                If sMat.RatioErock_Side > 0 Then
                    SoilModel_ReturnE *= sMat.RatioErock_Side
                End If
            End If
        End If

    End Function


    ''' <summary>
    ''' Collects every layer index used by the design sections. UsedSoils appends each section's
    ''' indexes to the same array, duplicates are then removed, and -1 entries dropped. Indexes
    ''' already in the array on entry are kept and merged in.
    ''' </summary>
    Sub UsedSoilsInAllDesignSections(ByRef aSecArray() As SummaryTableBuilder.DesignSection, ByRef aBoringsArray As List(Of BoringHelpers.Boring), ByRef aReturnSoilsIndexList() As Integer)
        Dim BorCount As Integer = aSecArray.GetUpperBound(0)
        For iSec As Integer = 0 To aSecArray.GetUpperBound(0)
            UsedSoils(aSecArray(iSec), aBoringsArray, aReturnSoilsIndexList)
        Next
        GeometryHelpers.Array_removeDuplicates(aReturnSoilsIndexList)

        'Remove the -1 value
        For iLayer As Integer = aReturnSoilsIndexList.GetUpperBound(0) To 0 Step -1
            ' Walking from the top index down means a removal never shifts entries that are still
            ' to be checked.
            If aReturnSoilsIndexList(iLayer) = -1 Then
                GeometryHelpers.Array_RemoveItem(aReturnSoilsIndexList, iLayer)
            End If
        Next
    End Sub

    'UsedSoils in layers of a soil model
    Sub UsedSoils(ByRef aSec As SummaryTableBuilder.DesignSection, ByRef aBoringsArray As List(Of BoringHelpers.Boring), ByRef ReturnSoilsIndexList() As Integer)
        Dim SoilCount As Integer
        Dim k As Integer

        ' k is the last filled index, or -1 for a Nothing array, so new entries start at k + 1
        ' either way.
        If ReturnSoilsIndexList Is Nothing Then
            k = -1
        Else
            k = ReturnSoilsIndexList.GetUpperBound(0)
        End If

        ' With UseCustomLineMode 0, or when SurfaceLines is Nothing, the boring's layers are used;
        ' otherwise each surface line contributes its Index.
        If aSec.UseCustomLineMode = 0 Or aSec.SurfaceLines Is Nothing Then
            SoilCount = aBoringsArray(aSec.BoringIndex).Nlayers()
            ' Boring layers are 1-based, so layer iLayer lands at k + iLayer. With 3 entries
            ' already present (k = 2) and 4 layers, the array grows to upper bound 6 and slots 3
            ' to 6 are filled.
            ReDim Preserve ReturnSoilsIndexList(k + SoilCount)
            For iLayer As Integer = 1 To SoilCount
                ReturnSoilsIndexList(k + iLayer) = aBoringsArray(aSec.BoringIndex).MyLayerIndex(iLayer)
            Next
        Else
            Dim j As Integer

            ' Here SoilCount is the last surface-line index. The array therefore grows by
            ' SoilCount + 1, and line iLayer goes to slot k + iLayer + 1.
            SoilCount = aSec.SurfaceLines.Count - 1
            ReDim Preserve ReturnSoilsIndexList(k + SoilCount + 1)

            For iLayer As Integer = 0 To SoilCount
                j = k + iLayer + 1
                ReturnSoilsIndexList(j) = aSec.SurfaceLines(iLayer).Index
            Next
        End If
    End Sub


End Module
