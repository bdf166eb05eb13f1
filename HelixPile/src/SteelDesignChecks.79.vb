Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Returns a compressive capacity, boxed as Object. When the governing length over rY is
        ''' within a BinaryResources limit, capacity is phi·Fy·A·units.Ratio with no buckling
        ''' reduction. Otherwise it converts units if needed, runs the compression web check, and
        ''' copies its result into the compactness flags. It then multiplies phi, the stress from
        ''' Fu_Comp_AISC_360_16, A and a unit factor.
        ''' </summary>
        Function GussetPlatePu_AISC_360_16(ByRef section As SteelBeamXml.SteelBeamSection, ByRef check As SteelBeamXml.BeamCheckData, ByRef steelCode As SteelCodes.SteelCode, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef applyFactor As Boolean, ByRef report As FormulaFormatting.FractionBuilder) As Object

            Dim phi As Double
            phi = BinaryResources.GetDouble(247)

            ' applyFactor True swaps in a second BinaryResources value for phi; False keeps the
            ' first.
            If applyFactor = True Then
                phi = BinaryResources.GetDouble(1595)
            End If

            Dim maxSlenderness As Double           'slenderness limit

            ' The longer of Lx and Ly governs, scaled by units.Span. Only rY is used as the
            ' radius, and with rY of zero the ratio is infinite, so the buckling path is taken.
            Dim effLength As Double = System.Math.Max(check.Lx, check.Ly) * units.Span
            Dim capacity As Double
            Dim radius As Double = section.rY

            maxSlenderness = BinaryResources.GetDouble(288)

            If effLength / radius <= maxSlenderness Then
                capacity = phi * section.Fy * section.A * units.Ratio
            Else
                'compressive strength
                Dim reduced As SteelBeamXml.SteelBeamSection = section
                Dim unitFactor As Double = BinaryResources.GetDouble(9)
                ' For UnitSystem above GetInt(0), the section is converted by a converter toward
                ' system GetInt(0), and unitFactor is divided by the converter's PoissonRatio
                ' member. Otherwise unitFactor stays at GetDouble(9).
                If units.UnitSystem > BinaryResources.GetInt(0) Then
                    Dim converter As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(units.UnitSystem, BinaryResources.GetInt(0))
                    unitFactor = unitFactor / converter.PoissonRatio
                    SteelBeamXml.ModifyUnits_SteelBeam(reduced, converter, BinaryResources.GetInt(1) <> 0)
                End If
                ' The same integer goes into WebIsCompact, FlangeIsCompact and WebIsCompactB.
                ' Fu_Comp_AISC_360_16 therefore sees matching web and flange flags, and its
                ' both-flags and either-flag tests agree.
                Dim slendernessLimit As Integer = AISC_36_16_WebIsCompactCompression(reduced, report.Formulas)
                reduced.WebIsCompact = slendernessLimit
                reduced.FlangeIsCompact = slendernessLimit
                reduced.WebIsCompactB = slendernessLimit 'NOT REQUIRED BUT JUST TO ENSURE IT IS DEFINED TO AVOID ERROR IN DEVELOPMENT ONLY
                Dim notes As String = Nothing
                ' notes is passed ByRef as FsSide and is overwritten with the E3/E4 equation note;
                ' it is not read afterward here.
                Dim fnt As Double = Fu_Comp_AISC_360_16(reduced, check, steelCode, notes, report)

                ' Fu_Comp_AISC_360_16 already multiplies by steelCode.Thickness, so capacity is
                ' phi·Fcr·Thickness·A·unitFactor.
                capacity = phi * fnt * reduced.A * unitFactor
            End If
            Return capacity
        End Function

        ''' <summary>
        ''' Works like the buckling branch of GussetPlatePu_AISC_360_16 but with no slenderness
        ''' cut-off. It always converts units when needed, sets all four compactness flags through
        ''' AISC_36_16_IsCompact, and returns phi·stress·A·unitFactor as Object.
        ''' </summary>
        Function Pu_AISC_360_16(ByRef section As SteelBeamXml.SteelBeamSection, ByRef check As SteelBeamXml.BeamCheckData, ByRef steelCode As SteelCodes.SteelCode, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef applyFactor As Boolean, ByRef report As FormulaFormatting.FractionBuilder) As Object

            Dim phi As Double
            phi = BinaryResources.GetDouble(247)

            If applyFactor = True Then
                phi = BinaryResources.GetDouble(1595)
            End If

            Dim reduced As SteelBeamXml.SteelBeamSection = section
            Dim unitFactor As Double = BinaryResources.GetDouble(9)
            Dim notes As String = Nothing
            If units.UnitSystem > BinaryResources.GetInt(0) Then
                Dim converter As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(units.UnitSystem, BinaryResources.GetInt(0))
                unitFactor = unitFactor / converter.PoissonRatio
                SteelBeamXml.ModifyUnits_SteelBeam(reduced, converter, BinaryResources.GetInt(1) <> 0)
            End If
            ' This must run before Fu_Comp_AISC_360_16, whose branches read WebIsCompact and
            ' FlangeIsCompact. The four flags are written back through ByRef arguments on reduced.
            AISC_36_16_IsCompact(reduced, reduced.WebIsCompact, reduced.WebIsCompactB, reduced.FlangeIsCompact, reduced.FlangeIsCompactB, report.Formulas, -1)
            Dim fnt As Double = Fu_Comp_AISC_360_16(reduced, check, steelCode, notes, report)

            Return phi * fnt * reduced.A * unitFactor
        End Function


        ''' <summary>
        ''' Runs a combined check for one section and load: classify, check shear on both axes, get
        ''' bending resistances, then take an axial branch chosen by comparing load.AxialForce with
        ''' GetDouble(8). The combined ratio ends in check.StressCheck, with results written to
        ''' report as formulas and to log as text. It leaves early when sectionClass equals
        ''' GetInt(15), leaving check untouched. It also leaves early when Fy is at or below
        ''' GetDouble(8), after storing the shear results and StressCheck.
        ''' </summary>
        Private Sub HK2021_Analyze(ByRef section As SteelBeamXml.SteelBeamSection, ByRef check As SteelBeamXml.BeamCheckData, ByRef load As BeamLoadFunctions.BeamLoad, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef steelCode As SteelCodes.SteelCode, ByRef report As FormulaFormatting.FractionBuilder, ByRef log As String, ByRef firstOption As Boolean, ByRef secondOption As Boolean)


            Dim webClass As Integer
            Dim flangeClass As Integer
            Dim sectionClass As Integer

            Dim designFy As Double
            Dim checkFy As Double

            Dim modulusRatio As Double

            designFy = section.Fy
            checkFy = section.Fy
            ' modulusRatio is E over a BinaryResources constant and is only reported.
            modulusRatio = section.E / BinaryResources.GetDouble(104)

            log &= TextDecoder.Decode("", 61050)
            ' Classes come back through ByRef outputs; for section Types the classifier does not
            ' list, sectionClass stays 0.
            HK2021_Classify_Section(section, load, units, webClass, sectionClass, flangeClass, report, firstOption, secondOption)
            log &= TextDecoder.Decode("", 59021) & sectionClass & TextDecoder.Decode("", 62910)

            '---------------------------Classification------------------------
            If sectionClass = BinaryResources.GetInt(15) Then
                log &= TextDecoder.Decode("", 58975)
                report.Add_SimpleText(TextDecoder.Decode("", 62863))
                Exit Sub


            Else
                report.Add_TwoParameterFraction(TextDecoder.Decode("", 63512), "", TextDecoder.Decode("", 61280), "", TextDecoder.Decode("", 60183), "", Math.Round(modulusRatio, units.Style), units.Solvent)
            End If

            Dim Mxx_Ed As Double
            Dim Myy_Ed As Double
            Dim NEd_C As Double
            Dim VyEd_Av_code As Double
            Dim VyEd_Av_EC3 As Double
            Dim Ratio_hk_y As Double
            Dim Ratio_hk_z As Double

            '==========================SHEAR==========================


            Mxx_Ed = load.MomentX + load.Offset
            Myy_Ed = load.MomentY + load.Spacing

            ' Moments are combined with load.Offset and load.Spacing before the sign is dropped,
            ' so a negative moment is checked like a positive one of the same size.
            Mxx_Ed = System.Math.Abs(Mxx_Ed)
            Myy_Ed = System.Math.Abs(Myy_Ed)

            NEd_C = load.AxialForce

            ' Each axis gets its own shear area and resistance: the y-axis resistance is kept in
            ' VyEd_Av_code and the z-axis one in VyEd_Av_EC3.
            Dim Av_y As Double = HK2021_ShearArea_Avx(section, report, units)
            Dim Av_z As Double = HK2021_ShearArea_Avy(section, report, units)
            VyEd_Av_code = HK2021_Shear_VplRD(Av_y, designFy, steelCode, units, report, TextDecoder.Decode("", 58400))
            VyEd_Av_EC3 = HK2021_Shear_VplRD(Av_z, designFy, steelCode, units, report, TextDecoder.Decode("", 62230))

            ' For Types GetInt(1) and GetInt(15), a web shear-buckling strength is scaled by Av_z
            ' and units.Ratio. It caps the z-axis resistance through Math.Min.
            If section.Type = BinaryResources.GetInt(1) Or section.Type = BinaryResources.GetInt(15) Then
                Dim Vcr As Double = HK_ShearBucklingWebStrength(section, designFy, units, check)
                report.Add_SimpleEqual(TextDecoder.Decode("", 61249), TextDecoder.Decode("", 58012), Math.Round(Vcr, units.Style + BinaryResources.GetInt(0)), units.Solvent & TextDecoder.Decode("", 61797))
                Dim Vcrz As Double = Av_z * Vcr * units.Ratio
                report.Add_TwoParameterMultiply(TextDecoder.Decode("", 63556), TextDecoder.Decode("", 61682), TextDecoder.Decode("", 63231), TextDecoder.Decode("", 63708), TextDecoder.Decode("", 61249), TextDecoder.Decode("", 58012), Math.Round(Vcrz, units.Style), units.Material)
                VyEd_Av_EC3 = System.Math.Min(VyEd_Av_EC3, Vcrz)
                report.Add_TwoParameterMinComma(TextDecoder.Decode("", 63556), TextDecoder.Decode("", 58046), TextDecoder.Decode("", 63556), TextDecoder.Decode("", 58046), TextDecoder.Decode("", 63556), TextDecoder.Decode("", 61682), Math.Round(VyEd_Av_EC3, units.Style), units.Style)
            End If

            ' Each ratio is a load component over its axis resistance. A zero resistance makes the
            ' ratio infinite or NaN, and a NaN carries through Math.Max below.
            Ratio_hk_y = load.ShearX / VyEd_Av_code
            Ratio_hk_z = load.ShearY / VyEd_Av_EC3
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60702), TextDecoder.Decode("", 58050), TextDecoder.Decode("", 63556), TextDecoder.Decode("", 62685), "", TextDecoder.Decode("", 63556), TextDecoder.Decode("", 60053), "", Math.Round(Ratio_hk_y, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60945))
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 60702), TextDecoder.Decode("", 63708), TextDecoder.Decode("", 63556), TextDecoder.Decode("", 61400), "", TextDecoder.Decode("", 63556), TextDecoder.Decode("", 57463), "", Math.Round(Ratio_hk_z, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60945))

            ' Shear utilisation is the larger of the two axis ratios.
            check.StressCheckV = System.Math.Max(Ratio_hk_y, Ratio_hk_z)

            report.Add_TwoParameterMaxComma(TextDecoder.Decode("", 63732), TextDecoder.Decode("", 63556), TextDecoder.Decode("", 58970), TextDecoder.Decode("", 58050), TextDecoder.Decode("", 58970), TextDecoder.Decode("", 63708), Math.Round(check.StressCheckV, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60945))

            ' Utilization and Deflection hold the two shear resistances, not ratios.
            check.Utilization = VyEd_Av_code
            check.Deflection = VyEd_Av_EC3

            '------------------------------------------------------------------------------------
            If checkFy <= BinaryResources.GetDouble(8) Then

                check.StressCheck = BinaryResources.GetDouble(88)
                Exit Sub
            End If


            Dim Zxx_eff_plastic_sectionClass3 As Double
            Dim Zyy_eff_plastic_sectionClass3 As Double


            ' Effective moduli depend on sectionClass and firstOption and feed both the moment
            ' resistances and the combined checks.
            Zxx_eff_plastic_sectionClass3 = EffectiveZxx(section, designFy, units.UnitSystem, report, units, sectionClass, BinaryResources.GetInt(1) <> 0, firstOption)
            Zyy_eff_plastic_sectionClass3 = EffectiveZyy(section, designFy, units.UnitSystem, report, units, sectionClass, BinaryResources.GetInt(1) <> 0, firstOption)


            Dim Mby_Rd_code As Double
            Dim Mby_Rd_EC3 As Double
            Dim Mxx_D_compression_12091_8 As Double
            Dim Myy_D_12091_8 As Double

            ' Each moment resistance receives the matching shear load and shear resistance along
            ' with its effective modulus.
            Mby_Rd_code = HK2021_Moment_Mb_XX(section, checkFy, steelCode, units, sectionClass, BinaryResources.GetDouble(9), report, TextDecoder.Decode("", 59331), "", Zxx_eff_plastic_sectionClass3, load.ShearX, VyEd_Av_code)
            Mby_Rd_EC3 = HK2021_Moment_Mb_YY(section, checkFy, steelCode, units, sectionClass, BinaryResources.GetDouble(9), report, TextDecoder.Decode("", 59331), "", Zyy_eff_plastic_sectionClass3, load.ShearY, VyEd_Av_EC3)


            Dim GammaM0 As Double

            ' GammaM0 holds A·designFy·units.Ratio and is only reported.
            GammaM0 = section.A * designFy * units.Ratio

            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 58984), TextDecoder.Decode("", 61725), TextDecoder.Decode("", 63231), TextDecoder.Decode("", 61895), TextDecoder.Decode("", 63250), TextDecoder.Decode("", 58400), Math.Round(GammaM0, units.Style), units.Material & TextDecoder.Decode("", 61660))

            ' Both compression moment variables are still 0 here, so these two fields are cleared
            ' before either branch writes them.
            check.SlendernessRatio = Mxx_D_compression_12091_8
            check.TorsionalDemand = Myy_D_12091_8

            Dim AE_Area As Double

            AE_Area = section.A

            '==========================================================
            If NEd_C < BinaryResources.GetDouble(8) Then
                '==========================================================

                Dim Npl_Rd As Double
                Dim k_code As Double
                Dim k_EC3 As Double
                Dim Ml_code As Double

                Npl_Rd = EC7_Tension_NplRD(section, designFy, steelCode, units, report)
                ' The combined check returns the ratio and writes k_code, k_EC3 and Ml_code back
                ' by reference; check.Pa gets Npl_Rd.
                check.StressCheck = HK2021_CombinedCheck_General_1(NEd_C, Npl_Rd, BinaryResources.GetDouble(9), System.Math.Abs(Mxx_Ed), Mby_Rd_code, BinaryResources.GetDouble(9), System.Math.Abs(Myy_Ed), Mby_Rd_EC3, report, units, k_code, k_EC3, Ml_code, checkFy, Zxx_eff_plastic_sectionClass3, Zyy_eff_plastic_sectionClass3)
                check.Pa = Npl_Rd
                check.SlendernessRatio = k_code
                check.TorsionalDemand = k_EC3

            Else

                '++++++++++++++++++++++++++++++++++++++++++++++
                '++++++++++++++++++++COMPRESSION CHECK+++++++++++++
                '++++++++++++++++++++++++++++++++++++++++++++++

                Dim BC_CURVE_EC3 As Integer
                Dim BC_CURVE_Code As Integer
                Dim Lambda_Phi As Double
                Dim Xi As Double


                ' The Boolean argument selects which of the two buckling curves is returned, and
                ' HK2021_Pc_Force takes both.
                BC_CURVE_Code = HK2021_ReturnBucklingCurve(section, designFy, BinaryResources.GetInt(1) <> 0, units, report, firstOption, secondOption)
                BC_CURVE_EC3 = HK2021_ReturnBucklingCurve(section, designFy, BinaryResources.GetInt(0) <> 0, units, report, firstOption, secondOption)

                Dim Pc As Double = HK2021_Pc_Force(section, AE_Area, designFy, sectionClass, BC_CURVE_Code, BC_CURVE_EC3, units, report, check, Lambda_Phi, Xi, section.E, Zxx_eff_plastic_sectionClass3)

                ' Bending resistances for this branch start from the values above. Type GetInt(3)
                ' then caps both axes with the BS5950_Mbx_Buckling result through Math.Min.
                Mxx_D_compression_12091_8 = Mby_Rd_code

                Myy_D_12091_8 = Mby_Rd_EC3

                If section.Type = BinaryResources.GetInt(3) Then

                    report.Add_SimpleText(TextDecoder.Decode("", 60699))

                    Dim Mnf_180 As Double
                    Mnf_180 = BS5950_Mbx_Buckling(section, sectionClass, checkFy, check.Lb, Zxx_eff_plastic_sectionClass3, units)
                    report.Add_SimpleEqual(TextDecoder.Decode("", 58850), TextDecoder.Decode("", 62617), Math.Round(Mnf_180, units.Flags), units.Packaging)
                    Mxx_D_compression_12091_8 = System.Math.Min(Mxx_D_compression_12091_8, Mnf_180)

                    Myy_D_12091_8 = System.Math.Min(Myy_D_12091_8, Mnf_180)

                    report.Add_TwoParameterMinComma(TextDecoder.Decode("", 58850), TextDecoder.Decode("", 59569), TextDecoder.Decode("", 58850), TextDecoder.Decode("", 59569), TextDecoder.Decode("", 58850), TextDecoder.Decode("", 62617), Math.Round(Mxx_D_compression_12091_8, units.Flags), units.Packaging)
                    report.Add_TwoParameterMinComma(TextDecoder.Decode("", 58850), TextDecoder.Decode("", 62827), TextDecoder.Decode("", 58850), TextDecoder.Decode("", 62827), TextDecoder.Decode("", 58850), TextDecoder.Decode("", 62617), Math.Round(Myy_D_12091_8, units.Flags), units.Packaging)


                End If

                Dim k_1_12091_8 As Double
                Dim k_2_12091_8 As Double
                Dim Ml_buck As Double


                Dim safetyFactor_Mu As Double
                ' Pc takes the place of Npl_Rd as the axial resistance, and check.Pa receives
                ' Ml_buck here.
                safetyFactor_Mu = HK2021_CombinedCheck_General_1(NEd_C, Pc, BinaryResources.GetDouble(9), System.Math.Abs(Mxx_Ed), Mxx_D_compression_12091_8, BinaryResources.GetDouble(9), System.Math.Abs(Myy_Ed), Myy_D_12091_8, report, units, k_1_12091_8, k_2_12091_8, Ml_buck, checkFy, Zxx_eff_plastic_sectionClass3, Zyy_eff_plastic_sectionClass3)
                check.Pa = Ml_buck
                check.SlendernessRatio = k_1_12091_8
                check.TorsionalDemand = k_2_12091_8
                check.StressCheck = safetyFactor_Mu

            End If
            ' SlendernessRatio and TorsionalDemand now hold the k factors from whichever branch
            ' ran.
            log &= TextDecoder.Decode("", 63687) & System.Math.Round(check.SlendernessRatio, units.Flags) & units.Packaging & TextDecoder.Decode("", 62910)
            log &= TextDecoder.Decode("", 61469) & System.Math.Round(check.TorsionalDemand, units.Flags) & units.Packaging & TextDecoder.Decode("", 62910)
            log &= TextDecoder.Decode("", 58755) & System.Math.Round(check.StressCheck, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62910)
            Dim resultNote As String = TextDecoder.Decode("", 62341)

            ' A ratio above GetDouble(9) switches resultNote to the second text; an equal ratio
            ' keeps the first.
            If check.StressCheck > BinaryResources.GetDouble(9) Then

                resultNote = TextDecoder.Decode("", 58662)
            End If
            log &= TextDecoder.Decode("", 59506) & System.Math.Round(check.StressCheck, BinaryResources.GetInt(2)) & resultNote & TextDecoder.Decode("", 62910)
            report.Add_SimpleEqual(TextDecoder.Decode("", 60094), "", Math.Round(check.StressCheck, BinaryResources.GetInt(2)), resultNote)

        End Sub


        ''' <summary>
        ''' Sets webClass, flangeClass and sectionClass by reference according to Type. Types 0 and
        ''' 2 take the larger of the web and flange classes, and Type 3 gets one class directly.
        ''' Type 1 uses load.AxialForce to choose between bending only and the larger of the
        ''' compression and bending classes. Other Types leave all three outputs as passed, and
        ''' Types 1 and 3 leave webClass and flangeClass untouched.
        ''' </summary>
        Private Sub HK2021_Classify_Section(ByRef section As SteelBeamXml.SteelBeamSection, ByRef load As BeamLoadFunctions.BeamLoad, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef webClass As Integer, ByRef sectionClass As Integer, ByRef flangeClass As Integer, ByRef report As FormulaFormatting.FractionBuilder, ByRef firstOption As Boolean, ByRef secondOption As Boolean)
            Dim yieldStress As Double
            Dim axialForce As Double

            Dim sectionType As Integer
            yieldStress = section.Fy
            axialForce = load.AxialForce
            sectionType = section.Type
            Select Case sectionType
                Case 0
                    webClass = HK2021_Classify_WebClass(section, yieldStress, units.UnitSystem, report, units)
                    flangeClass = HK2021_Classify_FlangeClass(section, yieldStress, units.UnitSystem, report, units, BinaryResources.GetInt(1) <> 0, firstOption)
                    sectionClass = System.Math.Max(flangeClass, webClass)
                    Return
                Case 3
                    sectionClass = HK2021_Classify_ChannelClass(section, yieldStress, units.UnitSystem, report, units)
                Case 2
                    flangeClass = HK2021_Classify_RHS_FlangeClass(section, yieldStress, units.UnitSystem, report, units, secondOption)
                    webClass = HK2021_Classify_RHS_WebClass(section, yieldStress, units.UnitSystem, report, units, secondOption)
                    sectionClass = System.Math.Max(flangeClass, webClass)

                Case 1
                    ' An exact floating-point equality with GetDouble(8) selects bending only. Any
                    ' other axial value, however small the difference, runs both classifiers and
                    ' keeps the larger class.
                    If axialForce = BinaryResources.GetDouble(8) Then
                        sectionClass = HK2021_Classify_PipeBending(section, yieldStress, units.UnitSystem, report, units)
                    Else
                        sectionClass = HK2021_Classify_PipeCompression(section, yieldStress, units.UnitSystem, report, units)
                        Dim classcheck As Integer = HK2021_Classify_PipeBending(section, yieldStress, units.UnitSystem, report, units)
                        sectionClass = System.Math.Max(sectionClass, classcheck)
                    End If

            End Select

        End Sub


    End Class


End Module
