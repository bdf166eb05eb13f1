Imports System.Math

Partial Friend Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Computes one stress-point step of the geotechnical capacity check and writes every
        ''' result into the pileAllow arrays at index pile_step_number, while appending the matching
        ''' lines to report. It runs in a fixed order: basic properties, drilled-pile bond
        ''' adjustment, design shear, optional open-pile tip adjustment, shaft values, then the
        ''' governing capacities and pile weight. Every array on pileAllow and designSection.Stages
        ''' must already hold that index. pile.PileWeight is overwritten as a side effect.
        ''' </summary>
        Public Sub SetAllStressPointsNH(ByRef pns As CountryLookup.ProjectModel, ByVal pile_step_number As Integer, ByVal boringData As BoringHelpers.Boring, ByVal converganceSubStep As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef IsBerezanstev As Boolean, ByRef IsVesic As Boolean, ByRef IsMeyerhof As Boolean, ByRef Unit As String, ByRef stressPt As MOD_HelicalPileResults.StressPoint, ByVal QsF As Double, ByVal Qcpf As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef pile As MOD_Helical.Helical_Pile, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileAllow As MOD_HelicalPileResults.HelicalPileResults, ByVal IncloudQp As Boolean, Optional ByRef gamma_m As Double = 1.0, Optional ByVal ConsiderEQ_Shear As Boolean = False)
            ' A nonzero detailedOutput adds the optional report lines further down; it does not
            ' change any stored value.
            Dim detailedOutput As Integer = BinaryResources.GetInt(1)
            If designSection.ModelType = BinaryResources.GetInt(0) Then
                ' Both branches make the same call, so every model type gets identical basic
                ' stress-point properties before any capacity is computed.
                SetStressPointBasicProperties(pile_step_number, boringData, converganceSubStep, designSection.ProjectInfo.UnitSystem, soilLayers, soilCodes, designSection, IsBerezanstev, IsVesic, IsMeyerhof, Unit, stressPt, BinaryResources.GetInt(1) <> 0, pile, pileAllow, IncloudQp, pile.AnglePlan, pns)
            Else
                SetStressPointBasicProperties(pile_step_number, boringData, converganceSubStep, designSection.ProjectInfo.UnitSystem, soilLayers, soilCodes, designSection, IsBerezanstev, IsVesic, IsMeyerhof, Unit, stressPt, BinaryResources.GetInt(1) <> 0, pile, pileAllow, IncloudQp, pile.AnglePlan, pns)
            End If
            ' Only the three install-method codes tested here get the bond adjustment on side
            ' resistance. It must run before the design-shear call so that call sees the adjusted
            ' stressPt.
            If pile.PileInstallMethod = BinaryResources.GetInt(2) Or pile.PileInstallMethod = BinaryResources.GetInt(0) Or pile.PileInstallMethod = BinaryResources.GetInt(16) Then
                DrilledPile_AdjustSideForBonds(pile_step_number, boringData, converganceSubStep, designSection.ProjectInfo.UnitSystem, soilLayers, soilCodes, designSection, IsBerezanstev, IsVesic, IsMeyerhof, Unit, stressPt, analysisSettings, pile)
            End If
            ' Consider_FSshaft starts from one resource flag and is passed into the design-shear
            ' calculation. Only the plug-condition test below can change it.
            Dim Consider_FSshaft As Boolean = BinaryResources.GetInt(1) <> 0

            If pile.GeneralType = 0 Then
                ' For GeneralType 0 piles that can plug, a plug condition above the resource
                ' threshold switches the flag to the other resource value. Any other pile keeps
                ' the default.
                If PileCanBePlugged(pile) Then
                    If pile.PileTipPlugCondition > BinaryResources.GetInt(1) Then
                        Consider_FSshaft = BinaryResources.GetInt(0) <> 0
                    End If
                End If
            End If

            ' This call fills stressPt and pileAllow with the shaft and tip design values that
            ' everything after it reads, including MyTipPlate.CAPGEO and CAPGEOULT.
            CalculateStressPointDesignShearNH(pns, pile_step_number, boringData, converganceSubStep, soilLayers, soilCodes, designSection, IsBerezanstev, IsVesic, IsMeyerhof, Unit, stressPt, report, pile, analysisSettings, pileAllow, IncloudQp, Consider_FSshaft, BinaryResources.GetInt(1) <> 0)


            If pile.GeneralType = 0 Then
                ' The automatic tip adjustment runs only for pluggable GeneralType 0 piles with
                ' this exact plug condition and this install method. Because it comes after the
                ' design-shear call, it works on the values that call left in stressPt and
                ' pileAllow.
                If PileCanBePlugged(pile) And pile.PileTipPlugCondition = BinaryResources.GetInt(3) Then
                    If pile.PileInstallMethod = BinaryResources.GetInt(3) Then
                        AdjustTipResistanceForDrivenOpenPilesAuto(pns, pile_step_number, boringData, converganceSubStep, soilLayers, soilCodes, designSection, BinaryResources.GetInt(1) <> 0, IsVesic, IsMeyerhof, Unit, stressPt, report, pile, analysisSettings, pileAllow, BinaryResources.GetInt(0) <> 0)
                    End If
                End If
            End If

            ' The ultimate shaft capacity for this step comes from Return_ShaftGEoNH and is stored
            ' before any factor is applied. Both the allowable and tension shaft values below
            ' derive from it.
            Dim ShaftGEO As Double = Return_ShaftGEoNH(designSection, stressPt, pile)
            pileAllow.FXshaftGEO_ULT(pile_step_number) = ShaftGEO
            '1)___________ultimate____________________
            If pile.GeneralType = BinaryResources.GetInt(3) Then
                ' For this GeneralType the computed shaft value is discarded and replaced by a
                ' fixed resource constant, and a note is added to the report.
                report.Add_SimpleText(TextDecoder.Decode("", 61540))
                pileAllow.FXshaftGEO_ULT(pile_step_number) = BinaryResources.GetDouble(8)
            End If

            ' StressPointPileLayerID picks which entry of pile.MyPlates is used for the distance
            ' below. For a helical pile, that index must exist in MyPlates.
            Dim StressPointPileLayerID As Integer = BinaryResources.GetInt(1)
            Dim qpStressFraction As Double = BinaryResources.GetDouble(8)
            If pile.IsHelical() Then
                ' For helical piles, qpStressFraction becomes the stress point's distance to the
                ' chosen plate. It feeds only the detailed report line and the code-based factor
                ' calls below.
                qpStressFraction = PileAnalysisModule4.StressPointDistanceToHelicalPlate(BinaryResources.GetInt(1), pile.MyPlates(StressPointPileLayerID), stressPt)
            End If

            ' The ultimate shaft-cylinder value is set to a resource constant here, not computed.
            pileAllow.FXshaftCylinderGEO_ULT(pile_step_number) = BinaryResources.GetDouble(8)
            ' Rounding to FractionDigits affects only the printed text; the stored array value
            ' keeps full precision.
            report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 57917), CStr(Math.Round(pileAllow.FXshaftGEO_ULT(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit & TextDecoder.Decode("", 57767))

            If pile.GeneralType = BinaryResources.GetInt(3) Then
                pileAllow.FXshaftCylinderGEO_ULT(pile_step_number) = BinaryResources.GetDouble(8)
            End If

            If detailedOutput <> 0 Then
                report.Add_SimpleEqual(TextDecoder.Decode("", 59562), TextDecoder.Decode("", 57410), CStr(Math.Round(qpStressFraction, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().LengthUnit, TextDecoder.Decode("", 59641))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 59703), CStr(Math.Round(pileAllow.FXshaftCylinderGEO_ULT(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit & TextDecoder.Decode("", 61499))
            End If

            ' The ultimate cylinder value is likewise a resource constant, so the cylinder
            ' allowable below is too.
            pileAllow.FXcylinderGEO_ULT(pile_step_number) = BinaryResources.GetDouble(8)
            If detailedOutput <> 0 Then
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60286), CStr(Math.Round(pileAllow.FXcylinderGEO_ULT(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit & TextDecoder.Decode("", 58106))
            End If

            '2)___________WithFS___________________________
            pileAllow.FXcylinderGEO(pile_step_number) = BinaryResources.GetDouble(8)
            If detailedOutput <> 0 Then
                ' The fraction line prints the ultimate value over QsF. The allowable value shown
                ' was not obtained by that division.
                report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 58195), TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60286), "", TextDecoder.Decode("", 57456), TextDecoder.Decode("", 63060), "", CStr(Math.Round(pileAllow.FXcylinderGEO(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit, Math.Round(pileAllow.FXcylinderGEO_ULT(pile_step_number), pns.GeneralInfo.FractionDigits), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(QsF, BinaryResources.GetInt(2)))
            End If

            ' Tension cylinder capacity is taken equal to the compression cylinder capacity.
            pileAllow.FXcylinderGEO_Tension(pile_step_number) = pileAllow.FXcylinderGEO(pile_step_number)

            ' _______Allowable_Pile_Head_Loads______________
            pileAllow.FXshaftGEO(pile_step_number) = pileAllow.FXshaftGEO_ULT(pile_step_number) / QsF
            ' Allowable shaft equals ultimate shaft divided by QsF, e.g. 240 / 2.0 = 120. QsF must
            ' be nonzero, because Double division by zero gives infinity rather than throwing.
            ' Unlike the neighbouring lines, this one is printed whatever detailedOutput is.
            report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 62174), TextDecoder.Decode("", 57360), TextDecoder.Decode("", 58503), "", TextDecoder.Decode("", 57456), TextDecoder.Decode("", 63060), "", CStr(Math.Round(pileAllow.FXshaftGEO(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit, Math.Round(pileAllow.FXshaftGEO_ULT(pile_step_number), pns.GeneralInfo.FractionDigits), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(QsF, BinaryResources.GetInt(2)))

            ' The same QsF division gives the allowable shaft-cylinder value from its ultimate
            ' value.
            pileAllow.FXshaftCylinderGEO(pile_step_number) = pileAllow.FXshaftCylinderGEO_ULT(pile_step_number) / QsF
            If detailedOutput <> 0 Then
                report.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 57870), TextDecoder.Decode("", 57360), TextDecoder.Decode("", 59703), "", TextDecoder.Decode("", 57456), TextDecoder.Decode("", 63060), "", CStr(Math.Round(pileAllow.FXshaftCylinderGEO(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit, Math.Round(pileAllow.FXshaftCylinderGEO_ULT(pile_step_number), pns.GeneralInfo.FractionDigits), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(QsF, BinaryResources.GetInt(2)))
            End If

            ' Tension shaft capacities start equal to the compression ones. The code-set branch
            ' below may replace FXshaftTensionGEO with its own factor.
            pileAllow.FXshaftTensionGEO(pile_step_number) = pileAllow.FXshaftGEO(pile_step_number)
            pileAllow.FXshaftCylinderGEOtension(pile_step_number) = pileAllow.FXshaftCylinderGEO(pile_step_number)

            '4)Allowable Bearing Forces on stressPoint along the shaft
            pileAllow.FXcylinderMethod(pile_step_number) = pileAllow.FXcylinderGEO(pile_step_number) + pileAllow.FXshaftCylinderGEO(pile_step_number) + pileAllow.MyTipPlate.CAPGEO(pile_step_number)
            pileAllow.FXcylinderMethod_ULT(pile_step_number) = pileAllow.FXcylinderGEO_ULT(pile_step_number) + pileAllow.FXshaftCylinderGEO_ULT(pile_step_number) + pileAllow.MyTipPlate.CAPGEOULT(pile_step_number)
            ' The compression sums include the tip plate capacity CAPGEO or CAPGEOULT, but the
            ' tension sums leave the tip out. Uplift resistance here comes only from the cylinder
            ' and shaft terms.
            pileAllow.FXcylinderMethod_Tension(pile_step_number) = pileAllow.FXcylinderGEO(pile_step_number) + pileAllow.FXshaftCylinderGEOtension(pile_step_number)
            pileAllow.FXcylinderMethod_Tension_ULT(pile_step_number) = pileAllow.FXcylinderGEO_ULT(pile_step_number) + pileAllow.FXshaftCylinderGEO_ULT(pile_step_number)

            '5)Uplift
            Dim Pall, Pult, PultShaft, PultPoint As Double
            report.Add_SimpleText(TextDecoder.Decode("", 60251))
            ' The individual-plate compression capacity adds Pall, the allowable shaft and the
            ' allowable tip cap. For example, 0 + 120 + 80 gives 200.
            pileAllow.FXindividualPlate(pile_step_number) = Pall + pileAllow.FXshaftGEO(pile_step_number) + pileAllow.MyTipPlate.CAPGEO(pile_step_number)
            report.Add_SimpleText(TextDecoder.Decode("", 58202))
            ' The report shows the allowable shaft and tip terms added together, each rounded to
            ' FractionDigits.
            report.Add_TwoParameterAdd(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 61366), TextDecoder.Decode("", 57360), TextDecoder.Decode("", 62174), TextDecoder.Decode("", 57825), TextDecoder.Decode("", 60516), CStr(Math.Round(pileAllow.FXindividualPlate(pile_step_number), pns.GeneralInfo.FractionDigits)), CountryLookup.GeneralInfo().ForceUnit, Math.Round(pileAllow.FXshaftGEO(pile_step_number), pns.GeneralInfo.FractionDigits), Math.Round(pileAllow.MyTipPlate.CAPGEO(pile_step_number), pns.GeneralInfo.FractionDigits))
            report.Add_SimpleText(TextDecoder.Decode("", 62230))

            ' The ultimate individual-plate value uses the unfactored shaft and CAPGEOULT, so it
            ' mirrors the allowable sum above.
            pileAllow.FXindividualPlate_ULT(pile_step_number) = Pult + pileAllow.FXshaftGEO_ULT(pile_step_number) + pileAllow.MyTipPlate.CAPGEOULT(pile_step_number)
            report.Add_SimpleText(TextDecoder.Decode("", 60604))

            report.Add_TwoParameterAdd(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 57930), TextDecoder.Decode("", 57360), TextDecoder.Decode("", 58503), TextDecoder.Decode("", 57825), TextDecoder.Decode("", 62949), CStr(Math.Round(pileAllow.FXindividualPlate_ULT(pile_step_number), pns.GeneralInfo.FractionDigits)), CountryLookup.GeneralInfo().ForceUnit, Math.Round(pileAllow.FXshaftGEO_ULT(pile_step_number), pns.GeneralInfo.FractionDigits), Math.Round(pileAllow.MyTipPlate.CAPGEOULT(pile_step_number), pns.GeneralInfo.FractionDigits))
            report.Add_SimpleText(TextDecoder.Decode("", 58572))

            report.Add_SimpleText(TextDecoder.Decode("", 59274))
            ' Tension individual-plate capacity is PultShaft plus the tension shaft value, with no
            ' tip term.
            pileAllow.FXindividualPlateTension(pile_step_number) = PultShaft + pileAllow.FXshaftTensionGEO(pile_step_number)
            report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 59588), CStr(Math.Round(pileAllow.FXindividualPlateTension(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
            report.Add_SimpleText(TextDecoder.Decode("", 59160))
            ' Ultimate tension uses FXshaftGEO_ULT directly, with no tension-specific ultimate
            ' array. The code-set branch below leaves this value unchanged.
            pileAllow.FXindividualPlateTension_ULT(pile_step_number) = PultPoint + pileAllow.FXshaftGEO_ULT(pile_step_number)

            report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60524), CStr(Math.Round(pileAllow.FXindividualPlateTension_ULT(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)

            report.Add_SimpleText(TextDecoder.Decode("", 63334))
            ' Each cylinder-method total is reset to its individual-plate counterpart plus the
            ' same resource offset. Any change to that offset shifts all four totals, and so the
            ' Min comparisons below, by the same amount.
            pileAllow.FXcylinderMethod(pile_step_number) = pileAllow.FXindividualPlate(pile_step_number) + BinaryResources.GetDouble(240)
            pileAllow.FXcylinderMethod_ULT(pile_step_number) = pileAllow.FXindividualPlate_ULT(pile_step_number) + BinaryResources.GetDouble(240)
            pileAllow.FXcylinderMethod_Tension(pile_step_number) = pileAllow.FXindividualPlateTension(pile_step_number) + BinaryResources.GetDouble(240)
            pileAllow.FXcylinderMethod_Tension_ULT(pile_step_number) = pileAllow.FXindividualPlateTension_ULT(pile_step_number) + BinaryResources.GetDouble(240)
            pileAllow.FXshaftCylinderGEO(pile_step_number) = pileAllow.FXshaftCylinderGEO(pile_step_number)
            pileAllow.FXshaftCylinderGEO_ULT(pile_step_number) = pileAllow.FXshaftCylinderGEO_ULT(pile_step_number)

            ' Both factors start from the same resource default. When the code set is inactive,
            ' they are not used at all.
            Dim FS_qsf As Double = BinaryResources.GetDouble(9)
            Dim FSqpf As Double = BinaryResources.GetDouble(9)
            Dim FS_qsf2, FSqpf2, FS_qsf3, FSqpf3 As Double

            ' When this code set is active, allowable shaft values come from multiplying by the
            ' returned resistance factors instead of dividing by QsF. This replaces what was
            ' computed above.
            If soilCodes.IsActive6 Then
                ' The AASHTO pile type also indexes soilCodes.Reinforcements, so it must be a
                ' valid index into that collection.
                Dim AASHTOpileType As Integer = pile.ReturnAASHTOpileType()
                Dim FrictionMethod As Integer = analysisSettings.Shaft_Friction_Method
                ' FS_qsf and FSqpf are passed in before being used as multipliers for compression
                ' and tension. The second and third calls also pass qpStressFraction and write
                ' into the *2 and *3 variables.
                ReturnEquivalentPhi_AASHTOtype(FS_qsf, FSqpf, stressPt, soilCodes.Reinforcements(AASHTOpileType), AASHTOpileType, FrictionMethod)
                ReturnEquivalentPhi_AASHTOtype(FS_qsf2, FSqpf2, stressPt, soilCodes.Reinforcements(AASHTOpileType), AASHTOpileType, FrictionMethod, qpStressFraction)
                ReturnEquivalentPhi_AASHTOtype(FS_qsf3, FSqpf3, stressPt, soilCodes.Reinforcements(AASHTOpileType), AASHTOpileType, FrictionMethod, qpStressFraction)

                ' With a factor of 0.5, an ultimate shaft of 240 gives an allowable of 120, the
                ' same result QsF = 2.0 gave above.
                pileAllow.FXshaftGEO(pile_step_number) = pileAllow.FXshaftGEO_ULT(pile_step_number) * FS_qsf
                pileAllow.FXshaftTensionGEO(pile_step_number) = pileAllow.FXshaftGEO_ULT(pile_step_number) * FSqpf

                pileAllow.FXindividualPlate(pile_step_number) = Pall + pileAllow.FXshaftGEO(pile_step_number) + pileAllow.MyTipPlate.CAPGEO(pile_step_number)
                ' The tension total again leaves out the tip cap, matching the uplift rule above.
                pileAllow.FXindividualPlateTension(pile_step_number) = Pall + pileAllow.FXshaftTensionGEO(pile_step_number)


                pileAllow.FXcylinderMethod_Tension(pile_step_number) = pileAllow.FXindividualPlateTension(pile_step_number) + BinaryResources.GetDouble(240)


                ' This rebuilds from the unchanged ultimate tension value, so only the allowable
                ' totals actually move inside this branch.
                pileAllow.FXcylinderMethod_Tension_ULT(pile_step_number) = pileAllow.FXindividualPlateTension_ULT(pile_step_number) + BinaryResources.GetDouble(240)
                pileAllow.FXcylinderMethod(pile_step_number) = pileAllow.FXindividualPlate(pile_step_number) + BinaryResources.GetDouble(240)

            End If

            '6)
            pileAllow.PallGEO(pile_step_number) = Math.Min(pileAllow.FXindividualPlate(pile_step_number), pileAllow.FXcylinderMethod(pile_step_number))
            pileAllow.PallGEOtension(pile_step_number) = Math.Min(pileAllow.FXindividualPlateTension(pile_step_number), pileAllow.FXcylinderMethod_Tension(pile_step_number))
            pileAllow.PultGEO(pile_step_number) = Math.Min(pileAllow.FXindividualPlate_ULT(pile_step_number), pileAllow.FXcylinderMethod_ULT(pile_step_number))
            pileAllow.PultGEOtension(pile_step_number) = Math.Min(pileAllow.FXindividualPlateTension_ULT(pile_step_number), pileAllow.FXcylinderMethod_Tension_ULT(pile_step_number))

            ' Both branches print the same four values but use different label texts, chosen by
            ' detailedOutput.
            If detailedOutput <> 0 Then
                report.Add_SimpleText(TextDecoder.Decode("", 59515))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60503), CStr(Math.Round(pileAllow.PallGEO(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
                report.Add_SimpleText(TextDecoder.Decode("", 57389))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60358), CStr(Math.Round(pileAllow.PultGEO(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
                report.Add_SimpleText(TextDecoder.Decode("", 58899))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60234), CStr(Math.Round(pileAllow.PallGEOtension(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
                report.Add_SimpleText(TextDecoder.Decode("", 60472))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 61018), CStr(Math.Round(pileAllow.PultGEOtension(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
            Else
                report.Add_SimpleText(TextDecoder.Decode("", 59515))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60503), CStr(Math.Round(pileAllow.PallGEO(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
                report.Add_SimpleText(TextDecoder.Decode("", 61689))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60358), CStr(Math.Round(pileAllow.PultGEO(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
                report.Add_SimpleText(TextDecoder.Decode("", 63435))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60234), CStr(Math.Round(pileAllow.PallGEOtension(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
                report.Add_SimpleText(TextDecoder.Decode("", 62179))
                report.Add_SimpleEqual(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 61018), CStr(Math.Round(pileAllow.PultGEOtension(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
            End If

            ' If the allowable capacity is above the resource threshold, the global safety factor
            ' is ultimate over allowable, e.g. 370 / 185 = 2.0. Otherwise Qcpf is stored, so a
            ' zero or tiny allowable never becomes a divisor.
            If pileAllow.PallGEO(pile_step_number) > BinaryResources.GetDouble(8) Then
                pileAllow.FS_GEO(pile_step_number) = pileAllow.PultGEO(pile_step_number) / pileAllow.PallGEO(pile_step_number)
            Else
                pileAllow.FS_GEO(pile_step_number) = Qcpf
            End If
            ''Pile Weight
            pile.PileWeight = PileWeight_NH(pile_step_number, BinaryResources.GetInt(1), designSection.ProjectInfo, pile, pileAllow, pns)
            ' Pile weight is added to the tension capacities only when the setting is above the
            ' resource threshold. Compression capacities never receive it.
            If analysisSettings.IncludePileWeight > BinaryResources.GetInt(1) Then
                report.Add_SimpleText(TextDecoder.Decode("", 59371))
                ' By default the weight's favourable divisor is QsF. A stage that uses a soil
                ' code, or multiple codes, takes the first case's favourable factor instead.
                Dim Lp_favor As Double = QsF

                If designSection.Stages(pile_step_number).SoilCode_Use Or designSection.Stages(pile_step_number).UseMultipleCodes Then
                    Dim LP As Double = soilCodes.Cases(BinaryResources.GetInt(1)).F_LP
                    Lp_favor = soilCodes.Cases(BinaryResources.GetInt(1)).F_LPfavor

                    ' With the code set active, the favourable divisor becomes the minimum of the
                    ' case's dead-load factor range.
                    If soilCodes.IsActive6 Then
                        Dim d_LP As Double = soilCodes.Cases(BinaryResources.GetInt(1)).FS_DeadLoad.ValMax
                        Lp_favor = soilCodes.Cases(BinaryResources.GetInt(1)).FS_DeadLoad.ValMin
                    End If
                End If


                report.Add_SimpleEqual(TextDecoder.Decode("", 61407), TextDecoder.Decode("", 62046), CStr(Math.Round(pile.PileWeight, designSection.ProjectInfo.FractionDigits)), designSection.ProjectInfo.ForceUnit)
                ' The full weight is added to ultimate tension, e.g. 370 + 10 = 380. Because this
                ' runs after FS_GEO was computed, the weight never affects that ratio.
                pileAllow.PultGEOtension(pile_step_number) += pile.PileWeight
                report.Add_TwoParameterAdd(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 60581), TextDecoder.Decode("", 57360), TextDecoder.Decode("", 61018), TextDecoder.Decode("", 61407), TextDecoder.Decode("", 62046), CStr(Math.Round(pileAllow.PultGEOtension(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)
                ' Allowable tension gets the weight divided by Lp_favor, e.g. 10 / 2.0 adds 5.
                ' Lp_favor must be nonzero for the same division reason as QsF.
                pileAllow.PallGEOtension(pile_step_number) += pile.PileWeight / Lp_favor

                report.Add_TwoParameterAdd(TextDecoder.Decode("", 57360), TextDecoder.Decode("", 57844), TextDecoder.Decode("", 57360), TextDecoder.Decode("", 61018), CStr(Math.Round(BinaryResources.GetDouble(9) / Lp_favor, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61639), TextDecoder.Decode("", 62046), CStr(Math.Round(pileAllow.PallGEOtension(pile_step_number), pns.GeneralInfo.FractionDigits)), pns.GeneralInfo.ForceUnit)


            End If

        End Sub

    End Class

End Module
