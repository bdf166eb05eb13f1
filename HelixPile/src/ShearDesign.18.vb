Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Works out the required longitudinal steel area for one column section and writes it back
        ''' through requiredAs. It also appends text to report and formula lines to formulas.
        ''' success ends True only when the chart lookup yields omega. The result is the area from
        ''' the omega chart, raised to the minimum and then lowered to the maximum, so the maximum
        ''' wins if the two limits cross.
        ''' </summary>
        Public Sub Calc_As_col_req(ByRef concreteSection As SectionModule.ConcreteSection, ByRef requiredAs As Double, ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef success As Boolean, ByRef formulas As FormulaFormatting.FractionBuilder, ByRef axialLoad As Double, ByRef momentY As Double, ByRef momentZ As Double, ByRef layoutType As Integer, ByRef useReducedMinimum As Boolean)
            Dim maxAs As Double
            Dim minAs As Double
            Dim rotAs As Double
            Dim kt As Double
            Dim sectionWidth As Double
            Dim sectionDepth As Double
            Dim fcd As Double
            Dim effectiveDepth As Double
            Dim bSt As Double
            Dim fyd As Double
            Dim fck As Double
            Dim fyk As Double
            Dim dDivH As Double
            Dim vCol As Double
            Dim mmY As Double
            Dim mmZ As Double
            Dim omega As Double
            Dim reduction As Double
            Dim text As String

            ' kt feeds only the design concrete strength fcd. fcd is then reused by the axial
            ' ratio, both moment ratios and the steel area from omega, so it must be computed
            ' first.
            kt = Return_kt(project, code)
            fcd = Return_Fcd(concreteSection, code.gConc, code.TensionStrength, kt)
            ' Section type 4 takes both width and depth from Height divided by the same
            ' DepthDivisor resource value; other types use web thickness by full height.
            If concreteSection.Type = 4 Then
                sectionWidth = concreteSection.Height / BinaryResources.GetDouble(DepthDivisor)
                sectionDepth = concreteSection.Height / BinaryResources.GetDouble(DepthDivisor)
            Else
                sectionWidth = concreteSection.WebThickness
                sectionDepth = concreteSection.Height
            End If
            effectiveDepth = Return_D(concreteSection)
            bSt = Return_B_st(concreteSection)
            fyd = Return_Fyd(code, concreteSection, code.gSteel, project)
            fck = concreteSection.ConcreteStrength
            fyk = concreteSection.SteelYieldStrength
            ' d/h, the axial ratio vCol and the moment ratios are the inputs read by
            ' Return_Graph_Omega. Each call also writes its own lines to report and formulas, so
            ' the order of these calls sets the order of the printed steps.
            dDivH = Return_d_div_h(concreteSection, sectionDepth, report, IsActive, formulas)
            vCol = Return_v_col(concreteSection, axialLoad, sectionWidth, sectionDepth, fcd, report, IsActive, formulas, project)
            ' For type 4 both moments are passed by reference to Return_Comp_Moment and
            ' Return_mm_circ_col before the ratio calls below, so any change those make to momentY
            ' or momentZ is what mmY and mmZ see.
            If concreteSection.Type = 4 Then
                Return_Comp_Moment(momentY, momentZ, project, formulas)
                Return_mm_circ_col(momentY, sectionWidth, sectionDepth, fcd, report, formulas, project)
            End If
            mmY = Return_mmy_col(concreteSection, momentY, sectionWidth, sectionDepth, fcd, report, IsActive, formulas, project)
            mmZ = Return_mmz_col(concreteSection, momentZ, sectionWidth, sectionDepth, fcd, report, IsActive, formulas, project)
            ' The axial ratio goes in with its sign flipped. When no omega is found, a note is
            ' added, success is set False and the sub leaves at once, so requiredAs keeps whatever
            ' it held before; callers must check success.
            If Not Return_Graph_Omega(concreteSection, layoutType, mmY, mmZ, -vCol, dDivH, omega, report) Then
                formulas.Add_SimpleText(TextDecoder.Decode("", 63592))
                success = False
                Exit Sub
            End If

            formulas.Add_SimpleEqual(TextDecoder.Decode("", 59090), "", CStr(Math.Round(omega, 5)), TextDecoder.Decode("", 62621))

            ' The reduction multiplier depends on omega, vCol and the code, and is passed into
            ' Return_As_Rot_Req along with omega to form the chart area.
            reduction = Return_reduction_multiplier(omega, vCol, code)
            rotAs = Return_As_Rot_Req(concreteSection, omega, sectionWidth, sectionDepth, fcd, fyd, report, project, reduction, formulas)
            Dim colMin As Double
            ' With the normal minimum, minAs is the column minimum. With the reduced option, minAs
            ' is a resource fraction of the chart area, set only when that area is below the
            ' column minimum; otherwise minAs keeps its default of zero and no lower clamp
            ' applies.
            If Not useReducedMinimum Then
                minAs = Return_As_col_min(concreteSection, sectionWidth, sectionDepth, fyd, axialLoad, report, project, formulas, code)
            Else
                colMin = Return_As_col_min(concreteSection, sectionWidth, sectionDepth, fyd, axialLoad, report, project, formulas, code)
                If rotAs < colMin Then
                    minAs = rotAs * BinaryResources.GetDouble(1869)
                    formulas.Add_SimpleText(TextDecoder.Decode("", 60681))
                End If
            End If
            ' maxAs is computed in both minimum modes, so the upper limit is applied either way.
            maxAs = Return_As_col_max(concreteSection, sectionWidth, sectionDepth, report, project, formulas, code)

            requiredAs = rotAs

            ' Example: rotAs 800, minAs 1000 and maxAs 4000 give requiredAs 1000 plus a note;
            ' rotAs 5000 with the same limits gives 4000. Each clamp adds its own text line.
            If requiredAs < minAs Then
                requiredAs = minAs
                formulas.Add_SimpleText(TextDecoder.Decode("", 62975))
            End If
            If requiredAs > maxAs Then
                requiredAs = maxAs
                formulas.Add_SimpleText(TextDecoder.Decode("", 58145))
            End If

            ' The area rounded to three decimals is appended to report with the project unit text,
            ' and the same rounded value goes into formulas as a separate line.
            report = report & TextDecoder.Decode("", 58709) & Math.Round(requiredAs, 3) & TextDecoder.Decode("", 62565) & project.Texture & TextDecoder.Decode("", 60557)

            text = TextDecoder.Decode("", 61678) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2893)) & TextDecoder.Decode("", 59821) & Math.Round(requiredAs, 3) & TextDecoder.Decode("", 60115)
            formulas.Formulas.Add(text)
            success = True
        End Sub

        ''' <summary>
        '''  Calculates Provided As from Autodesign
        ''' </summary>
        Public Sub Calculate_Column_Provided_As(ByRef element As SectionXmlHelper.ConcreteElement, ByRef asFirst As Double, ByRef asSecond As Double, ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef formulas As FormulaFormatting.FractionBuilder)
            ' Bars for both sections are chosen from the larger of element.s and element.u, so the
            ' two directions share a layout sized by the governing area.
            Dim maxAs As Double = Math.Max(element.s, element.u)
            element.SetBarsFromAutoDesign(True, maxAs, element.ConcreteSections(0), Me, project)
            element.SetBarsFromAutoDesign(True, maxAs, element.ConcreteSections(1), Me, project)
            ' Bar count, total area rounded to three decimals and bar name all come from section 0
            ' and the bar of its first stop; nothing from section 1 is printed.
            Dim numberOfBars% = element.ConcreteSections(0).ReturnNumberOfBars()
            Dim barArea# = element.ConcreteSections(0).ReturnTotalLongBarArea() : barArea = Math.Round(barArea, 3)
            Dim sd$ = element.ConcreteSections(0).RStop(0).Bar.Name
            report = report & TextDecoder.Decode("", 61008) & numberOfBars & sd & TextDecoder.Decode("", 62747) & barArea & TextDecoder.Decode("", 63639) & project.Texture & TextDecoder.Decode("", 63568)
            Dim br$
            br = TextDecoder.Decode("", 58599) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2845)) & numberOfBars & sd & TextDecoder.Decode("", 62747) & barArea & TextDecoder.Decode("", 63223)
            formulas.Formulas.Add(br)
        End Sub

        ''' <summary>
        '''  A and B needed min reinforcements are needed
        ''' </summary>
        Public Sub Calculate_Column_longitudinal_As_req(ByRef element As SectionXmlHelper.ConcreteElement, ByRef success As Boolean, ByRef formulas As FormulaFormatting.FractionBuilder, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef project As ProjectInfoHelper.ProjectInfo2)
            Dim nEd#
            Dim mEdY#
            Dim mEdZ#
            Dim t As Double
            ' Input data is written first. CalculationLog is then assigned, not appended, so text
            ' from an earlier run does not carry over.
            Create_input_data_string_for_Single_Column(element, project, False, formulas, code)
            Me.CalculationLog = TextDecoder.Decode("", 61247)
            Me.CalculationLog += TextDecoder.Decode("", 57517)
            Me.CalculationLog += TextDecoder.Decode("", 61247)
            Me.CalculationLog += TextDecoder.Decode("", 59913)
            Me.CalculationLog += TextDecoder.Decode("", 62215)
            Me.CalculationLog += TextDecoder.Decode("", 61615)
            Me.CalculationLog += TextDecoder.Decode("", 59913)

            ' Section headings use report configuration texts chosen by indices read from
            ' BinaryResources.
            formulas.Formulas.Add(TextDecoder.Decode("", 62939) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2894)) & TextDecoder.Decode("", 63513))
            formulas.Formulas.Add(TextDecoder.Decode("", 60487))
            formulas.Formulas.Add(TextDecoder.Decode("", 62363))
            formulas.Formulas.Add(TextDecoder.Decode("", 62939) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2895)) & TextDecoder.Decode("", 63513))

            formulas.Formulas.Add(TextDecoder.Decode("", 58797))
            ' First direction: forces are read at index 1 of the element, the area goes into
            ' element.s and the text into CalculationLog.
            nEd = Return_Ned(element, 1)
            mEdY = Return_MedY(element, 1)
            mEdZ = Return_MedZ(element, 1)
            Calc_As_col_req(element.ConcreteSections(1), element.s, Me.CalculationLog, project, code, success, formulas, nEd, mEdY, mEdZ, element.LayoutType, False)
            Me.ResultLog = TextDecoder.Decode("", 59913)
            Me.ResultLog += TextDecoder.Decode("", 58411)
            Me.ResultLog += TextDecoder.Decode("", 59332)
            Me.ResultLog += TextDecoder.Decode("", 59913)

            formulas.Formulas.Add(TextDecoder.Decode("", 62363))
            formulas.Formulas.Add(TextDecoder.Decode("", 62939) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2896)) & TextDecoder.Decode("", 63513))

            formulas.Formulas.Add(TextDecoder.Decode("", 58797))
            ' Second direction: section 0 and forces at index 0, with the area in element.u and
            ' the text in ResultLog. Both calls share the same success variable, so its final
            ' value is the one set by this second call.
            nEd = Return_Ned(element, 0)
            mEdY = Return_MedY(element, 0)
            mEdZ = Return_MedZ(element, 0)
            Calc_As_col_req(element.ConcreteSections(0), element.u, Me.ResultLog, project, code, success, formulas, nEd, mEdY, mEdZ, element.LayoutType, False)

            ' Once both areas are known, bars are set from the larger one.
            ' Calculate_Column_Provided_As then makes the same selection again and reports it.
            t = Math.Max(element.s, element.u)
            element.SetBarsFromAutoDesign(True, t, element.ConcreteSections(0), Me, project)
            element.SetBarsFromAutoDesign(True, t, element.ConcreteSections(1), Me, project)

            Calculate_Column_Provided_As(element, element.s, element.u, Me.ResultLog, project, code, formulas)
            formulas.Formulas.Add(TextDecoder.Decode("", 62363))
        End Sub

        ''' <summary>
        ''' Finds maximum and minimum rebar diameters for Column (Old Procedure)
        ''' </summary>
        Public Sub Find_maximum_minimum_Rebar_diameter_Columns(ByRef element As SectionXmlHelper.ConcreteElement)

            ''find maximum and minimum diameter for each rebar check
            element.CornerRebar.Diameter = BinaryResources.GetDouble(8)
            ' Both corner and side rebars start from the resource diameter at index 8 before the
            ' scan, so the result does not depend on an earlier run; only CornerRebar is updated
            ' afterwards.
            element.SideRebar.Diameter = BinaryResources.GetDouble(8)
            Dim dMax#
            Dim dMin#
            For i = 0 To 1
                ' The whole bar object from the first stop of section 0 or 1 replaces CornerRebar
                ' when its diameter is larger. On equal diameters the earlier bar is kept, and
                ' only the first stop of each section is examined.
                If element.ConcreteSections(i).RStop(0).Bar.Diameter > element.CornerRebar.Diameter Then element.CornerRebar = element.ConcreteSections(i).RStop(0).Bar
            Next
            dMax = element.CornerRebar.Diameter
            ' dMin is dMax less a fixed resource step. Both diameters are mapped to entries of the
            ' CountryLookup rebar list through SlabDesign.RebarFromDiameter, giving Rmax and Rmin.
            dMin = dMax - BinaryResources.GetDouble(82)
            element.Rmax = SlabDesign.RebarFromDiameter(CountryLookup.Rebars(), dMax)
            element.Rmin = SlabDesign.RebarFromDiameter(CountryLookup.Rebars(), dMin)
        End Sub

        ''' <summary>
        ''' Recheck  all Sections and Pass minimum Diameter if less than MINIMUM
        ''' </summary>
        Public Sub Recheck_All_Sections_And_Pass_Minimum_Diameter_if_less_than_Minimum_Columns(ByRef element As SectionXmlHelper.ConcreteElement)
            ' Needs Rmin to be set already, as Find_maximum_minimum_Rebar_diameter_Columns does.
            ' Every stop of every section is visited; a bar thinner than Rmin is replaced by the
            ' Rmin object itself, and thicker bars are left alone.
            For i = 0 To element.ConcreteSections.GetUpperBound(0)
                For j = 0 To element.ConcreteSections(i).RStop.GetUpperBound(0)
                    If element.ConcreteSections(i).RStop(j).Bar.Diameter < element.Rmin.Diameter Then element.ConcreteSections(i).RStop(j).Bar = element.Rmin
                Next
            Next

        End Sub

        ''' <summary>
        ''' Calculate Shear Reinforcement for Column Section
        ''' </summary>
        Public Sub Calculate_Shear_Reinforcement_for_Column_Section(ByRef concreteSection As SectionModule.ConcreteSection, ByRef report$, ByRef formulas As FormulaFormatting.FractionBuilder, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef useOption As Boolean, ByRef shearForce#, ByRef shearForceMax#, ByRef axialForce#, ByRef columnIndex%, ByRef extraValue#)

            ' ACI and CSA share the beam routine, called with the column flag True and the larger
            ' absolute shear; for example, shearForce -120 and shearForceMax 90 give 120. EC2 goes
            ' to the column routine. Any other code does nothing and leaves report unchanged.
            If code.IsACI() Or code.IsCSA() Then
                Calculate_Shear_Reinforcement_for_Beam_Section_ACI(concreteSection, report, project, code, useOption, formulas, True, shearForce, shearForceMax, axialForce, extraValue, Math.Max(Math.Abs(shearForce), Math.Abs(shearForceMax)))
            ElseIf code.IsEC2() Then
                Calculate_Shear_Reinforcement_for_Column_Section_EC2(concreteSection, report, project, code, formulas, shearForce, shearForceMax, axialForce, columnIndex)
            End If
        End Sub

        ''' <summary>
        ''' Calculate Shear Reinforcement for Column Section (EC2)
        ''' </summary>
        Public Sub Calculate_Shear_Reinforcement_for_Column_Section_EC2(ByRef concreteSection As SectionModule.ConcreteSection, ByRef report$, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef formulas As FormulaFormatting.FractionBuilder, ByRef shearForce#, ByRef shearForceMax#, ByRef axialForce#, ByRef nCol%)
            ' Computes the concrete shear capacity from the EC2 parameters and tests shearForce
            ' against it. Minimum links are used when concrete suffices; otherwise shearForceMax
            ' is checked against the strut limit and a spacing is calculated. Results leave
            ' through report, formulas and the section fields passed by reference.
            Dim VRDc As Double
            Dim vRD_Max As Double
            Dim vEdDesign As Double
            Dim VEd As Boolean
            Dim CRDC1 As Double
            Dim k1 As Double
            Dim Pl1 As Double
            Dim Scp1 As Double
            Dim D1 As Double
            Dim Bw1 As Double
            Dim Cot_Theta_1 As Double
            Dim AcwFc1 As Double
            Dim Av1 As Double
            Dim Z1 As Double
            Dim fcd1 As Double
            Dim VRD_2 As Double
            Dim alpha_C1 As Double

            ' The same kt factor used for fcd in the longitudinal design; here it only feeds fcd1
            ' for the strut check.
            alpha_C1 = Return_kt(project, code)

            CRDC1 = Return_CRDC(code.gConc, report, project, formulas)
            k1 = Return_k_shear_beams(concreteSection, report, project, formulas)
            Pl1 = Return_pl(concreteSection, report, project, formulas, True)
            ' The axial force enters the shear check only through the stress term Scp1.
            Scp1 = return_SCP(concreteSection, report, project, formulas, axialForce)
            D1 = Return_D(concreteSection)
            ' Same width rule as in Calc_As_col_req: type 4 uses Height over the DepthDivisor
            ' value, other types use web thickness.
            If concreteSection.Type = 4 Then
                Bw1 = concreteSection.Height / BinaryResources.GetDouble(DepthDivisor)
            Else
                Bw1 = concreteSection.WebThickness
            End If
            AcwFc1 = concreteSection.ConcreteStrength
            Z1 = Return_Z(concreteSection, report, project, formulas)
            Cot_Theta_1 = Return_V1(concreteSection, report, project, formulas, code)
            fcd1 = Return_Fcd(concreteSection, code.gConc, code.TensionStrength, alpha_C1)


            ' Two concrete capacities are computed from the same inputs and combined by
            ' Return_VRDC into vRD_Max, which is the value shearForce is tested against.
            VRDc = Return_VRD1(concreteSection, CRDC1, k1, Pl1, Scp1, D1, Bw1, AcwFc1, BinaryResources.GetDouble(286), report, project, formulas)
            VRD_2 = Return_VRD2(concreteSection, k1, AcwFc1, Scp1, D1, Bw1, BinaryResources.GetDouble(286), report, project, formulas)
            vRD_Max = Return_VRDC(VRDc, VRD_2, report, project, formulas)
            vEdDesign = shearForce
            ' Is_Shear_reinf_needed sets VEd through its reference argument; False means the
            ' concrete capacity is enough.
            Is_Shear_reinf_needed(vEdDesign, vRD_Max, report, VEd, True, formulas)
            If VEd = False Then
                ' Only minimum links are placed in this branch. Av1 is still zero here, because it
                ' is read from the section only in the other branch.
                Call Return_minimum_shear_reinf_String_Columns(concreteSection, Av1, Bw1, concreteSection.ShearSpacingHorizontal, concreteSection.Sh_crit, Z1, report, project, formulas)
            Else
                Dim VRDmax1 As Double
                Dim Calculated_Spac As Boolean
                ' The crushing limit uses cot theta from Return_V1 and the resource value at index
                ' 9. shearForceMax, not shearForce, is tested against it.
                VRDmax1 = Return_VRDmax(concreteSection, Bw1, Z1, fcd1, Cot_Theta_1, BinaryResources.GetDouble(9), report, project, formulas)
                Is_Shear_reinf_needed(shearForceMax, VRDmax1, report, Calculated_Spac, False, formulas)
                Av1 = Return_Asw(concreteSection, report, project, formulas)
                ' The spacing is written into ShearSpacingHorizontal through the reference
                ' argument. It is then used with Av1 and pw_min to report the placed links for
                ' column nCol.
                Return_Calculated_Spacing_String(concreteSection, Z1, concreteSection.ShearSpacingHorizontal, report, project, formulas, shearForceMax, code)
                Dim SRmax_Long As Double = concreteSection.ShearSpacingHorizontal

                Dim pw_min As Double = Return_pw_min(concreteSection, report, project, formulas)
                Call Return_Placed_Shear_Reinf_String(concreteSection, Av1, Bw1, pw_min, concreteSection.ShearSpacingHorizontal, Z1, report, project, formulas, nCol)
            End If
        End Sub


    End Class
End Module
