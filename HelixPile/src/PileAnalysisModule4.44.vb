Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

#Region "Adjust Stress Design Shear"
        ''' <summary>
        ''' Fills tf_shaft for each stress point whose qC and depth both reach the resource
        ''' threshold. Inputs are sleeve friction qS, cone resistance qC, the CPT percent-to-upper
        ''' setting and a working boundary value. WallSpecies selects which surface is used to
        ''' measure depth.
        ''' </summary>
        Public Sub AdjustStressDesignShearCPT_ElsamiFellenius_method(ByVal WallSpecies As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CSoilModel As CptAnalysis.CptSounding, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef CLateralSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)

            Dim capacityFormula As New CapacityFormulas.ShaftCapacity()
            ' The working boundary is read by late-bound property access on the section of the
            ' first stress point, and the result must convert to Double. Every point in the loop
            ' shares this one value.
            Dim WorkingBoundary As Double = CDbl(CallByName(CountryLookup.NonHelicalSections(stressPoint.NHsectionID(0)), TextDecoder.Decode("", 57438), CallType.Get))
            Dim pp As Double

            For sp As Integer = 1 To stressPoint.SVeff.GetUpperBound(0)
                If stressPoint.SVeff(sp) > BinaryResources.GetDouble(8) Then
                    Dim sampleindex As Integer = sp - 1
                    Exit For
                End If
            Next

            ' Scaled once by ProjectInfo.x before the loop, so every point uses the same scaled
            ' boundary.
            WorkingBoundary *= designSection.ProjectInfo.x

            For s As Integer = 0 To stressPoint.SL.GetUpperBound(0)
                If stressPoint.SL(s).qC >= BinaryResources.GetDouble(8) Then
                    ' pp is the depth below the ground surface at the point's X. A surface at 50.0
                    ' and Z = 44.0 give pp = 6.0; points above the surface fail the check that
                    ' follows.
                    pp = SurfaceCalculations.Y_SurfaceGeneral(WallSpecies, stressPoint.X(s), designSection) - stressPoint.Z(s)
                    If pp >= BinaryResources.GetDouble(8) Then
                        stressPoint.tf_shaft(s) = capacityFormula.Returnfs(stressPoint.SL(s).qS, stressPoint.SL(s).qC, designSection.ProjectInfo, CLateralSettings.CPT_fs_PercentToUpper, pp, WorkingBoundary)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same flow as the previous method, but the calculator receives the layer's soil type and
        ''' its own effective vertical stress SVeff instead of qS and a working boundary.
        ''' </summary>
        Public Sub AdjustStressDesignShearCPT_DUCTILE_DRIVEN_TRM(ByVal WallSpecies As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CSoilModel As CptAnalysis.CptSounding, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef CLateralSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)

            Dim capacityCalculator As New PileCapacityStatic.PileCapacityCalculator()
            Dim WorkingBoundary As Double = CDbl(CallByName(CountryLookup.NonHelicalSections(stressPoint.NHsectionID(0)), TextDecoder.Decode("", 58906), CallType.Get))
            Dim pp As Double

            For sp As Integer = 1 To stressPoint.SVeff.GetUpperBound(0)
                If stressPoint.SVeff(sp) > BinaryResources.GetDouble(8) Then
                    Dim sampleindex As Integer = sp - 1
                    Exit For
                End If
            Next

            WorkingBoundary *= designSection.ProjectInfo.x

            ' Points with qC or depth below the threshold are skipped and keep their earlier
            ' tf_shaft.
            For s As Integer = 0 To stressPoint.SL.GetUpperBound(0)
                If stressPoint.SL(s).qC >= BinaryResources.GetDouble(8) Then
                    pp = SurfaceCalculations.Y_SurfaceGeneral(WallSpecies, stressPoint.X(s), designSection) - stressPoint.Z(s)
                    If pp >= BinaryResources.GetDouble(8) Then
                        stressPoint.tf_shaft(s) = capacityCalculator.Returnfs(stressPoint.SL(s).SoilType, stressPoint.SL(s).qC, designSection.ProjectInfo, CLateralSettings.CPT_fs_PercentToUpper, pp, stressPoint.SL(s).SVeff)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adjust supported soil shear stress for each soil layer of the pile element
        ''' </summary>
        Public Sub AdjustStressDesignShearCPT_GermanMethod(ByVal WallSpecies As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CSoilModel As CptAnalysis.CptSounding, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef UnitSystem As Integer, ByRef UseShearEnhancedCapacity As Boolean, Optional ByVal ApplyGroundImprovement As Boolean = False, Optional ByVal IsItPreLoading As Boolean = False)

            Dim i As Integer

            ' Layers with qC below the resource threshold are skipped and keep their previous
            ' tf_shaft.
            For i = 0 To stressPoint.SL.GetUpperBound(0)
                If stressPoint.SL(i).qC >= BinaryResources.GetDouble(8) Then
                    ' The section is read through a late-bound property and cast to
                    ' ConcreteSection; CType throws if the returned object is not of that type.
                    Dim sectionType = CType(CallByName(CountryLookup.NonHelicalSections(stressPoint.NHsectionID(i)), TextDecoder.Decode("", 63693), CallType.Get), SectionModule.ConcreteSection).Type
                    Dim su As Double = stressPoint.SL(i).UndrainedShearStrength
                    Dim pp As Double = SurfaceCalculations.Y_SurfaceGeneral(WallSpecies, stressPoint.X(i), designSection) - stressPoint.Z(i)
                    ' When the CPT log has a sample at depth pp, su comes from that sample's
                    ' MeanSu, and the layer counts as cohesive only if su exceeds the threshold.
                    ' Without a sample, su stays the layer's own value and soil type 1 counts as
                    ' cohesive.
                    Dim sampleIndex As Integer = CSoilModel.FindIndexAtDepth(pp)
                    Dim isCohesive As Boolean = False
                    If sampleIndex >= 0 Then
                        su = CSoilModel.LogPoints(sampleIndex).MeanSu
                        If su > BinaryResources.GetDouble(8) Then
                            isCohesive = True
                        End If
                    ElseIf stressPoint.SL(i).SoilType = 1 Then
                        isCohesive = True
                    End If
                    ' The percent-to-upper setting comes from the general info of the stage at
                    ' WallSpecies, and the unit system from the UnitSystem argument.
                    stressPoint.tf_shaft(i) = PileResistanceTables.PileResistanceCalculator.Return_fs(UnitSystem, stressPoint.SL(i).qC, isCohesive, designSection.ProjectInfo, designSection.Stages(WallSpecies).GeneralInfo.CPT_fs_PercentToUpper, UseShearEnhancedCapacity, ApplyGroundImprovement, su, IsItPreLoading)
                End If
            Next

        End Sub
#End Region

        ''' <summary>
        ''' For one phase, computes two thickness losses and stores them in LaterCalcAnchor:
        ''' TlossProtect for the protective coating and TlossSteel for the steel. CorrosionApproach
        ''' chooses ICC AC358 (0), AASHTO (1) or AS 2159-2009 (2); any other value stores zeros.
        ''' CalculateCapacityDueToCorrosion reads TlossSteel for the same phase, so this must run
        ''' first.
        ''' </summary>
        Public Sub CalculateCorrosionThickness(ByRef CalculatedPhase As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef CLateralDesignStandard As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef CAnchor As MOD_Helical.Helical_Pile, ByRef LaterCalcAnchor As MOD_HelicalPileResults.HelicalPileResults)

            ' Coating thickness is converted into calculation units. Unit system 1 uses a single
            ' resource factor; the others also scale by the ratio of MaterialTable Dx entries,
            ' with UnitSystem used as a 1-based index.
            Dim TGalvonized As Double = CAnchor.Tgalvanize

            'UNIT CALCULATIONS
            If CountryLookup.GeneralInfo().UnitSystem = 1 Then
                TGalvonized *= BinaryResources.GetDouble(240)
            Else
                TGalvonized *= BinaryResources.GetDouble(16) * UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).Dx
            End If

            Dim ThLoss As Double
            Dim CorrosionLoss As Double
            Select Case CLateralDesignStandard.CorrosionApproach
                Case 0 'ICC METHOD
                    ' Galvanized case (protection type 0 with coating above the threshold): zinc
                    ' loss over the design time. If it exceeds the scaled coating, it is capped
                    ' there. The inverse function then gives the time needed to consume that
                    ' amount, and the remaining time tbar is charged as steel loss.
                    If CAnchor.Tgalvanize > BinaryResources.GetDouble(8) AndAlso CAnchor.ProtectionType = 0 Then
                        ThLoss = ThicknessLoss_ICC_AC358(CAnchor.ProtectionType, CLateralDesignStandard.TimeDesign, CountryLookup.Project3D.GeneralInfo)
                        If ThLoss > TGalvonized * BinaryResources.GetDouble(11) Then
                            ThLoss = TGalvonized * BinaryResources.GetDouble(11) 'Zinc depletion check AC358

                            'Equivalent time for bare steel loss after the zinc is depleted
                            Dim tbar As Double = CLateralDesignStandard.TimeDesign - TimeFrom_ThicknessLoss_ICC_AC358(CAnchor.ProtectionType, TGalvonized * BinaryResources.GetDouble(11), CountryLookup.Project3D.GeneralInfo)

                            ' Steel loss after the zinc is gone always uses the protection-type-1
                            ' formula, whatever the anchor's own protection type.
                            CorrosionLoss = ThicknessLoss_ICC_AC358(1, tbar, CountryLookup.Project3D.GeneralInfo)
                        End If
                        ' The zinc loss is scaled by a further resource factor before it is
                        ' stored.
                        ThLoss *= BinaryResources.GetDouble(17)
                    End If

                    ' For protection type 1, a zero coating or the resource-defined type, steel
                    ' loss over the full design time replaces any value set in the galvanized
                    ' branch.
                    If CAnchor.ProtectionType = 1 Or CAnchor.Tgalvanize = BinaryResources.GetDouble(8) Or CAnchor.ProtectionType = BinaryResources.GetInt(3) Then
                        CorrosionLoss = ThicknessLoss_ICC_AC358(CAnchor.ProtectionType, CLateralDesignStandard.TimeDesign, CountryLookup.Project3D.GeneralInfo)
                    End If

                Case 1
                    ' AASHTO follows the same pattern, except that the zinc loss itself is not
                    ' capped. Once it exceeds the scaled coating, steel loss is counted only for
                    ' the design time minus the time needed to consume that coating.
                    If CAnchor.Tgalvanize > BinaryResources.GetDouble(8) AndAlso CAnchor.ProtectionType = 0 Then
                        ThLoss = ThicknessLoss_AASHTO_Galvanizing(CLateralDesignStandard.TimeDesign, CountryLookup.Project3D.GeneralInfo)
                        If ThLoss > TGalvonized * BinaryResources.GetDouble(11) Then
                            CorrosionLoss = ThicknessLoss_AASHTO_BareSteel(CLateralDesignStandard.TimeDesign - TimeFrom_ThicknessLossGalvanizing_AASHTO(TGalvonized * BinaryResources.GetDouble(11), CountryLookup.Project3D.GeneralInfo), CountryLookup.Project3D.GeneralInfo) * BinaryResources.GetDouble(11)
                        End If
                    End If

                    If CAnchor.ProtectionType = 1 Or CAnchor.Tgalvanize = BinaryResources.GetDouble(8) Or CAnchor.ProtectionType = BinaryResources.GetInt(3) Then
                        Dim tb As Double = CLateralDesignStandard.TimeDesign
                        ' For the resource-defined protection type, the steel exposure time is
                        ' shortened by a resource offset and never falls below the threshold.
                        If CAnchor.ProtectionType = BinaryResources.GetInt(3) Then
                            tb = Math.Max(BinaryResources.GetDouble(8), tb - BinaryResources.GetDouble(487))
                        End If
                        CorrosionLoss = ThicknessLoss_AASHTO_BareSteel(tb, CountryLookup.Project3D.GeneralInfo) * BinaryResources.GetDouble(11)
                    End If
                ' AS 2159 yields only a steel loss, chosen by exposure class; ThLoss stays zero
                ' for this approach.
                Case 2
                    'AS 2159-2009
                    CorrosionLoss = ThicknessLoss_AS_2159_2009(CLateralDesignStandard.ExposureClassification, CLateralDesignStandard.TimeDesign, CountryLookup.Project3D.GeneralInfo)

            End Select

            ' For section type 1 the steel loss is divided by a resource factor before it is
            ' stored.
            If anchor.SectionType = 1 Then
                CorrosionLoss /= BinaryResources.GetDouble(11)
            End If

            'UNIT CALCULATIONS
            If CountryLookup.GeneralInfo().UnitSystem = 1 Then
                ThLoss *= BinaryResources.GetDouble(86)
            Else
                ThLoss *= BinaryResources.GetDouble(85) * UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).Dx / UnitConversions.MaterialTable(0).Dx
            End If

            LaterCalcAnchor.TlossSteel(CalculatedPhase) = CorrosionLoss
            LaterCalcAnchor.TlossProtect(CalculatedPhase) = ThLoss
        End Sub

        ''' <summary>
        ''' Scales the structural capacities PultSTR and PallSTR of a phase by a factor derived from
        ''' the corroded dimensions and writes the steps to the report. The capacities are
        ''' multiplied in place, so they must hold uncorroded values on entry, and a second call
        ''' reduces them again.
        ''' </summary>
        Public Sub CalculateCapacityDueToCorrosion(ByRef CalculatedPhase As Integer, ByRef CAnchor As MOD_Helical.Helical_Anchor, ByRef report As FormulaFormatting.FractionBuilder, ByRef LaterCalcAnchor As MOD_HelicalPileResults.HelicalPileResults)

            Dim DsbL As Double = CAnchor.Tp 'Not corroded section
            Dim DL As Double = CAnchor.Dp 'Not corroded section
            report.Add_SimpleText("CHECK THE CORROSION CAPACITY (Kn)")
            ' The outer dimension loses the phase's steel loss multiplied by a resource factor,
            ' one loss per face.
            DL -= LaterCalcAnchor.TlossSteel(CalculatedPhase) * BinaryResources.GetDouble(17)
            report.Add_SimpleEqual("Dp,current", "Dp-CorrosionLoss*2)", Math.Round(CAnchor.Dp, CountryLookup.Project3D.GeneralInfo.Alignment), CountryLookup.Project3D.GeneralInfo.Finish)
            report.Add_TwoParameterSubtract("Tp,current", "Tp,current-2*AnchorCorrosionLoss", "Tp,current", "Dp-CorrosionLoss*2)", "Tp,current", "Tp,current-AnchorCorrosionLoss", Math.Round(DL, CountryLookup.Project3D.GeneralInfo.Alignment), CountryLookup.Project3D.GeneralInfo.Finish & TextDecoder.Decode("", 61791))

            ' Section type 1 derives the remaining dimension from the reduced DL. Other types
            ' subtract the steel loss once from the wall thickness Tp.
            If CAnchor.SectionType = 1 Then
                DsbL = DL / BinaryResources.GetDouble(11)
            Else
                DsbL -= LaterCalcAnchor.TlossSteel(CalculatedPhase)
                report.Add_SimpleEqual("Tp,current'", "Dp-CorrosionLoss*2)", Math.Round(CAnchor.Tp, CountryLookup.Project3D.GeneralInfo.Alignment), CountryLookup.Project3D.GeneralInfo.Finish)
                report.Add_TwoParameterSubtract("Tp,current'", "Tp,current-2*AnchorCorrosionLoss", "Tp,current'", "Dp-CorrosionLoss*2)", "Tp,current'", "Tp,current-AnchorCorrosionLoss", Math.Round(DsbL, CountryLookup.Project3D.GeneralInfo.Alignment), CountryLookup.Project3D.GeneralInfo.Finish & TextDecoder.Decode("", 60227))
            End If

            ' If the remaining thickness is at or below the threshold, both capacities are set to
            ' the threshold value and no factor is computed.
            If DsbL <= BinaryResources.GetDouble(8) Then
                LaterCalcAnchor.PultSTR(CalculatedPhase) = BinaryResources.GetDouble(8)
                LaterCalcAnchor.PallSTR(CalculatedPhase) = BinaryResources.GetDouble(8)
                Exit Sub
            End If

            ' A Double starts at 0, so any section type other than 0, 1 or 2 zeroes both
            ' capacities below.
            Dim WorkStructureReductionFactor As Double
            Select Case CAnchor.SectionType
                Case 1
                    ' Type 1 factor: ratio of the corroded to the original dimension, raised to a
                    ' resource-defined power.
                    WorkStructureReductionFactor = (DL / CAnchor.Dp) ^ BinaryResources.GetDouble(11)
                    report.Add_TwoParameterFractionExtended("W_studs,n=", "(Dp,current / Dp)^4", "Tp,current", "Tp,current-2*AnchorCorrosionLoss", "- 1.0mm", "Tp,current", "Dp-CorrosionLoss*2)", "- 1.0mm", Math.Round(WorkStructureReductionFactor), TextDecoder.Decode("", 63141))

                Case 0
                    ' Type 0 factor: the corroded pipe area from PipeA, using the reduced diameter
                    ' and thickness and clamped at the threshold, divided by the original area A.
                    WorkStructureReductionFactor = Math.Max(StrutFunctions.PipeA(DL, DsbL, BinaryResources.GetInt(17)), BinaryResources.GetDouble(8)) / CAnchor.A
                    report.Add_TwoParameterFractionExtended("W_studs,n=", "(Dp,current / Dp)^4", TextDecoder.Decode("", 61917), "Tp,current-2*AnchorCorrosionLoss", "", TextDecoder.Decode("", 61917), TextDecoder.Decode("", 62763), "", Math.Round(WorkStructureReductionFactor), TextDecoder.Decode("", 63141))

                Case 2
                    ' Type 2 factor: the difference of powers of the outer dimension and the
                    ' reduced inner dimension, clamped at the threshold and divided by A.
                    WorkStructureReductionFactor = Math.Max(DL ^ BinaryResources.GetDouble(11) - (DL - BinaryResources.GetDouble(11) * DsbL) ^ BinaryResources.GetDouble(11), BinaryResources.GetDouble(8)) / CAnchor.A
                    report.Add_TwoParameterFractionExtended("W_studs,n=", "(Dp,current / Dp)^4", TextDecoder.Decode("", 61917), "Tp,current-2*AnchorCorrosionLoss", "", TextDecoder.Decode("", 61917), TextDecoder.Decode("", 62763), "", Math.Round(WorkStructureReductionFactor), TextDecoder.Decode("", 63141))

            End Select

            ' The uncorroded capacities are kept so the report can show the values before and
            ' after scaling.
            Dim PultSTR0 As Double = LaterCalcAnchor.PultSTR(CalculatedPhase)
            Dim PallSTR0 As Double = LaterCalcAnchor.PallSTR(CalculatedPhase)
            LaterCalcAnchor.PultSTR(CalculatedPhase) *= WorkStructureReductionFactor
            LaterCalcAnchor.PallSTR(CalculatedPhase) *= WorkStructureReductionFactor
            report.Add_TwoParameterMultiply("Pult,n", "Pult,0", "W_studs,n=", "(Dp,current / Dp)^4", "Pult,n", "Tp,current", Math.Round(LaterCalcAnchor.PultSTR(CalculatedPhase), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.GeneralInfo().Material, Math.Round(WorkStructureReductionFactor, BinaryResources.GetInt(2)), Math.Round(PultSTR0, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material)
            report.Add_TwoParameterMultiply("Pult,n", "W_studs,n", "W_studs,n=", "(Dp,current / Dp)^4", "Pult,n", "(Pall,0)", Math.Round(LaterCalcAnchor.PallSTR(CalculatedPhase), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 63468), Math.Round(WorkStructureReductionFactor, BinaryResources.GetInt(2)), Math.Round(PultSTR0, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material)
        End Sub

        ''' <summary>
        ''' Thickness loss follows a power law a·t^b, with constants chosen by protection type. Type
        ''' 2 shifts time by a resource offset, clamped at the threshold, and any other type gives
        ''' 0. The result is multiplied by ConvertFactorThicknessLossToProperUnits.
        ''' </summary>
        Public Function ThicknessLoss_ICC_AC358(ByRef ProtectionType As Integer, ByRef TimeTl As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double

            Dim ThLoss As Double
            Select Case ProtectionType
                Case Is = 0
                    ThLoss = BinaryResources.GetDouble(288) * Math.Pow(TimeTl, BinaryResources.GetDouble(58))
                Case Is = 1
                    ThLoss = BinaryResources.GetDouble(359) * Math.Pow(TimeTl, BinaryResources.GetDouble(155))
                Case Is = 2
                    ThLoss = BinaryResources.GetDouble(359) * Math.Pow(Math.Max(BinaryResources.GetDouble(8), TimeTl - BinaryResources.GetDouble(487)), BinaryResources.GetDouble(155))
            End Select
            'UNIT CALCULATIONS
            ThLoss *= ConvertFactorThicknessLossToProperUnits(GeneralInfo)


            Return ThLoss
        End Function


        ''' <summary>
        ''' Inverse of ThicknessLoss_ICC_AC358: removes the unit factor, then takes t = (loss / a)
        ''' raised to the reciprocal exponent, which is stored as a separate resource. Type 2 adds
        ''' the offset back. CalculateCorrosionThickness calls it to find when the zinc is used up.
        ''' </summary>
        Public Function TimeFrom_ThicknessLoss_ICC_AC358(ByRef ProtectionType As Integer, ByRef ThLoss As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double

            Dim ThLoss_new As Double
            ThLoss_new = ThLoss * (BinaryResources.GetDouble(9) / ConvertFactorThicknessLossToProperUnits(GeneralInfo))


            Dim TimeTl As Double
            Select Case ProtectionType
                Case Is = 0
                    TimeTl = (ThLoss_new / BinaryResources.GetDouble(288)) ^ BinaryResources.GetDouble(2747)
                Case Is = 1
                    TimeTl = (ThLoss_new / BinaryResources.GetDouble(359)) ^ BinaryResources.GetDouble(50)
                Case Is = 2
                    TimeTl = (ThLoss_new / BinaryResources.GetDouble(359)) ^ BinaryResources.GetDouble(50) + BinaryResources.GetDouble(487)
            End Select
            Return TimeTl
        End Function


        ''' <summary>
        ''' Inverse of ThicknessLoss_AASHTO_Galvanizing, which is piecewise linear. Up to the
        ''' breakpoint loss a2_fixed, time is loss divided by the first rate. Beyond it, time is the
        ''' breakpoint time plus the excess loss divided by the second rate.
        ''' </summary>
        Public Function TimeFrom_ThicknessLossGalvanizing_AASHTO(ByRef ThLoss As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double

            Dim ThLoss_new As Double


            ThLoss_new = ThLoss * (BinaryResources.GetDouble(9) / ConvertFactorThicknessLossToProperUnits(GeneralInfo))
            Dim TimeTl As Double
            Dim a2_fixed As Double = BinaryResources.GetDouble(5)
            If ThLoss_new <= a2_fixed Then
                TimeTl = ThLoss_new / BinaryResources.GetDouble(286)
            Else
                TimeTl = BinaryResources.GetDouble(11) + (ThLoss_new - a2_fixed) / BinaryResources.GetDouble(1043)
            End If
            Return TimeTl
        End Function
        ''' <summary>
        ''' Inverse of the linear bare-steel rate: the loss, with the unit factor removed, divided
        ''' by a resource rate.
        ''' </summary>
        Public Function TimeFrom_ThicknessLossSteel_AASHTO(ByRef ThLoss As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double

            Dim ThLoss_new As Double

            ThLoss_new = ThLoss * (BinaryResources.GetDouble(9) / ConvertFactorThicknessLossToProperUnits(GeneralInfo))
            Dim TimeTl As Double
            TimeTl = ThLoss_new / BinaryResources.GetDouble(469)
            Return TimeTl
        End Function
        ''' <summary>
        ''' Forward galvanizing loss: the first rate times time up to the breakpoint time. After
        ''' that, a fixed loss plus the second rate times the time past the breakpoint, then the
        ''' unit factor.
        ''' </summary>
        Public Function ThicknessLoss_AASHTO_Galvanizing(ByRef TimeTl As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ThLoss As Double
            If TimeTl <= BinaryResources.GetDouble(11) Then
                ThLoss = BinaryResources.GetDouble(286) * TimeTl
            Else
                ThLoss = BinaryResources.GetDouble(5)
                ThLoss += BinaryResources.GetDouble(1043) * (TimeTl - BinaryResources.GetDouble(11))
            End If
            'UNIT CALCULATIONS
            ThLoss *= ConvertFactorThicknessLossToProperUnits(GeneralInfo)
            Return ThLoss
        End Function
        ''' <summary>
        ''' Bare-steel loss grows linearly: a resource rate times time, converted by the shared unit
        ''' factor.
        ''' </summary>
        Public Function ThicknessLoss_AASHTO_BareSteel(ByRef TimeTl As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ThLoss As Double
            Dim ThLoss_mm As Double

            ThLoss_mm = BinaryResources.GetDouble(95) * TimeTl
            ThLoss = ThLoss_mm
            'UNIT CALCULATIONS
            ThLoss *= ConvertFactorThicknessLossToProperUnits(GeneralInfo)
            Return ThLoss
        End Function
        ''' <summary>
        ''' Shared unit factor: a resource constant times the ratio of the first MaterialTable Dx to
        ''' the Dx of the project's unit system. Forward functions multiply by it and the inverse
        ''' functions divide by it. UnitSystem is a 1-based index, so a value of 0 would read
        ''' outside the table.
        ''' </summary>
        Public Function ConvertFactorThicknessLossToProperUnits(ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            ConvertFactorThicknessLossToProperUnits = BinaryResources.GetDouble(426) * UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(GeneralInfo.UnitSystem - 1).Dx
        End Function

        ''' <summary>
        ''' Corrosion rate is chosen by exposure class 0 to 3, and any other class gives zero loss.
        ''' Time is clamped from below by the threshold. The Dx conversion is applied unless
        ''' UnitSystem equals the resource-defined value.
        ''' </summary>
        Public Function ThicknessLoss_AS_2159_2009(ByRef ExposureClassf As Integer, ByRef TimeTl As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim EcorValue As Double

            Select Case ExposureClassf
                Case 0
                    EcorValue = BinaryResources.GetDouble(241)
                Case 1
                    EcorValue = BinaryResources.GetDouble(456)
                Case 2
                    EcorValue = BinaryResources.GetDouble(1043)
                Case 3
                    EcorValue = BinaryResources.GetDouble(16)
            End Select
            Dim ThLoss As Double = EcorValue * Math.Max(TimeTl, BinaryResources.GetDouble(8)) * BinaryResources.GetDouble(16)

            If GeneralInfo.UnitSystem <> BinaryResources.GetInt(3) Then
                Dim nd As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(GeneralInfo.UnitSystem - 1))
                ThLoss *= nd.Dx
            End If

            Return ThLoss
        End Function


        ''' <summary>
        ''' Plate strength factor is the remaining fraction of plate thickness, (Th - loss) / Th,
        ''' when the loss exceeds the threshold; otherwise a resource default. Either way it is
        ''' clamped from below. For example, Th = 10 and a loss of 1.5 give 0.85.
        ''' </summary>
        Public Function AdjustPlateSTR_ForCorrosionLoss(ByRef idcount As Integer, ByRef LaterCalcAnchor As MOD_HelicalPileResults.HelicalPileResults, ByRef CAnchor As MOD_Helical.Helical_Plate) As Double
            Dim AnchorPlateSTR_reducedFactor As Double = BinaryResources.GetDouble(9)
            If LaterCalcAnchor.TlossSteel(idcount) > BinaryResources.GetDouble(8) Then
                AnchorPlateSTR_reducedFactor = (CAnchor.Th - LaterCalcAnchor.TlossSteel(idcount)) / CAnchor.Th
            End If
            AnchorPlateSTR_reducedFactor = Math.Max(AnchorPlateSTR_reducedFactor, BinaryResources.GetDouble(8))
            Return AnchorPlateSTR_reducedFactor
        End Function

        ''' <summary>
        ''' Calls PerformLateralAnalysisOneStage with the pile, results and both load sets of the
        ''' first Anchors3 entry. It passes True as the third argument, Nothing for both load
        ''' calculators and a start index of 0, and returns the result. Anchors3 must have at least
        ''' one entry.
        ''' </summary>
        Public Function PerformLateralAnalysisOneStageBasic(ByRef WallSpecies As Integer, ByRef CalculatedPhase As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Tolerance As Double, ByRef IterationCount As Integer, ByVal ShowProgress As Boolean, ByRef CModel As CountryLookup.ProjectModel, ByVal IsSilent As Boolean) As Integer
            Dim firstLoads As SummaryTableBuilder.LoadCalculator = Nothing
            Dim secondLoads As SummaryTableBuilder.LoadCalculator = Nothing
            Dim startIndex As Integer = 0
            Return PerformLateralAnalysisOneStage(WallSpecies, CalculatedPhase, True, designSection, designSection.Anchors3(0).MyPile, designSection.Stages(WallSpecies).GeneralInfo, designSection.Anchors3(0).MyRes, designSection.Anchors3(0).MyLoads, designSection.Anchors3(0).myLoadsTrap, Tolerance, firstLoads, IterationCount, ShowProgress, secondLoads, CModel, IsSilent, startIndex)
        End Function

    End Class
End Module
