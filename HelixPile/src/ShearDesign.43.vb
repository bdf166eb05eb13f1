Imports System.Math

Partial Module ShearDesign
    Partial Public Class ShearCalculator


        ' ============================================================
        ' ACI 318-19 — Size Effect Factor for Beam Shear
        ' ============================================================
        Public Function ACI_318_19_SizeFactorShear(ByRef d As Double, ByRef DesignStandard As ProjectInfoHelper.ProjectInfo2, ByRef eq As FormulaFormatting.FractionBuilder) As Double

            Dim d_ As Double = d

            ' Unit scaling runs only when UnitSystem exceeds the offset read from
            ' BinaryResources.GetInt(0); otherwise the copied depth goes straight into the
            ' formula.
            If DesignStandard.UnitSystem > BinaryResources.GetInt(0) Then
                ' Depth is multiplied by the Dx factor of one fixed MaterialTable entry over the
                ' Dx factor of the entry chosen by UnitSystem minus the offset. This brings it
                ' into the basis of that fixed entry before the formula uses it.
                d_ *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx / UnitConversions.MaterialTable(DesignStandard.UnitSystem - BinaryResources.GetInt(0)).Dx
            End If

            ' The factor is a constant divided by (constant plus depth over a divisor), so it
            ' shrinks steadily as the converted depth grows. A depth of zero leaves only the ratio
            ' of the first two constants.
            Dim lambda_s As Double = BinaryResources.GetDouble(DepthDivisor) / (BinaryResources.GetDouble(9) + d_ / BinaryResources.GetDouble(85))

            ' The report line is written before the cap, so it shows the uncapped factor. The
            ' denominator argument built from IndexSixteen times depth is passed for display only
            ' and does not feed lambda_s.
            eq.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextOne, "λ_s", TextDecoder.Decode("", 61052), "", "", TextDecoder.Decode("", 60910), "", "", CStr(Round(lambda_s, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63468), BinaryResources.GetDouble(DepthDivisor), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9) + BinaryResources.GetDouble(IndexSixteen) * d_, BinaryResources.GetInt(0))

            ' Upper bound: a raw factor above the GetDouble(9) constant is replaced by it, and one
            ' at or below it passes unchanged.
            lambda_s = Min(lambda_s, BinaryResources.GetDouble(9))

            ' A second line logs the capped value, which is the one the caller receives.
            eq.Add_SimpleEqual(GeometryHelpers.ConfigTextOne, "λ_s", CStr(Round(lambda_s, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57406))

            Return lambda_s
        End Function


        ' =====================================================================
        ' ACI_318_2019_PunchingShearStressVc
        ' ACI 318-2019 — Punching Shear Stress
        ' =====================================================================

        Public Function ACI_318_2019_PunchingShearStressVc(ByRef fc_ As Double,
                                                           ByRef eq As FormulaFormatting.FractionBuilder,
                                                           ByRef Code As ProjectInfoHelper.ProjectInfo2) As Double

            ' The strength is copied so that the scaling below never changes the caller's ByRef
            ' argument.
            Dim fc As Double = fc_

            If Code.UnitSystem > BinaryResources.GetInt(0) Then
                ' Strength is multiplied by the DensityFactor of the selected table entry over
                ' that of the fixed entry. This is the inverse of the ratio applied to the result
                ' before it is returned.
                fc *= UnitConversions.MaterialTable(Code.UnitSystem - BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor
            End If

            ' This constant multiplier is applied for every unit system. The product is both the
            ' logged f'c and the value under the square root, so a negative input gives NaN from
            ' Sqrt.
            fc *= BinaryResources.GetDouble(86)
            eq.Add_SimpleEqual(TextDecoder.Decode("", 59269), "f'_c", CStr(Round(fc, BinaryResources.GetInt(3))), TextDecoder.Decode("", 63185))

            Dim fctm As Double
            ' The stress is proportional to the square root of the scaled strength, with the
            ' GetDouble(43) coefficient.
            fctm = BinaryResources.GetDouble(43) * Sqrt(fc)

            ' Logged before the rescaling and the floor, so this line shows the raw root-based
            ' stress.
            eq.Add_TwoParameterLastParenthesesPower(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59720), "v_c", TextDecoder.Decode("", 59072), "", TextDecoder.Decode("", 60893), "f'_c", TextDecoder.Decode("", 62929), CStr(Round(fctm, BinaryResources.GetInt(3))), TextDecoder.Decode("", 63185))
            fctm *= BinaryResources.GetDouble(240)
            ' The stress is rescaled by a constant and then floored with Max, so any value under
            ' the GetDouble(8) constant is raised to it.
            fctm = Max(fctm, BinaryResources.GetDouble(8))

            ' This conversion back is not guarded by the UnitSystem test. MaterialTable must
            ' therefore hold an entry at UnitSystem minus the offset for every unit system this is
            ' called with.
            fctm *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor / UnitConversions.MaterialTable(Code.UnitSystem - BinaryResources.GetInt(0)).DensityFactor

            ' The final value is rounded to Code.Style digits and labelled with Code.Solvent as
            ' its unit text.
            eq.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59720), "v_c", CStr(Round(fctm, Code.Style)), Code.Solvent)

            Return fctm

        End Function

        ' ============================================================
        ' ACI 318-19 — Shear Stress vc
        ' ============================================================
        Public Function ACI_318_2019_Shear_stress_vc(ByRef fc_ As Double,
                                                     ByRef eq As FormulaFormatting.FractionBuilder,
                                                     ByRef d_ As Double,
                                                     ByRef asd_ As Double,
                                                     ByRef Av_ As Double,
                                                     ByRef B_ As Double,
                                                     ByRef Beta_ As Double,
                                                     ByRef h As Double,
                                                     ByRef Code As ProjectInfoHelper.ProjectInfo2) As Double

            Dim vc_ As Double

            Dim fc As Double = fc_
            Dim Av As Double = Av_
            Dim B As Double = B_
            ' The depth used in the size factor comes from h. d_ and asd_ serve only to choose the
            ' branch below.
            Dim d As Double = h

            ' Each input is scaled by its own table property ratio: fc by DensityFactor, Av by
            ' PoissonRatio, B by CrossSectionArea and d by D.
            If Code.UnitSystem > BinaryResources.GetInt(0) Then
                fc *= UnitConversions.MaterialTable(Code.UnitSystem - BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor
                Av *= UnitConversions.MaterialTable(Code.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio
                B *= UnitConversions.MaterialTable(Code.UnitSystem - BinaryResources.GetInt(0)).CrossSectionArea / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).CrossSectionArea
                d *= UnitConversions.MaterialTable(Code.UnitSystem - BinaryResources.GetInt(0)).D / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).D
            End If

            ' Av and fc receive the same constant multiplier, so vc_2's quotient and cap stay in
            ' one basis.
            Av *= BinaryResources.GetDouble(86)
            fc *= BinaryResources.GetDouble(86)
            Dim vc_1 As Double
            Dim vc_2 As Double

            eq.Add_SimpleEqual(TextDecoder.Decode("", 60486), "f'_c", CStr(Round(fc, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62152))

            ' vc_1 is kept aside as the upper limit applied to the combined stress further down.
            vc_1 = BinaryResources.GetDouble(60) * Sqrt(fc)
            eq.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 60844), TextDecoder.Decode("", 62669), TextDecoder.Decode("", 61910), "", TextDecoder.Decode("", 61642), "f'_c", TextDecoder.Decode("", 62750), CStr(Round(vc_1, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62152))

            ' vc_2 is Av over (constant times B), capped by a multiple of fc. A zero B makes the
            ' quotient infinite for positive Av, so the fc term is taken.
            vc_2 = Min(Av / (BinaryResources.GetDouble(92) * B), BinaryResources.GetDouble(69) * fc)
            ' The quotient is logged before the cap, so the report can differ from vc_2 when the
            ' fc term governs.
            eq.Add_TwoParameterFraction(TextDecoder.Decode("", 61642), TextDecoder.Decode("", 60102), TextDecoder.Decode("", 60865), TextDecoder.Decode("", 59899), TextDecoder.Decode("", 61847), TextDecoder.Decode("", 62294), CStr(Round(Av / (BinaryResources.GetDouble(92) * B), BinaryResources.GetInt(3))), TextDecoder.Decode("", 57476))

            Dim lambda_s As Double
            Dim vc_3 As Double

            ' When d_ is at least asd_, a plain constant-times-root term is added to vc_2.
            ' Otherwise the size-effect branch applies.
            If d_ >= asd_ Then
                eq.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 60844), TextDecoder.Decode("", 57899), TextDecoder.Decode("", 62188), "", TextDecoder.Decode("", 61642), "f'_c", TextDecoder.Decode("", 62750), CStr(Round(BinaryResources.GetDouble(DepthDivisor) * Sqrt(fc), BinaryResources.GetInt(3))), TextDecoder.Decode("", 62152))
                vc_ = BinaryResources.GetDouble(DepthDivisor) * Sqrt(fc) + vc_2
            Else
                ' The same size ratio as ACI_318_19_SizeFactorShear is computed inline, here under
                ' a square root and capped by the same bound. It is not logged, and the depth is
                ' scaled with D rather than Dx.
                lambda_s = Min(Sqrt(BinaryResources.GetDouble(DepthDivisor) / (BinaryResources.GetDouble(9) + d / BinaryResources.GetDouble(85))), BinaryResources.GetDouble(9))
                eq.Return_FractionSimple(GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 58447), "", TextDecoder.Decode("", 62188), "", "", "", TextDecoder.Decode("", 60325), "", "", TextDecoder.Decode("", 62750))
                ' vc_3 multiplies a constant, lambda_s, Beta_ raised to the GetDouble(430) power
                ' and the root of fc.
                vc_3 = BinaryResources.GetDouble(93) * lambda_s * Beta_ ^ BinaryResources.GetDouble(430) * Sqrt(fc)

                ' All four arrays share the length GetInt(2). Only the indices assigned below get
                ' text, mergeOperators is passed with every element Nothing, and unset notes stay
                ' Nothing.
                Dim mergeTerms(BinaryResources.GetInt(2) - 1) As String
                Dim mergeSymbols(BinaryResources.GetInt(2) - 1) As String
                Dim mergeNotes(BinaryResources.GetInt(2) - 1) As String
                Dim mergeOperators(BinaryResources.GetInt(2) - 1) As String

                mergeTerms(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60610) & GeometryHelpers.ConfigTextOne
                mergeSymbols(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58447)
                mergeTerms(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63548)
                mergeSymbols(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61275)
                mergeNotes(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61835)
                mergeTerms(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61642)
                mergeSymbols(BinaryResources.GetInt(3)) = "f'_c"
                mergeNotes(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62750)

                eq.Add_MergeGeneric(TextDecoder.Decode("", 61642), TextDecoder.Decode("", 60385), mergeOperators, mergeTerms, mergeSymbols, mergeNotes, CStr(Round(vc_3, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60481))
                ' vc_3 plus vc_2 gives the uncapped stress that is logged next.
                vc_ = vc_3 + vc_2
            End If

            eq.Add_TwoParameterAdd(TextDecoder.Decode("", 61642), "V_c", TextDecoder.Decode("", 61642), TextDecoder.Decode("", 60385), TextDecoder.Decode("", 61642), TextDecoder.Decode("", 62470), CStr(Round(vc_, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62152))

            ' The combined stress is capped by vc_1; for example, a sum of 5.0 with vc_1 of 4.2
            ' leaves 4.2.
            vc_ = Min(vc_, vc_1)
            eq.Add_TwoParameterMinComma(TextDecoder.Decode("", 61642), "V_c", TextDecoder.Decode("", 61642), "V_c", TextDecoder.Decode("", 61642), TextDecoder.Decode("", 62669), CStr(Round(vc_, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62152))

            ' The same rescale, floor and unguarded conversion back as the punching stress are
            ' applied, so both results come out in one basis.
            vc_ *= BinaryResources.GetDouble(240)
            vc_ = Max(vc_, BinaryResources.GetDouble(8))
            vc_ *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor / UnitConversions.MaterialTable(Code.UnitSystem - BinaryResources.GetInt(0)).DensityFactor
            eq.Add_SimpleEqual(TextDecoder.Decode("", 59736), "V_c", CStr(Round(vc_, Code.Style)), Code.Solvent)

            Return vc_

        End Function

        ''' <summary>
        ''' This returns the smallest of three stress limits built from the root of fc, in the same
        ''' output basis as the other stress methods.
        ''' </summary>
        Public Function ACI_318_2019_Shear_stress_vc_PrestressAprox(ByRef fc_ As Double,
                                                                    ByRef eq As FormulaFormatting.FractionBuilder,
                                                                    ByRef d_ As Double,
                                                                    ByRef h_ As Double,
                                                                    ByRef Av_ As Double,
                                                                    ByRef DesignStandard As ProjectInfoHelper.ProjectInfo2) As Double

            Dim vc As Double

            Dim fc As Double = fc_
            Dim Av As Double = Av_
            Dim h As Double = h_
            Dim d As Double = d_

            If DesignStandard.UnitSystem > BinaryResources.GetInt(0) Then
                fc *= UnitConversions.MaterialTable(DesignStandard.UnitSystem - BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor
                ' Av is scaled by the D ratio here, unlike the PoissonRatio ratio in the
                ' non-prestressed method. h and d are used unconverted.
                Av *= UnitConversions.MaterialTable(DesignStandard.UnitSystem - BinaryResources.GetInt(0)).D / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).D
            End If

            fc *= BinaryResources.GetDouble(86)

            eq.Add_SimpleText("Shear Strength Calculations")

            eq.Add_SimpleEqual(TextDecoder.Decode("", 63316), "f'_c", CStr(Round(fc, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60040))

            Dim Vci_1 As Double
            ' Vci_1 is both the fallback for Vci and the final upper limit.
            Vci_1 = BinaryResources.GetDouble(60) * Sqrt(fc)
            eq.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 62315), TextDecoder.Decode("", 63395), TextDecoder.Decode("", 61233), "", TextDecoder.Decode("", 59356), "f'_c", TextDecoder.Decode("", 58662), CStr(Round(Vci_1, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60040))

            Dim Vci_2 As Double
            ' Vci_2 adds the GetDouble(874) constant to a root-of-fc term and acts as a second
            ' limit.
            Vci_2 = BinaryResources.GetDouble(111) * Sqrt(fc) + BinaryResources.GetDouble(874)

            eq.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 62315), TextDecoder.Decode("", 57569), TextDecoder.Decode("", 61959), "", TextDecoder.Decode("", 59356), "f'_c", TextDecoder.Decode("", 58662), CStr(Round(Vci_2, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60040))


            Dim Vci_3 As Double
            ' Vci_3 is the same root term without the additive constant and is the base of Vci
            ' when the depth test passes.
            Vci_3 = BinaryResources.GetDouble(111) * Sqrt(fc)

            Dim Vci As Double
            Vci = Vci_1

            ' Vci_3 plus the Av*h/d term is used only when d differs from the GetDouble(8)
            ' constant. Otherwise Vci stays at Vci_1 and that division is skipped.
            If d <> BinaryResources.GetDouble(8) Then
                Dim Vci_4 As Double
                ' Abs makes the added term non-negative whatever the signs of Av, h and d.
                Vci_4 = BinaryResources.GetDouble(874) * Abs(Av * h / d)
                eq.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 62315), TextDecoder.Decode("", 57742), TextDecoder.Decode("", 62541), "", TextDecoder.Decode("", 59356), "f'_c", TextDecoder.Decode("", 58662), CStr(Round(Vci_3, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60040))
                eq.Add_FractionTwoByOne(TextDecoder.Decode("", 59356), TextDecoder.Decode("", 59356), TextDecoder.Decode("", 61175), TextDecoder.Decode("", 63224), "", TextDecoder.Decode("", 62849), TextDecoder.Decode("", 59970), "", TextDecoder.Decode("", 60662), TextDecoder.Decode("", 63224), "", CStr(Round(Vci_3, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60040))
                Vci = Vci_3 + Vci_4

                eq.Add_TwoParameterAdd(TextDecoder.Decode("", 59356), TextDecoder.Decode("", 59176), TextDecoder.Decode("", 59356), TextDecoder.Decode("", 58163), TextDecoder.Decode("", 59356), TextDecoder.Decode("", 60987), CStr(Round(Vci, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60040))

            Else
                eq.Add_SimpleEqual(TextDecoder.Decode("", 59356), "V_ci", TextDecoder.Decode("", 60585), TextDecoder.Decode("", 60144))
            End If

            ' The smaller of Vci and Vci_2 is kept; for example, Vci of 6.1 with Vci_2 of 5.3
            ' gives 5.3.
            vc = Min(Vci, Vci_2)

            eq.Add_TwoParameterMinComma(TextDecoder.Decode("", 59356), "φ V_c", TextDecoder.Decode("", 59356), TextDecoder.Decode("", 59176), TextDecoder.Decode("", 59356), TextDecoder.Decode("", 57569), CStr(Round(vc, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60040))

            ' In the else branch Vci already equals Vci_1, so this cap only changes the result
            ' after the Av*h/d sum.
            vc = Min(vc, Vci_1)
            eq.Add_TwoParameterMinComma(TextDecoder.Decode("", 59356), "φ V_c", TextDecoder.Decode("", 59356), "φ V_c", TextDecoder.Decode("", 59356), TextDecoder.Decode("", 63395), CStr(Round(vc, BinaryResources.GetInt(3))), TextDecoder.Decode("", 60040))


            ' The result gets the same constant rescale, floor and table conversion back as the
            ' other stress methods.
            vc *= BinaryResources.GetDouble(240)
            vc = Max(vc, BinaryResources.GetDouble(8))
            vc *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor / UnitConversions.MaterialTable(DesignStandard.UnitSystem - BinaryResources.GetInt(0)).DensityFactor

            eq.Add_SimpleEqual(TextDecoder.Decode("", 58645), "φ V_c", CStr(Round(vc, DesignStandard.Style)), DesignStandard.Solvent)

            Return vc

        End Function


        ''' <summary>
        ''' The coefficient here is IndexFifteen, where ACI_318_fcTension uses the vc_1 coefficient.
        ''' ACI_RectCrackWidth calls this when no tensile strength is supplied.
        ''' </summary>
        Public Function ACI_318_fctm(ByRef fc_ As Double,
                                     ByRef Code As ProjectInfoHelper.ProjectInfo2) As Double


            ' k_ starts at the GetDouble(9) constant and keeps it unless a unit system conversion
            ' replaces it.
            Dim fctm_, k_ As Double

            'Concrete Tensile Strength
            k_ = BinaryResources.GetDouble(9)
            Dim fc As Double = fc_

            If Code.UnitSystem > BinaryResources.GetInt(0) Then

                ' k_ comes from DetermineUnitConvertorFy and converts fc into the basis of the
                ' formula.
                k_ = UnitConversions.DetermineUnitConvertorFy(Code.UnitSystem, BinaryResources.GetInt(0))
                fc *= k_

            End If

            ' The strength is multiplied by a constant under the root, and the result is divided
            ' by the same constant.
            fctm_ = BinaryResources.GetDouble(IndexFifteen) * Sqrt(fc * BinaryResources.GetDouble(86)) / BinaryResources.GetDouble(86)

            ' The result is divided by k_ again to return to the caller's units. The step is
            ' skipped when the converter returns the starting constant.
            If k_ <> BinaryResources.GetDouble(9) Then

                fctm_ *= BinaryResources.GetDouble(9) / k_

            End If

            Return fctm_

        End Function


        ''' <summary>
        ''' This is shared and needs no instance. It uses the same steps as ACI_318_fctm, and
        ''' logging happens only when a builder is passed.
        ''' </summary>
        Public Shared Function ACI_318_fcTension(ByRef fc_ As Double, ByRef Code As ProjectInfoHelper.ProjectInfo2, Optional ByVal eq As FormulaFormatting.FractionBuilder = Nothing) As Double

            Dim fctm_, k_ As Double

            'Concrete Tensile Strength
            k_ = BinaryResources.GetDouble(9)
            Dim fc As Double = fc_

            If Code.UnitSystem > BinaryResources.GetInt(0) Then

                k_ = UnitConversions.DetermineUnitConvertorFy(Code.UnitSystem, BinaryResources.GetInt(0))
                fc *= k_

            End If

            fctm_ = BinaryResources.GetDouble(60) * Sqrt(fc * BinaryResources.GetDouble(86)) / BinaryResources.GetDouble(86)

            If k_ <> BinaryResources.GetDouble(9) Then

                fctm_ *= BinaryResources.GetDouble(9) / k_

            End If

            If Not eq Is Nothing Then

                ' The value is rounded to one offset more than Code.Style digits and shown with
                ' Code.Solvent as its unit text.
                eq.Add_SimpleEqual("f_v", "5f_c^(1/2)", TextDecoder.Decode("", 58340) & CStr(Round(fctm_, Code.Style + BinaryResources.GetInt(0))) & " " & Code.Solvent, TextDecoder.Decode("", 61928))

            End If

            Return fctm_

        End Function

        ' ============================================================
        ' ACI 318-19 — crack width at the tension face of a rectangular section
        ' ============================================================

        Public Function ACI_RectCrackWidth(ByRef Section As SectionModule.ConcreteSection,
                                           ByRef Beton As MaterialRoutines.Material, ByRef steelMaterial As MaterialRoutines.Material,
                                           ByRef Code As ProjectInfoHelper.ProjectInfo2,
                                           ByRef M_Service As Double, ByRef Kappa As Double,
                                           ByVal isTop As Double, Optional ByRef Beta As Double = 1.0#,
                                           Optional ByVal ftcracksetup As Double = -1.0#) As Double

            Dim n As Double 'St / Cc
            ' The modular ratio divides the steel modulus by the concrete modulus times Beta, so a
            ' larger Beta lowers n. A Beta of zero divides by zero.
            n = steelMaterial.ElasticModulus / (Beton.ElasticModulus * Beta)

            Dim IgrossXX, hc, M_crakcing, fctm_ As Double

            ' hc and M_crakcing are handed over unassigned. Their later values depend on what
            ' RECT_IgrossXX and McrackingRECT do with these arguments.
            IgrossXX = Section.RECT_IgrossXX(n, hc, M_crakcing)

            ' A ftcracksetup under the threshold takes the tensile strength from ACI_318_fctm
            ' using the concrete's compressive strength. Any other value is used as given.
            If ftcracksetup < BinaryResources.GetDouble(8) Then

                fctm_ = ACI_318_fctm(Beton.CompressiveStrength, Code)

            Else

                fctm_ = ftcracksetup

            End If

            ' yTension measures from hc to the tension face: Height minus hc for the bottom, and
            ' hc itself when isTop is nonzero.
            Dim yTension As Double = Section.Height - hc
            If CBool(isTop) Then
                yTension = hc
            End If

            ' McrackingRECT runs twice with one shared M_crakcing: first with the threshold
            ' constant as moment, then with M_Service. Its final state later divides fs_c_.
            Section.McrackingRECT(fctm_, IgrossXX, Code, BinaryResources.GetDouble(8), M_crakcing, yTension)
            Section.McrackingRECT(fctm_, IgrossXX, Code, M_Service, M_crakcing, yTension)

            ' The neutral-axis depth is found first and passed into the cracked-inertia call. That
            ' call's return value is not kept here.
            Dim x_na As Double = Section.FindNeutralAxisRectSimpleDepth(n, isTop)
            Section.RECT_IcrackXXSimple(n, isTop, x_na)

            ' The steel stress uses the magnitude of curvature times Code.Scale, so the curvature
            ' sign does not matter.
            Dim fs_t As Double = Section.RECT_fsReinforcementSimple(n, Abs(Kappa * Code.Scale), isTop, x_na)
            Dim fs_c_ As Double = BinaryResources.GetDouble(8)
            If M_Service <> BinaryResources.GetDouble(8) Then

                ' This equals M_Service times n over M_crakcing; a zero M_crakcing makes it
                ' infinite.
                fs_c_ = M_Service * steelMaterial.ElasticModulus / (Beton.ElasticModulus * Beta * M_crakcing)

            End If
            Dim fs_c As Double
            fs_c = fs_t - fs_c_

            Dim yt As Double = x_na
            Dim dc_t, dc_c, plate_b As Double


            ' The cover comes from RStop for the top face and RSbot for the bottom at the same
            ' index. Bar spacing is flange width over that layer's Position2.
            If CBool(isTop) Then

                dc_t = Section.RStop(BinaryResources.GetInt(1)).CentreCoord
                dc_c = Section.Height - Section.RStop(BinaryResources.GetInt(1)).CentreCoord
                plate_b = Section.FlangeWidth / Section.RStop(BinaryResources.GetInt(1)).Position2

            Else

                dc_c = Section.Height - Section.RSbot(BinaryResources.GetInt(1)).CentreCoord
                plate_b = Section.FlangeWidth / Section.RSbot(BinaryResources.GetInt(1)).Position2
                dc_t = Section.RSbot(BinaryResources.GetInt(1)).CentreCoord

            End If

            ' Act is a constant times the cover times the spacing, and feeds the Wto width.
            Dim Act As Double = BinaryResources.GetDouble(DepthDivisor) * dc_t * plate_b

            ' This ratio scales steel stress out to the tension face. It divides by dc_c minus the
            ' neutral-axis depth, which must not be zero.
            Dim fst_Calc As Double = (Section.Height - yt) / (dc_c - yt)
            Dim fst_value As Double = steelMaterial.ElasticModulus * Code.Ratio
            ' Wo_t grows with the face stress over steel modulus times Code.Ratio, and with the
            ' root of the cover and the scaled spacing each raised to the same power.
            Dim Wo_t As Double = BinaryResources.GetDouble(DepthDivisor) * (fs_c * fst_Calc / fst_value * Sqrt(dc_t ^ BinaryResources.GetDouble(DepthDivisor) + (BinaryResources.GetDouble(IndexSeventeen) * plate_b) ^ BinaryResources.GetDouble(DepthDivisor)))

            ' Wto is first computed in the input units. When a unit system is active it is
            ' recomputed in converted units and then multiplied by the constant over k_.D.
            Dim Wto As Double = BinaryResources.GetDouble(IndexSixteen) * fs_c * (dc_t * Act) ^ BinaryResources.GetDouble(430) / BinaryResources.GetDouble(86)
            If Code.UnitSystem > BinaryResources.GetInt(0) Then

                Dim k_ As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(Code.UnitSystem, BinaryResources.GetInt(0))
                fs_c *= k_.PoissonRatio / k_.D ^ BinaryResources.GetDouble(DepthDivisor)
                dc_t *= k_.D
                Act *= k_.D ^ BinaryResources.GetDouble(DepthDivisor)
                Wto = BinaryResources.GetDouble(IndexSixteen) * fs_c * (dc_t * Act) ^ BinaryResources.GetDouble(430) / BinaryResources.GetDouble(86)
                Wto *= BinaryResources.GetDouble(9) / k_.D

            End If

            'Final Crack Width
            Return Max(Wo_t, Wto)

        End Function


    End Class
End Module
