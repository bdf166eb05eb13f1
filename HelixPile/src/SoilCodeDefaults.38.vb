' Serializes one SoilCodeCase into a single XML element on an XmlWriter supplied by the caller.
' WriteSoilCodeCaseToXML opens the element and tags it with the op text as an attribute. It then
' writes every setting of the case as a child, in a fixed order. Most settings are written
' directly as text elements, and nested groups are handed to WriteFSrequirementsToXML and
' WriteAASHTOLoadFactorToXML, which use the same open writer. The caller owns the writer and its
' position: this code adds one balanced element at the current position and neither flushes nor
' closes the writer.
Imports VB = Microsoft.VisualBasic
Partial Module SoilCodeDefaults
    ''' <summary>
    ''' Writes Capa as one complete element at the writer's current position. None of the three
    ''' ByRef parameters is reassigned here, so the caller's variables are left as they were. The
    ''' writer must be in a state where an element may start, for example inside an open parent
    ''' element or at document level.
    ''' </summary>
    Public Sub WriteSoilCodeCaseToXML(ByRef xw As Xml.XmlWriter, ByRef Capa As SoilCodeCase, ByRef op As String)
        ' Όλες οι μερικές φορές που περιλαμβάνονται στο SOCODE (υπό op)

        xw.WriteStartElement("nm4") 'SafetyCoefficientCase
        ' Attributes must come straight after WriteStartElement. XmlWriter throws
        ' InvalidOperationException if an attribute is written after child content has started, so
        ' this line has to stay ahead of every WriteElementString call.
        xw.WriteAttributeString("j43jgjg2g", op)
        ' Each WriteElementString call writes one complete child element holding text. Any member
        ' that is not a String is turned into text by Visual Basic's implicit conversion before
        ' the call, so numbers and Booleans come out in their default text form, such as True or
        ' False.
        xw.WriteElementString("ikshdsd23fsd", Capa.Name)
        xw.WriteElementString("fc45345t", Capa.Description)

        ' The per-parameter factors follow one after another. The order of these calls is the
        ' order of the child elements in the output, so inserting a new factor anywhere shifts the
        ' position of every element after it.
        xw.WriteElementString("cf5", Capa.F_Fr)
        xw.WriteElementString("cf2", Capa.F_C)
        xw.WriteElementString("cf4", Capa.F_Su)
        xw.WriteElementString("cf3", Capa.F_LV)
        xw.WriteElementString("cf6", Capa.F_LP) 'F_LP
        xw.WriteElementString("cfv", Capa.F_LVfavor) ' F_LVfavor
        xw.WriteElementString("cfp", Capa.F_LPfavor) 'F_LPfavor
        xw.WriteElementString("cf1", Capa.F_EQ)
        xw.WriteElementString("cfT", Capa.F_ANCH_T)
        xw.WriteElementString("cfP", Capa.F_ANCH_P)
        xw.WriteElementString("cfW", Capa.F_Wall)
        xw.WriteElementString("ggg52345GHbc", Capa.F_gSTAB)
        xw.WriteElementString("GSTABdest", Capa.F_gDSTAB)
        xw.WriteElementString("cfr1", Capa.F_RES)
        xw.WriteElementString("cff1", Capa.F_WaterDR)
        xw.WriteElementString("hxjgtt", Capa.F_WaterRES)
        xw.WriteElementString("gSTABsdrt", Capa.F_HYDgSTAB)
        xw.WriteElementString("gHYDdsdt", Capa.F_HYDgDST)

        xw.WriteElementString("jasdtt", Capa.F_DriveEarth)
        ' From here on, switches are mixed in with factors. No write is conditional: each switch
        ' and each value it governs is written on every call, whatever the switch holds.
        xw.WriteElementString("jfhzzt", Capa.UseWallFS)
        xw.WriteElementString("jptaa", Capa.UseGlobalMultiplierInParatie)
        xw.WriteElementString("jprttt", Capa.UseGlobalMultiplierInLEM)
        xw.WriteElementString("xopbg", Capa.FEM_GlobalMultiplierMode)
        xw.WriteElementString("IASD", Capa.FS_EffectActionsLEM)

        xw.WriteElementString("asdasdsdfr", Capa.AllowFSgeoUSER) 'AllowFSgeoUSER 
        xw.WriteElementString("ApplyFSonStress", Capa.IsService)

        xw.WriteElementString("cf71", Capa.F_Qskin)
        xw.WriteElementString("qskilnalisdin0a", Capa.F_QskinNails)
        xw.WriteElementString("qskilnalisdin1t", Capa.F_QskinNailsTests)


        xw.WriteElementString("qskilnalisdin2s", Capa.F_FrNailM)
        xw.WriteElementString("qskilnalisdin3v", Capa.F_CnailM)
        xw.WriteElementString("qskilnalisdin4w", Capa.F_SuNailM)
        xw.WriteElementString("cf8", Capa.F_PL)
        xw.WriteElementString("cfB", Capa.F_EksB)

        xw.WriteElementString("rcomb", Capa.RcombPiles)
        xw.WriteElementString("rcombhel", Capa.RcombHelical)

        xw.WriteElementString("slopeOS", Capa.F_Slope)
        xw.WriteElementString("cfbearinggg", Capa.F_Bearing)
        xw.WriteElementString("cfsliding", Capa.F_Sliding)
        xw.WriteElementString("cfBearingMSE", Capa.F_BearingMSE)


        ' Like the other switches, this one does not stop the four gravity-wall factors that
        ' follow from being written; they are present in the output on every call.
        xw.WriteElementString("UseCustomWallFactors", Capa.UseCustomGravityWallFactors) ' True ή false ανάλογα αν χρησιμοποιείται αυτή η δυνατότητα. Το default είναι false 
        xw.WriteElementString("gBEARINGwall", Capa.F_gWall_Bearing)
        xw.WriteElementString("gSLIDINGwall", Capa.F_gWall_Sliding)
        xw.WriteElementString("gBEARINGback", Capa.F_gBackFill_Bearing)
        xw.WriteElementString("gSLIDINGback", Capa.F_gBackFill_Sliding)


        xw.WriteElementString("UseOnlyInSlope", Capa.UseOnlyInSlope)

        xw.WriteElementString("UseInSlope", Capa.UseInSlope)
        xw.WriteElementString("LINKslope", Capa.LinkCaseToSpecificSlopeCase)
        xw.WriteElementString("LINKslopeCASEname", Capa.SlopeLinkCase)

        xw.WriteElementString("UseFS_STR_Nails", Capa.UseFS_STR_Nails)
        xw.WriteElementString("FS_STR_NAILS", Capa.FS_STR_NAILS)
        xw.WriteElementString("UseCustomFS_DriveActive", Capa.UseCustomFS_DriveActive)
        xw.WriteElementString("FS_DriveActive", Capa.FS_DriveActive)
        xw.WriteElementString("UseCustomFS_DriveAtRest", Capa.UseCustomFS_DriveAtRest)
        xw.WriteElementString("FS_DriveAtRest", Capa.FS_DriveAtRest)
        xw.WriteElementString("HasFSreqestSlope", Capa.HasFSslopeRequirements)
        ' The six minimum slope factors go out in the fixed order general, excavate, temporary,
        ' permanent, extreme earthquake, extreme water, each under its own numbered element name.
        xw.WriteElementString("FS_SloperequestF1", Capa.FS_SlopeMinRequired_0General)
        xw.WriteElementString("FS_SloperequestF2", Capa.FS_SlopeMinRequired_1Excavate)
        xw.WriteElementString("FS_SloperequestF3", Capa.FS_SlopeMinRequired_2Temporary)
        xw.WriteElementString("FS_SloperequestF4", Capa.FS_SlopeMinRequired_3Permanent)
        xw.WriteElementString("FS_SloperequestF5", Capa.FS_SlopeMinRequired_4ExtremeEQK)
        xw.WriteElementString("FS_SloperequestF6", Capa.FS_SlopeMinRequired_5ExtremeWater)
        xw.WriteElementString("UseSoilReinf_FS", Capa.UseSoilReinf_FS)
        xw.WriteElementString("FS_SteelStrip_Static", Capa.FS_SteelStrip_Static)
        xw.WriteElementString("FS_SteelStrip_Eq", Capa.FS_SteelStrip_Eq)
        xw.WriteElementString("FS_SteelGrid_Static", Capa.FS_SteelGrid_Static)
        xw.WriteElementString("FS_SteelGrid_Eq", Capa.FS_SteelGrid_Eq)
        xw.WriteElementString("FS_Geosynthetics_Static", Capa.FS_Geosynthetics_Static)
        xw.WriteElementString("FS_Geosynthetics_Eq", Capa.FS_Geosynthetics_Eq)

        xw.WriteElementString("DivideRatEnd", Capa.DivideRatEnd)
        xw.WriteElementString("UseFS_STR_SoinNailFacing", Capa.UseFS_STR_SoinNailFacing)
        xw.WriteElementString("FS_STR_SoilNailFacing", Capa.FS_STR_SoilNailFacing)
        xw.WriteElementString("FS_STR_SoilNailFacingPermanent", Capa.FS_STR_SoilNailFacingPermanent)
        xw.WriteElementString("DoNotUseNetWaterMethod", Capa.DoNotUseNetWaterMethod)
        xw.WriteElementString("UseSlopeFactorForTiebackShear", Capa.UseSlopeFactorForTiebackShear)
        xw.WriteElementString("SlopeFactorForTiebackShear", Capa.SlopeFactorForTiebackShear)
        xw.WriteElementString("IgnoreNormalTiebackAtWall", Capa.IgnoreNormalTiebackAtWall)

        '' -- AASHTO

        xw.WriteElementString("ag7273y", Capa.HasFSrecommendations) '' νέα AASHTO 2024
        ' WriteFSrequirementsToXML writes the nested FSrecommend group, with two fixed text
        ' labels, into the element still open here. It has to leave the writer at the same depth,
        ' or the WriteEndElement at the end would close the wrong element.
        WriteFSrequirementsToXML(xw, Capa.FSrecommend, "ΕΥΤ", "InternalStability") ''  Ειδικά για το AASHTO 2020
        xw.WriteElementString("aagg", Capa.UseExtendedAASHTOdefinitions) ''  Ειδικά για το AASHTO 2020

        xw.WriteElementString("hasBS6349", Capa.HasExtendedBS_6349_definitions) ' Ειδικά για το BS6349

        ' Each load-factor member is passed with a fixed text label to WriteAASHTOLoadFactorToXML,
        ' which writes into the same open element. The sequence of these calls fixes where each
        ' factor's output sits among the children.
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_DeadLoad, "DL")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_LiveLoad, "LL")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_EQ, "EQ")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_CR, "CURRENT")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_DW, "DOWN_WATER")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_DDRAG, "DD")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_EH, "EARTH_PRESSURE_H")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_EL, "EL")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_ES, "EARTH_SURCH")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_EV, "EARTH_PRESSURE_V")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_PS, "POST_STRESS")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_SH, "SHRINK")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_BR, "BREAK")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_CE, "CENTRIFUG")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_CT, "COLLISION")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_CV, "CARS")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_FR, "FR")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_Other, "ICE")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_IM, "ICE_MOVING")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_LS, "SURCH_LOAD_LIVE")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_PL, "PEDISTRIAN")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_SE, "DEPOSIT")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_TG, "EARTHQUAKE")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_TU, "TEMPERATURE")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_WA, "WATER_ACTION")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_WL, "WIND_LOAD")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_WS, "WIND_STRUC")
        xw.WriteElementString("hasBS6349", Capa.HasExtendedBS_6349_definitions) ' Ειδικά για το BS6349
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_WT, "EARTHQUAKE")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_WV, "VEHICULAR") '' vehicular load
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_FA_T, "FALL_MAT_T")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_FA_C, "FALL_MAT_C")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_FA_L, "FALL_MAT_L")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_FA_B, "FALL_MAT_B")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_BT_D, "BUOYANCY_D")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_MR, "MSE_RESULT")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_MR_E, "MSE_RESULT_E")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_TH, "CREEP")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_SNOW, "SNOW")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_CRANE_DL, "CRANE_DL")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_CRANE_LL, "EARTH_PRESSURE_H")
        ' The geotechnical soil-reinforcement switch and its static and seismic factors come after
        ' the last crane factor, again written whatever the switch holds.
        xw.WriteElementString("UseSoilReinf_FS_GEO", Capa.UseSoilReinf_FS_GEO)
        xw.WriteElementString("FS_SoilReinforcementGeo", Capa.FS_SoilReinforcementGeo)
        xw.WriteElementString("FS_SoilReinforcementGeo_EQ", Capa.FS_SoilReinforcementGeo_EQ)

        ' revision20250720 - πρόσθεση στο ΕΑΚ2024 των accidental
        '' Ειδικά για το EC7
        xw.WriteElementString("hasEC7accidental", Capa.HasAccidentalEC7)
        ' The accidental factor is written right after its EC7 presence flag, and both appear on
        ' every call.
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AccidentalTertiary, "ACCIDENTAL")

        ' revision20250917 - πρόσθεση συντελεστή για plood
        xw.WriteElementString("hasFLOOD", Capa.HasFloodFactor)
        ' Both flood factors follow the HasFloodFactor flag written just before them and are
        ' written whether or not the flag is set.
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_FLOOD_COASTAL, "FLOOD_COASTAL_INUNDATION")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_FLOOD_NONCOASTAL, "FLOOD_NON_COASTAL_INUNDATION")

        'hasOverstress
        xw.WriteElementString("hasOverstress", Capa.HasOverstress)
        ' Overstress is paired with the HasOverstress flag just above; the value is written even
        ' when the flag is off.
        xw.WriteElementString("overstress", Capa.Overstress)

        xw.WriteElementString("RBD_method", Capa.RiskBasedMethodForPileCapacity)

        ' The AS1170 switch is followed by ten AS1170 load factors, each passed through
        ' WriteAASHTOLoadFactorToXML in the same way as the earlier load factors.
        xw.WriteElementString("hasAS1170factors", Capa.HasAS1170Factors)
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_FLOORS_DISTRIBUTED, "FLOORS_DISTRIBUTED")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER, "FLOORS_DISTRIBUTED_STORAGE_OTHER")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT, "ROOFS_DISTRIBUTED_USED_FLOOR_ACT")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_ROOFS_DISTRIBUTED_OTHER, "ROOFS_DISTRIBUTED_OTHER")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_FLOORS_CONCENTRATED, "FLOORS_CONCENTRATED")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC, "FLOORS_CONCENTRATED_DOMESTIC")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT, "ROOFS_CONCENTRATED_USED_FLOOR_ACT")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_ROOFS_CONCENTRATED_OTHER, "WATER_ACTION")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES, "ROOFS_CONCENTRATED_BALLUSTRADES")
        WriteAASHTOLoadFactorToXML(xw, Capa.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT, "LONG_TERM_MACHINE_TARE_WEIGHT")

        ' Closes the element opened at the start. It must be the last write so that every child
        ' above, including those from the helper calls, ends up inside it. If any earlier call
        ' throws, this line is skipped and the element is left open on the caller's writer.
        xw.WriteEndElement()
    End Sub

End Module
