Partial Module ShearDesign

    Partial Public Class ShearCalculator

        Public Width As Double
        Public BarCount As Integer
        Public Const ModeNone As Integer = 0
        Public Const IndexOne As Integer = 1
        Public Const ClassLow As Integer = 1
        Public Const ClassHigh As Integer = 2
        Public BarCountBottom As Integer
        Public Const BeamTopLayer As Integer = 1
        Public Const BeamBottomLayer As Integer = 2
        Public Depth3 As Integer
        Public Const IndexTwo As Integer = 2
        Public Const IndexSeven As Integer = 7
        ''' <summary>
        ''' Of these constants, the code here reads only DepthDivisor, as the BinaryResources index
        ''' for the cover multiplier in the ACI spacing count.
        ''' </summary>
        Public Const DepthDivisor As Integer = 11
        ''' <summary>
        ''' TopRebarSpec, MidRebarSpec and BottomRebarSpec are rebuilt from decoded text on each run
        ''' of Calculate_Beam_longitudinal_As_req. Each is then passed to Beams_Calculate_As_req
        ''' with its section group.
        ''' </summary>
        Public TopRebarSpec As String
        Public BottomRebarSpec As String
        Public MidRebarSpec As String
        Public ReportTitle2 As String

        ''' <summary>
        ''' Returns the bar count for one tension layer. M3 False reads the first bottom layer
        ''' (RSbot) and M3 True the first top layer (RStop). Through ByRef it also hands back that
        ''' bar's area and name. The count is needed_As divided by one bar's area, lifted for a
        ''' fractional result. Under ACI it is raised to a count set by bar spacing across the web.
        ''' For a column component it is raised again to the stirrup leg count.
        ''' </summary>
        Public Function ConcreteSection_Return_Number_of_placed_bars(ByRef concrete_section As SectionModule.ConcreteSection, ByRef Demand As SectionXmlHelper.ElementForces, ByRef one_As As Double, ByRef barname As String, ByRef needed_As As Double, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef report As FormulaFormatting.FractionBuilder, ByRef M3 As Boolean, ByRef Is_Component_Of_Column As Boolean, ByRef loading_combinations As ProjectInfoHelper.ProjectInfo2) As Integer
            If Not M3 Then
                one_As = concrete_section.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea
                barname = concrete_section.RSbot(BinaryResources.GetInt(1)).Bar.Name
            Else
                one_As = concrete_section.RStop(BinaryResources.GetInt(1)).Bar.SteelArea
                barname = concrete_section.RStop(BinaryResources.GetInt(1)).Bar.Name
            End If

            Dim n_bars As Integer
            ' A zero one_As makes this ratio infinite or NaN, and CInt below cannot convert
            ' either, so the call throws.
            Dim ratio As Double = needed_As / one_As
            ' A whole ratio is used as it is. A fractional one takes its integer part plus a
            ' stored increment from BinaryResources.
            If Int(ratio) = ratio Then
                n_bars = CInt(Int(ratio))
            Else
                n_bars = CInt(Int(ratio) + BinaryResources.GetDouble(9))
            End If

            If code.IsACI() Then
                Dim cover As Double
                Dim max_spacing As Double
                ' The cover is the CentreCoord of the same layer the bar came from, so the spacing
                ' limit and bar size refer to one layer.
                If Not M3 Then
                    cover = concrete_section.RSbot(BinaryResources.GetInt(1)).CentreCoord
                    max_spacing = ACI_MaxTensileBarSpacing(concrete_section.SteelYieldStrength, cover, concrete_section.RSbot(BinaryResources.GetInt(1)).Bar, report, loading_combinations)
                Else
                    cover = concrete_section.RStop(BinaryResources.GetInt(1)).CentreCoord
                    max_spacing = ACI_MaxTensileBarSpacing(concrete_section.SteelYieldStrength, cover, concrete_section.RStop(BinaryResources.GetInt(1)).Bar, report, loading_combinations)
                End If
                ' Web width, less the cover scaled by a resource factor, is divided by the maximum
                ' spacing. This gives how many bars that spacing requires, and a fractional result
                ' is lifted the same way as the area ratio.
                Dim bars_by_spacing As Double = (concrete_section.WebThickness - BinaryResources.GetDouble(DepthDivisor) * cover) / max_spacing
                If Int(bars_by_spacing) <> bars_by_spacing Then
                    bars_by_spacing += BinaryResources.GetDouble(9)
                End If
                ' The larger of the strength count and the spacing count wins. CInt then turns the
                ' Double back into an Integer.
                n_bars = CInt(Math.Max(CDbl(n_bars), bars_by_spacing))
            End If

            ' For example, 3 bars against 4 stirrup legs gives 4, so a column face has a bar at
            ' each leg. A count already at or above the leg count is unchanged.
            If Is_Component_Of_Column AndAlso n_bars < concrete_section.N_stirrup_legs Then
                n_bars = CInt(concrete_section.N_stirrup_legs)
            End If

            Return n_bars
        End Function

        ''' <summary>
        ''' Uses the same area-ratio rounding as ConcreteSection_Return_Number_of_placed_bars,
        ''' without the layer lookup, the ACI spacing rule or the stirrup leg rule.
        ''' </summary>
        Public Function Return_Nbars(ByRef As_needed As Double, ByRef one_As As Double) As Integer
            Dim ratio As Double = As_needed / one_As
            Dim n_bars As Integer
            If Int(ratio) = ratio Then
                n_bars = CInt(Int(ratio))
            Else
                n_bars = CInt(Int(ratio) + BinaryResources.GetDouble(9))
            End If
            Return n_bars
        End Function

        ''' <summary>
        ''' Must run after Find_maximum_minimum_Rebar_diameter, which sets CornerRebar and
        ''' SideRebar. Both branches give the top layer CornerRebar and the bottom layer SideRebar.
        ''' Flags(i) only decides which layer's Position2 takes the stirrup leg count: the bottom
        ''' one when set, the top one otherwise.
        ''' </summary>
        Public Sub pass_reinf_to_compressed_section(ByRef beam As SectionXmlHelper.ConcreteElement)
            For i As Integer = BinaryResources.GetInt(1) To beam.ConcreteSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If beam.Flags(i) Then
                    beam.ConcreteSections(i).RStop(BinaryResources.GetInt(1)).Bar = beam.CornerRebar
                    beam.ConcreteSections(i).RSbot(BinaryResources.GetInt(1)).Bar = beam.SideRebar
                    beam.ConcreteSections(i).RSbot(BinaryResources.GetInt(1)).Position2 = beam.ConcreteSections(i).N_stirrup_legs
                Else
                    beam.ConcreteSections(i).RSbot(BinaryResources.GetInt(1)).Bar = beam.SideRebar
                    beam.ConcreteSections(i).RStop(BinaryResources.GetInt(1)).Bar = beam.CornerRebar
                    beam.ConcreteSections(i).RStop(BinaryResources.GetInt(1)).Position2 = beam.ConcreteSections(i).N_stirrup_legs
                End If
            Next
        End Sub

        Public Sub Find_maximum_minimum_Rebar_diameter(ByRef beam As SectionXmlHelper.ConcreteElement)
            ' Both reference bars start from one resource diameter, so only section bars larger
            ' than it can replace them.
            beam.CornerRebar.Diameter = BinaryResources.GetDouble(8)
            beam.SideRebar.Diameter = BinaryResources.GetDouble(8)
            Dim min_dia As Double
            Dim max_dia As Double
            ' The scan covers a fixed range of sections, not the array's upper bound. The strict >
            ' keeps the earlier bar when two diameters tie.
            For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                If beam.ConcreteSections(i).RStop(BinaryResources.GetInt(1)).Bar.Diameter > beam.CornerRebar.Diameter Then
                    beam.CornerRebar = beam.ConcreteSections(i).RStop(BinaryResources.GetInt(1)).Bar
                End If
                If beam.ConcreteSections(i).RSbot(BinaryResources.GetInt(1)).Bar.Diameter > beam.SideRebar.Diameter Then
                    beam.SideRebar = beam.ConcreteSections(i).RSbot(BinaryResources.GetInt(1)).Bar
                End If
            Next
            ' Rmax is looked up from the country rebar table at the larger of the two found
            ' diameters. Rmin is looked up at that diameter less a stored step.
            ' Recheck_All_Sections_And_Pass_Minimum_Diameter_if_less_than_Minimum then reads Rmin.
            max_dia = Math.Max(beam.SideRebar.Diameter, beam.CornerRebar.Diameter)
            min_dia = max_dia - BinaryResources.GetDouble(82)
            beam.Rmax = SlabDesign.RebarFromDiameter(CountryLookup.Rebars(), max_dia)
            beam.Rmin = SlabDesign.RebarFromDiameter(CountryLookup.Rebars(), min_dia)
        End Sub

        ''' <summary>
        ''' Every layer of every section is scanned. A bar strictly thinner than Rmin is replaced by
        ''' Rmin, and a bar equal to it stays. Rmin must already be set by
        ''' Find_maximum_minimum_Rebar_diameter.
        ''' </summary>
        Public Sub Recheck_All_Sections_And_Pass_Minimum_Diameter_if_less_than_Minimum(ByRef beam As SectionXmlHelper.ConcreteElement)
            For i As Integer = BinaryResources.GetInt(1) To beam.ConcreteSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                For j As Integer = BinaryResources.GetInt(1) To beam.ConcreteSections(i).RStop.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    If beam.ConcreteSections(i).RStop(j).Bar.Diameter < beam.Rmin.Diameter Then
                        beam.ConcreteSections(i).RStop(j).Bar = beam.Rmin
                    End If
                Next
                For j As Integer = BinaryResources.GetInt(1) To beam.ConcreteSections(i).RSbot.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    If beam.ConcreteSections(i).RSbot(j).Bar.Diameter < beam.Rmin.Diameter Then
                        beam.ConcreteSections(i).RSbot(j).Bar = beam.Rmin
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Designs a whole beam in a fixed order: the input data, then the top, mid and bottom
        ''' section groups, each preceded by its report headings, then the three passes that settle
        ''' diameters. Any exception shows a message box with the full exception text and skips the
        ''' remaining steps. Nothing is rethrown, so the caller gets no signal.
        ''' </summary>
        Public Sub Calculate_Beam_longitudinal_As_req(ByRef beam As SectionXmlHelper.ConcreteElement, ByRef detailed As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef project As ProjectInfoHelper.ProjectInfo2)
            Try
                Create_input_data_string_for_Single_beam(beam, project, BinaryResources.GetInt(1) <> 0, report, code)
                TopRebarSpec = TextDecoder.Decode("", 57505)
                TopRebarSpec &= TextDecoder.Decode("", 60289)
                TopRebarSpec &= TextDecoder.Decode("", 57505)
                TopRebarSpec &= TextDecoder.Decode("", 59243)
                TopRebarSpec = TextDecoder.Decode("", 62424)
                TopRebarSpec &= TextDecoder.Decode("", 59692)
                TopRebarSpec &= TextDecoder.Decode("", 59243)
                ' Each group heading wraps a configuration text, picked by index, in decoded
                ' markup. The following lines add the group's fixed report text.
                report.Formulas.Add(TextDecoder.Decode("", 60884) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2846)) & TextDecoder.Decode("", 57846))
                report.Formulas.Add(TextDecoder.Decode("", 59537))
                report.Formulas.Add(TextDecoder.Decode("", 62773))
                report.Formulas.Add(TextDecoder.Decode("", 60884) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2847)) & TextDecoder.Decode("", 57846))
                report.Formulas.Add(TextDecoder.Decode("", 60439))
                ' The second argument selects the group, with a different resource index for top,
                ' mid and bottom.
                Beams_Calculate_As_req(beam, BinaryResources.GetInt(1), beam.TopSections, TopRebarSpec, project, code, detailed, report)

                MidRebarSpec = TextDecoder.Decode("", 59243)
                MidRebarSpec &= TextDecoder.Decode("", 62358)
                MidRebarSpec &= TextDecoder.Decode("", 58134)
                MidRebarSpec &= TextDecoder.Decode("", 59243)
                report.Formulas.Add(TextDecoder.Decode("", 62773))
                report.Formulas.Add(TextDecoder.Decode("", 60884) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2848)) & TextDecoder.Decode("", 57846))
                report.Formulas.Add(TextDecoder.Decode("", 60439))
                Beams_Calculate_As_req(beam, BinaryResources.GetInt(3), beam.MidSections, MidRebarSpec, project, code, detailed, report)

                BottomRebarSpec = TextDecoder.Decode("", 59243)
                BottomRebarSpec &= TextDecoder.Decode("", 60728)
                BottomRebarSpec &= TextDecoder.Decode("", 60160)
                BottomRebarSpec &= TextDecoder.Decode("", 59243)
                report.Formulas.Add(TextDecoder.Decode("", 62773))
                report.Formulas.Add(TextDecoder.Decode("", 60884) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2849)) & TextDecoder.Decode("", 57846))
                report.Formulas.Add(TextDecoder.Decode("", 60096))
                Beams_Calculate_As_req(beam, BinaryResources.GetInt(0), beam.BottomSections, BottomRebarSpec, project, code, detailed, report)

                ' This order is required: the first call sets CornerRebar, SideRebar and Rmin, and
                ' the next two read them.
                Find_maximum_minimum_Rebar_diameter(beam)
                pass_reinf_to_compressed_section(beam)
                Recheck_All_Sections_And_Pass_Minimum_Diameter_if_less_than_Minimum(beam)
            Catch ex As Exception
                MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle))
            End Try
        End Sub

        ''' <summary>
        ''' Finds the steel needed for one section under Demand.Mxx. It works out the steel from the
        ''' moment, raises it to the code minimum, and rejects it above the code maximum. It then
        ''' counts bars and keeps adding bars to a trial copy until its moment capacity covers the
        ''' demand. As_req is written only when that loop succeeds; otherwise it keeps its initial
        ''' resource value. targ receives a message when the maximum is exceeded or the iteration
        ''' cap is hit.
        ''' </summary>
        Public Function ConcreteSectionDirect_Calculate_As_req(ByRef concrete_section As SectionModule.ConcreteSection, ByRef mesg As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef Demand As SectionXmlHelper.ElementForces, ByRef report As FormulaFormatting.FractionBuilder, ByRef Is_Component_Of_Column As Boolean, ByRef M3 As Boolean, ByRef targ As String,
         ByRef As_req As Double, ByRef N_rebar As Integer, ByRef mat() As MaterialRoutines.Material, ByRef bar_mat() As MaterialRoutines.Material, ByRef loading_combinations As ProjectInfoHelper.ProjectInfo2,
         Optional ByVal IsSlab As Boolean = False, Optional ByVal min_As_override As Double = -1, Optional ByVal altMode As Boolean = False) As Boolean

            As_req = BinaryResources.GetDouble(3)
            Dim isok As Boolean
            Dim As_max As Double
            Dim As_min As Double
            Dim needed_As_Calc As Double
            Dim As_calc As Double
            Dim one_As As Double
            Dim min_N_bars As Integer
            Dim barname As String = ""

            ' Pass_Fcd_Fyd runs only when ConcreteDesignStrength equals the resource value that
            ' moments and capacities are compared with below.
            If concrete_section.ConcreteDesignStrength = BinaryResources.GetDouble(8) Then concrete_section.Pass_Fcd_Fyd(code)

            '==========================================================
            'STEP 1
            '==========================================================
            If Demand.Mxx <> BinaryResources.GetDouble(8) Then
                ' Return_As_calc also sets isok by reference. With no moment, the steel takes the
                ' comparison value and isok comes from a resource flag.
                needed_As_Calc = Return_As_calc(concrete_section, mesg, project, code, isok, report, Demand.Mxx, M3, altMode)
            Else
                needed_As_Calc = BinaryResources.GetDouble(8)
                isok = BinaryResources.GetInt(0) <> 0
            End If
            ' The steel found so far is appended to mesg with the project's unit text, before any
            ' minimum is applied.
            mesg = mesg & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2844)) & TextDecoder.Decode("", 61651) & needed_As_Calc & TextDecoder.Decode("", 58268) & project.Texture & TextDecoder.Decode("", 60707)

            If isok Then
                isok = BinaryResources.GetInt(1) <> 0
                ' Each code branch sets As_min its own way. min_As_override can only raise As_min
                ' through Math.Max, never lower it. For example, needed 400 against an As_min of
                ' 520 becomes 520.
                If code.IsACI() Then
                    If Not IsSlab Then
                        As_min = ACI_BeamMinReinforcement(As_calc, needed_As_Calc, concrete_section.ConcreteStrength, concrete_section.SteelYieldStrength, concrete_section, report, M3, code, loading_combinations)
                    Else
                        ' For slabs, ACI uses the shrinkage reinforcement over the flange width
                        ' and height in place of the beam minimum.
                        As_min = ACI_Slab_ShrinkageReinforcement(concrete_section.SteelYieldStrength, concrete_section.FlangeWidth, concrete_section.Height, report, loading_combinations)
                    End If
                    If min_As_override > BinaryResources.GetDouble(8) Then
                        As_min = Math.Max(As_min, min_As_override)
                    End If
                    ' ACI and CSA take As_max as a resource fraction of the gross section Area.
                    ' EC2 computes it in its own function.
                    As_max = BinaryResources.GetDouble(828) * concrete_section.Area
                    If As_min > needed_As_Calc Then
                        needed_As_Calc = As_min
                    End If
                ElseIf code.IsEC2() Then
                    ' Sections of this Type skip the EC2 minimum and maximum. The same Type test
                    ' skips the AS3600 minimum and the maximum check below.
                    If concrete_section.Type <> BinaryResources.GetInt(IndexFifteen) Then
                        If Not IsSlab Then
                            As_min = EC2_Return_As_min(concrete_section, mesg, project, report, M3)
                        Else
                            As_min = EC2_Return_As_minSlab(concrete_section, mesg, project, report, M3)
                        End If
                        If min_As_override > BinaryResources.GetDouble(8) Then
                            As_min = Math.Max(As_min, min_As_override)
                        End If
                        As_max = EC2_Return_As_max(concrete_section, mesg, project, report, M3)
                        If As_min > needed_As_Calc Then
                            needed_As_Calc = As_min
                        End If
                    End If
                ElseIf code.IsAS3600_2018() Then
                    If concrete_section.Type <> BinaryResources.GetInt(IndexFifteen) Then
                        As_min = AS3600_2018_Return_As_min(concrete_section, mesg, project, report, M3)
                        If min_As_override > BinaryResources.GetDouble(8) Then
                            As_min = Math.Max(As_min, min_As_override)
                        End If
                        If As_min > needed_As_Calc Then
                            needed_As_Calc = As_min
                        End If
                    End If
                ElseIf code.IsCSA() Then
                    If Not IsSlab Then
                        ' Both branches give the same fraction of gross Area, so CSA slabs and
                        ' beams get one minimum.
                        As_min = BinaryResources.GetDouble(456) * concrete_section.Area
                    Else
                        As_min = BinaryResources.GetDouble(456) * concrete_section.Area
                    End If
                    If min_As_override > BinaryResources.GetDouble(8) Then
                        As_min = Math.Max(As_min, min_As_override)
                    End If
                    As_max = BinaryResources.GetDouble(828) * concrete_section.Area
                    If As_min > needed_As_Calc Then
                        needed_As_Calc = As_min
                    End If
                End If

                ' When the steel exceeds As_max, no bars are counted. targ gets the rounded As_max
                ' with its unit, and isok is set from a resource flag.
                If concrete_section.Type <> BinaryResources.GetInt(IndexFifteen) AndAlso needed_As_Calc > As_max Then
                    isok = BinaryResources.GetInt(1) <> 0
                    targ = TextDecoder.Decode("", 61171) & Math.Round(As_max, BinaryResources.GetInt(IndexFifteen)) & project.Texture
                Else
                    report.Formulas.Add(TextDecoder.Decode("", 62474) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2844)) & TextDecoder.Decode("", 61775) & needed_As_Calc & TextDecoder.Decode("", 58524))
                    ' The bar count takes the same M3 layer choice as the trial loop below. one_As
                    ' and barname come back from it by reference.
                    min_N_bars = ConcreteSection_Return_Number_of_placed_bars(concrete_section, Demand, one_As, barname, needed_As_Calc, code, report, M3, Is_Component_Of_Column, loading_combinations)

                    ' For example, 4 bars of 314 give 1256, then rounding to a resource number of
                    ' digits. This rounded value goes only into mesg.
                    As_calc = min_N_bars * one_As
                    As_calc = Math.Round(As_calc, BinaryResources.GetInt(2))
                    mesg = mesg & TextDecoder.Decode("", 61424) & min_N_bars & barname & TextDecoder.Decode("", 61648) & As_calc & TextDecoder.Decode("", 58268) & project.Texture & TextDecoder.Decode("", 57705)

                    ' concrete_section.Copy(trial_section) is called before the loop, and the loop
                    ' writes only to trial_section.
                    Dim trial_section As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
                    Dim initial_state As New SectionAnalysis.SectionState()
                    Dim max_iterations As Integer = BinaryResources.GetInt(IndexTwentyOne)
                    concrete_section.Copy(trial_section)

                    Dim iteration As Integer
                    Dim Mxmin As Double
                    Dim Mxmax As Double

                    Do
                        ' At the iteration cap, targ reports the last bar count tried. The loop
                        ' then exits with isok as set earlier and As_req unchanged.
                        If iteration = max_iterations Then
                            targ = TextDecoder.Decode("", 60550) & min_N_bars
                            Exit Do
                        End If

                        ' The trial bar count goes into Position2 of the layer the bars were
                        ' counted for: the top layer when M3 is True, the bottom layer otherwise.
                        If M3 Then
                            trial_section.RStop(BinaryResources.GetInt(1)).Position2 = min_N_bars
                        Else
                            trial_section.RSbot(BinaryResources.GetInt(1)).Position2 = min_N_bars
                        End If

                        'DETERMINE Design forces and FEM
                        Dim FEM As New SectionAnalysis.SectionState()
                        ' Each pass recomputes the design strengths, builds the section state,
                        ' generates its interaction envelope, then reads the allowable moments at
                        ' the demand's axial force into Mxmin and Mxmax.
                        trial_section.ConcreteDesignStrength = Return_Fcd(trial_section, code.gConc, code.TensionStrength, code.ShearLimit)
                        trial_section.DesignSteelYield = Return_Fyd(code, trial_section, code.gSteel, project)
                        FEM.SetFromConcreteSection(trial_section, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0), bar_mat, mat, project)
                        Dim Sec_Phi As Double = CodeSettings.CodeSetting.Return_PHI_MAT(BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                        FEM.GenerateEnvelope(mat, bar_mat, trial_section, code, Sec_Phi, loading_combinations, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8))
                        FEM.DetermineAllowableMomentsFromEnvelope(Mxmin, Mxmax, Demand.AxialForce, BinaryResources.GetInt(0) <> 0)

                        '========================================================
                        'Step 6
                        'Calculate Capacity and Demand Ratio
                        'and Demand over Capacity
                        Dim DCR As Double = BinaryResources.GetDouble(88)

                        ' M3 compares against Mxmax, otherwise against Mxmin. If the relevant
                        ' capacity does not exceed the comparison value, DCR keeps its starting
                        ' resource value. For example, a demand of 120 against a capacity of 150
                        ' gives 0.8.
                        If M3 Then
                            If Math.Abs(Mxmax) > BinaryResources.GetDouble(8) Then
                                DCR = Math.Abs(Demand.Mxx) / Math.Abs(Mxmax)
                            End If
                        ElseIf Math.Abs(Mxmin) > BinaryResources.GetDouble(8) Then
                            DCR = Math.Abs(Demand.Mxx) / Math.Abs(Mxmin)
                        End If

                        ' When DCR is at or below the resource limit, the trial passes.
                        If DCR <= BinaryResources.GetDouble(9) Then
                            Dim final_As As Double

                            If M3 Then
                                ' final_As is the trial layer's bar area times the count. Unlike
                                ' As_calc, it is not rounded.
                                final_As = (trial_section.RStop(BinaryResources.GetInt(1)).Bar.SteelArea * min_N_bars)
                            Else
                                final_As = (trial_section.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea * min_N_bars)
                            End If

                            As_req = final_As
                            isok = BinaryResources.GetInt(0) <> 0
                            Exit Do
                        End If

                        ' On a failed pass, the bar count and the iteration counter both advance
                        ' by the same resource step, and the envelope is rebuilt with the new
                        ' count.
                        min_N_bars += BinaryResources.GetInt(0)
                        iteration += BinaryResources.GetInt(0)
                    Loop
                End If
            End If

            ' isok is whatever the last branch reached set it to: the Return_As_calc result, the
            ' maximum check, the loop's success flag, or its value at the iteration cap.
            Return isok

        End Function

    End Class

End Module
