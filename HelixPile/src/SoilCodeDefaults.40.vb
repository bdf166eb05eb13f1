' Reads one soil design-code case from XML into a SoilCodeCase object. ReadSoilCodeCaseXML first
' resets the three geosynthetic-reinforcement settings, then walks the direct children of the
' given node once, matching each child's local name to a member. Scalar settings are assigned
' straight from the element text. Grouped load factors are handed, with their target member, to
' ReadAASHTOLoadFactorToXML, and the FS recommendations to ReadFSrequirementsXML. Elements not
' named in the Select are skipped, and members whose elements are absent keep whatever value
' codeCase held on entry.
Imports System.Xml

Partial Friend Module SoilCodeDefaults

    ''' <summary>
    ''' Both parameters are ByRef, so the caller's codeCase variable sees the filled-in values even
    ''' if SoilCodeCase is a value type. Only the immediate children of parentNode are inspected
    ''' here; deeper levels are read only through the helper calls. parentNode's ChildNodes is read
    ''' without a check, so the node must not be Nothing.
    ''' </summary>
    Public Sub ReadSoilCodeCaseXML(ByRef parentNode As XmlNode, ByRef codeCase As SoilCodeCase)
        ' These three are the only members given values before the loop. A file without
        ' UseSoilReinf_FS_GEO, FS_SoilReinforcementGeo or FS_SoilReinforcementGeo_EQ therefore
        ' ends with the flag off and both factors at 1, whatever the object held before. Every
        ' other member is left untouched when its element is missing.
        codeCase.UseSoilReinf_FS_GEO = False
        codeCase.FS_SoilReinforcementGeo = 1
        codeCase.FS_SoilReinforcementGeo_EQ = 1

        ' Children are processed in document order, so if an element name appears twice the later
        ' one overwrites the earlier. Non-element children such as comments or whitespace nodes
        ' have local names that match no case and fall through without effect.
        For Each Node As XmlNode In parentNode.ChildNodes
            ' LocalName drops any namespace prefix, so an element written with a prefix, as in
            ' x:F_Fr, is matched the same as plain F_Fr.
            Dim t = Node.LocalName
            Select Case t
                Case "Name"
                    ' InnerText joins all text beneath the node, so an element that contains child
                    ' markup yields only its text, without the tags.
                    codeCase.Name = Node.InnerText

                Case "Description"
                    codeCase.Description = Node.InnerText
                Case "F_Fr"
                    ' Each scalar case hands the raw element string to the member. When the member
                    ' is not a String, Visual Basic converts it implicitly; for example, the text
                    ' 1.35 becomes the number 1.35. Text that cannot convert, including an empty
                    ' element, raises an exception that ends the read, leaving only the earlier
                    ' children applied.
                    codeCase.F_Fr = Node.InnerText
                Case "F_C"
                    codeCase.F_C = Node.InnerText
                Case "F_Su"
                    codeCase.F_Su = Node.InnerText
                Case "F_LV"
                    codeCase.F_LV = Node.InnerText
                Case "F_LP"
                    codeCase.F_LP = Node.InnerText
                Case "F_LVfavor"
                    codeCase.F_LVfavor = Node.InnerText
                Case "F_LPfavor"
                    codeCase.F_LPfavor = Node.InnerText
                Case "F_EQ"
                    codeCase.F_EQ = Node.InnerText
                Case "F_ANCH_T"
                    codeCase.F_ANCH_T = Node.InnerText
                Case "F_ANCH_P"
                    codeCase.F_ANCH_P = Node.InnerText
                Case "F_Wall"
                    codeCase.F_Wall = Node.InnerText
                Case "F_gSTAB"
                    codeCase.F_gSTAB = Node.InnerText
                Case "F_gDSTAB"
                    codeCase.F_gDSTAB = Node.InnerText
                Case "F_RES"
                    codeCase.F_RES = Node.InnerText
                Case "F_WaterDR"
                    codeCase.F_WaterDR = Node.InnerText
                Case "F_WaterRES"
                    codeCase.F_WaterRES = Node.InnerText
                Case "F_HYDgSTAB"
                    codeCase.F_HYDgSTAB = Node.InnerText
                Case "F_HYDgDST"
                    codeCase.F_HYDgDST = Node.InnerText
                Case "F_DriveEarth"
                    codeCase.F_DriveEarth = Node.InnerText

                Case "UseWallFS"
                    ' Flag members are filled from text the same way; element text True or False
                    ' converts directly to the matching Boolean.
                    codeCase.UseWallFS = Node.InnerText
                Case "UseGlobalMultiplierInParatie"
                    codeCase.UseGlobalMultiplierInParatie = Node.InnerText
                Case "UseGlobalMultiplierInLEM"
                    codeCase.UseGlobalMultiplierInLEM = Node.InnerText
                Case "FEM_GlobalMultiplierMode"
                    ' The text of FEM_GlobalMultiplierMode is stored as it converts; its allowed
                    ' values are not checked in this method.
                    codeCase.FEM_GlobalMultiplierMode = Node.InnerText

                Case "FS_EffectActionsLEM"
                    codeCase.FS_EffectActionsLEM = Node.InnerText

                Case "AllowFSgeoUSER"
                    codeCase.AllowFSgeoUSER = Node.InnerText
                Case "IsService"
                    codeCase.IsService = Node.InnerText
                Case "F_Qskin"
                    codeCase.F_Qskin = Node.InnerText

                Case "F_QskinNails"
                    codeCase.F_QskinNails = Node.InnerText

                Case "F_QskinNailsTests"
                    codeCase.F_QskinNailsTests = Node.InnerText


                Case "F_FrNailM"
                    codeCase.F_FrNailM = Node.InnerText
                Case "F_CnailM"
                    codeCase.F_CnailM = Node.InnerText
                Case "F_SuNailM"
                    codeCase.F_SuNailM = Node.InnerText

                Case "F_PL"
                    codeCase.F_PL = Node.InnerText

                Case "F_EksB"
                    codeCase.F_EksB = Node.InnerText
                Case "RcombPiles"
                    codeCase.RcombPiles = Node.InnerText
                Case "RcombHelical"
                    codeCase.RcombHelical = Node.InnerText
                Case "F_Slope"
                    codeCase.F_Slope = Node.InnerText
                Case "F_Bearing"
                    codeCase.F_Bearing = Node.InnerText
                Case "F_BearingMSE"
                    codeCase.F_BearingMSE = Node.InnerText
                Case "F_Sliding"
                    codeCase.F_Sliding = Node.InnerText
                Case "UseCustomGravityWallFactors"
                    ' UseCustomGravityWallFactors and the four gravity-wall and backfill factors
                    ' below are read independently, so the factors are stored even when the flag
                    ' is false.
                    codeCase.UseCustomGravityWallFactors = Node.InnerText
                Case "F_gWall_Bearing"
                    codeCase.F_gWall_Bearing = Node.InnerText
                Case "F_gWall_Sliding"
                    codeCase.F_gWall_Sliding = Node.InnerText
                Case "F_gBackFill_Bearing"
                    codeCase.F_gBackFill_Bearing = Node.InnerText
                Case "F_gBackFill_Sliding"
                    codeCase.F_gBackFill_Sliding = Node.InnerText
                Case "UseOnlyInSlope"
                    codeCase.UseOnlyInSlope = Node.InnerText
                Case "UseInSlope"
                    codeCase.UseInSlope = Node.InnerText
                Case "LinkCaseToSpecificSlopeCase"
                    ' LinkCaseToSpecificSlopeCase and SlopeLinkCase are read separately. Nothing
                    ' here requires one to appear with the other, or checks that SlopeLinkCase
                    ' names an existing case.
                    codeCase.LinkCaseToSpecificSlopeCase = Node.InnerText
                Case "SlopeLinkCase"
                    codeCase.SlopeLinkCase = Node.InnerText
                Case "UseFS_STR_Nails"
                    codeCase.UseFS_STR_Nails = Node.InnerText
                Case "FS_STR_NAILS"
                    codeCase.FS_STR_NAILS = Node.InnerText
                Case "UseCustomFS_DriveActive"
                    codeCase.UseCustomFS_DriveActive = Node.InnerText
                Case "FS_DriveActive"
                    codeCase.FS_DriveActive = Node.InnerText
                Case "UseCustomFS_DriveAtRest"
                    codeCase.UseCustomFS_DriveAtRest = Node.InnerText
                Case "FS_DriveAtRest"
                    codeCase.FS_DriveAtRest = Node.InnerText
                Case "HasFSslopeRequirements"
                    codeCase.HasFSslopeRequirements = Node.InnerText
                Case "FS_SlopeMinRequired_0General"
                    ' The six minimum slope factors are stored whatever HasFSslopeRequirements
                    ' says. That flag is only read here, never used to gate these cases.
                    codeCase.FS_SlopeMinRequired_0General = Node.InnerText

                Case "FS_SlopeMinRequired_1Excavate"
                    codeCase.FS_SlopeMinRequired_1Excavate = Node.InnerText

                Case "FS_SlopeMinRequired_2Temporary"
                    codeCase.FS_SlopeMinRequired_2Temporary = Node.InnerText

                Case "FS_SlopeMinRequired_3Permanent"
                    codeCase.FS_SlopeMinRequired_3Permanent = Node.InnerText

                Case "FS_SlopeMinRequired_4ExtremeEQK"
                    codeCase.FS_SlopeMinRequired_4ExtremeEQK = Node.InnerText
                Case "FS_SlopeMinRequired_5ExtremeWater"
                    codeCase.FS_SlopeMinRequired_5ExtremeWater = Node.InnerText

                Case "UseSoilReinf_FS"
                    ' UseSoilReinf_FS likewise does not gate the six steel-strip, steel-grid and
                    ' geosynthetic factors that follow; each is stored whenever its element is
                    ' present.
                    codeCase.UseSoilReinf_FS = Node.InnerText

                Case "FS_SteelStrip_Static"
                    codeCase.FS_SteelStrip_Static = Node.InnerText
                Case "FS_SteelStrip_Eq"
                    codeCase.FS_SteelStrip_Eq = Node.InnerText
                Case "FS_SteelGrid_Static"
                    codeCase.FS_SteelGrid_Static = Node.InnerText
                Case "FS_SteelGrid_Eq"
                    codeCase.FS_SteelGrid_Eq = Node.InnerText
                Case "FS_Geosynthetics_Static"
                    codeCase.FS_Geosynthetics_Static = Node.InnerText
                Case "FS_Geosynthetics_Eq"
                    codeCase.FS_Geosynthetics_Eq = Node.InnerText

                Case "DivideRatEnd"
                    codeCase.DivideRatEnd = Node.InnerText

                Case "UseFS_STR_SoinNailFacing"
                    codeCase.UseFS_STR_SoinNailFacing = Node.InnerText

                Case "FS_STR_SoilNailFacing"
                    codeCase.FS_STR_SoilNailFacing = Node.InnerText

                Case "FS_STR_SoilNailFacingPermanent"
                    codeCase.FS_STR_SoilNailFacingPermanent = Node.InnerText

                Case "DoNotUseNetWaterMethod"
                    codeCase.DoNotUseNetWaterMethod = Node.InnerText

                Case "UseSlopeFactorForTiebackShear"
                    codeCase.UseSlopeFactorForTiebackShear = Node.InnerText
                Case "SlopeFactorForTiebackShear"
                    codeCase.SlopeFactorForTiebackShear = Node.InnerText
                Case "IgnoreNormalTiebackAtWall"
                    codeCase.IgnoreNormalTiebackAtWall = Node.InnerText

                Case "HasFSrecommendations"
                    ' HasFSrecommendations is stored as a flag only. The FSrecommendations element
                    ' is still read whenever it is present.
                    codeCase.HasFSrecommendations = Node.InnerText
                Case "FSrecommendations"
                    ' Unlike the load-factor cases, the helper receives the child list of the
                    ' FSrecommendations element rather than the element itself, and fills
                    ' codeCase.FSrecommend from it.
                    ReadFSrequirementsXML(Node.ChildNodes, codeCase.FSrecommend)

                Case "UseExtendedAASHTOdefinitions"
                    codeCase.UseExtendedAASHTOdefinitions = Node.InnerText
                Case "HasExtendedBS_6349_definitions"
                    codeCase.HasExtendedBS_6349_definitions = Node.InnerText


                Case "FS_DeadLoad"
                    ' Each load-factor element is passed whole, together with the matching member
                    ' of codeCase, to ReadAASHTOLoadFactorToXML, which reads the element's
                    ' contents into that member. These cases do not convert InnerText themselves.
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_DeadLoad)
                Case "FS_LiveLoad"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_LiveLoad)
                Case "FS_EQ"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_EQ)
                Case "FS_CR"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_CR)
                Case "FS_DW"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_DW)
                Case "FS_DDRAG"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_DDRAG)
                Case "FS_EH"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_EH)
                Case "FS_EL"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_EL)
                Case "FS_ES"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_ES)
                Case "FS_EV"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_EV)
                Case "FS_PS"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_PS)
                Case "FS_SH"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_SH)
                Case "FS_BR"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_BR)
                Case "FS_CE"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_CE)
                Case "FS_CT"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_CT)
                Case "FS_CV"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_CV)
                Case "FS_FR"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_FR)
                Case "FS_SF"
                    ' The element FS_SF is read into the member FS_Other. The element name and
                    ' member name differ here, so a change on either side must keep this pairing.
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_Other)
                Case "FS_IM"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_IM)
                Case "FS_LS"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_LS)
                Case "FS_PL"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_PL)
                Case "FS_SE"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_SE)
                Case "FS_TG"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_TG)
                Case "FS_TU"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_TU)
                Case "FS_WA"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_WA)
                Case "FS_WL"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_WL)
                Case "FS_WS"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_WS)
                Case "FS_WT"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_WT)
                Case "FS_WV"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_WV)
                Case "FS_FA_T"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_FA_T)
                Case "FS_FA_C"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_FA_C)
                Case "FS_FA_L"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_FA_L)
                Case "FS_FA_B"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_FA_B)
                Case "FS_BT_D"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_BT_D)
                Case "FS_MR"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_MR)
                Case "FS_MR_E"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_MR_E)
                Case "FS_TH"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_TH)
                Case "FS_SNOW"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_SNOW)
                Case "FS_CRANE_DL"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_CRANE_DL)
                Case "FS_CRANE_LL"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_CRANE_LL)

                Case "UseSoilReinf_FS_GEO"
                    ' These three cases overwrite the values set before the loop. Because those
                    ' values are set first, the position of these elements in the file does not
                    ' matter.
                    codeCase.UseSoilReinf_FS_GEO = Node.InnerText

                Case "FS_SoilReinforcementGeo"
                    codeCase.FS_SoilReinforcementGeo = Node.InnerText

                Case "FS_SoilReinforcementGeo_EQ"
                    codeCase.FS_SoilReinforcementGeo_EQ = Node.InnerText

                Case "HasAccidentalEC7"
                    ' HasAccidentalEC7 is stored as a flag only and does not decide whether the
                    ' accidental factor below is read.
                    codeCase.HasAccidentalEC7 = Node.InnerText

                Case "g"
                    ' The element named g is read into FS_AccidentalTertiary. A file must use
                    ' exactly that element name for this factor to load.
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AccidentalTertiary)

                Case "HasFloodFactor"
                    codeCase.HasFloodFactor = Node.InnerText

                Case "FS_FLOOD_COASTAL"
                    ' Both flood factors are read whenever their elements are present, independent
                    ' of HasFloodFactor.
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_FLOOD_COASTAL)

                Case "FS_FLOOD_NONCOASTAL"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_FLOOD_NONCOASTAL)

                Case "HasOverstress"
                    codeCase.HasOverstress = Node.InnerText

                Case "Overstress"
                    ' Overstress is stored even when HasOverstress is false or absent from the
                    ' file.
                    codeCase.Overstress = Node.InnerText


                Case "RiskBasedMethodForPileCapacity"
                    ' RiskBasedMethodForPileCapacity is converted from its text like the other
                    ' scalars, with no check on its value.
                    codeCase.RiskBasedMethodForPileCapacity = Node.InnerText

                Case "HasAS1170Factors"
                    codeCase.HasAS1170Factors = Node.InnerText

                Case "FS_AS1170_FLOORS_DISTRIBUTED"
                    ' The AS1170 factors are read whenever present; HasAS1170Factors is not
                    ' consulted before filling them.
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_FLOORS_DISTRIBUTED)

                Case "FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER)

                Case "FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT)

                Case "FS_AS1170_ROOFS_DISTRIBUTED_OTHER"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_ROOFS_DISTRIBUTED_OTHER)

                Case "FS_AS1170_FLOORS_CONCENTRATED"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_FLOORS_CONCENTRATED)

                Case "FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC)

                Case "FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT)
                Case "FS_AS1170_ROOFS_CONCENTRATED_OTHER"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_ROOFS_CONCENTRATED_OTHER)
                Case "FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES"
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES)

                Case "FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT"
                    ' This is the last case. Any element without a case, such as a misspelled
                    ' name, is ignored silently, with no error raised and no record of it.
                    ReadAASHTOLoadFactorToXML(Node, codeCase.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT)


            End Select
        Next

    End Sub

End Module
