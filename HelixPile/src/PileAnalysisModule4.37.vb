Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        '###################################################### PILES AND PILE GROUPS ########################################
        Public Sub CalculateStructuralCapacityWithCodesStressPoints(ByRef loadIndex As Integer,
                                                                    ByRef pile As MOD_Helical.Helical_Pile,
                                                                    ByRef designSection As SummaryTableBuilder.DesignSection,
                                                                    ByRef anchors() As MOD_Helical.Helical_Anchor,
                                                                    ByRef stressPoint As MOD_HelicalPileResults.StressPoint,
                                                                    ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                                    ByRef analysis As MOD_HelicalPileResults.HelicalPileResults,
                                                                    ByRef loadGroup As Loads.LoadGroup,
                                                                    ByVal recalculate As Boolean,
                                                                    ByVal findCritical As Boolean,
                                                                    ByRef model As CountryLookup.ProjectModel)

            ' One report is kept per stress point, sized from PYpileRES, so that the critical
            ' point's formulas can be copied out later.
            Dim upperBound As Integer = stressPoint.PYpileRES.GetUpperBound(0)
            Dim reports() As FormulaFormatting.FractionBuilder
            ReDim reports(0 To upperBound)

            ' GeneralType selects the check path (0, 1 or 2). Any other value skips the checks and
            ' goes straight to the critical-point and maxima steps.
            Dim generalType As Integer = pile.GeneralType

            'Perform strength check interaction for loadgroup
            Select Case generalType
                Case 0 'Non helical section
                    Dim sectionIndex As Integer
                    ' Loops over CountryLookup.NonHelicalSections but indexes
                    ' model.NonHelicalSections, so the model list must be at least as long. Only
                    ' section types 2 and 15 get RC area calculations here.
                    ' SetMPlsForNonHelicalSections then skips those same types.
                    If recalculate And EnableAdvancedChecks = False Then
                        Dim sectionCount As Integer = CountryLookup.NonHelicalSections.Count
                        For sectionIndex = 1 To sectionCount Step 1
                            If model.NonHelicalSections(sectionIndex - 1).SECTION_TYPE = 2 Or model.NonHelicalSections(sectionIndex - 1).SECTION_TYPE = 15 Then
                                model.NonHelicalSections(sectionIndex - 1).RCAreaCalculations(designSection.ConcCodeIndex)
                            End If
                        Next
                        SetMPlsForNonHelicalSections(designSection, model)
                    End If

                    ' Computes the Deflections and Moments arrays on first use when no
                    ' recalculation has already produced them, because every NH point check
                    ' receives both arrays.
                    If Me.Deflections Is Nothing Then SetMPlsForNonHelicalSections(designSection, model)

                    For i1 = 0 To upperBound
                        reports(i1) = New FormulaFormatting.FractionBuilder
                    Next

                    CalculateStructuralCapacityWithCodesStressPointNH_AllPTS(loadIndex, pile, designSection, anchors, reports, stressPoint,
                                                                     settings.UseMobAxialForSTRcheckAxial, analysis, loadGroup, settings, model)

                    ' A negative PileSTRcode disables the code-based axial capacity check.
                    If settings.PileSTRcode >= 0 Then
                        'Here we have to select for every point the same dummy Y to end up with the correct structural capacity variation for the
                        'steel or Non helical RC section.
                        Dim Ypilecode As Integer = 1
                        ' One sign is chosen from Fx for all points, so every point sees the same
                        ' capacity direction.
                        If analysis.Fx(loadIndex) < BinaryResources.GetDouble(8) Then Ypilecode = -1

                        analysis.MyXML(loadIndex).Add_SimpleText("Structural Capacities Axial Check for " & BuildingCodeTables.Standards(settings.PileSTRcode).CodeName)
                        Dim r As New FormulaFormatting.FractionBuilder
                        AxialCapacityWithPileSTRcode_NH(pile, loadIndex, Ypilecode, BuildingCodeTables.Standards(settings.PileSTRcode), designSection.ProjectInfo, r, False, analysis, settings, model)
                    End If

                    ' In mobilized mode, PerformSTRcheckMOBILIZED returns the ratio and sets
                    ' PallSTR_mob through ByRef. That value replaces PallSTR, and the ratio is
                    ' stored as compression or tension according to the sign test on Fx.
                    If settings.UseMobAxialForSTRcheckAxial = True Then
                        Dim PallSTR_mob As Double
                        analysis.MyXML(loadIndex).Add_SimpleText("Structural Checks for MOBILIZED Axial Capacity")
                        Dim PASS As Double = PerformSTRcheckMOBILIZED(stressPoint, PallSTR_mob)

                        analysis.PallSTR(loadIndex) = PallSTR_mob

                        If analysis.Fx(loadIndex) >= BinaryResources.GetDouble(8) Then
                            analysis.StressCheckSTRcomp(loadIndex) = PASS
                        Else
                            analysis.StressCheckSTRtension(loadIndex) = PASS
                        End If

                    End If

                Case 1 'Symmetric geometrical or helical sections
                    Dim extraIndex As Integer
                    ' Re-parametrizes the concrete detailed section of each ExtraSettings entry
                    ' that has external RC, using the design section's concrete code.
                    If recalculate And EnableAdvancedChecks = False Then
                        For extraIndex = 0 To model.ExtraSettings.GetUpperBound(0)
                            If model.ExtraSettings(extraIndex).HasExternalRC = True Then
                                model.ExtraSettings(extraIndex).ParametrizationConcreteDetailedSection(designSection.ConcCodeIndex)
                            End If
                        Next
                    End If

                    ' Each point gets a fresh report, and the point check records its ratio in
                    ' PYpileRES and in the running StressCheckSTR.
                    For a1 = 0 To upperBound
                        reports(a1) = New FormulaFormatting.FractionBuilder
                        CalculateStructuralCapacityWithCodesStressPoint(loadIndex, pile, designSection, anchors, reports(a1), stressPoint, a1, loadGroup, analysis)
                    Next
                Case 2 'in case we want to check only capacities of the piles
                    ' This path only writes a note, so StressCheckSTR for this load group is not
                    ' updated by any check here.
                    analysis.MyXML(loadIndex).Add_SimpleText("Check only axial capacity - That means the LOADGROUPS are in terms of pile axial capacity...")
            End Select

            If findCritical = True Then
                'select the stress point with the largest stress
                Dim index As Integer = -1
                ' mybig starts at 0 and the test is strict. Ties therefore keep the earliest
                ' point, and if every StressCheck is at or below 0, index stays -1 and nothing is
                ' copied.
                Dim mybig As Double
                For a1 = 0 To upperBound
                    If stressPoint.PYpileRES(a1).StressCheck > mybig Then
                        index = a1
                        mybig = stressPoint.PYpileRES(a1).StressCheck
                    End If
                Next
                If index >= 0 Then
                    analysis.MyXML(loadIndex).Add_SimpleText(ReporterStrings.rpt198 & " ")
                    ' Only the governing point's formulas are appended to the load group's report.
                    analysis.MyXML(loadIndex).Formulas.AddRange(reports(index).Formulas)
                End If
            End If

            ' Both values are running maxima across load groups, so they must be reset by the
            ' caller before a fresh analysis.
            analysis.StressCheckMaxSTR = Math.Max(analysis.StressCheckMaxSTR, analysis.StressCheckSTR(loadIndex))
            analysis.StressCheckMax = Math.Max(analysis.StressCheckMax, analysis.StressCheckMaxSTR)

        End Sub
        ''' <summary>
        ''' Checks one stress point. The section comes from the pile's anchor and the point's
        ''' SECTION_TYPE, and the axial load comes from the load group. Moments and shears come from
        ''' this point's top and bottom results. After the optional wall factor and unbraced-length
        ''' override, the point goes to the steel beam check, or to the concrete check for external
        ''' RC sections of type 16 or 17.
        ''' </summary>
        Public Sub CalculateStructuralCapacityWithCodesStressPoint(ByRef loadIndex As Integer,
                                                                   ByRef pile As MOD_Helical.Helical_Pile,
                                                                   ByRef designSection As SummaryTableBuilder.DesignSection,
                                                                   ByRef anchors() As MOD_Helical.Helical_Anchor,
                                                                   ByRef report As FormulaFormatting.FractionBuilder,
                                                                   ByRef stressPoint As MOD_HelicalPileResults.StressPoint,
                                                                   ByRef pointIndex As Integer,
                                                                   ByRef loadGroup As Loads.LoadGroup,
                                                                   ByRef analysis As MOD_HelicalPileResults.HelicalPileResults)

            Dim beamLoad As BeamLoadFunctions.BeamLoad = Nothing
            Dim checkData As SteelBeamXml.BeamCheckData = Nothing
            Dim beamSection As SteelBeamXml.SteelBeamSection = Nothing

            report.Add_SimpleText("Stress Check Elevation (beta loading condition) Z = " & Math.Round(stressPoint.Z(pointIndex), 2) & " Counter:" & pointIndex)

            'steel
            PassToSteelBeam(beamSection, anchors(pile.Index), loadIndex, stressPoint.PYpileRES(pointIndex).SECTION_TYPE, analysis)

            ' Loads above the GetDouble(8) threshold are passed as compression, and the rest as
            ' tension with the magnitude reported.
            If loadGroup.AxialPrimary(loadIndex) > BinaryResources.GetDouble(8) Then
                report.Add_SimpleText("PWPR resultant Load Group: " & loadIndex)
                report.Add_SimpleEqual("Neutrum_Path_W_PR", "=", Math.Round(loadGroup.AxialPrimary(loadIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)
                PassLoadToBeamLoad(loadGroup, beamLoad, loadIndex, False)

                ' Each component takes the larger absolute value of the point's top and bottom
                ' results. Example: MTOP_XX -30 and MBOT_XX 20 give 30. Both branches assign these
                ' components the same way.
                beamLoad.MomentX = Math.Max(Math.Abs(stressPoint.PYpileRES(pointIndex).MTOP_XX), Math.Abs(Math.Abs(stressPoint.PYpileRES(pointIndex).MBOT_XX)))
                beamLoad.MomentY = Math.Max(Math.Abs(stressPoint.PYpileRES(pointIndex).MTOP_YY), Math.Abs(stressPoint.PYpileRES(pointIndex).MBOT_YY))
                beamLoad.ShearX = Math.Max(Math.Abs(stressPoint.PYpileRES(pointIndex).VTOP_XX), Math.Abs(stressPoint.PYpileRES(pointIndex).VBOT_XX))
                beamLoad.ShearY = Math.Max(Math.Abs(stressPoint.PYpileRES(pointIndex).VTOP_YY), Math.Abs(stressPoint.PYpileRES(pointIndex).VBOT_YY))

            Else

                report.Add_SimpleText(ReporterStrings.rpt199 & loadIndex)
                report.Add_SimpleEqual("Neutrum_Path_W_PR", "=", Math.Round(-loadGroup.AxialPrimary(loadIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)
                PassLoadToBeamLoad(loadGroup, beamLoad, loadIndex, True)

                beamLoad.MomentX = Math.Max(Math.Abs(stressPoint.PYpileRES(pointIndex).MTOP_XX), Math.Abs(Math.Abs(stressPoint.PYpileRES(pointIndex).MBOT_XX)))
                beamLoad.MomentY = Math.Max(Math.Abs(stressPoint.PYpileRES(pointIndex).MTOP_YY), Math.Abs(stressPoint.PYpileRES(pointIndex).MBOT_YY))
                beamLoad.ShearX = Math.Max(Math.Abs(stressPoint.PYpileRES(pointIndex).VTOP_XX), Math.Abs(stressPoint.PYpileRES(pointIndex).VBOT_XX))
                beamLoad.ShearY = Math.Max(Math.Abs(stressPoint.PYpileRES(pointIndex).VTOP_YY), Math.Abs(stressPoint.PYpileRES(pointIndex).VBOT_YY))

            End If

            ' The default factor is compared again after the check to detect whether a wall factor
            ' was applied.
            Dim safetyFactor As Double = BinaryResources.GetDouble(9)

            If SteelCodes.CodeRecords(designSection.SteelCodeIndex).IsEnabled And designSection.Stages(loadIndex).UseWallFS = True Then
                safetyFactor = designSection.Stages(loadIndex).FS_STR_Wall
                MultiplyBeamLoadsByFactor(beamLoad, safetyFactor)
                report.Add_SimpleEqual("Safety_Factor_STR", "=", Math.Round(safetyFactor, 2), "(=1/STRcap ) Safety factor Reduced equal to Zero due to wall friction")
            End If

            PassBeamCheckOptions(checkData, loadIndex, designSection, analysis)

            Dim useUnbraced As Boolean = False
            ' With an external pipe and UnbracedMainShaftDoNotUse set, section types 0, 1 and 2
            ' get all four lengths replaced by one value. Other types keep the lengths from
            ' PassBeamCheckOptions.
            If anchors(pile.Index).HasExternalPipe And pile.UnbracedMainShaftDoNotUse Then
                Select Case stressPoint.PYpileRES(pointIndex).SECTION_TYPE
                    Case 0
                        useUnbraced = True

                    Case 2
                        useUnbraced = True

                    Case 1
                        useUnbraced = True
                End Select
                If useUnbraced = True Then
                    checkData.Lb = BinaryResources.GetDouble(241)
                    checkData.Ltotal = BinaryResources.GetDouble(241)
                    checkData.Lx = BinaryResources.GetDouble(241)
                    checkData.Ly = BinaryResources.GetDouble(241)

                    report.Add_SimpleText("Unbraced main shaft length given by the user")
                    report.Add_SimpleEqual("Unbraced_Main_Shaft_given_from_User", "=", Math.Round(BinaryResources.GetDouble(241), 2), CountryLookup.Project3D.GeneralInfo.pan & " unbraced length (NO DEBUG - MUST BE FIXED!)")
                End If
            End If

            Dim bPASS As Boolean = True
            ' Only external RC sections of type 16 or 17 leave the steel path for the concrete
            ' check.
            If anchors(pile.Index).HasExternalRC = True Then

                If stressPoint.PYpileRES(pointIndex).SECTION_TYPE = 16 Or stressPoint.PYpileRES(pointIndex).SECTION_TYPE = 17 Then
                    bPASS = False
                End If
            End If


            If bPASS = True Then
                Dim beamChecker As New SteelDesignChecks.BeamChecker
                Dim checkLog As String = Nothing

                'find critical values
                Dim NA As Double

                beamChecker.Analyze_SteelBeamComb(beamSection, beamLoad, checkData, checkLog, SteelCodes.CodeRecords(designSection.SteelCodeIndex), designSection.ProjectInfo.UnitSystem, 0, False, report, designSection.ProjectInfo)
                ' NA saves the ratio before Mall_SteelBeam runs, since that call receives
                ' checkData and may change it.
                NA = checkData.StressCheck

                stressPoint.PYpileRES(pointIndex).McapXX = beamChecker.Mall_SteelBeam(beamSection, SteelCodes.CodeRecords(designSection.SteelCodeIndex), checkData, beamLoad.AxialForce, designSection.ProjectInfo.UnitSystem, beamLoad.MomentX, beamLoad.MomentY, False, 0, report, beamLoad.ShearX, designSection.ProjectInfo, beamLoad.ShearY)
                ' For helical piles, McapYY ends up holding SlendernessRatio rather than
                ' TorsionalDemand.
                If pile.IsHelical = True Then checkData.TorsionalDemand = checkData.SlendernessRatio

                stressPoint.PYpileRES(pointIndex).McapYY = checkData.TorsionalDemand
                stressPoint.PYpileRES(pointIndex).Pcap = checkData.Pa
                stressPoint.PYpileRES(pointIndex).VcapBOT = checkData.Utilization
                stressPoint.PYpileRES(pointIndex).VcapTOP = checkData.Utilization
                stressPoint.PYpileRES(pointIndex).VcapBOTYY = checkData.Deflection
                stressPoint.PYpileRES(pointIndex).VcapTOPYY = checkData.Deflection

                ' When a wall factor was applied, each stored capacity is scaled by the ratio of
                ' the default factor to the applied factor. The TOP values are then copied from
                ' the scaled BOT values.
                If safetyFactor <> BinaryResources.GetDouble(9) Then
                    stressPoint.PYpileRES(pointIndex).McapXX *= (BinaryResources.GetDouble(9) / safetyFactor)
                    stressPoint.PYpileRES(pointIndex).McapYY *= (BinaryResources.GetDouble(9) / safetyFactor)
                    stressPoint.PYpileRES(pointIndex).Pcap *= (BinaryResources.GetDouble(9) / safetyFactor)
                    stressPoint.PYpileRES(pointIndex).VcapBOT *= (BinaryResources.GetDouble(9) / safetyFactor)
                    stressPoint.PYpileRES(pointIndex).VcapTOP = stressPoint.PYpileRES(pointIndex).VcapBOT
                    stressPoint.PYpileRES(pointIndex).VcapBOTYY *= (BinaryResources.GetDouble(9) / safetyFactor)
                    stressPoint.PYpileRES(pointIndex).VcapTOPYY = stressPoint.PYpileRES(pointIndex).VcapBOTYY
                End If


                ' The point ratio is the larger of the two runs, and StressCheckSTR keeps the
                ' maximum over all points of this load group.
                stressPoint.PYpileRES(pointIndex).StressCheck = Math.Max(checkData.StressCheck, NA)
                analysis.StressCheckSTR(loadIndex) = Math.Max(Math.Max(analysis.StressCheckSTR(loadIndex), checkData.StressCheck), NA)

                ' Leaves so the concrete check below runs only for the type 16 and 17 sections.
                Exit Sub
            End If

            Dim NASTR As Double = BinaryResources.GetDouble(8)
            Dim NASTRshear As Double = BinaryResources.GetDouble(8)
            ' The concrete check uses the anchor's RC data and its XX and YY detailed sections,
            ' starting from the GetDouble(8) values in NASTR and NASTRshear.
            CheckStressPointForConcreteSection(loadIndex, beamLoad, stressPoint, pointIndex, designSection, report, anchors(pile.Index).RC, anchors(pile.Index).DetailedSection, anchors(pile.Index).DetailedSectionYY, NASTR, NASTRshear, analysis)

        End Sub

        ''' <summary>
        ''' Runs the NH point check for every stress point, each with a fresh report. The loop
        ''' follows stressPoint.X while the caller sizes reports from PYpileRES, so both arrays must
        ''' have the same bounds. It passes this instance's Deflections and Moments arrays.
        ''' </summary>
        Public Sub CalculateStructuralCapacityWithCodesStressPointNH_AllPTS(ByRef loadIndex As Integer,
                                                                            ByRef pile As MOD_Helical.Helical_Pile,
                                                                            ByRef designSection As SummaryTableBuilder.DesignSection,
                                                                            ByRef anchors() As MOD_Helical.Helical_Anchor,
                                                                            ByRef reports() As FormulaFormatting.FractionBuilder,
                                                                            ByRef stressPoint As MOD_HelicalPileResults.StressPoint,
                                                                            ByVal useMobilized As Boolean,
                                                                            ByRef analysis As MOD_HelicalPileResults.HelicalPileResults,
                                                                            ByRef loadGroup As Loads.LoadGroup,
                                                                            ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef model As CountryLookup.ProjectModel)

            For i1 As Integer = 0 To stressPoint.X.GetUpperBound(0)
                reports(i1) = New FormulaFormatting.FractionBuilder

                CalculateStructuralCapacityWithCodesStressPointNH(loadIndex, pile, designSection, anchors, reports(i1), stressPoint, i1, settings.UseMobAxialForSTRcheckAxial, analysis, loadGroup, False, Deflections, Moments, model)
            Next
        End Sub


        ''' <summary>
        ''' Resizes Deflections and Moments to one slot per CountryLookup non-helical section,
        ''' discarding earlier contents. It then fills the slots of sections that are neither type 2
        ''' nor type 15 and have steel beams. All other slots keep their default value.
        ''' </summary>
        Public Sub SetMPlsForNonHelicalSections(ByRef designSection As SummaryTableBuilder.DesignSection,
                                                ByRef model As CountryLookup.ProjectModel)
            Dim lastIndex As Integer = CountryLookup.NonHelicalSections.Count - 1
            ReDim Deflections(0 To lastIndex)
            ReDim Moments(0 To lastIndex)

            Dim shearCalc As New ShearDesign.ShearCalculator
            'Set the MAT FACTOR for the Pl.Mpls calculations:
            Dim concreteCode As ConcreteCodeDefaults.ConcreteCode = SlabDesign.MaterialCodes(designSection.ConcCodeIndex)
            ' ACI sets status 3 and EC2 sets 0. Any other code leaves the Integer default of 0.
            Dim PHImat As Integer
            If concreteCode.IsACI = True Then
                PHImat = 3
            ElseIf concreteCode.IsEC2 = True Then
                PHImat = 0
            End If
            shearCalc.LastStatus = PHImat

            Dim phiFactor As Double = CodeSettings.CodeSetting.Return_PHI_MAT(True, True)
            For sectionIndex As Integer = 0 To lastIndex
                If model.NonHelicalSections(sectionIndex).SECTION_TYPE <> 2 AndAlso model.NonHelicalSections(sectionIndex).SECTION_TYPE <> 15 Then
                    Dim section As New SectionModule.ConcreteSection(0)
                    ' CType requires the stored Section to be a ConcreteSection; any other type
                    ' throws InvalidCastException.
                    section = CType(model.NonHelicalSections(sectionIndex).Section, SectionModule.ConcreteSection)
                    If section.HasSteelBeams = True Then

                        ' Layer areas are set before the composite calculation, which writes its
                        ' results into this section's Deflections and Moments slots.
                        section.SetReinforcementLayerAreas()

                        shearCalc.CompositeSectionSetMplMpls(section, concreteCode, New FormulaFormatting.FractionBuilder, Nothing, False, False, BinaryResources.GetDouble(8), False, designSection.ProjectInfo, False, Deflections(sectionIndex), Moments(sectionIndex), phiFactor, model.RebarSteel, model.Concrete, model)
                    End If
                End If
            Next

        End Sub
        '###################################################### PILES AND PILE GROUPS ########################################
    End Class

End Module
