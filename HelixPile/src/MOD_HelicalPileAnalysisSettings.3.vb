' Serializes one helical pile analysis settings object as a single XML element, with one child
' element per setting. WriteToXML opens a HelicalAnalysisSettings element tagged with the caller's
' ID and writes the scalar settings as text children. It hands the same writer to the nested
' tieback, lateral, risk and down-drag settings objects partway through, then adds the plug
' settings and closes the element. The caller owns the XmlWriter and must have it positioned where
' an element may start. Child order is exactly the order of the calls below.
Imports System.Xml
Imports DeepEx

Partial Module MOD_HelicalPileAnalysisSettings


    Partial Public Class Helical_Analysis_Settings

        '//Safety factors




        '//updated Nov 2019

        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
            ' Every later write, including the nested objects' writes, lands inside this element
            ' until the final WriteEndElement.
            x.WriteStartElement("HelicalAnalysisSettings")
            ' ID is written as an attribute rather than a child element. Several settings blocks
            ' can therefore sit side by side and be told apart by this attribute.
            x.WriteAttributeString("ID", ID)
            ' CStr turns each value into text. Booleans become True or False, and numbers are
            ' formatted with the current culture. Code that rebuilds these settings has to convert
            ' the text back in a compatible way.
            x.WriteElementString("DFRP", CStr(DFRP))
            x.WriteElementString("DFRC", CStr(DFRC))
            x.WriteElementString("FS_HelicalBearing", CStr(FS_HelicalBearing))
            x.WriteElementString("FS_HelicalShaft", CStr(FS_HelicalShaft))
            x.WriteElementString("UseLimitingEffectiveStress", CStr(UseLimitingEffectiveStress))
            x.WriteElementString("LimitSVE", CStr(LimitSVE))
            x.WriteElementString("UseSoilBonds", CStr(UseSoilBonds))
            x.WriteElementString("IncludeShaftFriction", CStr(IncludeShaftFriction))
            x.WriteElementString("TorqueRating", CStr(TorqueRating))
            x.WriteElementString("TorqueFactorProfile", CStr(TorqueFactorProfile))
            x.WriteElementString("UseTorqueRatingMethod", CStr(UseTorqueRatingMethod))
            x.WriteElementString("ElasticModification", CStr(ElasticModification))
            x.WriteElementString("ExamineDesignLife", CStr(ExamineDesignLife))
            x.WriteElementString("TimeDesign", CStr(TimeDesign))
            x.WriteElementString("CorrosionApproach", CStr(CorrosionApproach))
            x.WriteElementString("ExposureClassification", CStr(ExposureClassification))
            x.WriteElementString("Shaft_Friction_Method", CStr(Shaft_Friction_Method))
            x.WriteElementString("IncludeTipResistance", CStr(IncludeTipResistance))
            x.WriteElementString("OptionLimitBearingDgamma", CStr(OptionLimitBearingDgamma))
            x.WriteElementString("LimitFactorBearingDgamma", CStr(LimitFactorBearingDgamma))
            x.WriteElementString("BearingCapEquation", CStr(BearingCapEquation))
            x.WriteElementString("BearingCapacityFormulation", CStr(BearingCapacityFormulation))
            ' The tag here is IgnoreCylinderMode, while the value comes from
            ' IgnoreCylinderFailure. Renaming the field must not change the tag, or saved files
            ' would no longer line up with it.
            x.WriteElementString("IgnoreCylinderMode", CStr(IgnoreCylinderFailure))
            x.WriteElementString("PerformDepthAnalysis", CStr(PerformDepthAnalysis))
            x.WriteElementString("DeltaDepth", CStr(DeltaDepth))
            x.WriteElementString("MaxDepth", CStr(MaxDepth))
            x.WriteElementString("PerformSettlementAnalysis", CStr(PerformSettlementAnalysis))
            x.WriteElementString("DefineCapFromSettlement", CStr(DefineCapFromSettlement))
            x.WriteElementString("ConsiderDisturbanceEffects", CStr(ConsiderDisturbanceEffects))
            x.WriteElementString("ConsiderCustomTipResponse", CStr(ConsiderCustomTipResponse))
            x.WriteElementString("mTipBaseResistance", CStr(mTipBaseResistance))
            x.WriteElementString("mTipElasticResponse", CStr(mTipElasticResponse))
            x.WriteElementString("Settlement_Shaft_RM", CStr(Settlement_Shaft_RM))
            x.WriteElementString("Settlement_Shaft_EXP", CStr(Settlement_Shaft_EXP))
            x.WriteElementString("Settlement_Ymax", CStr(Settlement_Ymax))
            x.WriteElementString("Settlement_Aeffect", CStr(Settlement_Aeffect))
            x.WriteElementString("Settlement_IncludeCorrosion", CStr(Settlement_IncludeCorrosion))
            x.WriteElementString("Settlement_EXP_Rf", CStr(Settlement_EXP_Rf))
            x.WriteElementString("Settlement_UseForOptimization", CStr(Settlement_UseForOptimization))
            x.WriteElementString("UseShaftDisturbanceFactor", CStr(UseShaftDisturbanceFactor))
            ' The tag is spelled ShaftDisturbanceFactor, but the field it reads is
            ' ShaftDistrurbanceFactor. Only the tag text is part of the saved format.
            x.WriteElementString("ShaftDisturbanceFactor", CStr(ShaftDistrurbanceFactor))
            x.WriteElementString("SoilFrictionFromSPT", CStr(SoilFrictionFromSPT))
            x.WriteElementString("Soil_EstimateE_FromSPT", CStr(Soil_EstimateE_FromSPT))
            x.WriteElementString("Soil_EstimateSu_FromSPT", CStr(Soil_EstimateSu_FromSPT))
            x.WriteElementString("Soil_EstimateOCR_FromSPT", CStr(Soil_EstimateOCR_FromSPT))
            x.WriteElementString("Soil_EstimateRQD_FromRecord", CStr(Soil_EstimateRQD_FromRecord))
            ' The tieback settings get the fixed string TiebackSettings rather than the caller's
            ' ID. Whatever MyTB writes is nested here, between UseSoilBonds-related soil estimates
            ' and the shaft multipliers.
            MyTB.WriteToXML(x, "TiebackSettings")
            x.WriteElementString("Use_AdditionalMultipliersOnShaft", CStr(Use_AdditionalMultipliersOnShaft))
            x.WriteElementString("MULT_Shaft_Friction", CStr(MULT_Shaft_Friction))
            x.WriteElementString("MULT_Shaft_Cohesion", CStr(MULT_Shaft_Cohesion))
            x.WriteElementString("PileSTRcode", CStr(PileSTRcode))
            x.WriteElementString("DrilledPile_SteelADH", CStr(DrilledPile_SteelADH))
            x.WriteElementString("DrilledPile_NcrRock", CStr(DrilledPile_NcrRock))
            x.WriteElementString("DrilledPile_QRockMethod", CStr(DrilledPile_QRockMethod))
            x.WriteElementString("UseMobAxialForSTRcheckAxial", CStr(UseMobAxialForSTRcheckAxial))
            x.WriteElementString("IncludePileWeight", CStr(IncludePileWeight))
            x.WriteElementString("CPT_fsSideMethod", CStr(CPT_fsSideMethod))
            x.WriteElementString("CPT_fs_PercentToUpper", CStr(CPT_fs_PercentToUpper))
            x.WriteElementString("CPT_EstTipProperties", CStr(CPT_EstTipProperties))
            x.WriteElementString("CPT_TipMethod", CStr(CPT_TipMethod))
            x.WriteElementString("CPT_TipSearchMethod", CStr(CPT_TipSearchMethod))
            x.WriteElementString("CPT_SearchD_aboveTip", CStr(CPT_SearchD_aboveTip))
            x.WriteElementString("CPT_SearchD_belowTip", CStr(CPT_SearchD_belowTip))
            x.WriteElementString("CPT_TipUseGeometricAverage", CStr(CPT_TipUseGeometricAverage))
            ' As with the other renamed entries, the saved tag DisturbanceMethodHelical_Clays
            ' differs from the field name DistrubanceMethodHelical_Clays.
            x.WriteElementString("DisturbanceMethodHelical_Clays", CStr(DistrubanceMethodHelical_Clays))
            x.WriteElementString("PileTestingMethod", CStr(PileTestingMethod))
            x.WriteElementString("PercentTestedPiles", CStr(PercentTestedPiles))
            x.WriteElementString("UseMaximumUpliftQultAsPercentageOfSVE", CStr(UseMaximumUpliftQultAsPercentageOfSVE))
            x.WriteElementString("PercentMaxUpliftSVE", CStr(PercentMaxUpliftSVE))
            x.WriteElementString("SettlementAnalysisCurves", CStr(SettlementAnalysisCurves))
            x.WriteElementString("LimitShaftResistanceMode", CStr(LimitShaftResistanceMode))
            x.WriteElementString("UpliftConeMethod", CStr(UpliftConeMethod))
            x.WriteElementString("UpliftDiameterMethod", CStr(UpliftDiameterMethod))
            x.WriteElementString("UpliftDiameterLimit", CStr(UpliftDiameterLimit))
            x.WriteElementString("UseTexasDOTcone", CStr(UseTexasDOTcone))
            x.WriteElementString("TXdotMethod", CStr(TXdotMethod))
            x.WriteElementString("ForceHardShale", CStr(ForceHardShale))
            x.WriteElementString("SalmanUseRockQU", CStr(SalmanUseRockQU))
            x.WriteElementString("SalmanDontLimitTCPto2INCH", CStr(SalmanDontLimitTCPto2INCH))
            x.WriteElementString("TimberPilesUseCMI", CStr(TimberPilesUseCMI))
            x.WriteElementString("TorqueMethod", CStr(TorqueMethod))
            x.WriteElementString("TorqueMethodKt_CapacityMode", CStr(TorqueMethodKt_CapacityMode))
            x.WriteElementString("DCP_Method", CStr(DCP_Method))
            ' The lateral, risk and down-drag objects receive the same writer and the same ID.
            ' Their output is therefore nested inside this element, after DCP_Method and before
            ' the plug settings.
            LateralAssume.WriteToXML(x, ID)
            RiskSettings.WriteToXML(x, ID)
            DownDragSettings.WriteToXML(x, ID)
            ' The plug analysis values are written after the nested objects return. They stay
            ' children of HelicalAnalysisSettings only if every nested writer closed each element
            ' it opened.
            x.WriteElementString("PlugAnalysisMethod", CStr(PlugAnalysisMethod))
            x.WriteElementString("PlugDepthMode", CStr(PlugDepthMode))
            x.WriteElementString("PlugDepthUser", CStr(PlugDepthUser))
            x.WriteElementString("PlugKfactor", CStr(PlugKfactor))
            ' WriteEndElement closes the innermost element that is still open. It must stay the
            ' last call here so that the element opened at the top is the one that gets closed.
            x.WriteEndElement()
        End Sub
    End Class

End Module
