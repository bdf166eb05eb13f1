' Fills a SoilCodeCase with load factors and geotechnical resistance factors for a chosen case
' number, reading every numeric value from BinaryResources by index. The load-factor routine first
' loads local defaults, lets a Select Case on caseIndex override a subset of them, and then writes
' the locals into codeCase in a fixed order, calling the shared AASHTO helpers along the way. The
' resistance routine sets slope, bearing, sliding, anchor and reinforcement factors for each case,
' and can rescale four of them for MSE walls. Both routines write F_RES on the same codeCase, so
' whichever runs last decides that value.
Imports System.Math

Partial Module SoilCodeDefaults

    ''' <summary>
    ''' Both parameters are ByRef, so writes reach the caller even if SoilCodeCase is a value type;
    ''' caseIndex is only read. A caseIndex outside 0 to 9 matches no Case, so every local keeps its
    ''' default and the output is still fully written.
    ''' </summary>
    Public Sub SetCanadianCSA_S6_19_CaseFactors(ByRef codeCase As SoilCodeCase, ByRef caseIndex As Integer)
        ' Starts False and only the case 0 branch can change it, so the permanent-factor helper
        ' further down runs for case 0 alone.
        Dim cCST_DependOn_PermanentLoads As Boolean = False
        Dim cDynamic_Earth_Range As Double = BinaryResources.GetDouble(9)
        Dim cUseCrane As Boolean = False

        ' Writes the baseline other-load factors. Case 0 calls this helper again with different
        ' arguments, and that later call replaces these values.
        SetAASHTO_OtherLoads(codeCase, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
        ' The ValMin values set here for FS_WA and FS_FR are kept. FS_WA.ValMax is written again
        ' near the end from cWA, so its value here does not survive.
        codeCase.FS_WA.ValMax = BinaryResources.GetDouble(9)
        codeCase.FS_WA.ValMin = BinaryResources.GetDouble(9)
        codeCase.FS_FR.ValMax = BinaryResources.GetDouble(9)
        codeCase.FS_FR.ValMin = BinaryResources.GetDouble(9)

        ' Defaults shared by all cases; each Case below overrides only some of them. For example,
        ' caseIndex 3 replaces cLH_H, cLV_V, cLV_VUnFavor, cWS and cCR, so cSNOW keeps this
        ' default and FS_SNOW.ValMax later receives it.
        Dim cLH_H As Double = BinaryResources.GetDouble(8)
        Dim cLV_V As Double = BinaryResources.GetDouble(8)
        Dim cLV_VUnFavor As Double = BinaryResources.GetDouble(8)
        Dim cSNOW As Double = BinaryResources.GetDouble(8)
        Dim cWS As Double = BinaryResources.GetDouble(8)
        Dim cEQ As Double = BinaryResources.GetDouble(8)
        Dim cCRANE_LL As Double = BinaryResources.GetDouble(8)
        Dim cCRANE_DL As Double = BinaryResources.GetDouble(8)
        Dim cCraneCT As Double = BinaryResources.GetDouble(8)
        Dim cDragDownWater As Double = BinaryResources.GetDouble(CodeFifty)
        Dim cRES As Double = BinaryResources.GetDouble(247)
        Dim cSoilFactor_FS_CT_FS_CV As Double = BinaryResources.GetDouble(897)
        Dim cWaterDR As Double = BinaryResources.GetDouble(102)
        Dim cCR As Double = BinaryResources.GetDouble(8)
        Dim cDW As Double = BinaryResources.GetDouble(83)
        Dim cWA As Double = BinaryResources.GetDouble(8)
        Dim cWA_e As Double = BinaryResources.GetDouble(8)
        Dim cCT As Double = BinaryResources.GetDouble(8)

        Select Case caseIndex
            Case Is = 0
                ' Masking with &HFF keeps the low eight bits, so the flag is True whenever any of
                ' those bits is set and False otherwise.
                cCST_DependOn_PermanentLoads = CBool(BinaryResources.GetInt(0) And &HFF)
                cDynamic_Earth_Range = BinaryResources.GetDouble(9)
                SetAASHTO_OtherLoads(codeCase, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))
                cDragDownWater = BinaryResources.GetDouble(9)
                cRES = BinaryResources.GetDouble(9)
                cWaterDR = BinaryResources.GetDouble(9)
                cSoilFactor_FS_CT_FS_CV = BinaryResources.GetDouble(897)
            Case Is = 1
                ' Cases 1 through 9 all override the horizontal and vertical factor pair, while
                ' each adds its own extra overrides such as snow, wind, CR, EQ, WA or CT.
                cLH_H = BinaryResources.GetDouble(475)
                cLV_V = BinaryResources.GetDouble(CodeFiftyTwo)
                cLV_VUnFavor = BinaryResources.GetDouble(CodeFiftyTwo)
            Case Is = 2
                cLH_H = BinaryResources.GetDouble(230)
                cLV_V = BinaryResources.GetDouble(CodeFifty)
                cLV_VUnFavor = BinaryResources.GetDouble(247)
                cSNOW = BinaryResources.GetDouble(9)
                cCR = BinaryResources.GetDouble(502)
            Case Is = 3
                cLH_H = BinaryResources.GetDouble(CodeFiftyTwo)
                cLV_V = BinaryResources.GetDouble(CodeFifty)
                cLV_VUnFavor = BinaryResources.GetDouble(247)
                cWS = BinaryResources.GetDouble(FactorBr)
                cCR = BinaryResources.GetDouble(9)
            Case Is = 4
                cLH_H = BinaryResources.GetDouble(CodeFiftyTwo)
                cLV_V = BinaryResources.GetDouble(CodeFifty)
                cLV_VUnFavor = BinaryResources.GetDouble(247)
                cWS = BinaryResources.GetDouble(CodeFiftyTwo)
                cCR = BinaryResources.GetDouble(CodeFifty)
            Case Is = 5
                cLH_H = BinaryResources.GetDouble(CodeFiftyTwo)
                cLV_V = BinaryResources.GetDouble(CodeFifty)
                ' Only case 5 changes cDW, so FS_DW.ValMax keeps the default for every other case.
                cDW = BinaryResources.GetDouble(CodeFifty)
                cLV_VUnFavor = BinaryResources.GetDouble(247)
                cWS = BinaryResources.GetDouble(CodeFiftyTwo)
                cCR = BinaryResources.GetDouble(CodeFifty)
                cEQ = BinaryResources.GetDouble(9)
                cRES = BinaryResources.GetDouble(9)
            Case Is = 6
                cLH_H = BinaryResources.GetDouble(8)
                cLV_V = BinaryResources.GetDouble(CodeFifty)
                cLV_VUnFavor = BinaryResources.GetDouble(247)
                cWS = BinaryResources.GetDouble(8)
                cCR = BinaryResources.GetDouble(8)
                ' Case 6 sets cWA and case 7 sets cWA_e instead, so only one of FS_WA/FS_Other or
                ' FS_AccidentalPrimary receives a case-specific value.
                cWA = BinaryResources.GetDouble(4)
            Case Is = 7
                cLH_H = BinaryResources.GetDouble(8)
                cLV_V = BinaryResources.GetDouble(CodeFifty)
                cLV_VUnFavor = BinaryResources.GetDouble(247)
                cWS = BinaryResources.GetDouble(8)
                cCR = BinaryResources.GetDouble(8)
                cWA_e = BinaryResources.GetDouble(4)
            Case Is = 8
                cLH_H = BinaryResources.GetDouble(CodeSeventeen)
                cLV_V = BinaryResources.GetDouble(CodeFifty)
                cLV_VUnFavor = BinaryResources.GetDouble(247)
                cWS = BinaryResources.GetDouble(8)
                cCR = BinaryResources.GetDouble(8)
                cWA = BinaryResources.GetDouble(8)
                cCT = BinaryResources.GetDouble(9)
            Case Is = 9
                cLH_H = BinaryResources.GetDouble(8)
                cLV_V = BinaryResources.GetDouble(897)
                cLV_VUnFavor = BinaryResources.GetDouble(247)
                cWS = BinaryResources.GetDouble(8)
                cCR = BinaryResources.GetDouble(8)
                cWA = BinaryResources.GetDouble(8)
                cCT = BinaryResources.GetDouble(8)
        End Select
        ' This runs before the individual permanent factors are assigned below, so those later
        ' assignments take precedence for any field this helper also writes.
        If cCST_DependOn_PermanentLoads = True Then
            SetAASHTO_PermanentfactorsToValue(codeCase, cDynamic_Earth_Range)
        End If
        ' Both drive factors share cDragDownWater, so at-rest and active pressures always get the
        ' same factor here.
        codeCase.F_DriveEarth = cSoilFactor_FS_CT_FS_CV
        codeCase.FS_DriveAtRest = cDragDownWater
        codeCase.FS_DriveActive = cDragDownWater
        ' F_RES is stored as a ratio against cRES rather than as cRES itself. cRES has its default
        ' unless case 0 or 5 replaced it. Because this is Double division, a zero cRES gives
        ' Infinity instead of raising an exception.
        codeCase.F_RES = BinaryResources.GetDouble(9) / cRES
        codeCase.F_WaterDR = cWaterDR
        codeCase.F_LP = cLV_V
        codeCase.F_LPfavor = cLV_VUnFavor
        codeCase.F_LV = cLH_H
        codeCase.F_LVfavor = BinaryResources.GetDouble(8)
        ' The three flags read the same integer, so they are always all True or all False.
        codeCase.UseCustomFS_DriveActive = BinaryResources.GetInt(0) <> 0
        codeCase.UseCustomFS_DriveAtRest = BinaryResources.GetInt(0) <> 0
        codeCase.UseGlobalMultiplierInParatie = BinaryResources.GetInt(0) <> 0

        ' Dead load takes its maximum from cLV_V and its minimum from cLV_VUnFavor. FS_DW.ValMin
        ' reuses that same minimum.
        codeCase.FS_DeadLoad.ValMax = cLV_V
        codeCase.FS_DeadLoad.ValMin = cLV_VUnFavor
        codeCase.FS_CR.ValMax = cCR
        codeCase.FS_CR.ValMin = BinaryResources.GetDouble(8)
        codeCase.FS_DW.ValMax = cDW
        codeCase.FS_DW.ValMin = cLV_VUnFavor
        codeCase.FS_DDRAG.ValMax = BinaryResources.GetDouble(CodeFifty)
        codeCase.FS_DDRAG.ValMin = BinaryResources.GetDouble(8)
        codeCase.FS_EH.ValMax = BinaryResources.GetDouble(CodeFifty)
        codeCase.FS_EH.ValMin = BinaryResources.GetDouble(155)
        codeCase.FS_EL.ValMax = BinaryResources.GetDouble(9)
        codeCase.FS_EL.ValMin = BinaryResources.GetDouble(9)
        codeCase.FS_ES.ValMax = BinaryResources.GetDouble(CodeFifty)
        codeCase.FS_ES.ValMin = BinaryResources.GetDouble(155)
        codeCase.FS_EV.ValMax = BinaryResources.GetDouble(CodeFifty)
        codeCase.FS_EV.ValMin = BinaryResources.GetDouble(155)
        codeCase.FS_PS.ValMax = BinaryResources.GetDouble(681)
        codeCase.FS_PS.ValMin = BinaryResources.GetDouble(248)
        ' Shrinkage uses cCR for both bounds, so its maximum and minimum are always equal.
        codeCase.FS_SH.ValMax = cCR
        codeCase.FS_SH.ValMin = cCR

        ' Transient loads are keyed to cLH_H. The explicit transient assignments below come after
        ' this call, so they win for any field the helper also sets.
        SetAASHTO_TransientLoads(codeCase, cLH_H, BinaryResources.GetDouble(8))

        codeCase.FS_EQ.ValMax = cEQ
        codeCase.FS_EQ.ValMin = BinaryResources.GetDouble(8)
        codeCase.FS_SNOW.ValMax = cSNOW
        codeCase.FS_SNOW.ValMin = BinaryResources.GetDouble(8)
        codeCase.FS_WL.ValMax = BinaryResources.GetDouble(8)
        codeCase.FS_WS.ValMax = cWS
        codeCase.FS_WS.ValMin = BinaryResources.GetDouble(8)
        codeCase.FS_EH.ValMax = cDragDownWater
        codeCase.FS_EH.ValMin = cRES
        codeCase.FS_WA.ValMax = cWA
        ' FS_Other mirrors FS_WA.ValMax, so both change together with cWA.
        codeCase.FS_Other.ValMax = cWA
        codeCase.FS_AccidentalPrimary.ValMax = cWA_e
        ' FS_CT and FS_CV share cCT, which only cases 8 and 9 change from its default.
        codeCase.FS_CT.ValMax = cCT
        codeCase.FS_CV.ValMax = cCT
        '--------cCRANE_DL--------
        If cUseCrane Then
            codeCase.FS_CRANE_DL.ValMax = cCRANE_DL
            codeCase.FS_CRANE_DL.ValMin = BinaryResources.GetDouble(8)
            '--------cCRANE_LL--------
            codeCase.FS_CRANE_LL.ValMax = cCRANE_LL
            codeCase.FS_CRANE_LL.ValMin = BinaryResources.GetDouble(8)
            '-----------------
            codeCase.FS_CT.ValMax = cCraneCT
            codeCase.FS_CT.ValMin = BinaryResources.GetDouble(8)
        End If

    End Sub
    ''' <summary>
    ''' 设置加拿大CSA规范中关于岩土阻力的抗力系数，居然和AASHTO类似
    ''' </summary>
    ''' <param name="codeCase">soilCodeCase</param>
    ''' <param name="caseIndex">工况代码</param>
    ''' <remarks></remarks>
    Public Sub SetCanadianCSA_S6_19_GeotechResistance(ByRef codeCase As SoilCodeCase, ByRef caseIndex As Integer, Optional MSE_Setting As Boolean = False)
        ' Only case numbers 0, 1 and 2 are handled. Any other value leaves the fields below at
        ' whatever codeCase already held.
        Select Case caseIndex
            Case Is = 0
                ' Within each case, the slope minimums come in pairs: general with permanent,
                ' excavation with temporary, and extreme earthquake with extreme water.
                codeCase.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(952)
                codeCase.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(4199)
                codeCase.FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(4199)
                codeCase.FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(952)
                codeCase.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(CodeFifty)
                codeCase.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(CodeFifty)
                codeCase.F_Bearing = BinaryResources.GetDouble(4200)
                codeCase.F_Sliding = BinaryResources.GetDouble(4199)
                ' Both anchor factors take the same value in every case.
                codeCase.F_ANCH_P = BinaryResources.GetDouble(4201)
                codeCase.F_ANCH_T = BinaryResources.GetDouble(4201)
                codeCase.FS_SteelStrip_Static = BinaryResources.GetDouble(SteelGridCode)   '钢带
                codeCase.FS_SteelGrid_Static = BinaryResources.GetDouble(177)
                codeCase.FS_Geosynthetics_Static = BinaryResources.GetDouble(155)
                ' Each earthquake value is its static value plus the same increment, so the static
                ' line must be assigned first. Case 2 sets SteelGrid_Static from
                ' SteelStrip_Static, which makes the two Eq values equal as well.
                codeCase.FS_SteelStrip_Eq = codeCase.FS_SteelStrip_Static + BinaryResources.GetDouble(82) 'static + EQ
                codeCase.FS_SteelGrid_Eq = codeCase.FS_SteelGrid_Static + BinaryResources.GetDouble(82)
                codeCase.FS_Geosynthetics_Eq = codeCase.FS_Geosynthetics_Static + BinaryResources.GetDouble(82)
                codeCase.UseSoilReinf_FS_GEO = BinaryResources.GetInt(0) <> 0
                codeCase.FS_SoilReinforcementGeo = BinaryResources.GetDouble(155)
                codeCase.FS_SoilReinforcementGeo_EQ = BinaryResources.GetDouble(9)
                ' This assigns F_RES directly, while the load-factor routine assigns it as a
                ' ratio. Whichever of the two is called last on codeCase decides the value.
                codeCase.F_RES = BinaryResources.GetDouble(9)
            Case Is = 1
                codeCase.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(2747)
                codeCase.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(447)
                codeCase.FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(447)
                codeCase.FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(2747)
                codeCase.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(1862)
                codeCase.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(1862)
                codeCase.F_Bearing = BinaryResources.GetDouble(BearingFactorCode)
                codeCase.F_Sliding = BinaryResources.GetDouble(CodeFifty)
                codeCase.F_ANCH_P = BinaryResources.GetDouble(101)
                codeCase.F_ANCH_T = BinaryResources.GetDouble(101)
                codeCase.FS_SteelStrip_Static = BinaryResources.GetDouble(2)
                codeCase.FS_Geosynthetics_Static = BinaryResources.GetDouble(155)
                codeCase.FS_SteelGrid_Static = BinaryResources.GetDouble(111)
                codeCase.FS_SteelStrip_Eq = codeCase.FS_SteelStrip_Static + BinaryResources.GetDouble(82) 'static + EQ
                codeCase.FS_SteelGrid_Eq = codeCase.FS_SteelGrid_Static + BinaryResources.GetDouble(82)
                codeCase.FS_Geosynthetics_Eq = codeCase.FS_Geosynthetics_Static + BinaryResources.GetDouble(82)
                codeCase.UseSoilReinf_FS_GEO = BinaryResources.GetInt(0) <> 0
                codeCase.FS_SoilReinforcementGeo = BinaryResources.GetDouble(251)
                codeCase.FS_SoilReinforcementGeo_EQ = BinaryResources.GetDouble(9)
                codeCase.F_RES = BinaryResources.GetDouble(9)
            Case Is = 2
                codeCase.FS_SlopeMinRequired_0General = BinaryResources.GetDouble(4199)
                codeCase.FS_SlopeMinRequired_1Excavate = BinaryResources.GetDouble(CodeFifty)
                codeCase.FS_SlopeMinRequired_2Temporary = BinaryResources.GetDouble(CodeFifty)
                codeCase.FS_SlopeMinRequired_3Permanent = BinaryResources.GetDouble(4199)
                codeCase.FS_SlopeMinRequired_4ExtremeEQK = BinaryResources.GetDouble(3391)
                codeCase.FS_SlopeMinRequired_5ExtremeWater = BinaryResources.GetDouble(3391)
                codeCase.F_Bearing = BinaryResources.GetDouble(952)
                codeCase.F_Sliding = BinaryResources.GetDouble(4202)
                codeCase.F_ANCH_P = BinaryResources.GetDouble(BearingFactorCode)
                codeCase.F_ANCH_T = BinaryResources.GetDouble(BearingFactorCode)
                codeCase.FS_SteelStrip_Static = BinaryResources.GetDouble(SteelGridCode)
                codeCase.FS_Geosynthetics_Static = BinaryResources.GetDouble(155)
                codeCase.FS_SteelGrid_Static = codeCase.FS_SteelStrip_Static
                codeCase.FS_SteelStrip_Eq = codeCase.FS_SteelStrip_Static + BinaryResources.GetDouble(82) 'static + EQ
                codeCase.FS_SteelGrid_Eq = codeCase.FS_SteelGrid_Static + BinaryResources.GetDouble(82)
                codeCase.FS_Geosynthetics_Eq = codeCase.FS_Geosynthetics_Static + BinaryResources.GetDouble(82)
                codeCase.UseSoilReinf_FS_GEO = BinaryResources.GetInt(0) <> 0
                codeCase.FS_SoilReinforcementGeo = BinaryResources.GetDouble(247)
                codeCase.FS_SoilReinforcementGeo_EQ = BinaryResources.GetDouble(9)
                codeCase.F_RES = BinaryResources.GetDouble(9)
        End Select
        ' Runs after the Select Case because it rescales the values set there. Each factor F
        ' becomes A / Min(A / F + B, A), where A is GetDouble(9) and B is GetDouble(82). The
        ' denominator is capped at the same A that forms the numerator, so while both are positive
        ' the result cannot fall below one. If caseIndex matched no case, the values already in
        ' codeCase are rescaled instead.
        If MSE_Setting Then
            codeCase.F_Bearing = BinaryResources.GetDouble(9) / Min((BinaryResources.GetDouble(9) / codeCase.F_Bearing + BinaryResources.GetDouble(82)), BinaryResources.GetDouble(9))
            codeCase.F_Sliding = BinaryResources.GetDouble(9) / Min((BinaryResources.GetDouble(9) / codeCase.F_Sliding + BinaryResources.GetDouble(82)), BinaryResources.GetDouble(9))
            codeCase.F_ANCH_P = BinaryResources.GetDouble(9) / Min((BinaryResources.GetDouble(9) / codeCase.F_ANCH_P + BinaryResources.GetDouble(82)), BinaryResources.GetDouble(9))
            codeCase.F_ANCH_T = BinaryResources.GetDouble(9) / Min((BinaryResources.GetDouble(9) / codeCase.F_ANCH_T + BinaryResources.GetDouble(82)), BinaryResources.GetDouble(9))
        End If
        ' This copy is taken after the optional MSE rescaling. F_BearingMSE therefore holds the
        ' adjusted bearing factor when MSE_Setting is True, and the plain case value otherwise.
        codeCase.F_BearingMSE = codeCase.F_Bearing
    End Sub

End Module
