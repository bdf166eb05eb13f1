Partial Module ShearDesign
    Partial Public Class ShearCalculator


        'Get the reinforcement on the column
        Public Sub Calculate_Shear_Reinforcement_for_Column(ByRef Section As SectionXmlHelper.ConcreteElement, ByRef Report As FormulaFormatting.FractionBuilder, ByRef gConc As ConcreteCodeDefaults.ConcreteCode, ByRef Design As ProjectInfoHelper.ProjectInfo2)
            ' ShearReport and ReportTitle2 hold the report strings for the two passes; each is
            ' assigned before its pass, so only this run's text remains.
            ShearReport = ""
            ShearReport = ""
            ShearReport += ""
            ShearReport += ""
            ShearReport += ""
            ShearReport += ""
            ShearReport += ""

            Report.Formulas.Add("")
            Report.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2897)) & "")
            Report.Formulas.Add("")

            Report.Formulas.Add("")
            Report.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2895)) & "")

            Report.Formulas.Add("")

            ' Safety holds one flag per entry of a resource count. Its elements are handed by
            ' reference as useOption, so the callee may set them. The first pass passes the
            ' element at GetInt(1) and the second the one at GetInt(0).
            Dim Safety As Boolean() = New Boolean(BinaryResources.GetInt(3) - 1) {}
            ' First pass: section, shear forces, axial force and Y moment all come from the index
            ' read as GetInt(0). VEd2 goes in as the design shear and VEd1 as the maximum shear
            ' that the EC2 route checks against the strut limit; the ACI route uses the larger
            ' absolute value of the two.
            Dim VEd1 As Double = Return_VE1(Section, BinaryResources.GetInt(0))
            Dim VEd2 As Double = Return_VE2(Section, BinaryResources.GetInt(0))
            Dim Ned As Double = Return_Ned(Section, BinaryResources.GetInt(0))
            Dim MEdy As Double = Return_MedY(Section, BinaryResources.GetInt(0))
            Calculate_Shear_Reinforcement_for_Column_Section(Section.ConcreteSections(BinaryResources.GetInt(0)), ShearReport, Report, gConc, Design, Safety(BinaryResources.GetInt(1)), VEd2, VEd1, Ned, BinaryResources.GetInt(0), MEdy)


            ReportTitle2 = ""
            ReportTitle2 += ""
            ReportTitle2 += ""

            Report.Formulas.Add("")
            Report.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2896)) & "")
            Report.Formulas.Add("")
            ' The second pass repeats this with the index from GetInt(1), using the Z moment
            ' instead of the Y moment. It again passes VEd2_ before VEd1_.
            Dim VEd1_ As Double = Return_VE1(Section, BinaryResources.GetInt(1))
            Dim VEd2_ As Double = Return_VE2(Section, BinaryResources.GetInt(1))
            Dim Ned_ As Double = Return_Ned(Section, BinaryResources.GetInt(1))
            Dim MEdz As Double = Return_MedZ(Section, BinaryResources.GetInt(1))
            Calculate_Shear_Reinforcement_for_Column_Section(Section.ConcreteSections(BinaryResources.GetInt(1)), ReportTitle2, Report, gConc, Design, Safety(BinaryResources.GetInt(0)), VEd2_, VEd1_, Ned_, BinaryResources.GetInt(0), MEdz)


            ' Int rounds down, so the stored spacings are whole numbers; for example, 187.6
            ' becomes 187. The fractional values stay in ShearSpacingHorizontal and Sh_crit.
            Section.ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing = Int(Section.ConcreteSections(BinaryResources.GetInt(0)).ShearSpacingHorizontal)
            Section.ConcreteSections(BinaryResources.GetInt(0)).Shear_Spacing_Critical = Int(Section.ConcreteSections(BinaryResources.GetInt(0)).Sh_crit)
            Section.ConcreteSections(BinaryResources.GetInt(1)).Shear_Spacing = Int(Section.ConcreteSections(BinaryResources.GetInt(1)).ShearSpacingHorizontal)
            Section.ConcreteSections(BinaryResources.GetInt(1)).Shear_Spacing_Critical = Int(Section.ConcreteSections(BinaryResources.GetInt(1)).Sh_crit)


            ' SpacingValue takes the smaller horizontal spacing of the two sections, so the
            ' tighter direction governs the whole column; for example, 150 and 200 give 150.
            Section.SpacingValue = Math.Min(Section.ConcreteSections(BinaryResources.GetInt(1)).ShearSpacingHorizontal, Section.ConcreteSections(BinaryResources.GetInt(0)).ShearSpacingHorizontal)
            ' First bar distances and offsets are set from fixed resource values before hc is
            ' computed, since hc subtracts both first bar distances.
            Section.L_first_bar_Start = BinaryResources.GetDouble(69)
            Section.L_first_bar_End = BinaryResources.GetDouble(69)
            Section.L_offser_Start = BinaryResources.GetDouble(8)
            Section.L_offset_End = BinaryResources.GetDouble(8)
            Dim Lclear As Double = Section.Length
            Dim Lcrit As Double
            Dim hc As Double
            ' The branch follows the code stored at BarCount3 in SlabDesign.MaterialCodes, not the
            ' gConc argument. Outside ACI, Lcrit is the Lcrit_Start already stored on the element.
            If Not SlabDesign.MaterialCodes(BarCount3).IsACI() Then
                Lcrit = Section.Lcrit_Start
                ' hc is the clear length minus DepthDivisor times Lcrit and both first bar
                ' distances. It is floored at the resource value at index 8, so a short column
                ' never gets a middle length below that value.
                hc = Math.Max(Lclear - BinaryResources.GetDouble(DepthDivisor) * Lcrit - Section.L_first_bar_Start - Section.L_first_bar_End, BinaryResources.GetDouble(8))
            Else
                Dim s_short_diameter As Double
                ' For ACI the critical length is derived as Return_D of the section at GetInt(1)
                ' times Design.Span, divided by DepthDivisor. It is written to both Lcrit_Start
                ' and Lcrit_End so later steps see the same value at each end.
                s_short_diameter = Return_D(Section, BinaryResources.GetInt(1)) * Design.Span
                Lcrit = s_short_diameter / BinaryResources.GetDouble(DepthDivisor)
                Section.Lcrit_End = s_short_diameter / BinaryResources.GetDouble(DepthDivisor)
                Section.Lcrit_Start = s_short_diameter / BinaryResources.GetDouble(DepthDivisor)
                hc = Math.Max(Lclear - BinaryResources.GetDouble(DepthDivisor) * Lcrit - Section.L_first_bar_Start - Section.L_first_bar_End, BinaryResources.GetDouble(8))

            End If


            ' The position table receives the element after its spacing value and first bar
            ' distances have been set above, together with Lclear, Lcrit and hc.
            Calculate_shear_reinf_possition_table_columns(Section, Lclear, Lcrit, hc, Design)

        End Sub
        ''' <summary>
        ''' Returns a shear resistance for one section, boxed as Object. Without links it is the
        ''' smaller of the concrete capacity and the crushing limit. With link area above the
        ''' resource threshold, it becomes the larger of the VR_Steel capacity and the concrete
        ''' capacity, so the crushing limit no longer caps it. gVEd fills the argument slot that the
        ''' column routines use for axial force.
        ''' </summary>
        Public Function Calculate_Shear_CAP_Section_EC2(ByRef gSection As SectionModule.ConcreteSection, ByRef gPhase As String, ByRef gVEd As Double,
    ByRef Design As ProjectInfoHelper.ProjectInfo2, ByRef gConc As ConcreteCodeDefaults.ConcreteCode, ByRef gSteel As FormulaFormatting.FractionBuilder, ByRef Minimum_Plastic_Rotation_Only_on_Beam As Boolean) As Object


            Dim kt As Double = Return_kt(Design, gConc)
            Dim alfan As Double
            ' CRDC here comes from the resource value at index 83, not from gConc.gConc as in the
            ' column routines.
            Dim CRDC As Double = Return_CRDC(BinaryResources.GetDouble(83), gPhase, Design, gSteel)
            Dim k As Double = Return_k_shear_beams(gSection, gPhase, Design, gSteel)
            Dim pl As Double = Return_pl(gSection, gPhase, Design, gSteel, Minimum_Plastic_Rotation_Only_on_Beam)
            Dim scp As Double = return_SCP(gSection, gPhase, Design, gSteel, gVEd)
            Dim D As Double = Return_D(gSection)
            Dim Tw As Double
            If gSection.Type = BinaryResources.GetInt(IndexFifteen) Then
                Tw = gSection.Height / BinaryResources.GetDouble(DepthDivisor)
            Else
                Tw = gSection.WebThickness
            End If

            Dim FC As Double = gSection.ConcreteStrength
            Dim z As Double = Return_Z(gSection, gPhase, Design, gSteel)
            Dim V1 As Double = Return_V1(gSection, gPhase, Design, gSteel, gConc)
            Dim Fcd As Double = Return_Fcd(gSection, gConc.gConc, gConc.TensionStrength, kt)
            Dim VRDmax As Double
            Dim VRD1 As Double = Return_VRD1(gSection, CRDC, k, pl, scp, D, Tw, FC, BinaryResources.GetDouble(286), gPhase, Design, gSteel)
            Dim VRD2 As Double = Return_VRD2(gSection, k, FC, scp, D, Tw, BinaryResources.GetDouble(286), gPhase, Design, gSteel)
            Dim VRDC As Double = Return_VRDC(VRD1, VRD2, gPhase, Design, gSteel)
            VRDmax = Return_VRDmax(gSection, Tw, z, Fcd, V1, BinaryResources.GetDouble(9), gPhase, Design, gSteel)
            Dim VR As Double = Math.Min(VRDC, VRDmax)
            Dim Asw As Double = Return_Asw(gSection, gPhase, Design, gSteel)
            Dim VRDsteel As Double

            If Asw > BinaryResources.GetDouble(8) Then
                ' VR_Steel does not read its alpha argument, so this capacity depends only on Asw,
                ' the horizontal spacing, D and Design.Ratio.
                VRDsteel = VR_Steel(Asw, alfan, gSection.ShearSpacingHorizontal, D, Design)
                Dim pw_min As Double = Return_pw_min(gSection, gPhase, Design, gSteel)
                VR = Math.Max(VRDsteel, VRDC)
            End If
            Return VR
        End Function
        ''' <summary>
        ''' Returns Asw times Design.Ratio times D over the spacing; for example, Asw 1.0, Ratio
        ''' 400, D 500 and Sh 200 give 1000. When Sh is not above the resource threshold, the
        ''' function returns its default of zero.
        ''' </summary>
        Public Function VR_Steel(ByRef Asw As Double, ByRef alpha As Double, ByRef Sh As Double, ByRef D As Double, ByRef Design As ProjectInfoHelper.ProjectInfo2) As Double

            If Sh > BinaryResources.GetDouble(8) Then
                VR_Steel = Asw * Design.Ratio * D / Sh
            End If

        End Function
        ''' <summary>
        ''' Computes the steel shear capacity of a column section, capped by the crushing limit.
        ''' With special False the link area comes from Return_Asw. With special True it is derived
        ''' from the shear rebar area, and a section without link area falls back to the concrete
        ''' capacity. Each step is also logged to gSteel.
        ''' </summary>
        Public Function EC2_Column_Shear_Capacity(ByRef concSection As SectionModule.ConcreteSection, ByRef special As Boolean, ByRef design As ProjectInfoHelper.ProjectInfo2, ByRef gConc As ConcreteCodeDefaults.ConcreteCode, ByRef gSteel As FormulaFormatting.FractionBuilder, ByRef b_stirrup As Boolean, ByRef stirrup_amount As Double) As Double
            Dim VRDC, VRDmax, Ast_or_Asw, VRDsteel As Double
            ' alfan starts at resource value 8 and becomes stirrup_amount when b_stirrup is set.
            ' It goes to return_SCP in the slot the other routines use for axial force.
            Dim alfan As Double = BinaryResources.GetDouble(8)
            If b_stirrup Then alfan = stirrup_amount
            ' theta is scaled by the resource factor at index 242 and then clamped: first raised
            ' to the lower bound, then cut to the upper bound, so the upper bound wins if the
            ' bounds cross. Math.Tan later reads it as radians.
            Dim theta As Double = concSection.Theta
            theta *= BinaryResources.GetDouble(242)
            theta = Math.Max(theta, BinaryResources.GetDouble(1870))
            theta = Math.Min(theta, BinaryResources.GetDouble(231))
            Dim kt As Double = Return_kt(design, gConc)
            gSteel.Add_SimpleEqual("", "", Math.Round(kt, BinaryResources.GetInt(2)), "")
            Dim PhaseColumn As String
            Dim CRDC As Double = Return_CRDC(gConc.gConc, PhaseColumn, design, gSteel)
            Dim k As Double = Return_k_shear_beams(concSection, PhaseColumn, design, gSteel)
            Dim pl As Double = Return_pl(concSection, PhaseColumn, design, gSteel, CBool(BinaryResources.GetInt(0)))
            Dim scp As Double = return_SCP(concSection, PhaseColumn, design, gSteel, alfan)
            Dim D As Double = Return_D(concSection)
            Dim Tw As Double
            ' For the section type equal to the IndexFifteen resource, the width is Height over
            ' DepthDivisor and both values are printed; otherwise the web thickness is used and
            ' printed.
            If concSection.Type = BinaryResources.GetInt(IndexFifteen) Then
                Tw = concSection.Height / BinaryResources.GetDouble(DepthDivisor)
                gSteel.Add_SimpleEqual("", "", Math.Round(concSection.Height, design.Alignment), design.Finish)
                gSteel.Add_TwoParameterMultiply("", "", "", "", "", "", Math.Round(Tw, design.Alignment), design.Finish)

            Else
                Tw = concSection.WebThickness
                gSteel.Add_SimpleEqual("", "", Math.Round(concSection.WebThickness, design.Alignment), design.Finish)
            End If
            Dim FC As Double = concSection.ConcreteStrength
            gSteel.Add_SimpleEqual("", "", Math.Round(FC, design.Style), design.Hardener)
            Dim z As Double = Return_Z(concSection, PhaseColumn, design, gSteel)
            Dim V1 As Double = Return_V1(concSection, PhaseColumn, design, gSteel, gConc)
            Dim Fcd As Double = Return_Fcd(concSection, gConc.gConc, gConc.TensionStrength, kt, gSteel, design)
            Dim Fyd As Double = Return_Fyd(gConc, concSection.SteelYieldStrength, gConc.gSteel, gSteel, design)
            Dim VRD1 As Double = Return_VRD1(concSection, CRDC, k, pl, scp, D, Tw, FC, BinaryResources.GetDouble(286), PhaseColumn, design, gSteel)
            Dim VRD2 As Double = Return_VRD2(concSection, k, FC, scp, D, Tw, BinaryResources.GetDouble(286), PhaseColumn, design, gSteel)
            VRDC = Return_VRDC(VRD1, VRD2, PhaseColumn, design, gSteel)
            VRDmax = Return_VRDmax(concSection, Tw, z, Fcd, V1, BinaryResources.GetDouble(9), PhaseColumn, design, gSteel)
            ' In the normal case the link area per unit comes from the section through Return_Asw
            ' and is logged there.
            If Not special Then
                Ast_or_Asw = Return_Asw(concSection, PhaseColumn, design, gSteel)
            ElseIf concSection.ShearSpacingHorizontal > BinaryResources.GetDouble(8) Or concSection.ShearSpacingVertical > BinaryResources.GetDouble(8) Then
                Ast_or_Asw = concSection.ShearRebar.SteelArea * concSection.FlangeWidth / concSection.ShearSpacingVertical
            End If
            ' With link area the steel formula is used. With none, special sections take VRDC,
            ' while others keep VRDsteel at zero.
            If Ast_or_Asw > BinaryResources.GetDouble(8) Then
                VRDsteel = EC2_ShearCapacity_Steel(Ast_or_Asw, concSection.ShearSpacingHorizontal, D, Fyd, theta, gSteel, design)
            ElseIf special Then
                VRDsteel = VRDC
            End If


            ' The returned capacity never exceeds VRDmax; when it is cut, the limit is logged to
            ' gSteel.
            If VRDsteel > VRDmax Then
                gSteel.Add_SimpleEqual("", "", Math.Round(VRDmax, design.Style), design.Material)
                VRDsteel = VRDmax
            End If
            Return VRDsteel
        End Function
        ''' <summary>
        ''' The capacity is area over spacing times the resource factor at 247, times D, times the
        ''' factor at 9 over tan theta, times Fyd and Design.Ratio. It is logged rounded to
        ''' design.Style places but returned unrounded.
        ''' </summary>
        Public Function EC2_ShearCapacity_Steel(ByRef Ast_or_Asw As Double, ByRef Sh As Double, ByRef D As Double, ByRef Fyd As Double, ByRef Theta As Double, ByRef gSteel As FormulaFormatting.FractionBuilder, ByRef Design As ProjectInfoHelper.ProjectInfo2) As Double
            Dim VRDsteel As Double = Ast_or_Asw / Sh * BinaryResources.GetDouble(247) * D * (BinaryResources.GetDouble(9) / Math.Tan(Theta)) * Fyd * Design.Ratio
            gSteel.Add_ThreeParameterMultiply("", "", "", "", "", "", "" & GeometryHelpers.ConfigTextThirteen & "", "", Math.Round(VRDsteel, Design.Style), Design.Material)
            Return VRDsteel
        End Function
        ''' <summary>
        ''' Takes the same inputs and logging as EC2_Column_Shear_Capacity but returns the
        ''' concrete-only capacity bounded by the crushing limit; for example, VRDC 180 with VRDmax
        ''' 150 returns 150.
        ''' </summary>
        Public Function EC2_vc(ByRef concSection As SectionModule.ConcreteSection, ByRef special As Boolean, ByRef design As ProjectInfoHelper.ProjectInfo2, ByRef gConc As ConcreteCodeDefaults.ConcreteCode, ByRef gSteel As FormulaFormatting.FractionBuilder, ByRef b_stirrup As Boolean, ByRef stirrup_amount As Double) As Double
            Dim VRDC, VRDmax As Double
            Dim alfan As Double = BinaryResources.GetDouble(8)
            If b_stirrup Then alfan = stirrup_amount
            Dim theta As Double = concSection.Theta
            theta *= BinaryResources.GetDouble(242)
            theta = Math.Max(theta, BinaryResources.GetDouble(1870))
            theta = Math.Min(theta, BinaryResources.GetDouble(231))
            Dim kt As Double = Return_kt(design, gConc)
            gSteel.Add_SimpleEqual("", "", Math.Round(kt, BinaryResources.GetInt(2)), "")
            Dim PhaseColumn As String
            Dim CRDC As Double = Return_CRDC(gConc.gConc, PhaseColumn, design, gSteel)
            Dim k As Double = Return_k_shear_beams(concSection, PhaseColumn, design, gSteel)
            Dim pl As Double = Return_pl(concSection, PhaseColumn, design, gSteel, CBool(BinaryResources.GetInt(0)))
            Dim scp As Double = return_SCP(concSection, PhaseColumn, design, gSteel, alfan)
            Dim D As Double = Return_D(concSection)
            Dim Tw As Double
            If concSection.Type = BinaryResources.GetInt(IndexFifteen) Then
                Tw = concSection.Height / BinaryResources.GetDouble(DepthDivisor)
                gSteel.Add_SimpleEqual("", "", Math.Round(concSection.Height, design.Alignment), design.Finish)
                gSteel.Add_TwoParameterMultiply("", "", "", "", "", "", Math.Round(Tw, design.Alignment), design.Finish)

            Else
                Tw = concSection.WebThickness
                gSteel.Add_SimpleEqual("", "", Math.Round(concSection.WebThickness, design.Alignment), design.Finish)
            End If
            Dim FC As Double = concSection.ConcreteStrength
            gSteel.Add_SimpleEqual("", "", Math.Round(FC, design.Style), design.Hardener)
            Dim z As Double = Return_Z(concSection, PhaseColumn, design, gSteel)
            Dim V1 As Double = Return_V1(concSection, PhaseColumn, design, gSteel, gConc)
            Dim Fcd As Double = Return_Fcd(concSection, gConc.gConc, gConc.TensionStrength, kt, gSteel, design)
            Dim Fyd As Double = Return_Fyd(gConc, concSection.SteelYieldStrength, gConc.gSteel, gSteel, design)
            Dim VRD1 As Double = Return_VRD1(concSection, CRDC, k, pl, scp, D, Tw, FC, BinaryResources.GetDouble(286), PhaseColumn, design, gSteel)
            Dim VRD2 As Double = Return_VRD2(concSection, k, FC, scp, D, Tw, BinaryResources.GetDouble(286), PhaseColumn, design, gSteel)
            VRDC = Return_VRDC(VRD1, VRD2, PhaseColumn, design, gSteel)
            VRDmax = Return_VRDmax(concSection, Tw, z, Fcd, V1, BinaryResources.GetDouble(9), PhaseColumn, design, gSteel)
            VRDC = Math.Min(VRDmax, VRDC)
            Return VRDC
        End Function
        ''' <summary>
        ''' Converts the strength of the section at GetInt(1) into the units of MaterialTable entry
        ''' GetInt(0) by the ratio of the two d factors. It adds the resource offset at 93 in those
        ''' units, then converts the sum back, so the offset is applied in one fixed unit whatever
        ''' the project's unit system.
        ''' </summary>
        Public Function Return_Fcm_Slab(ByRef gSlab As SlabReinforcement.RcSlab, ByRef design As ProjectInfoHelper.ProjectInfo2) As Double
            '11.3.1 Mean compressive strength 
            Return (gSlab.Sections(BinaryResources.GetInt(1)).ConcreteStrength * UnitConversions.MaterialTable(design.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d + BinaryResources.GetDouble(93)) * (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(design.UnitSystem - BinaryResources.GetInt(0)).d)
        End Function
        ''' <summary>
        ''' temp is the slab strength in base units. Fcm from Return_Fcm_Slab is converted the same
        ''' way, so both branches work in base units before the result is converted back.
        ''' </summary>
        Public Function Return_Fctm(ByRef gSlab As SlabReinforcement.RcSlab, ByRef design As ProjectInfoHelper.ProjectInfo2) As Double
            'Mean axial tensile strength
            Dim temp As Double = gSlab.Sections(BinaryResources.GetInt(1)).ConcreteStrength * UnitConversions.MaterialTable(design.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d
            Dim Fcm As Double
            Dim rtn As Double
            Fcm = Return_Fcm_Slab(gSlab, design)
            Fcm = Fcm * UnitConversions.MaterialTable(design.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d


            ' Below the resource threshold at 87 a power law of temp is used; from the threshold
            ' up, a logarithm of Fcm is used. The switch is decided on temp, not on Fcm.
            If temp < BinaryResources.GetDouble(87) Then
                rtn = BinaryResources.GetDouble(5) * temp ^ BinaryResources.GetDouble(431)
            Else
                rtn = BinaryResources.GetDouble(IndexNineteen) * Math.Log(BinaryResources.GetDouble(9) + Fcm / BinaryResources.GetDouble(85))
            End If

            ' Converts back into the project unit system and rounds to GetInt(2) decimals, so
            ' callers get a rounded value in project units.
            rtn *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(design.UnitSystem - BinaryResources.GetInt(0)).d
            rtn = Math.Round(rtn, BinaryResources.GetInt(2))
            Return rtn
        End Function
        ''' <summary>
        ''' Returns alpha_t times the strength of section s over gammaC, rounded. Unlike
        ''' Return_Fcd_Slab_with_string, gACC is not multiplied in, so the two results differ
        ''' whenever gACC is not one.
        ''' </summary>
        Public Function Return_Fcd_Slab(ByRef gSlab As SlabReinforcement.RcSlab, ByRef s As Integer, ByRef gammaC As Double, ByRef gACC As Double, ByRef alpha_t As Double) As Double
            Return Math.Round(alpha_t * gSlab.Sections(s).ConcreteStrength / gammaC, BinaryResources.GetInt(2))
        End Function
        Public Function Return_Fcd_Slab_with_string(ByRef gSlab As SlabReinforcement.RcSlab, ByRef s As Integer, ByRef gammaC As Double, ByRef gACC As Double, ByRef alpha_t As Double, ByRef gReport As FormulaFormatting.FractionBuilder) As Double
            Dim rtn As Double = gACC * alpha_t * gSlab.Sections(s).ConcreteStrength / gammaC
            rtn = Math.Round(rtn, BinaryResources.GetInt(2))
            ' The line is written only when IsActive is set; the returned value is the same either
            ' way.
            If IsActive Then
                Dim tmp As String
                tmp = " " & Math.Round(rtn, BinaryResources.GetInt(2)) & ""
                gReport.Formulas.Add(tmp)
            End If
            Return rtn

        End Function
        ''' <summary>
        ''' Returns design yield strength as SteelYield of section s over gammaFsteel, rounded to
        ''' GetInt(2) decimals.
        ''' </summary>
        Public Function Return_Fyd_slab(ByRef gSlab As SlabReinforcement.RcSlab, ByRef s As Integer, ByRef gammaFsteel As Double, ByRef gReport As FormulaFormatting.FractionBuilder) As Double
            Return Math.Round(gSlab.Sections(s).SteelYield / gammaFsteel, BinaryResources.GetInt(2))


        End Function

    End Class
End Module
