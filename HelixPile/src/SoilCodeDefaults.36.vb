Partial Module SoilCodeDefaults


    Public Sub SetAREMAGROUP_I_ASD(ByRef CP As SoilCodeCase,
                                   Optional ByVal PLgF As Double = 0.0,
                                   Optional ByVal CTgF As Double = 0.0,
                                   Optional ByVal WSgF As Double = 1.0,
                                   Optional ByVal SWgF As Double = 0.0,
                                   Optional ByVal WVgF As Double = 1.0,
                                   Optional ByVal RESgF As Double = 0.0,
                                   Optional ByVal CeTgF As Double = 0.0,
                                   Optional ByVal EQgF As Double = 1.0,
                                   Optional ByVal SHgF As Double = 0.0,
                                   Optional ByVal CrgF As Double = 0.0,
                                   Optional ByVal BRGgF As Double = 0.0)

        ' The two helpers run before the direct assignments below. So for any field both touch,
        ' the values written below are the ones left on CP.
        SetAASHTO_TransientLoads(CP, BinaryResources.GetDouble(9), BinaryResources.GetDouble(8))

        SetAASHTO_PermanentfactorsToValue(CP, BinaryResources.GetDouble(9))

        CP.F_DriveEarth = BinaryResources.GetDouble(9)

        CP.F_RES = BinaryResources.GetDouble(9)

        CP.F_WaterDR = BinaryResources.GetDouble(9)

        CP.F_WaterRES = BinaryResources.GetDouble(9)


        ' CBool turns any nonzero stored integer into True, so only a stored 0 gives False. The
        ' same holds for every flag read through GetInt in this module.
        CP.HasOverstress = CBool(BinaryResources.GetInt(1))


        ' The value is set whatever HasOverstress turns out to be, so turning the flag on later
        ' needs no extra assignment.
        CP.Overstress = BinaryResources.GetDouble(9)

        'trykvand
        CP.FS_WL.SetValues(CTgF, BinaryResources.GetDouble(8))

        CP.FS_WS.SetValues(PLgF, BinaryResources.GetDouble(8))

        'cephalament
        CP.FS_CV.SetValues(SWgF, BinaryResources.GetDouble(8))

        CP.FS_CT.SetValues(WSgF, BinaryResources.GetDouble(8))

        CP.FS_CE.SetValues(EQgF, BinaryResources.GetDouble(8))

        CP.FS_WS.SetValues(WVgF, WVgF)

        'friktion tromle og silo
        CP.FS_WV.SetValues(WVgF, WVgF)

        'spunden rill
        CP.FS_FR.SetValues(RESgF, BinaryResources.GetDouble(8))


        '----- strukturelle faktorer
        'reduktions factor :: vibrationer i pæle ved kompaktering
        CP.FS_CR.SetValues(CeTgF, BinaryResources.GetDouble(8))

        'sekundaer stresses i pæle ved det at negativ skin rubing
        CP.FS_DDRAG.SetValues(CeTgF, BinaryResources.GetDouble(8))

        'soil settlment for pæle
        CP.FS_SE.SetValues(CeTgF, BinaryResources.GetDouble(8))

        'soil heav on piles
        CP.FS_SH.SetValues(SHgF, BinaryResources.GetDouble(8))

        'settlment due to dwatering
        CP.FS_EL.SetValues(CeTgF, BinaryResources.GetDouble(8))

        'settlment due to geological pressure
        CP.FS_PS.SetValues(CeTgF, BinaryResources.GetDouble(8))

        'settlment due to Triaxial tension
        CP.FS_TG.SetValues(CeTgF, BinaryResources.GetDouble(8))

        'horisontal seismic loads on piles caps and slope stability
        CP.FS_TU.SetValues(CeTgF, BinaryResources.GetDouble(8))

        'blast
        CP.FS_BR.SetValues(CrgF, BinaryResources.GetDouble(8))

        ' F_EQ is copied straight from BRGgF, whose default is 0.0. A caller that leaves out BRGgF
        ' ends with F_EQ at zero, not at a value read from BinaryResources.
        CP.F_EQ = BRGgF


        CP.FS_EQ.SetValues(BRGgF, BinaryResources.GetDouble(8))


    End Sub
    ''' <summary>
    ''' Factored (LRFD) defaults. It assigns the same fields in the same order as
    ''' SetAREMAcomboSetASD, and only the resource indices differ. A field added to one routine has
    ''' to be added to the other, or cases built by the two will differ in what they set.
    ''' </summary>
    Public Sub SetAREMAcombonSet(ByRef CP As SoilCodeCase, ByRef iCoType As Integer)
        'iCoType = 1  oldCode_stene >--- INDSAT VÆRDI     / ved værre source

        '-----kompatiblitet

        CP.F_C = BinaryResources.GetDouble(9)                      'ved konsolidering
        CP.F_Fr = BinaryResources.GetDouble(9)
        CP.F_Su = BinaryResources.GetDouble(9)                   'ved consolidering
        CP.F_EQ = BinaryResources.GetDouble(8)
        ' Unlike the ASD routine, the two load factors, F_WaterDR and F_DriveEarth read index
        ' CodeFiftyTwo instead of 9.
        CP.F_LP = BinaryResources.GetDouble(CodeFiftyTwo)
        CP.F_LV = BinaryResources.GetDouble(CodeFiftyTwo)
        CP.F_ANCH_P = BinaryResources.GetDouble(9)
        CP.F_ANCH_T = BinaryResources.GetDouble(9)
        CP.F_Wall = BinaryResources.GetDouble(9)
        CP.F_gDSTAB = BinaryResources.GetDouble(9)
        CP.F_gSTAB = BinaryResources.GetDouble(9)
        CP.F_RES = BinaryResources.GetDouble(9)
        CP.F_WaterDR = BinaryResources.GetDouble(CodeFiftyTwo)
        CP.F_WaterRES = BinaryResources.GetDouble(9)
        CP.F_HYDgDST = BinaryResources.GetDouble(9)
        CP.F_HYDgSTAB = BinaryResources.GetDouble(9)
        CP.F_DriveEarth = BinaryResources.GetDouble(CodeFiftyTwo)

        'ladning
        CP.UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(1))    'global faktor for paratie code

        CP.F_LPfavor = BinaryResources.GetDouble(9)
        CP.F_LVfavor = BinaryResources.GetDouble(8)

        'tilader at bruge F på soil
        CP.UseWallFS = CBool(BinaryResources.GetInt(1))
        'om geotechnical capacitiet maa bruges i geo.. Laminar ikke kunne klare alle sope.. (for EDS eneste mulighed).. 
        CP.AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))

        'er der risk for service .......
        CP.IsService = CBool(BinaryResources.GetInt(1))

        'skin friction
        CP.F_Qskin = BinaryResources.GetDouble(9)
        ' Nail skin friction reads its own indices here. The ASD routine reads BearingFactorCode
        ' and 83 for these two fields instead.
        CP.F_QskinNails = BinaryResources.GetDouble(4180)
        CP.F_QskinNailsTests = BinaryResources.GetDouble(4181)

        CP.F_CnailM = BinaryResources.GetDouble(9)                   'ved consolidering
        CP.F_FrNailM = BinaryResources.GetDouble(9)
        CP.F_SuNailM = BinaryResources.GetDouble(9)                   'ved consolidering
        'plast
        CP.F_PL = BinaryResources.GetDouble(9)

        'elastic modulus
        CP.F_EksB = BinaryResources.GetDouble(9)


        'vedh stress pile
        CP.RcombPiles = BinaryResources.GetInt(1)      '2=beton )


        'vedh stress pile
        CP.RcombHelical = BinaryResources.GetInt(0)      '2=beton )


        CP.F_Slope = BinaryResources.GetDouble(9)
        CP.F_Bearing = BinaryResources.GetDouble(9)
        CP.F_Sliding = BinaryResources.GetDouble(9)


        CP.F_BearingMSE = BinaryResources.GetDouble(9)

        CP.UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
        CP.UseInSlope = CBool(BinaryResources.GetInt(1))

        CP.UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))     '0 = only geotech
        CP.FS_STR_NAILS = BinaryResources.GetDouble(9)


        CP.UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(1))
        ' This is index CodeFiftyTwo here, but 9 in the ASD routine. FS_DriveAtRest likewise
        ' differs, 897 here against 9 there.
        CP.FS_DriveActive = BinaryResources.GetDouble(CodeFiftyTwo)
        CP.UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(1))     'ikke tilgængelig som default til brug...
        CP.FS_DriveAtRest = BinaryResources.GetDouble(897)               'multiplier ed safetyfaktoren.

        '----stabilitet faktoren..... til af link eller ej..
        CP.LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))     '1= jA vObbly 
        CP.SlopeLinkCase = BinaryResources.GetInt(1)

        CP.HasFSslopeRequirements = CBool(BinaryResources.GetInt(1)) ' does the case have requirements or should it just use the favorable and unfavorable situation...
        CP.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)


        'require differet safety factors
        CP.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        CP.FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        CP.FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        CP.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        CP.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

        CP.DivideRatEnd = CBool(BinaryResources.GetInt(1))

        'ved beregning af kapacitet for søjler i jord skal der bruges FS for soil...
        CP.FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        CP.UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(0))

        CP.FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        'import geosynthetic
        CP.UseSoilReinf_FS = CBool(BinaryResources.GetInt(0))     '0 false 1 true

        'FS værdi skal kun angives hvis det skal bruges ellers 
        If CP.UseSoilReinf_FS Then


            'steel strip
            CP.FS_SteelStrip_Static = BinaryResources.GetDouble(234)
            CP.FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

            'grid
            CP.FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
            CP.FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

            'geoSynt
            CP.FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
            CP.FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)

        Else

            'steel strip
            CP.FS_SteelStrip_Static = BinaryResources.GetDouble(9)
            CP.FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

            'grid
            CP.FS_SteelGrid_Static = BinaryResources.GetDouble(9)
            CP.FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

            'geoSynt
            CP.FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
            CP.FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)

        End If

        'ændring af gSTAB og Bearing for Wall capacity
        CP.UseCustomGravityWallFactors = CBool(BinaryResources.GetInt(1))
        CP.F_gWall_Bearing = BinaryResources.GetDouble(9)
        CP.F_gWall_Sliding = BinaryResources.GetDouble(9)
        CP.F_gBackFill_Bearing = BinaryResources.GetDouble(9)
        CP.F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        CP.UseExtendedAASHTOdefinitions = CBool(BinaryResources.GetInt(0))


        ' Keep this call last. It works from the factors assigned above, and any field it writes
        ' replaces the value this routine set. iCoType goes through ByRef, so the caller's
        ' variable may come back changed.
        SetAREMALRFDLOADS(CP, iCoType)     '<< automatically uses the AASHTO and AASHTO  value already set.... so you have to correct what you dont like....


    End Sub
    ''' <summary>
    ''' Allowable-stress defaults. Compared with SetAREMAcombonSet, the loads, water and driving
    ''' factors read index 9. Skin friction and the nail structural factor read BearingFactorCode,
    ''' and UseWallFS and IsService read GetInt(0) instead of GetInt(1).
    ''' </summary>
    Public Sub SetAREMAcomboSetASD(ByRef CP As SoilCodeCase, ByRef iCoType As Integer)
        'iCoType = 1  oldCode_stene >--- INDSAT VÆRDI     / ved værre source


        '-----kompatiblitet

        CP.F_C = BinaryResources.GetDouble(9)                      'ved konsolidering
        CP.F_Fr = BinaryResources.GetDouble(9)
        CP.F_Su = BinaryResources.GetDouble(9)                   'ved consolidering
        ' F_EQ here and in the factored routine reads index 8, while most neighbouring factors
        ' read 9.
        CP.F_EQ = BinaryResources.GetDouble(8)
        CP.F_LP = BinaryResources.GetDouble(9)
        CP.F_LV = BinaryResources.GetDouble(9)
        CP.F_ANCH_P = BinaryResources.GetDouble(9)
        CP.F_ANCH_T = BinaryResources.GetDouble(9)
        CP.F_Wall = BinaryResources.GetDouble(9)
        CP.F_gDSTAB = BinaryResources.GetDouble(9)
        CP.F_gSTAB = BinaryResources.GetDouble(9)
        CP.F_RES = BinaryResources.GetDouble(9)
        CP.F_WaterDR = BinaryResources.GetDouble(9)
        CP.F_WaterRES = BinaryResources.GetDouble(9)
        CP.F_HYDgDST = BinaryResources.GetDouble(9)
        CP.F_HYDgSTAB = BinaryResources.GetDouble(9)
        CP.F_DriveEarth = BinaryResources.GetDouble(9)

        'ladning
        CP.UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(1))    'global faktor for paratie code

        CP.F_LPfavor = BinaryResources.GetDouble(9)
        CP.F_LVfavor = BinaryResources.GetDouble(8)

        'tilader [1 true /0 false]
        CP.UseWallFS = CBool(BinaryResources.GetInt(0))
        'om geotechnical capacitiet maa bruges i geo.. Laminar ikke kunne klare alle sope.. (for EDS eneste mulighed).. 
        CP.AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))

        'er der risk for service .......
        CP.IsService = CBool(BinaryResources.GetInt(0))

        'skin friction
        CP.F_Qskin = BinaryResources.GetDouble(BearingFactorCode)
        CP.F_QskinNails = BinaryResources.GetDouble(BearingFactorCode)
        CP.F_QskinNailsTests = BinaryResources.GetDouble(83)

        CP.F_CnailM = BinaryResources.GetDouble(9)                   'ved consolidering
        CP.F_FrNailM = BinaryResources.GetDouble(9)
        CP.F_SuNailM = BinaryResources.GetDouble(9)                   'ved consolidering
        'plast
        CP.F_PL = BinaryResources.GetDouble(9)


        'elastic modulus
        CP.F_EksB = BinaryResources.GetDouble(9)


        'vedh stress pile
        CP.RcombPiles = BinaryResources.GetInt(1)      '2=beton )


        'vedh stress pile
        CP.RcombHelical = BinaryResources.GetInt(0)      '2=beton )


        CP.F_Slope = BinaryResources.GetDouble(9)
        CP.F_Bearing = BinaryResources.GetDouble(9)
        CP.F_Sliding = BinaryResources.GetDouble(9)


        CP.F_BearingMSE = BinaryResources.GetDouble(9)

        CP.UseOnlyInSlope = CBool(BinaryResources.GetInt(1))
        CP.UseInSlope = CBool(BinaryResources.GetInt(1))

        CP.UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))     '0 = only geotech
        CP.FS_STR_NAILS = BinaryResources.GetDouble(BearingFactorCode)


        CP.UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(1))
        CP.FS_DriveActive = BinaryResources.GetDouble(9)
        CP.UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(1))     'ikke tilgængelig som default til brug...
        CP.FS_DriveAtRest = BinaryResources.GetDouble(9)               'multiplier ed safetyfaktoren.

        '----stabilitet faktoren..... til af link eller ej..
        CP.LinkCaseToSpecificSlopeCase = CBool(BinaryResources.GetInt(1))     '1= jA vObbly 
        CP.SlopeLinkCase = BinaryResources.GetInt(1)

        CP.HasFSslopeRequirements = CBool(BinaryResources.GetInt(1)) ' does the case have requirements or should it just use the favorable and unfavorable situation...
        CP.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(9)


        'require differet safety factors
        CP.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(3)
        CP.FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(3)
        CP.FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(3)
        CP.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3)
        CP.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3)

        CP.DivideRatEnd = CBool(BinaryResources.GetInt(1))


        'ved beregning af kapacitet for søjler i jord skal der bruges FS for soil...
        CP.FS_STR_SoilNailFacing = BinaryResources.GetDouble(897)
        CP.UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(0))

        ' The permanent soil-nail facing factor reads 83 in both routines, so it does not follow
        ' the factored/ASD split.
        CP.FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(83)

        'import geosynthetic
        CP.UseSoilReinf_FS = CBool(BinaryResources.GetInt(0))     '0 false 1 true

        'FS værdi skal kun angives hvis det skal bruges ellers 
        If CP.UseSoilReinf_FS Then


            'steel strip
            CP.FS_SteelStrip_Static = BinaryResources.GetDouble(234)
            CP.FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

            'grid
            CP.FS_SteelGrid_Static = BinaryResources.GetDouble(SteelGridCode)
            CP.FS_SteelGrid_Eq = BinaryResources.GetDouble(251)

            'geoSynt
            CP.FS_Geosynthetics_Static = BinaryResources.GetDouble(247)
            CP.FS_Geosynthetics_Eq = BinaryResources.GetDouble(ExcavateSlopeCode)

        Else

            'steel strip
            CP.FS_SteelStrip_Static = BinaryResources.GetDouble(9)
            CP.FS_SteelStrip_Eq = BinaryResources.GetDouble(9)

            'grid
            CP.FS_SteelGrid_Static = BinaryResources.GetDouble(9)
            CP.FS_SteelGrid_Eq = BinaryResources.GetDouble(9)

            'geoSynt
            CP.FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
            CP.FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)

        End If

        'ændring af gSTAB og Bearing for Wall capacity
        CP.UseCustomGravityWallFactors = CBool(BinaryResources.GetInt(1))
        CP.F_gWall_Bearing = BinaryResources.GetDouble(9)
        CP.F_gWall_Sliding = BinaryResources.GetDouble(9)
        CP.F_gBackFill_Bearing = BinaryResources.GetDouble(9)
        CP.F_gBackFill_Sliding = BinaryResources.GetDouble(9)

        CP.UseExtendedAASHTOdefinitions = CBool(BinaryResources.GetInt(0))

        ' Same rule as the factored routine. This must stay the final step, and iCoType is passed
        ' ByRef, so SetAREMALRFDLOADS can change the caller's value.
        SetAREMALRFDLOADS(CP, iCoType)     '<< automatically uses the AASHTO and AASHTO  value already set.... so you have to correct what you dont like....


    End Sub

End Module
