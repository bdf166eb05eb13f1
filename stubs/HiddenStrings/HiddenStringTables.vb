' Stand-in, part of HiddenStrings: the report and label text tables that files from other versions
' of the program read under other names than TextDecoder.Decode. None of these names is declared in
' the project; their data is absent on purpose. Nothing is decoded and no text of the program is held:
' a named entry reads as its own name (ConutryConstant.CV_06_05_Epsilon reads "CV_06_05_Epsilon", tb2
' reads "tb2"), a look-up by id reads as its table's name and the id (Mynames(0) reads "Mynames0",
' ZEA.Formation.Langify(HN, 3) reads "HN3"), so distinct names and ids stay distinct. The symbol ids
' that a file passes to its table (swSymbol(piphi)) are numbered here in the order of their names.
' Names that a declaration seen by every file would capture (loops or locals of the same name in
' other files) are declared in their caller's type instead, pointing here: Message and nn
' (SteelDesignChecks.BeamChecker), ip (SeismicCalculations.EquilibriumSolver), pl (WalerAnalysis.Waler),
' Language (FRM_ModSupport), Ν, Μ and k (WallDesign), dk (its two callers' classes), fb
' (SlopeStability), phi (SoilSpringSetup.45's two methods).
Public Module HiddenStringTables

    ' SteelDesignChecks.72
    Public ReadOnly Property tb2 As String = "tb2"
    Public ReadOnly Property tb3 As String = "tb3"
    Public ReadOnly Property mto As String = "mto"
    Public ReadOnly Property hob1 As String = "hob1"
    Public ReadOnly Property ns1 As String = "ns1"

    ' DebrisLoadModule.4
    Public ReadOnly Property getA As String = "getA"
    Public ReadOnly Property getA10 As String = "getA10"
    Public ReadOnly Property getC01 As String = "getC01"
    Public ReadOnly Property getC4 As String = "getC4"
    Public ReadOnly Property getC4_G As String = "getC4_G"
    Public ReadOnly Property getC5_Vslr As String = "getC5_Vslr"
    Public ReadOnly Property getD4 As String = "getD4"
    Public ReadOnly Property getG As String = "getG"
    Public ReadOnly Property getG1 As String = "getG1"
    Public ReadOnly Property getV_f As String = "getV_f"

    ' RedesignHelpers
    Public ReadOnly Property Vn As String = "Vn"

    ' FRM_StructuralMaterials.2 (the tables read by GetWords)
    Public ReadOnly Property Titels As String = "Titels"
    Public ReadOnly Property HeaderTitels As String = "HeaderTitels"

    ' ShearDesign.2 (the table read by ZEA.Formation.Langify)
    Public ReadOnly Property HN As String = "HN"

    ' WallDesign.13 (letters that build a message; Ν and Μ are declared in WallDesign itself)
    Public ReadOnly Property Ζ As String = "Ζ"
    Public ReadOnly Property Α As String = "Α"
    Public ReadOnly Property Ρ As String = "Ρ"
    Public ReadOnly Property Ι As String = "Ι"
    Public ReadOnly Property Γ As String = "Γ"
    Public ReadOnly Property Ε As String = "Ε"
    Public ReadOnly Property Ο As String = "Ο"
    Public ReadOnly Property Σ As String = "Σ"
    Public ReadOnly Property Τ As String = "Τ"
    Public ReadOnly Property Χ As String = "Χ"
    Public ReadOnly Property Ω As String = "Ω"
    Public ReadOnly Property λ As String = "λ"
    Public ReadOnly Property υ As String = "υ"
    Public ReadOnly Property φ As String = "φ"
    Public ReadOnly Property _REMARK As String = "_REMARK"

    ' FootingLoadFactors.4
    Public ReadOnly Property _CASterisk As String = "_CASterisk"
    Public ReadOnly Property _CAllLoads As String = "_CAllLoads"
    Public ReadOnly Property _CAtLeast1SurchargeLoad As String = "_CAtLeast1SurchargeLoad"
    Public ReadOnly Property _CAtLoadCaseCombination As String = "_CAtLoadCaseCombination"
    Public ReadOnly Property _CAtLoadCaseCombinationNo As String = "_CAtLoadCaseCombinationNo"
    Public ReadOnly Property _CCaseTheLoadCaseIs As String = "_CCaseTheLoadCaseIs"
    Public ReadOnly Property _CDue1ToOnlyInFavorOfStabilitySurchargeLoad As String = "_CDue1ToOnlyInFavorOfStabilitySurchargeLoad"
    Public ReadOnly Property _CDue1ToPositiveSurcharge As String = "_CDue1ToPositiveSurcharge"
    Public ReadOnly Property _CDueToApplyingNetUpliftBasePressure As String = "_CDueToApplyingNetUpliftBasePressure"
    Public ReadOnly Property _CDueToApplyingNetUpliftBasePressureAsterisk As String = "_CDueToApplyingNetUpliftBasePressureAsterisk"
    Public ReadOnly Property _CEmptyBrackets As String = "_CEmptyBrackets"
    Public ReadOnly Property _CEmptyParanthesis As String = "_CEmptyParanthesis"
    Public ReadOnly Property _CEquals As String = "_CEquals"
    Public ReadOnly Property _CIgnoredSurcharge As String = "_CIgnoredSurcharge"
    Public ReadOnly Property _CInitiallyAgainstInstabilitySurchargeLoad As String = "_CInitiallyAgainstInstabilitySurchargeLoad"
    Public ReadOnly Property _CInitiallyInFavorOfInstabilitySurchargeLoad As String = "_CInitiallyInFavorOfInstabilitySurchargeLoad"
    Public ReadOnly Property _CMustTakeIntoAccountTheFollowingLoadFactor As String = "_CMustTakeIntoAccountTheFollowingLoadFactor"
    Public ReadOnly Property _CNote As String = "_CNote"
    Public ReadOnly Property _CONotTakenIntoAccount As String = "_CONotTakenIntoAccount"
    Public ReadOnly Property _CSCLoadIsDefinedAs As String = "_CSCLoadIsDefinedAs"
    Public ReadOnly Property _CSoilClassicCaseWithForceType As String = "_CSoilClassicCaseWithForceType"
    Public ReadOnly Property _CSomethingWentWrong As String = "_CSomethingWentWrong"
    Public ReadOnly Property _CTakenSurcharge As String = "_CTakenSurcharge"
    Public ReadOnly Property _CTakingIntoAccountForceType As String = "_CTakingIntoAccountForceType"
    Public ReadOnly Property _CTheSurchargeSelectionHasBeenSetTo As String = "_CTheSurchargeSelectionHasBeenSetTo"
    Public ReadOnly Property _CThereAreOnlyAAvailableLoadCombinations As String = "_CThereAreOnlyAAvailableLoadCombinations"
    Public ReadOnly Property _CTherefore As String = "_CTherefore"
    Public ReadOnly Property _CThereforeProgramWillTakeIntoAccountOnlyOriginalDefinitios As String = "_CThereforeProgramWillTakeIntoAccountOnlyOriginalDefinitios"
    Public ReadOnly Property _CThusNoSurchargeIsTakenIntoAccount As String = "_CThusNoSurchargeIsTakenIntoAccount"
    Public ReadOnly Property _CWPrefix_ As String = "_CWPrefix_"
    Public ReadOnly Property _CWarning As String = "_CWarning"

    ' SoilPileModels
    Public ReadOnly Property fr_Close_Parenthesis As String = "fr_Close_Parenthesis"
    Public ReadOnly Property fr_Open_Parenthesis As String = "fr_Open_Parenthesis"
    Public ReadOnly Property fs_g As String = "fs_g"
    Public ReadOnly Property ft_Blow_Count_at_Elevation As String = "ft_Blow_Count_at_Elevation"
    Public ReadOnly Property ft_EL As String = "ft_EL"
    Public ReadOnly Property ft_Elevation As String = "ft_Elevation"
    Public ReadOnly Property ft_End_Bearing_Lowest_N10B As String = "ft_End_Bearing_Lowest_N10B"
    Public ReadOnly Property ft_ExceedesMaximum As String = "ft_ExceedesMaximum"
    Public ReadOnly Property ft_Layer As String = "ft_Layer"
    Public ReadOnly Property ft_Nc_Blows_Under_Layer As String = "ft_Nc_Blows_Under_Layer"
    Public ReadOnly Property ft_NqSPt As String = "ft_NqSPt"
    Public ReadOnly Property ft_PY_Qp As String = "ft_PY_Qp"
    Public ReadOnly Property ft_RequiresMinimum As String = "ft_RequiresMinimum"
    Public ReadOnly Property ft_SiN As String = "ft_SiN"
    Public ReadOnly Property ft_ToEstimate As String = "ft_ToEstimate"
    Public ReadOnly Property ft_UnitConvert As String = "ft_UnitConvert"
    Public ReadOnly Property ft_kips_Per_Square As String = "ft_kips_Per_Square"
    Public ReadOnly Property ft_per_s_ft As String = "ft_per_s_ft"

    ' SteelDesignChecks.33
    Public ReadOnly Property AASHTO_LRFD_6_10_8_2_2 As String = "AASHTO_LRFD_6_10_8_2_2"
    Public ReadOnly Property AASHTO_LRFD_6_10_8_2_2_1 As String = "AASHTO_LRFD_6_10_8_2_2_1"
    Public ReadOnly Property AASHTO_LRFD_6_10_8_2_2_2 As String = "AASHTO_LRFD_6_10_8_2_2_2"
    Public ReadOnly Property AASHTO_LRFD_6_10_8_2_2_5 As String = "AASHTO_LRFD_6_10_8_2_2_5"
    Public ReadOnly Property AASHTO_LRFD_6_10_8_2_2_6 As String = "AASHTO_LRFD_6_10_8_2_2_6"
    Public ReadOnly Property AASHTO_LRFD_6_10_8_2_2_7 As String = "AASHTO_LRFD_6_10_8_2_2_7"
    Public ReadOnly Property AASHTO_LRFD_Alfadw As String = "AASHTO_LRFD_Alfadw"
    Public ReadOnly Property AASHTO_LRFD_Article_Title As String = "AASHTO_LRFD_Article_Title"
    Public ReadOnly Property AASHTO_LRFD_Comma As String = "AASHTO_LRFD_Comma"
    Public ReadOnly Property AASHTO_LRFD_ETAbc As String = "AASHTO_LRFD_ETAbc"
    Public ReadOnly Property AASHTO_LRFD_MomentDesignType As String = "AASHTO_LRFD_MomentDesignType"
    Public ReadOnly Property AASHTO_LRFD_Slenderweb As String = "AASHTO_LRFD_Slenderweb"
    Public ReadOnly Property AASHTO_LRFD_fyrXSxx As String = "AASHTO_LRFD_fyrXSxx"
    Public ReadOnly Property Add_FootnoteAASHTO_AllowableWidth As String = "Add_FootnoteAASHTO_AllowableWidth"
    Public ReadOnly Property Add_FootnoteAASHTO_CategoryCase1 As String = "Add_FootnoteAASHTO_CategoryCase1"
    Public ReadOnly Property Add_FootnoteAASHTO_Dim As String = "Add_FootnoteAASHTO_Dim"
    Public ReadOnly Property Add_FootnoteAASHTO_Load As String = "Add_FootnoteAASHTO_Load"
    Public ReadOnly Property Add_FootnoteAASHTO_LoadWShape As String = "Add_FootnoteAASHTO_LoadWShape"
    Public ReadOnly Property Add_FootnoteAASHTO_Mnx As String = "Add_FootnoteAASHTO_Mnx"
    Public ReadOnly Property Add_FootnoteAASHTO_Nominal As String = "Add_FootnoteAASHTO_Nominal"
    Public ReadOnly Property Add_FootnoteAASHTO_NominalWidth As String = "Add_FootnoteAASHTO_NominalWidth"
    Public ReadOnly Property Nonslender06 As String = "Nonslender06"
    Public ReadOnly Property OCR_Lambdap As String = "OCR_Lambdap"
    Public ReadOnly Property OCR_Rc_Plastic As String = "OCR_Rc_Plastic"
    Public ReadOnly Property OCR_hbyW_Unequal As String = "OCR_hbyW_Unequal"
    Public ReadOnly Property OCR_hbyW_W As String = "OCR_hbyW_W"
    Public ReadOnly Property Rc01 As String = "Rc01"
    Public ReadOnly Property Text_multiply As String = "Text_multiply"

    ' SteelDesignChecks.53
    Public ReadOnly Property Apostrofos2Power As String = "Apostrofos2Power"
    Public ReadOnly Property AxialForceN As String = "AxialForceN"
    Public ReadOnly Property Cap61 As String = "Cap61"
    Public ReadOnly Property Cap62 As String = "Cap62"
    Public ReadOnly Property Cap73 As String = "Cap73"
    Public ReadOnly Property Cap74 As String = "Cap74"
    Public ReadOnly Property Cap75 As String = "Cap75"
    Public ReadOnly Property Cap89 As String = "Cap89"
    Public ReadOnly Property EC_iy As String = "EC_iy"
    Public ReadOnly Property Equal As String = "Equal"
    Public ReadOnly Property Fm_Equal As String = "Fm_Equal"
    Public ReadOnly Property Fm_PowerTo As String = "Fm_PowerTo"
    Public ReadOnly Property LCr As String = "LCr"
    Public ReadOnly Property PCW012 As String = "PCW012"
    Public ReadOnly Property RootSquare As String = "RootSquare"
    Public ReadOnly Property Subscriptx As String = "Subscriptx"
    Public ReadOnly Property fAt2Power As String = "fAt2Power"
    Public ReadOnly Property flNext As String = "flNext"
    Public ReadOnly Property flPrevious As String = "flPrevious"
    Public ReadOnly Property fν As String = "fν"
    Public ReadOnly Property fνT As String = "fνT"
    Public ReadOnly Property fνY As String = "fνY"
    Public ReadOnly Property minus As String = "minus"
    Public ReadOnly Property onePar As String = "onePar"
    Public ReadOnly Property pBuckling_Curve As String = "pBuckling_Curve"
    Public ReadOnly Property pCap11 As String = "pCap11"
    Public ReadOnly Property pCap17 As String = "pCap17"
    Public ReadOnly Property pCap19 As String = "pCap19"
    Public ReadOnly Property pCap24 As String = "pCap24"
    Public ReadOnly Property pCap36 As String = "pCap36"
    Public ReadOnly Property pCap37 As String = "pCap37"
    Public ReadOnly Property pCap41 As String = "pCap41"
    Public ReadOnly Property pCap47 As String = "pCap47"
    Public ReadOnly Property pCap51 As String = "pCap51"
    Public ReadOnly Property pCap52 As String = "pCap52"
    Public ReadOnly Property pCap53 As String = "pCap53"
    Public ReadOnly Property pCap55 As String = "pCap55"
    Public ReadOnly Property pCap56 As String = "pCap56"
    Public ReadOnly Property pCap57 As String = "pCap57"
    Public ReadOnly Property pCap571 As String = "pCap571"
    Public ReadOnly Property pCap572 As String = "pCap572"
    Public ReadOnly Property pCap59 As String = "pCap59"
    Public ReadOnly Property pCap60 As String = "pCap60"
    Public ReadOnly Property pCap62 As String = "pCap62"
    Public ReadOnly Property pCap63 As String = "pCap63"
    Public ReadOnly Property pCap64 As String = "pCap64"
    Public ReadOnly Property pCap65 As String = "pCap65"
    Public ReadOnly Property pCap66 As String = "pCap66"
    Public ReadOnly Property pCap72 As String = "pCap72"
    Public ReadOnly Property pCap73 As String = "pCap73"
    Public ReadOnly Property pCap74 As String = "pCap74"
    Public ReadOnly Property pCap76 As String = "pCap76"
    Public ReadOnly Property pCap77 As String = "pCap77"
    Public ReadOnly Property pCap78 As String = "pCap78"
    Public ReadOnly Property pCap79 As String = "pCap79"
    Public ReadOnly Property pCap80 As String = "pCap80"
    Public ReadOnly Property pCap81 As String = "pCap81"
    Public ReadOnly Property pCap87 As String = "pCap87"
    Public ReadOnly Property pNext As String = "pNext"
    Public ReadOnly Property pStability As String = "pStability"
    Public ReadOnly Property scrT As String = "scrT"

    ' BuildingDamageAnalysis.6
    Public ReadOnly Property deprecatedBoundP As String = "deprecatedBoundP"
    Public ReadOnly Property deprecatedBoundPr As String = "deprecatedBoundPr"
    Public ReadOnly Property deprecatedBoundT As String = "deprecatedBoundT"
    Public ReadOnly Property deprecatedBoundTr As String = "deprecatedBoundTr"
    Public ReadOnly Property deprecatedDeltaM As String = "deprecatedDeltaM"
    Public ReadOnly Property deprecatedDeltaT As String = "deprecatedDeltaT"
    Public ReadOnly Property deprecatedDot As String = "deprecatedDot"
    Public ReadOnly Property deprecatedEmpty As String = "deprecatedEmpty"
    Public ReadOnly Property deprecatedGammaBar As String = "deprecatedGammaBar"
    Public ReadOnly Property deprecatedInchTimes2 As String = "deprecatedInchTimes2"
    Public ReadOnly Property deprecatedInchTimes4 As String = "deprecatedInchTimes4"
    Public ReadOnly Property deprecatedNoInch As String = "deprecatedNoInch"
    Public ReadOnly Property deprecatedPrefix As String = "deprecatedPrefix"
    Public ReadOnly Property deprecatedShape As String = "deprecatedShape"
    Public ReadOnly Property deprecatedSigma As String = "deprecatedSigma"
    Public ReadOnly Property deprecatedSufix As String = "deprecatedSufix"

    ' ReportModule.20
    Public ReadOnly Property TextMid_Load As String = "TextMid_Load"
    Public ReadOnly Property TextStart_Load As String = "TextStart_Load"
    Public ReadOnly Property m_CorrespondingResultantMoment As String = "m_CorrespondingResultantMoment"
    Public ReadOnly Property m_CorrespondingResultantStress As String = "m_CorrespondingResultantStress"
    Public ReadOnly Property m_MaximumStressPointLoads As String = "m_MaximumStressPointLoads"
    Public ReadOnly Property m_PileCapLateralModeledX As String = "m_PileCapLateralModeledX"
    Public ReadOnly Property m_PileCapLateralModeledXY As String = "m_PileCapLateralModeledXY"
    Public ReadOnly Property m_PileCapLateralNotModeled As String = "m_PileCapLateralNotModeled"
    Public ReadOnly Property m_PileCapLateralRigid As String = "m_PileCapLateralRigid"
    Public ReadOnly Property m_PileCapLoadLocation As String = "m_PileCapLoadLocation"
    Public ReadOnly Property m_PileCapLoading_Multiple As String = "m_PileCapLoading_Multiple"
    Public ReadOnly Property m_PileCapLoading_Single As String = "m_PileCapLoading_Single"
    Public ReadOnly Property m_PileCapVerticalModeledFirst As String = "m_PileCapVerticalModeledFirst"
    Public ReadOnly Property m_PileCapVerticalNonUniform As String = "m_PileCapVerticalNonUniform"
    Public ReadOnly Property m_PileCapVerticalRigid As String = "m_PileCapVerticalRigid"
    Public ReadOnly Property m_PileCapVerticalUniform As String = "m_PileCapVerticalUniform"
    Public ReadOnly Property m_PileCapWeightIgnored As String = "m_PileCapWeightIgnored"
    Public ReadOnly Property m_PolygonRequireIntegers As String = "m_PolygonRequireIntegers"

    ' WallStressCalculator.19
    Public ReadOnly Property strBottomLevel As String = "strBottomLevel"
    Public ReadOnly Property strDmblTab As String = "strDmblTab"
    Public ReadOnly Property strMXbbmblParen As String = "strMXbbmblParen"
    Public ReadOnly Property strSoilLayer As String = "strSoilLayer"
    Public ReadOnly Property strTopLevel As String = "strTopLevel"

    ' WarningChecks.4
    Public ReadOnly Property DPVH2 As String = "DPVH2"
    Public ReadOnly Property DPVH6 As String = "DPVH6"
    Public ReadOnly Property Serv12 As String = "Serv12"
    Public ReadOnly Property Serv32 As String = "Serv32"
    Public ReadOnly Property Serv33 As String = "Serv33"
    Public ReadOnly Property Serv37 As String = "Serv37"
    Public ReadOnly Property Tmax_1 As String = "Tmax_1"

    ' FemPileAnalysis.7
    Public ReadOnly Property st0041 As String = "st0041"
    Public ReadOnly Property st0042 As String = "st0042"
    Public ReadOnly Property st0044 As String = "st0044"
    Public ReadOnly Property st0047 As String = "st0047"
    Public ReadOnly Property st0094 As String = "st0094"
    Public ReadOnly Property st0099 As String = "st0099"
    Public ReadOnly Property st0104 As String = "st0104"
    Public ReadOnly Property st0115 As String = "st0115"
    Public ReadOnly Property st0117 As String = "st0117"
    Public ReadOnly Property st0118 As String = "st0118"
    Public ReadOnly Property StrUMAX As String = "StrUMAX"
    Public ReadOnly Property zu0016 As String = "zu0016"
    Public ReadOnly Property XML_ATT_ID As String = "XML_ATT_ID"

    ' ExcavationHelpers
    Public ReadOnly Property ErrorAnalysis As String = "ErrorAnalysis"
    Public ReadOnly Property ErrorMsg As String = "ErrorMsg"
    Public ReadOnly Property MsgWindowTitleStrutsOptimization As String = "MsgWindowTitleStrutsOptimization"
    Public ReadOnly Property MsgWindowTitleWalersOptimization As String = "MsgWindowTitleWalersOptimization"
    Public ReadOnly Property RecallN As String = "RecallN"

    ' CostReports.13 (read as it stands)
    Public ReadOnly Property RM_General_Time_Cost_Analysis_Error_in_Auto_Schedulling As String = "RM_General_Time_Cost_Analysis_Error_in_Auto_Schedulling"

    ' SoilSpringSetup.17
    Public ReadOnly Property vvmax As String = "vvmax"

    ' SteelDesignChecks.49
    Public ReadOnly Property Mcrd As String = "Mcrd"
    Public ReadOnly Property npl_Rd As String = "npl_Rd"

    ' WalerAnalysis.12
    Public ReadOnly Property PDC_BLANK_STRING As String = "PDC_BLANK_STRING"
    Public ReadOnly Property RL0105 As String = "RL0105"
    Public ReadOnly Property RL0106 As String = "RL0106"
    Public ReadOnly Property SH5 As String = "SH5"

    ' FRM_MAIN.23 (a tab's caption)
    Public ReadOnly Property _ThisCap_Frame3D As String = "_ThisCap_Frame3D"
    Public ReadOnly Property _ThisCap_Plan As String = "_ThisCap_Plan"

    ' SoilData.4
    Public ReadOnly Property MH10 As String = "MH10"
    Public ReadOnly Property MH20 As String = "MH20"

    ' SlopeStability.5
    Public ReadOnly Property SAP_SPACE As String = "SAP_SPACE"
    Public ReadOnly Property STR_DL_AXITA_plane As String = "STR_DL_AXITA_plane"
    Public ReadOnly Property STR_DL_DEGREE As String = "STR_DL_DEGREE"
    Public ReadOnly Property STR_DL_DUALCHECK_W_Plane As String = "STR_DL_DUALCHECK_W_Plane"
    Public ReadOnly Property STR_DL_EQUALTOSP As String = "STR_DL_EQUALTOSP"
    Public ReadOnly Property STR_DL_FOLDER As String = "STR_DL_FOLDER"
    Public ReadOnly Property STR_DL_STEEL_W_Plane As String = "STR_DL_STEEL_W_Plane"

    ' SlopeStability.6 (fb is declared in SlopeStability itself)
    Public ReadOnly Property cAformat As String = "cAformat"
    Public ReadOnly Property cAformat_brief As String = "cAformat_brief"
    Public ReadOnly Property cAng45 As String = "cAng45"
    Public ReadOnly Property cAngleDegSym As String = "cAngleDegSym"
    Public ReadOnly Property cAngleSym As String = "cAngleSym"
    Public ReadOnly Property cComma As String = "cComma"
    Public ReadOnly Property cEleAreaAsMin As String = "cEleAreaAsMin"
    Public ReadOnly Property cEqual As String = "cEqual"
    Public ReadOnly Property cFrom As String = "cFrom"
    Public ReadOnly Property cLength As String = "cLength"
    Public ReadOnly Property cLineBreak As String = "cLineBreak"
    Public ReadOnly Property cNumTiny As String = "cNumTiny"
    Public ReadOnly Property cPersent As String = "cPersent"
    Public ReadOnly Property cSection As String = "cSection"
    Public ReadOnly Property cSlave As String = "cSlave"
    Public ReadOnly Property cTiebackFormat As String = "cTiebackFormat"
    Public ReadOnly Property cTiebackFormat_brief As String = "cTiebackFormat_brief"
    Public ReadOnly Property scolon As String = "scolon"

    ' single names of other files
    Public ReadOnly Property ALF As String = "ALF"
    Public ReadOnly Property cDown_Drag_Load_at As String = "cDown_Drag_Load_at"
    Public ReadOnly Property eng0120 As String = "eng0120"
    ' FRM_Main.13 (window titles and messages)
    Public ReadOnly Property ara0098 As String = "ara0098"
    Public ReadOnly Property ara0099 As String = "ara0099"
    Public ReadOnly Property ara0100 As String = "ara0100"
    Public ReadOnly Property eng0022 As String = "eng0022"
    Public ReadOnly Property eng0091 As String = "eng0091"
    Public ReadOnly Property eng0095 As String = "eng0095"
    Public ReadOnly Property eng0096 As String = "eng0096"
    Public ReadOnly Property eng0098 As String = "eng0098"
    Public ReadOnly Property eng0099 As String = "eng0099"
    Public ReadOnly Property eng0100 As String = "eng0100"
    Public ReadOnly Property eng0180 As String = "eng0180"
    Public ReadOnly Property eng0182 As String = "eng0182"
    Public ReadOnly Property eng0183 As String = "eng0183"
    Public ReadOnly Property eng0185 As String = "eng0185"
    Public ReadOnly Property eng0186 As String = "eng0186"
    Public ReadOnly Property eng0187 As String = "eng0187"
    Public ReadOnly Property eng0220 As String = "eng0220"
    Public ReadOnly Property eng0380 As String = "eng0380"
    Public ReadOnly Property eng0489 As String = "eng0489"
    Public ReadOnly Property eng0490 As String = "eng0490"
    Public ReadOnly Property eng0492 As String = "eng0492"
    Public ReadOnly Property eng0645 As String = "eng0645"
    Public ReadOnly Property FS_Line_Mark As String = "FS_Line_Mark"
    Public ReadOnly Property GLOBALVARIABLE42Button9 As String = "GLOBALVARIABLE42Button9"
    Public ReadOnly Property GLOBALVARIABLEDR3 As String = "GLOBALVARIABLEDR3"
    Public ReadOnly Property HoopCheck_ComputeHoop As String = "HoopCheck_ComputeHoop"
    Public ReadOnly Property HoopCheck_MaxLdc As String = "HoopCheck_MaxLdc"
    Public ReadOnly Property iPan As String = "iPan"
    Public ReadOnly Property iPedestals As String = "iPedestals"
    Public ReadOnly Property iTheHeight As String = "iTheHeight"
    Public ReadOnly Property LNG_LineLoad As String = "LNG_LineLoad"
    Public ReadOnly Property LNG_SurfaceLoad As String = "LNG_SurfaceLoad"
    Public ReadOnly Property m115 As String = "m115"
    Public ReadOnly Property m51 As String = "m51"
    Public ReadOnly Property MSG188 As String = "MSG188"
    Public ReadOnly Property Netgiatritrenphamvidam As String = "Netgiatritrenphamvidam"
    Public ReadOnly Property Netgiatritronglonhon As String = "Netgiatritronglonhon"
    Public ReadOnly Property programName As String = "programName"
    Public ReadOnly Property SupportTag As String = "SupportTag"
    Public ReadOnly Property txtIDcur As String = "txtIDcur"
    Public ReadOnly Property txtRightWall As String = "txtRightWall"
    Public ReadOnly Property txt_ATT As String = "txt_ATT"
    Public ReadOnly Property UNIT_OF_MOMENT As String = "UNIT_OF_MOMENT"
    Public ReadOnly Property X_Axis_subscript As String = "X_Axis_subscript"
    Public ReadOnly Property Y_Axis_subscript As String = "Y_Axis_subscript"
    ' FRM_Main.21, FRM_SeismicNew.2
    Public ReadOnly Property GLOBALVARIABLE43CommandButton9 As String = "GLOBALVARIABLE43CommandButton9"
    Public ReadOnly Property GLOBALVARIABLE44MsgBox5 As String = "GLOBALVARIABLE44MsgBox5"
    Public ReadOnly Property GLOBALVARIABLES7HELP As String = "GLOBALVARIABLES7HELP"
    Public ReadOnly Property m138 As String = "m138"
    Public ReadOnly Property m139 As String = "m139"
    ' SoilData.17 (a message box's caption)
    Public ReadOnly Property sMsgBoxCaption As String = "sMsgBoxCaption"

    ' CostReports.13 (read by .Text)
    Public ReadOnly RM_Error As New HiddenStringTable("RM_Error")
    Public ReadOnly RM_General_GeneratingInputCSV As New HiddenStringTable("RM_General_GeneratingInputCSV")
    Public ReadOnly RM_General_PerformingTimeCostGeneralAutoSchedulingLabel As New HiddenStringTable("RM_General_PerformingTimeCostGeneralAutoSchedulingLabel")
    Public ReadOnly RM_General_PerformingWallCostCalculationLabel As New HiddenStringTable("RM_General_PerformingWallCostCalculationLabel")
    Public ReadOnly RM_General_UsingExcel As New HiddenStringTable("RM_General_UsingExcel")
    Public ReadOnly RM_Warning As New HiddenStringTable("RM_Warning")

    ' look-ups by id: Mynames (SegmentalJointTools.8), asws (BoreholeImport.15), phs (FRM_Coordinates),
    ' ReportText (PileAnalysisModule4.39), Npa (RedesignHelpers)
    Public Function Mynames(id As Integer) As String
        Return "Mynames" & id
    End Function

    Public Function asws(id As Integer) As String
        Return "asws" & id
    End Function

    Public Function phs(id As Integer) As String
        Return "phs" & id
    End Function

    Public Function ReportText(id As Integer) As String
        Return "ReportText" & id
    End Function

    Public Function Npa(id As Integer) As String
        Return "Npa" & id
    End Function

    ' CalculationModule.4: GetCaption("EPC") reads "GetCaptionEPC" (a look-up by its key)
    Public Function GetCaption(key As String) As String
        Return "GetCaption" & key
    End Function

    ' FRM_StructuralMaterials.2: GetWords(Titels, 127) reads "Titels127"
    Public Function GetWords(table As String, id As Integer) As String
        Return table & id
    End Function

End Module

' SteelDesignChecks.62
Public Class ConutryConstant
    Public Shared ReadOnly Property CV_00_11 As String = "CV_00_11"
    Public Shared ReadOnly Property CV_01_47 As String = "CV_01_47"
    Public Shared ReadOnly Property CV_06_05_Epsilon As String = "CV_06_05_Epsilon"
    Public Shared ReadOnly Property CV_07_19 As String = "CV_07_19"
    Public Shared ReadOnly Property CV_07_29 As String = "CV_07_29"
    Public Shared ReadOnly Property CV_07_31 As String = "CV_07_31"
    Public Shared ReadOnly Property CV_07_48 As String = "CV_07_48"
    Public Shared ReadOnly Property CV_08_02 As String = "CV_08_02"
    Public Shared ReadOnly Property CV_08_03 As String = "CV_08_03"
    Public Shared ReadOnly Property CV_08_12 As String = "CV_08_12"
    Public Shared ReadOnly Property CV_08_23 As String = "CV_08_23"
    Public Shared ReadOnly Property CV_08_29 As String = "CV_08_29"
    Public Shared ReadOnly Property CV_08_34 As String = "CV_08_34"
    Public Shared ReadOnly Property CV_08_40 As String = "CV_08_40"
    Public Shared ReadOnly Property CV_08_41 As String = "CV_08_41"
    Public Shared ReadOnly Property CV_08_42 As String = "CV_08_42"
    Public Shared ReadOnly Property CV_08_67 As String = "CV_08_67"
    Public Shared ReadOnly Property CV_08_84 As String = "CV_08_84"
    Public Shared ReadOnly Property CV_09_10 As String = "CV_09_10"
    Public Shared ReadOnly Property CV_09_19 As String = "CV_09_19"
    Public Shared ReadOnly Property CV_09_3 As String = "CV_09_3"
    Public Shared ReadOnly Property CV_09_8 As String = "CV_09_8"
    Public Shared ReadOnly Property CV_10_23 As String = "CV_10_23"
    Public Shared ReadOnly Property CV_11_78 As String = "CV_11_78"
    Public Shared ReadOnly Property CV_12_56 As String = "CV_12_56"
    Public Shared ReadOnly Property CV_12_75 As String = "CV_12_75"
    Public Shared ReadOnly Property CV_16_58 As String = "CV_16_58"
    Public Shared ReadOnly Property CV_16_84 As String = "CV_16_84"
    Public Shared ReadOnly Property CV_16_98 As String = "CV_16_98"
    Public Shared ReadOnly Property CV_16_99 As String = "CV_16_99"
    Public Shared ReadOnly Property CV_17_00 As String = "CV_17_00"
    Public Shared ReadOnly Property CV_17_01 As String = "CV_17_01"
    Public Shared ReadOnly Property CV_17_35 As String = "CV_17_35"
    Public Shared ReadOnly Property CV_19_05_Eps_S235_S275 As String = "CV_19_05_Eps_S235_S275"
    Public Shared ReadOnly Property CV_19_06_Eps_S255 As String = "CV_19_06_Eps_S255"
    Public Shared ReadOnly Property CV_20_06_Eps_355_S460 As String = "CV_20_06_Eps_355_S460"
    Public Shared ReadOnly Property CV_20_07_Eps_415 As String = "CV_20_07_Eps_415"
    Public Shared ReadOnly Property CV_21_37 As String = "CV_21_37"
    Public Shared ReadOnly Property CV_21_38 As String = "CV_21_38"
    Public Shared ReadOnly Property Str_Square_root As String = "Str_Square_root"
End Class

' EarthPressure.2.2, EarthPressure.31 (labels; the codes qc.Code... that EarthPressure.2.2 and .3.2 match against input are not text: they close the class)
Public Class qc
    Public Shared ReadOnly Property Angulo As String = "Angulo"
    Public Shared ReadOnly Property Code As String = "Code"
    Public Shared ReadOnly Property Description As String = "Description"
    Public Shared ReadOnly Property DescriptionBoreHole As String = "DescriptionBoreHole"
    Public Shared ReadOnly Property DescriptionCPT As String = "DescriptionCPT"
    Public Shared ReadOnly Property DescriptionDMT As String = "DescriptionDMT"
    Public Shared ReadOnly Property DescriptionOther As String = "DescriptionOther"
    Public Shared ReadOnly Property DescriptionPresuremeter As String = "DescriptionPresuremeter"
    Public Shared ReadOnly Property DescriptionSPT As String = "DescriptionSPT"
    Public Shared ReadOnly Property DescriptionVane As String = "DescriptionVane"
    Public Shared ReadOnly Property Despl As String = "Despl"
    Public Shared ReadOnly Property FR As String = "FR"
    Public Shared ReadOnly Property Id As String = "Id"
    Public Shared ReadOnly Property pkN As String = "pkN"
    Public Shared ReadOnly Property pth As String = "pth"
    Public Shared ReadOnly Property Su As String = "Su"
    ' Not text: the codes of an exploration type (EarthPressure.2.2) and of a soil class (EarthPressure.3.2) that
    ' their readers match against the upper-cased, trimmed code read in (code.Trim().ToUpper()); each is its name
    ' after "Code", upper-cased, so a code written from this list is read back as the same type or class.
    Public Const CodeBoreHole As String = "BOREHOLE"
    Public Const CodeSPT As String = "SPT"
    Public Const CodeCPT As String = "CPT"
    Public Const CodeVane As String = "VANE"
    Public Const CodeDMT As String = "DMT"
    Public Const CodePresuremeter As String = "PRESUREMETER"
    Public Const CodeOther As String = "OTHER"
    Public Const CodeGW As String = "GW"
    Public Const CodeGP As String = "GP"
    Public Const CodeGM As String = "GM"
    Public Const CodeGC As String = "GC"
    Public Const CodeSW As String = "SW"
    Public Const CodeSP As String = "SP"
    Public Const CodeSM As String = "SM"
    Public Const CodeSC As String = "SC"
    Public Const CodeCL As String = "CL"
    Public Const CodeCH As String = "CH"
    Public Const CodeOL As String = "OL"
    Public Const CodeOH As String = "OH"
    Public Const CodeML As String = "ML"
    Public Const CodeMH As String = "MH"
    Public Const CodePT As String = "PT"
    Public Const CodeLIMO As String = "LIMO"
    Public Const CodeGRAVA_LIMOSA As String = "GRAVA_LIMOSA"
    Public Const CodeGRAVA_ARCILLOSA As String = "GRAVA_ARCILLOSA"
    Public Const CodeARENA_LIMOSA As String = "ARENA_LIMOSA"
    Public Const CodeARENA_ARCILLOSA As String = "ARENA_ARCILLOSA"
    Public Const CodeLIMO_ARENOSO As String = "LIMO_ARENOSO"
    Public Const CodeLIMO_ARCILLOSO As String = "LIMO_ARCILLOSO"
    Public Const CodeARCILLA_LIMOSA As String = "ARCILLA_LIMOSA"
    Public Const CodeARCILLA_ARENOSA As String = "ARCILLA_ARENOSA"
    Public Const CodeROCA As String = "ROCA"
    Public Const CodeROCA_DURA As String = "ROCA_DURA"
    Public Const CodeROCA_MEDIA As String = "ROCA_MEDIA"
    Public Const CodeROCA_DURA_METEORIZADA As String = "ROCA_DURA_METEORIZADA"
    Public Const CodeROCA_CON_HUECOS As String = "ROCA_CON_HUECOS"
    Public Const CodeMATERIAL_DESECHO As String = "MATERIAL_DESECHO"
    Public Const CodeMATERIAL_ARTIFICIAL As String = "MATERIAL_ARTIFICIAL"
    Public Const CodeSUELOS_U_OTROS_CON_CARACTERISTICAS_ESPECIALES As String = "SUELOS_U_OTROS_CON_CARACTERISTICAS_ESPECIALES"
End Class

' WarningChecks.7
Public Class TextOf
    Public Shared ReadOnly Property At As String = "At"
    Public Shared ReadOnly Property AtHeel As String = "AtHeel"
    Public Shared ReadOnly Property AtToe As String = "AtToe"
    Public Shared ReadOnly Property BasalStabilityFosIsLessThanSufficient As String = "BasalStabilityFosIsLessThanSufficient"
    Public Shared ReadOnly Property CircularArcMethod As String = "CircularArcMethod"
    Public Shared ReadOnly Property Column As String = "Column"
    Public Shared ReadOnly Property Conventional As String = "Conventional"
    Public Shared ReadOnly Property DimensionIsGreaterThanMaximum As String = "DimensionIsGreaterThanMaximum"
    Public Shared ReadOnly Property DimensionIsSmallerThanMinimumDimension As String = "DimensionIsSmallerThanMinimumDimension"
    Public Shared ReadOnly Property DimensionsIsSmallerThanMinimum As String = "DimensionsIsSmallerThanMinimum"
    Public Shared ReadOnly Property Girder As String = "Girder"
    Public Shared ReadOnly Property MinimumFoSForBasalStabilityIsNotSatisfied As String = "MinimumFoSForBasalStabilityIsNotSatisfied"
    Public Shared ReadOnly Property ModifiedHand As String = "ModifiedHand"
    Public Shared ReadOnly Property ModifiedHandElementMethod As String = "ModifiedHandElementMethod"
End Class

' WaveAnalysisModule.8
Public Class RH
    Public Shared ReadOnly Property txt_eq_equal As String = "txt_eq_equal"
    Public Shared ReadOnly Property txt_unit_m As String = "txt_unit_m"
End Class

' SoilSpringSetup.76
Public Class asb
    Public Shared ReadOnly Property d_Le As String = "d_Le"
    Public Shared ReadOnly Property g_doesNotExist As String = "g_doesNotExist"
    Public Shared ReadOnly Property p_Criteria As String = "p_Criteria"
    Public Shared ReadOnly Property p_Dep_from_wallToe As String = "p_Dep_from_wallToe"
    Public Shared ReadOnly Property p_EL As String = "p_EL"
    Public Shared ReadOnly Property p_Elevation_Of_Toe As String = "p_Elevation_Of_Toe"
    Public Shared ReadOnly Property p_Elevation_Wall As String = "p_Elevation_Wall"
    Public Shared ReadOnly Property p_ELOf As String = "p_ELOf"
    Public Shared ReadOnly Property p_MinFooting As String = "p_MinFooting"
    Public Shared ReadOnly Property p_Moment_About As String = "p_Moment_About"
    Public Shared ReadOnly Property p_StFS As String = "p_StFS"
    Public Shared ReadOnly Property p_Sum_For_Active_Force As String = "p_Sum_For_Active_Force"
    Public Shared ReadOnly Property p_Sum_for_Passive_Force As String = "p_Sum_for_Passive_Force"
    Public Shared ReadOnly Property pnAboveOfReinforcing As String = "pnAboveOfReinforcing"
    Public Shared ReadOnly Property pPassiveThickness As String = "pPassiveThickness"
    Public Shared ReadOnly Property ps_FS As String = "ps_FS"
    Public Shared ReadOnly Property pSummationForce As String = "pSummationForce"
    Public Shared ReadOnly Property pSummationForce_Horizontal As String = "pSummationForce_Horizontal"
    Public Shared ReadOnly Property pSummationForce_Vertical As String = "pSummationForce_Vertical"
    Public Shared ReadOnly Property pu_Di As String = "pu_Di"
    Public Shared ReadOnly Property pu_Oo As String = "pu_Oo"
    Public Shared ReadOnly Property pw_1pw_1 As String = "pw_1pw_1"
    Public Shared ReadOnly Property T_Wall As String = "T_Wall"
End Class

' SoilSpringSetup.45
Public Class ePar
    Public Shared ReadOnly Property VerticalStress As String = "VerticalStress"
    Public Shared ReadOnly Property VerticalStressInc As String = "VerticalStressInc"
    Public Shared ReadOnly Property VerticalStressIni As String = "VerticalStressIni"
End Class

' BeamDrawing.5
Public Class wz
    Public Shared ReadOnly Property afd As String = "afd"
    Public Shared ReadOnly Property awy As String = "awy"
    Public Shared ReadOnly Property ch As String = "ch"
    Public Shared ReadOnly Property ci As String = "ci"
    Public Shared ReadOnly Property cj As String = "cj"
    Public Shared ReadOnly Property cp As String = "cp"
    Public Shared ReadOnly Property dl As String = "dl"
    Public Shared ReadOnly Property eg As String = "eg"
    Public Shared ReadOnly Property eo As String = "eo"
    Public Shared ReadOnly Property fa As String = "fa"
    Public Shared ReadOnly Property fb As String = "fb"
End Class

' FRM_SoilCodeSummary
Public Class Win
    Public Shared ReadOnly Property Langstr1 As String = "Langstr1"
End Class

' FootingDesignForm.4
Public Class mytext
    Public Shared ReadOnly Property t_CopiedNotrecognised As String = "t_CopiedNotrecognised"
    Public Shared ReadOnly Property t_SelectRowsToBeRemoved As String = "t_SelectRowsToBeRemoved"
End Class

' PileAnalysisModule4.37
Public Class ReporterStrings
    Public Shared ReadOnly Property rpt198 As String = "rpt198"
    Public Shared ReadOnly Property rpt199 As String = "rpt199"
End Class

' AlignmentModule.13
Public Class msolbmridt
    Public Class Info
        Public Shared ReadOnly Property Message0 As String = "Message0"
    End Class
End Class

' FootingLoadFactors.4
Public Class LogMessage
    Public Shared ReadOnly Property NotDefined As String = "NotDefined"
End Class

' SegmentalJointTools.8
Public Class ModelResults
    Public Shared Function Antet(id As Integer) As String
        Return "Antet" & id
    End Function
End Class

' ShearDesign.2
Public Class ZEA
    Public Class Formation
        Public Shared Function Langify(table As String, id As Integer) As String
            Return table & id
        End Function
    End Class
End Class

Public Class LNG
    Public Shared Function Get_Laced_Member_Str(id As Integer) As String
        Return "Get_Laced_Member_Str" & id
    End Function
End Class

' Declared in SteelDesignChecks.BeamChecker as Message (SteelDesignChecks.8), where a global name
' would hide the WinForms Message type from every file.
Public Class MessageStringTable
    Public ReadOnly Property Allowable_Compression_Strength As String = "Allowable_Compression_Strength"
    Public ReadOnly Property Allowable_Moment As String = "Allowable_Moment"
    Public ReadOnly Property Allowable_Moment_Major As String = "Allowable_Moment_Major"
    Public ReadOnly Property Allowable_Tension_Strength As String = "Allowable_Tension_Strength"
    Public ReadOnly Property BEAM_FAILS_IN_COMBINED_AXIAL_BENDING As String = "BEAM_FAILS_IN_COMBINED_AXIAL_BENDING"
    Public ReadOnly Property BEAM_PASSES_IN_COMBINED_AXIAL_BENDING As String = "BEAM_PASSES_IN_COMBINED_AXIAL_BENDING"
    Public ReadOnly Property Buckling_Flange_is_compact_section As String = "Buckling_Flange_is_compact_section"
    Public ReadOnly Property Buckling_Flange_is_non_compact_section As String = "Buckling_Flange_is_non_compact_section"
    Public ReadOnly Property Buckling_Flange_is_slender_section As String = "Buckling_Flange_is_slender_section"
    Public ReadOnly Property CALCULATION_Mrx As String = "CALCULATION_Mrx"
    Public ReadOnly Property CALCULATION_Mry As String = "CALCULATION_Mry"
    Public ReadOnly Property CALCULATION_Pr As String = "CALCULATION_Pr"
    Public ReadOnly Property CALCULATION_Pr_WHEN_PR_LESS_THAN_0_2_Pc As String = "CALCULATION_Pr_WHEN_PR_LESS_THAN_0_2_Pc"
    Public ReadOnly Property CIRCULAR_HOLLOW_SECTION As String = "CIRCULAR_HOLLOW_SECTION"
    Public ReadOnly Property CM As String = "CM"
    Public ReadOnly Property CompressionCheck As String = "CompressionCheck"
    Public ReadOnly Property CompressionCheckForFlexural As String = "CompressionCheckForFlexural"
    Public ReadOnly Property Eq As String = "Eq"
    Public ReadOnly Property Flange_is_compact_section As String = "Flange_is_compact_section"
    Public ReadOnly Property Flange_is_non_compact_section As String = "Flange_is_non_compact_section"
    Public ReadOnly Property Flange_is_slender_section As String = "Flange_is_slender_section"
    Public ReadOnly Property KgCm As String = "KgCm"
    Public ReadOnly Property L_X_PARAMETER As String = "L_X_PARAMETER"
    Public ReadOnly Property L_Y_PARAMETER As String = "L_Y_PARAMETER"
    Public ReadOnly Property LLB As String = "LLB"
    Public ReadOnly Property LRFDOverAllowableRatio As String = "LRFDOverAllowableRatio"
    Public ReadOnly Property LTB As String = "LTB"
    Public ReadOnly Property MomentXCheck As String = "MomentXCheck"
    Public ReadOnly Property Pound As String = "Pound"
    Public ReadOnly Property PROPERTIES_OF As String = "PROPERTIES_OF"
    Public ReadOnly Property TorsionalFlexuralBuckling As String = "TorsionalFlexuralBuckling"
    Public ReadOnly Property TUBE_SECTION As String = "TUBE_SECTION"
    Public ReadOnly Property USER_DEFINED As String = "USER_DEFINED"
    Public ReadOnly Property VERIFICATION_OF_COMBINED_LOADING_STRENGTH As String = "VERIFICATION_OF_COMBINED_LOADING_STRENGTH"
    Public ReadOnly Property Web_is_compact_section As String = "Web_is_compact_section"
    Public ReadOnly Property Web_is_non_compact_section As String = "Web_is_non_compact_section"
    Public ReadOnly Property Web_is_slender_section As String = "Web_is_slender_section"
    Public ReadOnly Property With_Alpha_Reduction_Factor As String = "With_Alpha_Reduction_Factor"
    Public ReadOnly Property WT_SECTION As String = "WT_SECTION"
End Class

' Declared in SteelDesignChecks.BeamChecker as nn (SteelDesignChecks.101); other files loop over an nn.
Public Class NnStringTable
    Public ReadOnly Property OpEqual As String = "OpEqual"
    Public ReadOnly Property OpIntervalCross As String = "OpIntervalCross"
    Public ReadOnly Property OpIntervalSlash As String = "OpIntervalSlash"
    Public ReadOnly Property OpSubtract As String = "OpSubtract"
    Public ReadOnly Property qi As String = "qi"
    Public ReadOnly Property QQ_Math_OmegaLT As String = "QQ_Math_OmegaLT"
    Public ReadOnly Property QQ_Rem_Flange As String = "QQ_Rem_Flange"
    Public ReadOnly Property QQ_Rem_fy As String = "QQ_Rem_fy"
    Public ReadOnly Property QQ_Rem_IY As String = "QQ_Rem_IY"
    Public ReadOnly Property QQ_Rem_PZEqual1dot5 As String = "QQ_Rem_PZEqual1dot5"
    Public ReadOnly Property QQ_Rem_Sy As String = "QQ_Rem_Sy"
    Public ReadOnly Property QQ_Rem_Web As String = "QQ_Rem_Web"
    Public ReadOnly Property QQ_Rem_Wy As String = "QQ_Rem_Wy"
    Public ReadOnly Property QQ_Rem_Wz As String = "QQ_Rem_Wz"
    Public ReadOnly Property QQCR_Rem_Cut As String = "QQCR_Rem_Cut"
    Public ReadOnly Property QQCR_Rem_Flange As String = "QQCR_Rem_Flange"
    Public ReadOnly Property QQCR_Rem_fraction As String = "QQCR_Rem_fraction"
    Public ReadOnly Property QQCR_Rem_gamma As String = "QQCR_Rem_gamma"
    Public ReadOnly Property QQCR_Rem_MCRITRef2 As String = "QQCR_Rem_MCRITRef2"
    Public ReadOnly Property QQCR_Rem_Md As String = "QQCR_Rem_Md"
    Public ReadOnly Property QQCR_Rem_mxgr60 As String = "QQCR_Rem_mxgr60"
    Public ReadOnly Property QQCR_Rem_mxls60 As String = "QQCR_Rem_mxls60"
    Public ReadOnly Property QQCR_Rem_noCutForTorsionalBucklin As String = "QQCR_Rem_noCutForTorsionalBucklin"
    Public ReadOnly Property QQCR_Rem_NotRollingCrossSection As String = "QQCR_Rem_NotRollingCrossSection"
    Public ReadOnly Property QQCR_Rem_OkForCut As String = "QQCR_Rem_OkForCut"
    Public ReadOnly Property QQCR_Rem_Over As String = "QQCR_Rem_Over"
    Public ReadOnly Property QQCR_Rem_OverWithGamma As String = "QQCR_Rem_OverWithGamma"
    Public ReadOnly Property QQCR_Rem_OverWithGamma_c As String = "QQCR_Rem_OverWithGamma_c"
    Public ReadOnly Property QQCR_Rem_Ref1 As String = "QQCR_Rem_Ref1"
    Public ReadOnly Property QQCR_Rem_Ref2 As String = "QQCR_Rem_Ref2"
    Public ReadOnly Property QQCR_Rem_Sqrt As String = "QQCR_Rem_Sqrt"
    Public ReadOnly Property QQCR_Rem_Unbracedlen As String = "QQCR_Rem_Unbracedlen"
    Public ReadOnly Property QQCR_Rem_Web As String = "QQCR_Rem_Web"
    Public ReadOnly Property QQCR_Rem_Wy As String = "QQCR_Rem_Wy"
    Public ReadOnly Property QQCR_Rem_Wz As String = "QQCR_Rem_Wz"
End Class

' Declared in SeismicCalculations.EquilibriumSolver as ip (SeismicCalculations.4); other files loop over an ip.
Public Class IpStringTable
    Public ReadOnly Property _degree As String = "_degree"
    Public ReadOnly Property _m As String = "_m"
    Public ReadOnly Property _m2 As String = "_m2"
    Public ReadOnly Property _m2_ As String = "_m2_"
End Class

' Declared in WalerAnalysis.Waler as pl (WalerAnalysis.23); other files loop over a pl.
Public Class PlStringTable
    Public ReadOnly Property pm As String = "pm"
    Public ReadOnly Property pn As String = "pn"
End Class

' WallStressCalculator.33: cf.p(0) reads "cf_p0"
Public Class cf
    Public Shared Function p(id As Integer) As String
        Return "cf_p" & id
    End Function
End Class

' SoilCodeDefaults.24: strINform_PopUp_With_more_charsq(strId_GREek.EQ) reads "strINform_PopUp_With_more_charsqEQ"
' (the ids are numbered in the order of their names)
Public Module HiddenStringPopUps
    Public Function strINform_PopUp_With_more_charsq(id As strId_GREek) As String
        Return "strINform_PopUp_With_more_charsq" & id.ToString()
    End Function
End Module

Public Enum strId_GREek
    ANCH_P
    EQ
    F_WALL
    GSTAB
    LP
    LV
End Enum

' Declared in FRM_ModSupport as Language (FRM_ModSupport.9), where a global name would hide the
' program's own My.Resources.Language from the files that import My.Resources.
Public Class LanguageStringTable
    Public ReadOnly Property Data1_LANG_ID_DATA_103 As String = "Data1_LANG_ID_DATA_103"
    Public ReadOnly Property Data1_LANG_ID_DATA_141 As String = "Data1_LANG_ID_DATA_141"
    Public ReadOnly Property Data1_LANG_ID_DATA_142 As String = "Data1_LANG_ID_DATA_142"
    Public ReadOnly Property Data1_LANG_ID_DATA_168 As String = "Data1_LANG_ID_DATA_168"
    Public ReadOnly Property Data1_LANG_ID_DATA_169 As String = "Data1_LANG_ID_DATA_169"
    Public ReadOnly Property Data1_LANG_ID_DATA_265 As String = "Data1_LANG_ID_DATA_265"
    Public ReadOnly Property Data1_LANG_ID_DATA_67 As String = "Data1_LANG_ID_DATA_67"
    Public ReadOnly Property Data1_LANG_ID_DATA_68 As String = "Data1_LANG_ID_DATA_68"
    Public ReadOnly Property Data1_LANG_ID_DATA_69 As String = "Data1_LANG_ID_DATA_69"
    Public ReadOnly Property Data1_LANG_ID_DATA_70 As String = "Data1_LANG_ID_DATA_70"
    Public ReadOnly Property Data1_LANG_ID_DATA_71 As String = "Data1_LANG_ID_DATA_71"
    Public ReadOnly Property Data1_LANG_ID_DATA_72 As String = "Data1_LANG_ID_DATA_72"
    Public ReadOnly Property Data1_LANG_ID_DATA_73 As String = "Data1_LANG_ID_DATA_73"
End Class

' Declared as phi in the two methods of SoilSpringSetup.45 that read it: a member of SoilSpringSetup would
' hide the symbol id phi that SoilSpringSetup.35 imports, and a global name is a loop variable elsewhere.
Public Class PhiStringTable
    Public ReadOnly Property Gamma As String = "Gamma"
    Public ReadOnly Property Sigma As String = "Sigma"
    Public ReadOnly Property TemporaryLetterZ As String = "TemporaryLetterZ"
End Class

' SoilSpringSetup.35 imports this table (Imports DeepEx2.PhraseHelper), so its symbol ids are seen by
' that file alone: swSymbol(piphi) reads "swSymbol" and the id, phrase(Word_Initial) "phrase" and the id.
Namespace DeepEx2
    Public Class PhraseHelper
        Public Shared Function swSymbol(id As Integer) As String
            Return "swSymbol" & id
        End Function

        Public Shared Function phrase(id As Integer) As String
            Return "phrase" & id
        End Function

        Public Const c As Integer = 1
        Public Const Coefficient_AKa As Integer = 2
        Public Const Coefficient_AKp As Integer = 3
        Public Const delta As Integer = 4
        Public Const DoubleCurvy As Integer = 5
        Public Const gamma As Integer = 6
        Public Const h As Integer = 7
        Public Const KaS As Integer = 8
        Public Const Km As Integer = 9
        Public Const kN As Integer = 10
        Public Const kNm As Integer = 11
        Public Const Ko As Integer = 12
        Public Const kp As Integer = 13
        Public Const KpS As Integer = 14
        Public Const m2 As Integer = 15
        Public Const PassiveF As Integer = 16
        Public Const PassivefDelta As Integer = 17
        Public Const phi As Integer = 18
        Public Const piphi As Integer = 19
        Public Const piphiE As Integer = 20
        Public Const q As Integer = 21
        Public Const s As Integer = 22
        Public Const sig As Integer = 23
        Public Const w As Integer = 24

        Public Const Word_Initial As Integer = 1
    End Class
End Namespace

' Named entries that other files use as loop variables (ν, μ, FB), so that their callers declare
' them, reading them here: two letters of WallDesign.13's message, and SlopeStability.6's fb.
Public Class HiddenNames
    Public Shared ReadOnly Property Ν As String = "Ν"
    Public Shared ReadOnly Property Μ As String = "Μ"
    Public Shared ReadOnly Property fb As String = "fb"
    Public Shared ReadOnly Property k As String = "k"
End Class

' The named command name that FRM_MultipleSelect tests with DeepCommandManager.IsActive,
' and the table ascii that FEbuilding3D writes ahead of its element tags: each reads as its own name
' (the table's entries as the table's name and the id), as the other named entries here do.
Public Class Command_List
    Public Shared ReadOnly Property Forces As String = "Forces"
End Class

Public Class ascii
    Public Shared ReadOnly Property _181 As String = "ascii181"
    Public Shared ReadOnly Property _207 As String = "ascii207"
    Public Shared ReadOnly Property _224 As String = "ascii224"
End Class
