Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        'Lateral-Torsional Buckling resistance calculation of a unrestrained beam
        'Clause 4.5.3.2 Lateral-torsional buckling Lamda_0 limit value
        ''' <summary>
        ''' Lateral-Torsional Buckling resistance calculation of a unrestrained beam. - Clause 4.5.3.2 Lateral-torsional buckling Lamda_0 limit value.
        ''' </summary>
        ''' <param name="section"></param>
        ''' <param name="materialLimitStress"></param>
        ''' <param name="mySteelMember"></param>
        ''' <param name="secType"></param>
        ''' <param name="EC7_working_file"></param>
        ''' <param name="Design_Moment_Ned"></param>
        ''' <param name="EC7_Report"></param>
        ''' <returns></returns>
        Private Function EC7_LateralTorsional_Lamda0(ByRef section As SteelBeamXml.SteelBeamSection, ByRef materialLimitStress As Double, ByRef mySteelMember As SteelBeamXml.BeamCheckData, ByRef secType As Integer, ByRef EC7_working_file As ProjectInfoHelper.ProjectInfo2, ByRef Design_Moment_Ned As Double, ByRef EC7_Report As FormulaFormatting.FractionBuilder) As Double
            ' The calculation runs in a fixed order: Euler load, section modulus chosen by
            ' secType, buckling curve and imperfection factor, Xlt, Mcr, and finally the relative
            ' slenderness. Each step writes its own lines to EC7_Report as it goes.
            Dim EC_7_Report As New FormulaFormatting.FractionBuilder
            Dim EC7_LateralTorsionalCurve As Integer
            Dim Alpha_LT As Double
            ' Effective length is Lx times Kx. Together with E and Ixx it goes to
            ' Euler_Buckling_Load, whose result becomes the denominator of the Ned ratio in Xlt
            ' below, so a zero length or stiffness there carries straight into Xlt.
            Dim Leffective As Double = mySteelMember.Lx * mySteelMember.Kx
            Dim CriticalBuckEuroCode_distributed As Double = Euler_Buckling_Load(section.E, section.Ixx, Leffective, EC7_working_file, EC7_Report, TextDecoder.Decode("", 60326), TextDecoder.Decode("", 60632),
                                                                             TextDecoder.Decode("", 58124), TextDecoder.Decode("", 58020))

            Dim Section_ModuledPlastic As Double
            ' A secType at or below GetInt(3) takes Zxx; otherwise a secType of exactly GetInt(2)
            ' takes Sxx. The first test wins when both hold. Any other secType leaves the modulus
            ' at its default 0 and adds no report line. The returned slenderness is then 0, unless
            ' Mcr*Scale is also 0.
            If secType <= BinaryResources.GetInt(3) Then
                Section_ModuledPlastic = section.Zxx
                EC7_Report.Add_ThreeParameterMerge(TextDecoder.Decode("", 60084), TextDecoder.Decode("", 60632), TextDecoder.Decode("", 61169), TextDecoder.Decode("", 60694), "", "", "", "", "", "", "", "", "", "", "", CStr(Math.Round(Section_ModuledPlastic, EC7_working_file.Decimals)), EC7_working_file.Pattern)                                         '------Report
            ElseIf secType = BinaryResources.GetInt(2) Then
                Section_ModuledPlastic = section.Sxx
                EC7_Report.Add_ThreeParameterMerge(TextDecoder.Decode("", 58422), TextDecoder.Decode("", 60632), TextDecoder.Decode("", 61169), TextDecoder.Decode("", 62310), "", "", "", "", "", "", "", "", "", "", "", CStr(Math.Round(Section_ModuledPlastic, EC7_working_file.Decimals)), EC7_working_file.Pattern)                                            '------Report
            End If
            ' EC7_ReturnLateralTorsionalBucklingCurve chooses the buckling curve from the section
            ' and writes it to the report. Its integer code is the only input to the imperfection
            ' factor on the next line.
            EC7_LateralTorsionalCurve = EC7_ReturnLateralTorsionalBucklingCurve(section, EC7_Report)
            Alpha_LT = EC7_LateralTorsional_ImperfectionFactor_AlphaLT(EC7_LateralTorsionalCurve)
            ' Math.Round is called here without a digit count, so the report shows Alpha_LT as a
            ' whole number while the variable keeps its unrounded value.
            EC7_Report.Add_SimpleEqual(TextDecoder.Decode("", 62941) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59685) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58798), CStr(Math.Round(Alpha_LT)), TextDecoder.Decode("", 63134))  '---------Main Report
            Dim Xlt, CriticalMoment_Mcr, Lamda_LT0 As Double
            ' Xlt is a constant, less a multiple of Lamda_LT0, plus a multiple of (Lamda_LT0 less
            ' an offset) scaled by Design_Moment_Ned over the Euler load from above. All the
            ' constants come from BinaryResources. With Ned 50 and an Euler load of 200, that
            ' ratio is 0.25.
            Xlt = BinaryResources.GetDouble(943) - BinaryResources.GetDouble(1026) * Lamda_LT0 + BinaryResources.GetDouble(489) * (Lamda_LT0 - BinaryResources.GetDouble(429)) * Design_Moment_Ned / CriticalBuckEuroCode_distributed
            EC7_Report.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61112), TextDecoder.Decode("", 63078), TextDecoder.Decode("", 61265) & GeometryHelpers.ConfigTextThree, "", TextDecoder.Decode("", 58249), TextDecoder.Decode("", 62361) & GeometryHelpers.ConfigTextThree & TextDecoder.Decode("", 58526), TextDecoder.Decode("", 62100), TextDecoder.Decode("", 58020), TextDecoder.Decode("", 62236), CStr(Math.Round(Xlt, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58886))                ''---------Main Report

            ' Arguments bind by position: materialLimitStress fills the LamdaLT slot and Xlt fills
            ' fcd. Xlt therefore becomes the leading multiplier of EulerTerm inside the Mcr
            ' routine and is printed there as its fcd value.
            CriticalMoment_Mcr = EC7_Mcr_ElasticCritMoment_LateralTorsionalBuckling(section, materialLimitStress, EC7_working_file,
                                                                                    mySteelMember, Xlt, EC7_Report)
            ' Arguments bind as Kxx = modulus, L = materialLimitStress and fy = Mcr. The result is
            ' the square root of (modulus times limit stress times Ratio) over (Mcr times Scale).
            ' For modulus 2, limit stress 8, Ratio 1, Mcr 16 and Scale 1, that is the square root
            ' of 1, so 1. Mcr was already divided by Scale once inside its own routine.
            EC7_LateralTorsional_Lamda0 = EC7_LateralTorsional_Buck_LamdaLT(Section_ModuledPlastic, materialLimitStress, CriticalMoment_Mcr, EC7_working_file)
        End Function

        ''' <summary>
        ''' EC7 - Torsional or Torsional-Flexural Element Buckling.
        ''' Compute the elastic critical euler buckling load, whith the lowest Nie = Min(Nicr: NcrY, NcrZ or NcrT).
        ''' Nie is THE Shape Factor, Clause 2.7.1.5.2; Part(1.10); pp. 59. EC7, BS EN 1993-1-5:2010 (E).
        ''' </summary>
        ''' <param name="section"></param>
        ''' <param name="mySteelMember"></param>
        ''' <param name="factorNcr"></param>
        ''' <param name="EC7_working_file"></param>
        ''' <param name="EC7_Report"></param>
        ''' <returns></returns>
        Private Function EC7_TorsiolalBuckling_NcrT(ByRef section As SteelBeamXml.SteelBeamSection, ByRef mySteelMember As SteelBeamXml.BeamCheckData,
                                                    ByRef factorNcr As Double, ByRef EC7_working_file As ProjectInfoHelper.ProjectInfo2, ByRef EC7_Report As FormulaFormatting.FractionBuilder) As Double
            ' Topo adds rX and rY, each raised to the same resource exponent. It divides the whole
            ' result below, so zero radii give Infinity or NaN.
            Dim Topo As Double = section.rX ^ BinaryResources.GetDouble(11) + section.rY ^ BinaryResources.GetDouble(11)
            EC7_Report.Add_ThreeParameterMergePower(TextDecoder.Decode("", 60047), TextDecoder.Decode("", 61386), TextDecoder.Decode("", 57560), TextDecoder.Decode("", 62739), TextDecoder.Decode("", 57560), TextDecoder.Decode("", 57560), TextDecoder.Decode("", 62010), "",
                                                    TextDecoder.Decode("", 62739), TextDecoder.Decode("", 59175), TextDecoder.Decode("", 57560), "", "", "", "", "", CStr(Math.Round(Topo, EC7_working_file.Alignment)), "")                                        '--------Report
            ' NcrT is a resource constant over Topo, times Ratio, times (factorNcr*J plus a
            ' warping term). The warping term is a constant to the power times E*Cw, over the
            ' scaled length Scale*Lb to the same power. factorNcr acts as the multiplier on J.
            ' Unlike the Mcr routine, the length here is Lb without Kx.
            Dim EC7_Torsional_CriticalBuck_EC4 As Double = BinaryResources.GetDouble(9) / Topo * EC7_working_file.Ratio * (factorNcr * section.J + BinaryResources.GetDouble(10) ^ BinaryResources.GetDouble(11) * section.E * section.Cw / (EC7_working_file.Scale * mySteelMember.Lb) ^ BinaryResources.GetDouble(11))
            ' The value is rounded to EC7_working_file.Style digits and concatenated straight into
            ' the report text, while the return keeps full precision.
            EC7_Report.Add_SimpleEqual(TextDecoder.Decode("", 60660), TextDecoder.Decode("", 57636), TextDecoder.Decode("", 58819) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 63254) & Math.Round(EC7_Torsional_CriticalBuck_EC4, EC7_working_file.Style), EC7_working_file.Material)                                                        '-----Report
            EC7_TorsiolalBuckling_NcrT = EC7_Torsional_CriticalBuck_EC4
        End Function

        ''' <summary>
        ''' EC7 - Interaction factor Kii: Method 2 (Annex A.3, Table A.3, pp. 94), for Class4 Cross-sections.
        ''' </summary>
        ''' <param name="section"></param>
        ''' <param name="mySteelMember"></param>
        ''' <param name="classType"></param>
        ''' <param name="CompressDesingResist_Nrd"></param>
        ''' <param name="EC7_working_file"></param>
        ''' <param name="Design_Force_Ned"></param>
        ''' <param name="Resistance_NRk"></param>
        ''' <param name="Chi_y"></param>
        ''' <param name="Chi_z"></param>
        ''' <param name="Gamma_M1"></param>
        ''' <param name="LamdaBarY"></param>
        ''' <param name="LamdaBarZ"></param>
        ''' <param name="CompressInteractFactor_KyyClassOne"></param>
        ''' <param name="CompressInteractFactor_KzzClassOne"></param>
        ''' <param name="CompressInteractFactor_KzyClassOne"></param>
        ''' <param name="CompressInteractFactor_KyzClassOne"></param>
        ''' <param name="EC7_Report"></param>
        ''' <returns></returns>
        Private Function EC7_Interaction_Factor_Kii_Method2_NoTorsion(ByRef section As SteelBeamXml.SteelBeamSection, ByRef mySteelMember As SteelBeamXml.BeamCheckData, ByRef classType As Integer, ByRef CompressDesingResist_Nrd As Double,
                                                                      ByRef EC7_working_file As ProjectInfoHelper.ProjectInfo2, ByRef Design_Force_Ned As Double, ByRef Resistance_NRk As Double, ByRef Chi_y As Double,
                                                                      ByRef Chi_z As Double, ByRef Gamma_M1 As Double, ByRef LamdaBarY As Double, ByRef LamdaBarZ As Double,
                                                                      ByRef CompressInteractFactor_KyyClassOne As Double, ByRef CompressInteractFactor_KzzClassOne As Double, ByRef CompressInteractFactor_KzyClassOne As Double,
                                                                      ByRef CompressInteractFactor_KyzClassOne As Double,
                                                                      ByRef EC7_Report As FormulaFormatting.FractionBuilder) As Double

            ' The four interaction factors reach the caller through the ByRef Compress...ClassOne
            ' parameters, which each matched Case branch overwrites. The function's own return
            ' value is this local.
            Dim EC7_InteractFactor_KiiClsFour As Double
            ' The member's FlexuralCapacity and ShearCapacity supply the multipliers in front of
            ' the kyy and kzz formulas. In the first Case, kzz for section types that pass the
            ' type test also uses factorCmy.
            Dim factorCmy As Double = mySteelMember.FlexuralCapacity
            Dim factorCmz As Double = mySteelMember.ShearCapacity
            ' These label arrays are declared without bounds and sized by ReDim inside each
            ' branch. ReportEqua1, ReportEquaText1, ReportEqua3 and ReportEqua4 get GetInt(15)
            ' slots; the other four get GetInt(2). Slots left unset stay Nothing when passed to
            ' Return_FractionGeneric.
            Dim ReportEqua1(), ReportEqua2(), ReportEquaText1(), ReportEquaText2(), ReportEqua3(), ReportEquaText3(), ReportEqua4(), ReportEquaText4() As String
            ' CompressInteractEqua1 has upper bound GetInt(0) - 1, and only index GetInt(1) is
            ' ever written. GetInt(1) must lie inside that bound, or the assignment throws
            ' IndexOutOfRangeException.
            Dim CompressInteractEqua1(BinaryResources.GetInt(0) - 1) As String
            ' Both Case ranges are read from BinaryResources. A classType in neither range sets no
            ' factor and writes no report line, so the ByRef factors stay as the caller passed
            ' them.
            Select Case classType
                Case BinaryResources.GetInt(0) To BinaryResources.GetInt(0) + BinaryResources.GetInt(0)
                    EC7_Report.Add_SimpleText(TextDecoder.Decode("", 61152))      '------Report
                    ' kyy is factorCmy times (a constant plus a capped slenderness term times Ned
                    ' over Chi_y*NRk/Gamma_M1). Math.Min caps LamdaBarY less an offset at a
                    ' constant, so past that cap kyy grows only with Ned. For Chi_y 0.5, NRk 1000
                    ' and Gamma_M1 1 the divisor is 500, and Ned 250 gives a ratio of 0.5. A zero
                    ' Chi_y or NRk gives Infinity or NaN.
                    CompressInteractFactor_KyyClassOne = factorCmy * (BinaryResources.GetDouble(9) + Math.Min(LamdaBarY - BinaryResources.GetDouble(82), BinaryResources.GetDouble(155)) * Design_Force_Ned / (Chi_y * Resistance_NRk / Gamma_M1))
                    ' ReDim without Preserve replaces each array with a fresh one full of Nothing
                    ' entries, so labels from an earlier factor cannot leak into this one.
                    ReDim ReportEqua1(BinaryResources.GetInt(15) - 1), ReportEquaText1(BinaryResources.GetInt(15) - 1), ReportEqua3(BinaryResources.GetInt(15) - 1), ReportEqua4(BinaryResources.GetInt(15) - 1)
                    ReDim ReportEqua2(BinaryResources.GetInt(2) - 1), ReportEquaText2(BinaryResources.GetInt(2) - 1), ReportEquaText3(BinaryResources.GetInt(2) - 1), ReportEquaText4(BinaryResources.GetInt(2) - 1)
                    ' Slots are filled through GetInt indices rather than in ascending order. The
                    ' slot a label takes decides where Return_FractionGeneric places it, so
                    ' changing an index moves that label within the printed fraction.
                    ReportEqua1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59299)
                    ReportEquaText1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61971)
                    ReportEqua1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61112) & GeometryHelpers.ConfigTextOne
                    ReportEquaText1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63546)
                    ReportEqua1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60067)
                    ReportEquaText1(BinaryResources.GetInt(3)) = ""
                    ReportEqua1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59835)
                    ReportEquaText1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59869)
                    ReportEqua2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58422)
                    ReportEquaText2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63546)
                    ReportEqua2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59835)
                    ReportEquaText2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60306)
                    ReportEqua2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58636) & GeometryHelpers.ConfigTextNine
                    ReportEquaText2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62753)
                    ' Return_FractionGeneric receives the arrays in the order ReportEqua4,
                    ' ReportEqua1, ReportEquaText1, ReportEqua3, ReportEquaText4, ReportEqua2,
                    ' ReportEquaText2, ReportEquaText3. ReportEqua3, ReportEqua4, ReportEquaText3
                    ' and ReportEquaText4 are never filled, so those positions receive only
                    ' Nothing entries.
                    CompressInteractEqua1(BinaryResources.GetInt(1)) = EC7_Report.Return_FractionGeneric(TextDecoder.Decode("", 61872), "", ReportEqua4, ReportEqua1, ReportEquaText1, ReportEqua3, ReportEquaText4, ReportEqua2, ReportEquaText2, ReportEquaText3)  '---------------Report
                    ' The factor is printed rounded to GetInt(2) digits, while the caller receives
                    ' the unrounded value.
                    EC7_Report.Add_GenericEquations(TextDecoder.Decode("", 58932), TextDecoder.Decode("", 61979), CompressInteractEqua1, CStr(Math.Round(CompressInteractFactor_KyyClassOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59212))                                 '----------------Report
                    ' Section types equal to GetInt(3) or GetInt(0) compute kzz in the same form
                    ' as kyy, but with LamdaBarZ and Chi_z; every other type takes the alternative
                    ' form below. Or evaluates both comparisons, which has no side effect here.
                    If section.Type = BinaryResources.GetInt(3) Or section.Type = BinaryResources.GetInt(0) Then
                        CompressInteractFactor_KzzClassOne = factorCmy * (BinaryResources.GetDouble(9) + Math.Min(LamdaBarZ - BinaryResources.GetDouble(82), BinaryResources.GetDouble(155)) * Design_Force_Ned / (Chi_z * Resistance_NRk / Gamma_M1))
                        ' The arrays are rebuilt before the kzz labels are written, so the kzz
                        ' report line starts from empty slots.
                        ReDim ReportEqua1(BinaryResources.GetInt(15) - 1), ReportEquaText1(BinaryResources.GetInt(15) - 1), ReportEqua3(BinaryResources.GetInt(15) - 1), ReportEqua4(BinaryResources.GetInt(15) - 1)
                        ReDim ReportEqua2(BinaryResources.GetInt(2) - 1), ReportEquaText2(BinaryResources.GetInt(2) - 1), ReportEquaText3(BinaryResources.GetInt(2) - 1), ReportEquaText4(BinaryResources.GetInt(2) - 1)
                        ReportEqua1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59299)
                        ReportEquaText1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61971)
                        ReportEqua1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61112) & GeometryHelpers.ConfigTextOne
                        ReportEquaText1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57400)
                        ReportEqua1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60067)
                        ReportEquaText1(BinaryResources.GetInt(3)) = ""
                        ReportEqua1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59835)
                        ReportEquaText1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59869)
                        ReportEqua2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58422)
                        ReportEquaText2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57400)
                        ReportEqua2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59835)
                        ReportEquaText2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60306)
                        ReportEqua2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58636) & GeometryHelpers.ConfigTextNine
                        ReportEquaText2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62753)
                        CompressInteractEqua1(BinaryResources.GetInt(1)) = EC7_Report.Return_FractionGeneric(TextDecoder.Decode("", 61872), "", ReportEqua4, ReportEqua1, ReportEquaText1, ReportEqua3, ReportEquaText4, ReportEqua2, ReportEquaText2, ReportEquaText3)  '---------------Report
                        EC7_Report.Add_GenericEquations(TextDecoder.Decode("", 58932), TextDecoder.Decode("", 60914), CompressInteractEqua1, CStr(Math.Round(CompressInteractFactor_KzzClassOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59212))        '----------------Report
                    Else
                        ' This form uses a resource multiple of LamdaBarY less an offset, capped
                        ' by Math.Min at a different constant. It pairs that term with factorCmz
                        ' and with Chi_z in the divisor.
                        CompressInteractFactor_KzzClassOne = factorCmz * (BinaryResources.GetDouble(9) + Math.Min(BinaryResources.GetDouble(11) * LamdaBarY - BinaryResources.GetDouble(111), BinaryResources.GetDouble(52)) * Design_Force_Ned / (Chi_z * Resistance_NRk / Gamma_M1))
                        ReDim ReportEqua1(BinaryResources.GetInt(15) - 1), ReportEquaText1(BinaryResources.GetInt(15) - 1), ReportEqua3(BinaryResources.GetInt(15) - 1), ReportEqua4(BinaryResources.GetInt(15) - 1)
                        ReDim ReportEqua2(BinaryResources.GetInt(2) - 1), ReportEquaText2(BinaryResources.GetInt(2) - 1), ReportEquaText3(BinaryResources.GetInt(2) - 1), ReportEquaText4(BinaryResources.GetInt(2) - 1)
                        ReportEqua1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59299)
                        ReportEquaText1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61971)
                        ReportEqua1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58421) & GeometryHelpers.ConfigTextOne
                        ReportEquaText1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 57400)
                        ReportEqua1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59828)
                        ReportEquaText1(BinaryResources.GetInt(3)) = ""
                        ReportEqua1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59835)
                        ReportEquaText1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59869)
                        ReportEqua2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58422)
                        ReportEquaText2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57400)
                        ReportEqua2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59835)
                        ReportEquaText2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60306)
                        ReportEqua2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58636) & GeometryHelpers.ConfigTextNine
                        ReportEquaText2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62753)
                        CompressInteractEqua1(BinaryResources.GetInt(1)) = EC7_Report.Return_FractionGeneric(TextDecoder.Decode("", 61872), "", ReportEqua4, ReportEqua1, ReportEquaText1, ReportEqua3, ReportEquaText4, ReportEqua2, ReportEquaText2, ReportEquaText3)  '-----------------------Report
                        EC7_Report.Add_GenericEquations(TextDecoder.Decode("", 58932), TextDecoder.Decode("", 60914), CompressInteractEqua1, CStr(Math.Round(CompressInteractFactor_KzzClassOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59212))  '-----------------------Report
                    End If
                    ' kyz and kzy are fixed multiples of kzz and kyy. Both must be computed after
                    ' kyy and after the type test has set kzz; moving them earlier would use the
                    ' values the caller passed in.
                    CompressInteractFactor_KyzClassOne = BinaryResources.GetDouble(111) * CompressInteractFactor_KzzClassOne
                    EC7_Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58932), TextDecoder.Decode("", 58130), TextDecoder.Decode("", 57383), "", TextDecoder.Decode("", 58932), TextDecoder.Decode("", 60914), CStr(Math.Round(CompressInteractFactor_KyzClassOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59212))    '------Report
                    CompressInteractFactor_KzyClassOne = BinaryResources.GetDouble(111) * CompressInteractFactor_KyyClassOne
                    EC7_Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58932), TextDecoder.Decode("", 59694), TextDecoder.Decode("", 57383), "", TextDecoder.Decode("", 58932), TextDecoder.Decode("", 61979), CStr(Math.Round(CompressInteractFactor_KzyClassOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59212))    '------Report
                ' In the second class range, kyy and kzz both use a slenderness term of the form
                ' min(c*Lamda, c), with the same resource constant c in both places.
                Case BinaryResources.GetInt(2) To BinaryResources.GetInt(2) + BinaryResources.GetInt(0)
                    EC7_Report.Add_SimpleText(TextDecoder.Decode("", 60221))            '-----------------Main Report
                    ' When that constant is positive, the term equals the constant times the
                    ' smaller of LamdaBarY and 1, so slenderness above 1 no longer raises kyy. For
                    ' example, LamdaBarY 1.5 gives the same kyy as LamdaBarY 1.
                    CompressInteractFactor_KyyClassOne = factorCmy * (BinaryResources.GetDouble(9) + Math.Min(BinaryResources.GetDouble(111) * LamdaBarY, BinaryResources.GetDouble(111)) * Design_Force_Ned / (Chi_y * Resistance_NRk / Gamma_M1))
                    ReDim ReportEqua1(BinaryResources.GetInt(15) - 1), ReportEquaText1(BinaryResources.GetInt(15) - 1), ReportEqua3(BinaryResources.GetInt(15) - 1), ReportEqua4(BinaryResources.GetInt(15) - 1)
                    ReDim ReportEqua2(BinaryResources.GetInt(2) - 1), ReportEquaText2(BinaryResources.GetInt(2) - 1), ReportEquaText3(BinaryResources.GetInt(2) - 1), ReportEquaText4(BinaryResources.GetInt(2) - 1)
                    ReportEqua1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59299)
                    ReportEquaText1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61971)
                    ReportEqua1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61702)
                    ReportEqua1(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextOne
                    ReportEquaText1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63546)
                    ReportEqua1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 57740)
                    ReportEquaText1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59869)
                    ReportEqua2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58422)
                    ReportEquaText2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63546)
                    ReportEqua2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59835)
                    ReportEquaText2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60306)
                    ReportEqua2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58636) & GeometryHelpers.ConfigTextNine
                    ReportEquaText2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62753)
                    CompressInteractEqua1(BinaryResources.GetInt(1)) = EC7_Report.Return_FractionGeneric(TextDecoder.Decode("", 61872), "", ReportEqua4, ReportEqua1, ReportEquaText1, ReportEqua3, ReportEquaText4, ReportEqua2, ReportEquaText2, ReportEquaText3)   '-----------Report
                    EC7_Report.Add_GenericEquations(TextDecoder.Decode("", 58932), TextDecoder.Decode("", 61979), CompressInteractEqua1, CStr(Math.Round(CompressInteractFactor_KyyClassOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59212))    '----------Report
                    ' kzz follows the same capped form, using LamdaBarZ, Chi_z and factorCmz.
                    CompressInteractFactor_KzzClassOne = factorCmz * (BinaryResources.GetDouble(9) + Math.Min(BinaryResources.GetDouble(111) * LamdaBarZ, BinaryResources.GetDouble(111)) * Design_Force_Ned / (Chi_z * Resistance_NRk / Gamma_M1))
                    ' No ReDim comes before the kzz labels, so the arrays still hold the kyy
                    ' labels and only these three text slots are replaced. Any label added to the
                    ' kyy layout above will also appear in the kzz equation.
                    ReportEquaText1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63201)
                    ReportEquaText1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57400)
                    ReportEquaText2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57400)
                    CompressInteractEqua1(BinaryResources.GetInt(1)) = EC7_Report.Return_FractionGeneric(TextDecoder.Decode("", 61872), "", ReportEqua4, ReportEqua1, ReportEquaText1, ReportEqua3, ReportEquaText4, ReportEqua2, ReportEquaText2, ReportEquaText3)  '-------------Report
                    EC7_Report.Add_GenericEquations(TextDecoder.Decode("", 58932), TextDecoder.Decode("", 60914), CompressInteractEqua1, CStr(Math.Round(CompressInteractFactor_KzzClassOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59212))        '-----------------Report
                    ' Here kyz is set equal to kzz instead of being scaled, and the report line
                    ' shows the kzz value as its result.
                    CompressInteractFactor_KyzClassOne = CompressInteractFactor_KzzClassOne
                    EC7_Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58932), TextDecoder.Decode("", 58130), TextDecoder.Decode("", 58932), TextDecoder.Decode("", 60914), "", "", CStr(Math.Round(CompressInteractFactor_KzzClassOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59212)) '-----------------Report
                    ' kzy is a resource multiple of kyy, using the same constant that caps the
                    ' slenderness term in the first Case.
                    CompressInteractFactor_KzyClassOne = BinaryResources.GetDouble(155) * CompressInteractFactor_KyyClassOne
                    EC7_Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58932), TextDecoder.Decode("", 59694), TextDecoder.Decode("", 62590), "", TextDecoder.Decode("", 58932), TextDecoder.Decode("", 60914), CStr(Math.Round(CompressInteractFactor_KzyClassOne, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59212)) '-----------------Report
            End Select

            EC7_Interaction_Factor_Kii_Method2_NoTorsion = EC7_InteractFactor_KiiClsFour
        End Function

    End Class
End Module
