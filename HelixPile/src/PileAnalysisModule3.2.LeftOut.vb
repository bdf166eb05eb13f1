' Serializes the pile analysis settings into one XML element named CB1, tagged with the caller's
' ID and holding one child element per setting. Plain settings are written directly as text
' elements. The adhesion, multiplier, risk rating and downdrag sub-objects write their own content
' to the same writer through their WriteToXML methods, so it lands nested inside CB1. The caller
' supplies a writer positioned where an element may start, and the method opens and closes CB1
' itself without closing the writer.
Imports System.Xml

Partial Module PileAnalysisModule3

    Partial Class PileAnalysisSettings

        ''' <summary>
        ''' WriteElementString takes string values, so any setting that is not a String goes through
        ''' Visual Basic's implicit conversion. Numbers then follow the current culture and Booleans
        ''' become True or False. The element names written here are the keys of the saved format,
        ''' so renaming one changes what a reader has to match.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
            x.WriteStartElement("CB1")
            ' The attribute must come straight after WriteStartElement and before any child
            ' content, because XmlWriter throws InvalidOperationException for an attribute written
            ' once element content has begun.
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("DFRP", DfrPrimary)
            x.WriteElementString("DFRC", DfrCurrent)
            x.WriteElementString("FS_HelicalBearing", FS_HelicalBearing)
            x.WriteElementString("FS_HelicalShaft", FS_HelicalShaft)
            x.WriteElementString("UseLimitingEffectiveStress", UseLimitingEffectiveStress)
            x.WriteElementString("LimitSVE", LimitSVE)
            x.WriteElementString("UseSoilBonds", UseSoilBonds)
            x.WriteElementString("IncludeShaftFriction", IncludeShaftFriction)
            x.WriteElementString("TorqueRating", TorqueRating)
            x.WriteElementString("TorqueFactorProfile", TorqueFactorProfile)
            x.WriteElementString("UseTorqueRatingMethod", UseTorqueRatingMethod)
            x.WriteElementString("ElasticModification", ElasticModification)
            x.WriteElementString("ExamineDesignLife", ExamineDesignLife)
            x.WriteElementString("TimeDesign", TimeDesign)
            x.WriteElementString("CorrosionApproach", CorrosionApproach)
            x.WriteElementString("ExposureClassification", ExposureClassification)
            x.WriteElementString("Shaft_Friction_Method", Shaft_Friction_Method)
            x.WriteElementString("IncludeTipResistance", IncludeTipResistance)

            ' The limit option and its factor are written as a separate pair of elements, so each
            ' keeps its own tag in the output.
            x.WriteElementString("OptionLimitBearingDgamma", OptionLimitBearingDgamma)
            x.WriteElementString("LimitFactorBearingDgamma", LimitFactorBearingDgamma)

            x.WriteElementString("BearingCapEquation", BearingCapEquation)
            x.WriteElementString("BearingCapacityFormulation", BearingCapacityFormulation)
            x.WriteElementString("FS_HelicalTorqueRating", IncludeSidewallFriction)
            x.WriteElementString("PerformDepthAnalysis", PerformDepthAnalysis)
            x.WriteElementString("DeltaDepth", DeltaDepth)
            x.WriteElementString("MaxDepth", MaxDepth)

            ' Settlement options begin here. The settlement analysis switch and the option to
            ' define capacity from settlement come before the detailed tip and shaft settlement
            ' parameters that follow.
            x.WriteElementString("PerformSettlementAnalysis", PerformSettlementAnalysis)
            x.WriteElementString("DefineCapFromSettlement", DefineCapFromSettlement)

            x.WriteElementString("ConsiderDisturbanceEffects", ConsiderDisturbanceEffects)

            x.WriteElementString("ConsiderCustomTipResponse", ConsiderCustomTipResponse)
            x.WriteElementString("mTipBaseResistance", mTipBaseResistance)
            x.WriteElementString("mTipElasticResponse", mTipElasticResponse)
            x.WriteElementString("Settlement_Shaft_RM", Settlement_Shaft_RM)
            x.WriteElementString("Settlement_Shaft_EXP", Settlement_Shaft_EXP)
            x.WriteElementString("Settlement_Ymax", Settlement_Ymax)
            x.WriteElementString("Settlement_Aeffect", Settlement_Aeffect)
            x.WriteElementString("Settlement_IncludeCorrosion", Settlement_IncludeCorrosion)
            x.WriteElementString("Settlement_EXP_Rf", Settlement_EXP_Rf)
            x.WriteElementString("Settlement_UseForOptimization", Settlement_UseForOptimization)

            x.WriteElementString("UseShaftDisturbanceFactor", UseShaftDisturbanceFactor)
            x.WriteElementString("ShaftDisturbanceFactor", ReferenceLoad)

            x.WriteElementString("SoilFrictionFromSPT", SoilFrictionFromSPT)
            x.WriteElementString("Soil_EstimateE_FromSPT", Soil_EstimateE_FromSPT)
            x.WriteElementString("Soil_EstimateSu_FromSPT", Soil_EstimateSu_FromSPT)
            x.WriteElementString("Soil_EstimateOCR_FromSPT", Soil_EstimateOCR_FromSPT)
            x.WriteElementString("Soil_EstimateRQD_FromRecord", Soil_EstimateRQD_FromRecord)

            ' Adhesion gets the fixed name "Adhesion" rather than the caller's ID, unlike the
            ' sub-objects written later. Its output sits between the scalar elements, so it must
            ' stay before the closing WriteEndElement.
            Adhesion.WriteToXML(x, "Adhesion")
            x.WriteElementString("Use_AdditionalMultipliersOnShaft", Use_AdditionalMultipliersOnShaft)
            x.WriteElementString("MULT_Shaft_Friction", MULT_Shaft_Friction)
            x.WriteElementString("MULT_Shaft_Cohesion", MULT_Shaft_Cohesion)
            x.WriteElementString("PileSTRcode", PileSTRcode)
            x.WriteElementString("DrilledPile_SteelADH", DrilledPile_SteelADH)
            x.WriteElementString("DrilledPile_NcrRock", DrilledPile_NcrRock)
            x.WriteElementString("DrilledPile_QRockMethod", DrilledPile_QRockMethod)
            x.WriteElementString("UseMobAxialForSTRcheckAxial", UseMobAxialForSTRcheckAxial)
            x.WriteElementString("IncludePileWeight", IncludePileWeight)

            ' CPT side friction and tip estimation settings. The tip search depths above and below
            ' the tip are stored as separate elements.
            x.WriteElementString("CPT_fsSideMethod", CPT_fsSideMethod)
            x.WriteElementString("CPT_fs_PercentToUpper", CPT_fs_PercentToUpper)
            x.WriteElementString("CPT_EstTipProperties", CPT_EstTipProperties)

            x.WriteElementString("CPT_TipMethod", CPT_TipMethod)
            x.WriteElementString("CPT_TipSearchMethod", CPT_TipSearchMethod)
            x.WriteElementString("CPT_SearchD_aboveTip", CPT_SearchD_aboveTip)
            x.WriteElementString("CPT_SearchD_belowTip", CPT_SearchD_belowTip)
            x.WriteElementString("CPT_TipUseGeometricAverage", CPT_TipUseGeometricAverage)

            x.WriteElementString("TipMethod_TriaxialED", SelectedSoilLayer)

            ' Settings for pile testing, uplift limits and shaft resistance limiting mode are
            ' grouped here before the method-specific switches.
            x.WriteElementString("PileTestingMethod", PileTestingMethod)
            x.WriteElementString("PercentTestedPiles", PercentTestedPiles)
            x.WriteElementString("UseMaximumUpliftQultAsPercentageOfSVE", UseMaximumUpliftQultAsPercentageOfSVE)
            x.WriteElementString("PercentMaxUpliftSVE", PercentMaxUpliftSVE)
            x.WriteElementString("SettlementAnalysisCurves", SettlementAnalysisCurves)
            x.WriteElementString("LimitShaftResistanceMode", LimitShaftResistanceMode)
            x.WriteElementString("UpliftConeMethod", UpliftConeMethod)
            x.WriteElementString("UpliftDiameterMethod", UpliftDiameterMethod)
            x.WriteElementString("UpliftDiameterLimit", UpliftDiameterLimit)

            x.WriteElementString("UseTexasDOTcone", UseTexasDOTcone)
            x.WriteElementString("TXdotMethod", TXdotMethod)

            x.WriteElementString("ForceHardShale", ForceHardShale)
            x.WriteElementString("SalmanUseRockQU", SalmanUseRockQU)
            x.WriteElementString("SalmanDontLimitTCPto2INCH", SalmanDontLimitTCPto2INCH)
            x.WriteElementString("TimberPilesUseCMI", TimberPilesUseCMI)

            ' Torque method and its capacity mode are written next to the DCP method, just before
            ' the nested objects.
            x.WriteElementString("TorqueMethod", TorqueMethod)
            x.WriteElementString("TorqueMethodKt_CapacityMode", TorqueMethodKt_CapacityMode)
            x.WriteElementString("DCP_Method", DCP_Method)

            ' The multiplier, risk rating and downdrag objects receive the same ID as CB1 and
            ' write into the still-open CB1 element. This only works because these calls come
            ' before the end tag at the bottom.
            Multipliers.WriteToXML(x, ID)
            PileRiskRating.WriteToXML(x, ID)

            DownDragSettings.WriteToXML(x, ID)
            'Write Plug analysis method
            x.WriteElementString("PlugAnalysisMethod", PlugAnalysisMethod)
            ' Plug depth mode, user depth and K factor follow the plug method in the output, so
            ' the four plug values sit together.
            x.WriteElementString("PlugDepthMode", PlugDepthMode)
            x.WriteElementString("PlugDepthUser", PlugDepthUser)
            x.WriteElementString("PlugKfactor", PlugKfactor)
            x.WriteElementString("IgnoreCPTsoilStrengths", IgnoreCPTsoilStrengths)
            x.WriteElementString("NorlandAdjustmentMethod", NorlandAdjustmentMethod)
            x.WriteElementString("FDOT_LimeStoneMethod", FDOT_LimeStoneMethod)
            ' Closing here ends CB1, so it has to stay the final write. Anything emitted after it
            ' would become a sibling of CB1 instead of a child, or could make the writer throw if
            ' CB1 is the document root.
            x.WriteEndElement() 'CB
        End Sub

    End Class

End Module
