' Holds the settings that drive pile capacity, settlement, torque, corrosion, CPT and plug
' calculations, as one class of public fields. Integer selector fields sit beside the Const codes
' they accept, and several nested settings objects hang off the class (tieback, lateral, risk
' rating, downdrag). The constructor that takes project info fills a broad set of defaults and
' rescales the unit-dependent ones when the project's unit system index is above 1, while the
' parameterless constructor sets a smaller subset. CopyTo transfers values into another instance
' and clones the risk and downdrag objects. ModifyUnits rescales length, moment and
' section-modulus quantities in place and forwards the conversion to the lateral and downdrag
' settings.
Partial Module MOD_HelicalPileAnalysisSettings

    Partial Public Class Helical_Analysis_Settings
        ''' <summary>
        ''' Neither constructor assigns these two factors, so they stay 0 until set elsewhere;
        ''' CopyTo carries both.
        ''' </summary>
        Public FS_HelicalBearing As Double
        Public FS_HelicalShaft As Double


        ''' <summary>
        ''' Only the project-info constructor gives these values (50.0 and 66.0); an instance built
        ''' with the parameterless constructor holds 0 for both.
        ''' </summary>
        Public DFRP As Double  'ASD factor for peak 
        Public DFRC As Double  'ASD factor for cyciclc 


        ''' <summary>
        ''' LimitSVE is rescaled in ModifyUnits by U.SectionModulus, the same factor applied to
        ''' MyTB.Clim1 and Clim2, and it is never rounded there.
        ''' </summary>
        Public UseLimitingEffectiveStress As Boolean
        Public LimitSVE As Double

        'soil bonds
        Public UseSoilBonds As Boolean
        Public IncludeShaftFriction As Boolean

        'Torque
        Public TorqueRating As Double
        Public UseTorqueRatingMethod As Boolean   'if TRUE, Qtq value is used. If false, it will be the Kt * time factor method
        Public ElasticModification As Double
        ''' <summary>
        ''' Both constructors create this tieback object from the shared MOD_3D_Project.GeneralInfo
        ''' and CountryLookup.Project3D, so it exists before any MyTB field is written. CopyTo
        ''' assigns into the target's own MyTB field by field, so the two instances never share one
        ''' Tieback.
        ''' </summary>
        Public MyTB As Calculations.Tieback
        Public UseShaftDisturbanceFactor As Boolean
        ''' <summary>
        ''' The project-info constructor sets this to 1.0 with UseShaftDisturbanceFactor False;
        ''' CopyTo copies both.
        ''' </summary>
        Public ShaftDistrurbanceFactor As Double  'resistance reduction factor
        'Corrosion
        Public ExamineDesignLife As Boolean
        Public TimeDesign As Double
        Public CorrosionApproach As Integer

        ''' <summary>
        ''' Holds one of the four Exposure_ codes (0 to 3); both constructors start it at 0,
        ''' Exposure_NonAgressive.
        ''' </summary>
        Public ExposureClassification As Integer
        Public Const Exposure_NonAgressive As Integer = 0
        Public Const Exposure_Mild As Integer = 1
        Public Const Exposure_Moderated As Integer = 2
        Public Const Exposure_Severe As Integer = 3

        ''' <summary>
        ''' Takes one of the nine Friction_Method_ codes (0 to 8). Neither constructor assigns it,
        ''' so a new instance holds 0, Friction_Method_Ko. Return_Friction_Factor branches only on
        ''' Ko and MitchClement and returns 1.0 for every other code.
        ''' </summary>
        Public Shaft_Friction_Method As Integer
        Public IncludeTipResistance As Boolean
        Public Const Friction_Method_Ko As Integer = 0
        Public Const Friction_Method_MitchClement As Integer = 1
        Public Const Friction_Method_FHWA8_CFA_N60 As Integer = 2
        Public Const Friction_Method_FHWA_GEC10 As Integer = 3
        Public Const Friction_Method_AASHTO_Norlund As Integer = 4
        Public Const Friction_Method_FHWA8_CFA_Alternative As Integer = 5
        Public Const Friction_Method_FHWA8_DrilledInDisplacement As Integer = 6
        Public Const Friction_Method_FHWA_1999_OneilReese As Integer = 7
        Public Const Friction_Method_CALTRANS_2019 As Integer = 8

        ''TEXAS CONE
        Public UseTexasDOTcone As Boolean

        ''' <summary>
        ''' Holds one of the three TexasConeMethod_ codes and starts at 0, TexasConeMethod_TXDOT;
        ''' UseTexasDOTcone is the separate on/off flag, and CopyTo carries both.
        ''' </summary>
        Public TXdotMethod As Integer
        Public Const TexasConeMethod_TXDOT As Integer = 0
        Public Const TexasConeMethod_Salman_2021 As Integer = 1
        Public Const TexasConeMethod_Salman_2024 As Integer = 2


        Public ForceHardShale As Boolean
        'dynamic cone penetration
        Public DCP_Method As Integer
        Public Const DCP_METHOD_DontUse As Integer = 0
        Public Const DCP_METHOD_TRM_DuctilePiles As Integer = 1

        Public OptionLimitBearingDgamma As Boolean
        Public LimitFactorBearingDgamma As Double

        Public ConsiderUnbracedLength As Boolean
        ''' <summary>
        ''' Holds one of the eleven BearingEq_ codes (0 to 10). The project-info constructor sets
        ''' BearingEq_Vesic explicitly, and the parameterless one reaches the same 0 by default.
        ''' </summary>
        Public BearingCapEquation As Integer
        Public Const BearingEq_Vesic As Integer = 0
        Public Const BearingEq_MeyerhoffHansen As Integer = 1
        Public Const BearingEq_SPT As Integer = 2
        Public Const BearingEq_CPT As Integer = 3
        Public Const BearingEq_EC7 As Integer = 4
        Public Const BearingEq_SpanglerHandy As Integer = 5
        Public Const BearingEQ_BrinchHansen As Integer = 6
        Public Const BearingEQ_TexasCone As Integer = 7
        Public Const BearingEQ_Salman2024 As Integer = 8
        Public Const BearingEQ_DCP As Integer = 9
        Public Const BearingEQ_IS2911 As Integer = 10

        Public UseBearingEQ_Ngamma As Boolean
        ''' <summary>
        ''' Neither constructor assigns this field, so a new instance holds 0,
        ''' BearingCAPFORM_General, whatever the trailing note says.
        ''' </summary>
        Public BearingCapacityFormulation As Integer '1- default, 0 GENERAL  , 2 general given only Nc and Nq
        Public Const BearingCAPFORM_General As Integer = 0
        Public Const BearingCAPFORM_Helicap As Integer = 1
        Public Const BearingCAPFORM_Helicap_CUSTOM As Integer = 2
        Public Const BearingCAPFORM_FHWA_GEC8_CFA As Integer = 3
        Public Const BearingCAPFORM_FHWA_GEC10_DRILLED As Integer = 4
        Public Const BearingCAPFORM_AAHSTO_DRIVEN_Norlund As Integer = 5
        Public Const BearingCAPFORM_USERDEFINED As Integer = 6
        Public Const BearingCAPFORM_FHWA_1999_DRILLED As Integer = 7
        Public Const BearingCAPFORM_GENERAL_WITH_FACTORS As Integer = 8
        Public Const BearingCAPFORM_CALTRANS_2019_DRILLED As Integer = 9
        Public Const BearingCAPFORM_IS2911_2010 As Integer = 10 'IS 2911 (Part 1/Sec 2) 2010: General Equation with Factors Plus 


        Public IgnoreCylinderFailure As Boolean
        ''' <summary>
        ''' DeltaDepth is the depth step (1.0 from both constructors) and MaxDepth the last depth (0
        ''' until set). ModifyUnits scales both by U.L and rounds them to U.h decimals.
        ''' </summary>
        Public PerformDepthAnalysis As Boolean
        Public DeltaDepth As Double
        Public MaxDepth As Double


        'settlement
        Public PerformSettlementAnalysis As Boolean
        ''' <summary>
        ''' The commented values beside these settlement fields match what the project-info
        ''' constructor assigns, except Settlement_Ymax, which that constructor replaces when the
        ''' unit system index is above 1.
        ''' </summary>
        Public DefineCapFromSettlement As Boolean '=False
        Public Settlement_Shaft_RM As Double ' 4.0   'shaft resistance multiplier
        Public Settlement_Shaft_EXP As Double ' 1.0  'curve exponent
        ''' <summary>
        ''' This initializer runs before the body of either constructor, so every instance starts
        ''' with 3; neither constructor nor CopyTo changes it.
        ''' </summary>
        Public FL_ShaftFricResistFactor As Double = 3 'approximate plasticity factor of the shaft friction response, as the other shaft callers pass it

        Public Settlement_Ymax As Double    '= 2.00 'in
        Public Settlement_Aeffect As Double '= 100.0 '%

        Public Settlement_IncludeCorrosion As Boolean
        Public Settlement_EXP_Rf As Double  '= 0.9
        Public Settlement_UseForOptimization As Boolean
        ''' <summary>
        ''' Holds a SettlementAnalysis_ code; it is left at 0,
        ''' SettlementAnalysis_Default_Fleming_DK, by both constructors, and CopyTo carries it.
        ''' </summary>
        Public SettlementAnalysisCurves As Integer
        Public Const SettlementAnalysis_Default_Fleming_DK As Integer = 0
        Public Const SettlementAnalysis_UseOneilReeseWhenApplicable As Integer = 1


        ''this is a test parameter, do not change  from 1
        Public ConsiderDisturbanceEffects As Boolean
        Public ConsiderCustomTipResponse As Boolean
        ''' <summary>
        ''' Both constructors set these two multipliers to 1.0; CopyTo carries them with
        ''' ConsiderCustomTipResponse.
        ''' </summary>
        Public mTipBaseResistance As Double
        Public mTipElasticResponse As Double

        'SOIL AND  ROCK decisions 
        Public SoilFrictionFromSPT As Integer
        Public Const SoilFrictionSPT_DoNotUse As Integer = 0
        Public Const SoilFrictionSPT_Perko As Integer = 1
        Public Const SoilFrictionSPT_Ftc As Integer = 2
        Public Const SoilFrictionSPT_Kullhawy_Chen2007 As Integer = 3
        Public Const SoilFrictionSPT_Peck As Integer = 4
        Public Const SoilFrictionSPT_PILOT As Integer = 5
        Public Const SoilFrictionSPT_IGM_Cohesionless As Integer = 6
        Public Soil_EstimateE_FromSPT As Boolean
        Public Soil_EstimateSu_FromSPT As Boolean
        Public Soil_EstimateOCR_FromSPT As Boolean
        Public Soil_EstimateRQD_FromRecord As Integer '0 NOT estimation, from existing RQD in profile
        '1= use max SPT value, STC-Perk
        '2 -continous curve uses the longnand method (, a value flat at the SPT value)
        Public Const Soil_Estimate_RQD_FromSoilData As Integer = 0
        Public Const Soil_Estimate_RQD_FromSPT_LowValue As Integer = 1
        Public Const Soil_Estimate_RQD_FromSPT_ExactValue As Integer = 2
        'CPt settings
        Public CPT_fsSideMethod As Integer
        Public Const CPT_fsSideMethod_Default As Integer = 0
        Public Const CPT_fsSideMethod_LPC As Integer = 1
        Public Const CPT_fsSideMethod_GEC8 As Integer = 2
        Public Const CPT_fsSideMethod_EC7 As Integer = 3
        Public Const CPT_fsSideMethod_LCPC As Integer = 4
        Public Const CPT_fsSideMethod_EslamiFellenius As Integer = 5
        Public Const CPT_fsSideMethod_TRM_DuctilePiles As Integer = 6
        Public Const CPT_fsSideMethod_GermanPfahle_2012 As Integer = 7


        Public CPT_TipMethod As Integer
        ''' <summary>
        ''' A whole percentage, set to 25.0 by the project-info constructor.
        ''' </summary>
        Public CPT_fs_PercentToUpper As Double
        Public CPT_EstTipProperties As Boolean

        ''' <summary>
        ''' Holds a CPT_TipSearch_ code. The search distances above and below the tip both start at
        ''' 4.0 in both constructors, and ModifyUnits does not rescale them.
        ''' </summary>
        Public CPT_TipSearchMethod As Integer
        Public CPT_SearchD_aboveTip As Double
        Public CPT_SearchD_belowTip As Double
        Public CPT_TipUseGeometricAverage As Boolean
        Public Const CPT_TipSearch_Default As Integer = 0
        Public Const CPT_TipSearch_UserDefined As Integer = 1
        Public Const CPT_TipSearch_EslamiFellenius As Integer = 2

        'additional shaft parameters
        Public Use_AdditionalMultipliersOnShaft As Boolean
        ''' <summary>
        ''' These multipliers start at 1 with Use_AdditionalMultipliersOnShaft False in the
        ''' project-info constructor.
        ''' </summary>
        Public MULT_Shaft_Friction As Double
        Public MULT_Shaft_Cohesion As Double

        'drilled piles
        Public DrilledPile_SteelADH As Double
        ''' <summary>
        ''' The project-info constructor selects DrilledPile_QrockMethod_FHWA_NCr with NcrRock 2.5,
        ''' and DrilledPile_MethodSideRock_Qs for side resistance; both constructors set
        ''' Cfactor_Rock to 0.65.
        ''' </summary>
        Public DrilledPile_QRockMethod As Integer
        Public DrilledPile_NcrRock As Double
        Public Const DrilledPile_QrockMethod_Standard As Integer = 0
        Public Const DrilledPile_QrockMethod_FHWA_NCr As Integer = 1
        Public DrilledPile_Cfactor_Rock As Double
        Public DrilledPile_MethodSideRock As Integer
        Public Const DrilledPile_MethodSideRock_Standard As Integer = 0
        Public Const DrilledPile_MethodSideRock_Qs As Integer = 1
        Public Const DrilledPile_MethodSideRock_FHWA_Qu As Integer = 2
        Public Const DrilledPile_MethodSideRock_FHWA_1999_HorvathKenney1979 As Integer = 3 'similar as CONCRETE 
        Public Const DrilledPile_MethodSideRock_Salman2024 As Integer = 4



        ''' <summary>
        ''' Only the project-info constructor creates this object; the parameterless one leaves it
        ''' Nothing. CopyTo creates one on demand, and ModifyUnits skips it when it is Nothing.
        ''' </summary>
        Public LateralAssume As LateralPileAnalysisAssumptions  '02.18.2014

        '       PILE STRENGTH 
        Public PileSTRcode As Integer
        Public UseMobAxialForSTRcheckAxial As Boolean
        Public IncludePileWeight As Integer '1 is user given an LRFD or ASD case

        '           NEW TORQUE
        Public TorqueFactorProfile As Integer
        Public PerformTorqueAnalysis As Boolean
        '                       CLAY 
        Public DistrubanceMethodHelical_Clays As Integer      '0 find meinholdt and sullivan or modiifed (for clay)
        'NEW PILE TESTING 
        Public PileTestingMethod As Integer 'NEW PILE TESTING 
        Public Const PileTesting_NotDefined As Integer = 0
        Public Const PileTesting_NoTesting As Integer = 1
        Public Const PileTesting_Static As Integer = 2
        Public Const PileTesting_Rapid As Integer = 3
        Public Const PileTesting_DynamicPreformedPiles As Integer = 4
        Public Const PileTesting_DynamicNonPreformedPiles As Integer = 5
        Public Const PileTesting_BiDirectional As Integer = 6

        ''' <summary>
        ''' Equals the highest code, PileTesting_BiDirectional (6), so it counts the codes from
        ''' NoTesting through BiDirectional and excludes NotDefined.
        ''' </summary>
        Public Const PileTesting_NumberOfTestTypes As Integer = 6

        ''' <summary>
        ''' A whole percentage, so 100 means every pile is tested, like PercentMaxUpliftSVE and
        ''' CPT_fs_PercentToUpper, which hold whole percentages such as 75.0 and 25.0.
        ''' </summary>
        Public PercentTestedPiles As Double '0 - 100



        '02.15.2014
        Public RiskSettings As MOD_RiskRatingClass.PileRiskRating   'UPDATE 02.07.2014

        Public UseMaximumUpliftQultAsPercentageOfSVE As Boolean
        ''' <summary>
        ''' A whole percentage, 75.0 from both constructors. UseMaximumUpliftQultAsPercentageOfSVE,
        ''' which neither constructor sets, starts False.
        ''' </summary>
        Public PercentMaxUpliftSVE As Double  '-(in %)"%Uplift limit

        Public LimitShaftResistanceMode As Integer
        Public Const LimitShaftResistanceMode_Default As Integer = 0
        Public Const LimitShaftResistanceMode_AASHTO_2010 As Integer = 1
        'TOIQUE
        Public TorqueMethod As Integer
        Public Const TorqueMethod_Kt As Integer = 0
        Public Const TorqueMethod_Advanced As Integer = 1
        Public Const TorqueMethod_Perko2024 As Integer = 2
        'perko 2024 based torque analysis

        Public TorqueMethodKt_CapacityMode As Integer
        Public Const TorqueMethodKt_CapacityMode_MIN As Integer = 0
        Public Const TorqueMethodKt_CapacityMode_MAX As Integer = 1

        ''' <summary>
        ''' Both constructors create this object. CopyTo clones it into the target, and ModifyUnits
        ''' forwards the unit conversion to it when it is not Nothing.
        ''' </summary>
        Public DownDragSettings As DownDragModule.DownDragAnalysisSettings 'update 12.12.2016



        Public UpliftConeMethod As Integer
        Public UpliftDiameterMethod As Integer
        ''' <summary>
        ''' Both constructors set this limit to 6.0; ModifyUnits does not rescale it.
        ''' </summary>
        Public UpliftDiameterLimit As Double

        Public SalmanUseRockQU As Boolean ' use 0.04 for salman method
        Public SalmanDontLimitTCPto2INCH As Boolean
        Public IgnoreCPTsoilStrengths As Boolean ' the stage toggle of the main form; as GeneralInfo.IgnoreCPTsoilStrengths

        'TEMPORARY
        Public TimberPilesUseCMI As Boolean '//TOKENS_CMI timber piles 
        Public PHI_SIDE_LOADTESTFIT As Double 'for CFA only. a factor to adjust C for CFA piles
        '*plug 
        Public PlugAnalysisMethod As Integer
        Public Const PlugAnalysis_GermanCode As Integer = 0
        Public Const PlugAnalysis_MostCritical As Integer = 1
        Public PlugDepthMode As Integer
        Public Const PlugDepthMode_Auto As Integer = 0
        Public Const PlugDepthMode_User As Integer = 1
        Public PlugDepthUser As Double
        Public PlugKfactor As Double

        ''' <summary>
        ''' Sets the full default set, then converts the unit-dependent defaults for the project's
        ''' unit system. The order matters: the conversion block scales the values assigned just
        ''' above it, so any default added after that block would not be converted.
        ''' </summary>
        Sub New(ByRef MyI As ProjectInfoHelper.ProjectInfo2)

            ' Created first because later lines in this constructor write MyTB's fields.
            MyTB = New Calculations.Tieback(MOD_3D_Project.GeneralInfo, CountryLookup.Project3D)
            ExposureClassification = 0
            TXdotMethod = 0
            ForceHardShale = False  'UPDATE 09.29.2015
            DCP_Method = 0

            IgnoreCylinderFailure = False

            DeltaDepth = 1.0
            Settlement_EXP_Rf = 0.9
            mTipBaseResistance = 1.0
            mTipElasticResponse = 1.0


            CPT_SearchD_aboveTip = 4.0
            CPT_SearchD_belowTip = 4.0
            DrilledPile_Cfactor_Rock = 0.65

            DistrubanceMethodHelical_Clays = -1 ' use default
            PileTestingMethod = PileTesting_NotDefined 'OLD METHOD
            ' This assigns 1.0 to a field documented as a whole percentage.
            PercentTestedPiles = 1.0

            RiskSettings = New MOD_RiskRatingClass.PileRiskRating

            PercentMaxUpliftSVE = 75.0

            TorqueMethodKt_CapacityMode = TorqueMethodKt_CapacityMode_MIN
            DownDragSettings = New DownDragModule.DownDragAnalysisSettings 'update 12.12.2016

            UpliftConeMethod = 0
            UpliftDiameterMethod = 0   'used the traditional ''N' as diameter
            UpliftDiameterLimit = 6.0   '* a limit to the predicted diameter for uoplift


            SalmanUseRockQU = False 'use Qu (false, default) versus Tip Capacity on rock
            SalmanDontLimitTCPto2INCH = False

            TimberPilesUseCMI = False
            PHI_SIDE_LOADTESTFIT = 1.0
            PlugAnalysisMethod = 0
            PlugDepthMode = PlugDepthMode_Auto
            PlugDepthUser = 0.0
            PlugKfactor = 1.0
            UseTorqueRatingMethod = False
            UseSoilBonds = False
            UseTorqueRatingMethod = False
            UseSoilBonds = False

            UseLimitingEffectiveStress = False

            IncludeShaftFriction = False  'PERKO/SALMAN METHOD

            UseShaftDisturbanceFactor = False
            ShaftDistrurbanceFactor = 1.0

            CPT_fsSideMethod = CPT_fsSideMethod_Default
            CPT_fs_PercentToUpper = 25.0

            DFRC = 66.0   'ASD factor for cyciclc
            DFRP = 50.0

            ' These tieback defaults (adhesion mode, C limits with their adhesion ratios,
            ' pressure, safety factor, display colours) are the values CopyTo later moves field by
            ' field.
            MyTB.Adhesion_Mode = 0
            DistrubanceMethodHelical_Clays = -1

            MyTB.Cmult = 1.0


            MyTB.Clim1 = 1.0
            MyTB.Clim2 = 2.0
            MyTB.AdhesionAtLimit1 = 0.8
            MyTB.AdhesionAtLimit2 = 0.5
            MyTB.UseDFR_mult = True

            MyTB.IsPressured = False
            MyTB.Pressure = 20.0

            MyTB.GeoSafetyFactor = 2.0
            MyTB.AllSTR = 0.5
            MyTB.UseWire = True
            MyTB.StrandColor = Color.Black
            MyTB.FixColor = Color.LightGray
            ElasticModification = 5.0
            BearingCapEquation = BearingEq_Vesic
            ConsiderDisturbanceEffects = False
            Settlement_Ymax = 2.0
            Settlement_Aeffect = 100.0

            Settlement_IncludeCorrosion = False
            DrilledPile_SteelADH = 0.4
            DrilledPile_NcrRock = 2.5
            DrilledPile_QRockMethod = DrilledPile_QrockMethod_FHWA_NCr
            DrilledPile_MethodSideRock = DrilledPile_MethodSideRock_Qs


            ' Unit system indexes 0 and 1 keep the defaults as written. Example: with UnitSystem
            ' 2, both lookups use UnitConvert(1), so the ratio is 1. Settlement_Ymax becomes 5.0,
            ' Clim1 and Clim2 stay 1.0 and 2.0, and Pressure becomes 20.0 × 0.001 = 0.02.
            If MyI.UnitSystem > 1 Then
                ' This replaces the 2.0 set earlier rather than scaling it, using the ratio of the
                ' Dx factors of entry 1 and entry UnitSystem−1.
                Settlement_Ymax = 5.0 * ModMain.UnitConvert(1).Dx / ModMain.UnitConvert(MyI.UnitSystem - 1).Dx
                MyTB.Clim1 *= (ModMain.UnitConvert(1).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus)
                MyTB.Clim2 *= (ModMain.UnitConvert(1).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus)
                ' Rounded to three decimals so the converted limits stay tidy; Pressure is not
                ' rounded.
                MyTB.Clim1 = Math.Round(MyTB.Clim1, 3)
                MyTB.Clim2 = Math.Round(MyTB.Clim2, 3)
                ' Uses the same section-modulus ratio as Clim1 and Clim2, with an extra factor of
                ' 0.001.
                MyTB.Pressure *= (0.001 * ModMain.UnitConvert(1).SectionModulus / ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus)

            End If


            SoilFrictionFromSPT = 0
            Soil_EstimateE_FromSPT = False
            Soil_EstimateSu_FromSPT = False

            Settlement_EXP_Rf = 0.9
            Use_AdditionalMultipliersOnShaft = False '   02.18.2014
            MULT_Shaft_Cohesion = 1
            MULT_Shaft_Friction = 1

            LateralAssume = New LateralPileAnalysisAssumptions  '02.18.2014
            UseMobAxialForSTRcheckAxial = False
            IncludePileWeight = 0

            Settlement_Shaft_EXP = 1
            Settlement_Shaft_RM = 4

            Settlement_EXP_Rf = 0.9

            PlugAnalysisMethod = 0
            PlugDepthMode = PlugDepthMode_Auto
            PlugDepthUser = 0.0
            PlugKfactor = 1.0
        End Sub
        ''' <summary>
        ''' Sets a subset of the project-info defaults and does no unit conversion. Fields it skips
        ''' keep type defaults: DFRP, DFRC, ElasticModification, the drilled-pile rock values and
        ''' the tieback limits stay 0, and LateralAssume stays Nothing.
        ''' </summary>
        Sub New()
            MyTB = New Calculations.Tieback(MOD_3D_Project.GeneralInfo, CountryLookup.Project3D)
            ExposureClassification = 0
            TXdotMethod = 0
            ForceHardShale = False  'UPDATE 09.29.2015
            DCP_Method = 0

            IgnoreCylinderFailure = False

            DeltaDepth = 1.0
            Settlement_EXP_Rf = 0.9
            mTipBaseResistance = 1.0
            mTipElasticResponse = 1.0


            CPT_SearchD_aboveTip = 4.0
            CPT_SearchD_belowTip = 4.0
            DrilledPile_Cfactor_Rock = 0.65

            DistrubanceMethodHelical_Clays = -1 ' use default
            PileTestingMethod = PileTesting_NotDefined 'OLD METHOD
            PercentTestedPiles = 1.0

            RiskSettings = New MOD_RiskRatingClass.PileRiskRating

            PercentMaxUpliftSVE = 75.0

            TorqueMethodKt_CapacityMode = TorqueMethodKt_CapacityMode_MIN
            DownDragSettings = New DownDragModule.DownDragAnalysisSettings 'update 12.12.2016

            UpliftConeMethod = 0
            UpliftDiameterMethod = 0   'used the traditional ''N' as diameter
            UpliftDiameterLimit = 6.0   '* a limit to the predicted diameter for uoplift


            SalmanUseRockQU = False 'use Qu (false, default) versus Tip Capacity on rock
            SalmanDontLimitTCPto2INCH = False

            TimberPilesUseCMI = False
            PHI_SIDE_LOADTESTFIT = 1.0


            '****plug
            PlugAnalysisMethod = 0
            PlugDepthMode = PlugDepthMode_Auto
            PlugDepthUser = 0.0
            PlugKfactor = 1.0
        End Sub
        ''' <summary>
        ''' Copies the settings into C2, which must already be constructed, because the code writes
        ''' into C2.MyTB and hands C2.LateralAssume to Copy. RiskSettings and DownDragSettings are
        ''' cloned, so editing C2 does not change Me through them.
        ''' </summary>
        Public Sub CopyTo(ByRef C2 As Helical_Analysis_Settings)


            C2.FS_HelicalBearing = Me.FS_HelicalBearing
            C2.FS_HelicalShaft = Me.FS_HelicalShaft

            C2.UseTorqueRatingMethod = Me.UseTorqueRatingMethod
            C2.UseSoilBonds = Me.UseSoilBonds
            C2.UseSoilBonds = Me.UseSoilBonds

            C2.UseLimitingEffectiveStress = Me.UseLimitingEffectiveStress
            C2.LimitSVE = Me.LimitSVE

            C2.PerformTorqueAnalysis = Me.PerformTorqueAnalysis
            C2.TorqueFactorProfile = Me.TorqueFactorProfile
            C2.TorqueRating = Me.TorqueRating

            C2.IncludeShaftFriction = Me.IncludeShaftFriction
            C2.DFRC = Me.DFRC
            C2.DFRP = Me.DFRP

            ' The tieback is copied field by field into C2's existing Tieback, not by reference.
            C2.MyTB.Adhesion_Mode = Me.MyTB.Adhesion_Mode

            C2.MyTB.Cmult = Me.MyTB.Cmult


            C2.MyTB.Clim1 = Me.MyTB.Clim1
            C2.MyTB.Clim2 = Me.MyTB.Clim2
            C2.MyTB.AdhesionAtLimit1 = Me.MyTB.AdhesionAtLimit1
            C2.MyTB.AdhesionAtLimit2 = Me.MyTB.AdhesionAtLimit2
            C2.MyTB.UseDFR_mult = Me.MyTB.UseDFR_mult

            C2.MyTB.IsPressured = Me.MyTB.IsPressured
            C2.MyTB.Pressure = Me.MyTB.Pressure

            C2.MyTB.GeoSafetyFactor = Me.MyTB.GeoSafetyFactor
            C2.MyTB.AllSTR = Me.MyTB.AllSTR
            C2.MyTB.UseWire = Me.MyTB.UseWire
            C2.MyTB.StrandColor = Me.MyTB.StrandColor
            C2.MyTB.FixColor = Me.MyTB.FixColor
            C2.UseShaftDisturbanceFactor = Me.UseShaftDisturbanceFactor
            C2.ShaftDistrurbanceFactor = Me.ShaftDistrurbanceFactor
            C2.DrilledPile_SteelADH = Me.DrilledPile_SteelADH
            C2.DrilledPile_NcrRock = Me.DrilledPile_NcrRock
            C2.DrilledPile_QRockMethod = Me.DrilledPile_QRockMethod
            C2.DrilledPile_Cfactor_Rock = Me.DrilledPile_Cfactor_Rock
            C2.DrilledPile_MethodSideRock = Me.DrilledPile_MethodSideRock

            C2.ElasticModification = Me.ElasticModification
            C2.DistrubanceMethodHelical_Clays = Me.DistrubanceMethodHelical_Clays
            C2.ExamineDesignLife = Me.ExamineDesignLife
            C2.TimeDesign = Me.TimeDesign
            C2.CorrosionApproach = Me.CorrosionApproach
            C2.ExposureClassification = Me.ExposureClassification
            C2.Shaft_Friction_Method = Me.Shaft_Friction_Method
            C2.IncludeTipResistance = Me.IncludeTipResistance
            C2.OptionLimitBearingDgamma = Me.OptionLimitBearingDgamma
            C2.LimitFactorBearingDgamma = Me.LimitFactorBearingDgamma

            C2.BearingCapEquation = Me.BearingCapEquation
            C2.BearingCapacityFormulation = Me.BearingCapacityFormulation
            C2.IgnoreCylinderFailure = Me.IgnoreCylinderFailure
            C2.PerformDepthAnalysis = Me.PerformDepthAnalysis
            C2.DeltaDepth = Me.DeltaDepth
            C2.MaxDepth = Me.MaxDepth

            C2.PerformSettlementAnalysis = Me.PerformSettlementAnalysis
            C2.DefineCapFromSettlement = Me.DefineCapFromSettlement  '=False
            C2.Settlement_Shaft_RM = Me.Settlement_Shaft_RM  ' 4.0   'shaft resistance multiplier
            C2.Settlement_Shaft_EXP = Me.Settlement_Shaft_EXP  ' 1.0  'curve exponent

            C2.Settlement_Ymax = Me.Settlement_Ymax    '= 2.00 'in
            C2.Settlement_Aeffect = Me.Settlement_Aeffect   '= 100.0 '%

            C2.Settlement_IncludeCorrosion = Me.Settlement_IncludeCorrosion
            C2.Settlement_EXP_Rf = Me.Settlement_EXP_Rf   '= 0.9
            C2.Settlement_UseForOptimization = Me.Settlement_UseForOptimization


            C2.ConsiderDisturbanceEffects = Me.ConsiderDisturbanceEffects
            C2.ConsiderCustomTipResponse = Me.ConsiderCustomTipResponse
            C2.mTipBaseResistance = Me.mTipBaseResistance
            C2.mTipElasticResponse = Me.mTipElasticResponse
            C2.SoilFrictionFromSPT = Me.SoilFrictionFromSPT

            C2.Soil_EstimateE_FromSPT = Me.Soil_EstimateE_FromSPT
            C2.Soil_EstimateSu_FromSPT = Me.Soil_EstimateSu_FromSPT
            C2.Soil_EstimateOCR_FromSPT = Me.Soil_EstimateOCR_FromSPT
            C2.Soil_EstimateRQD_FromRecord = Me.Soil_EstimateRQD_FromRecord

            'additional shaft parameters
            C2.Use_AdditionalMultipliersOnShaft = Me.Use_AdditionalMultipliersOnShaft
            C2.MULT_Shaft_Cohesion = Me.MULT_Shaft_Cohesion
            C2.MULT_Shaft_Friction = Me.MULT_Shaft_Friction

            'update 02.17.2014
            If LateralAssume Is Nothing Then
                LateralAssume = New LateralPileAnalysisAssumptions
            End If



            ' Here Me.LateralAssume is the source and C2.LateralAssume the target.
            Me.LateralAssume.Copy(C2.LateralAssume)
            C2.PileSTRcode = Me.PileSTRcode
            C2.UseMobAxialForSTRcheckAxial = Me.UseMobAxialForSTRcheckAxial
            C2.IncludePileWeight = Me.IncludePileWeight
            C2.CPT_fsSideMethod = Me.CPT_fsSideMethod
            C2.CPT_fs_PercentToUpper = Me.CPT_fs_PercentToUpper
            C2.CPT_TipMethod = Me.CPT_TipMethod

            C2.CPT_TipSearchMethod = Me.CPT_TipSearchMethod
            C2.CPT_TipUseGeometricAverage = Me.CPT_TipUseGeometricAverage
            C2.CPT_SearchD_aboveTip = Me.CPT_SearchD_aboveTip
            C2.CPT_SearchD_belowTip = Me.CPT_SearchD_belowTip

            C2.PileTestingMethod = Me.PileTestingMethod
            C2.PercentTestedPiles = Me.PercentTestedPiles

            C2.UseMaximumUpliftQultAsPercentageOfSVE = Me.UseMaximumUpliftQultAsPercentageOfSVE
            C2.PercentMaxUpliftSVE = Me.PercentMaxUpliftSVE
            ' Requires Me.RiskSettings to be set; both constructors create it.
            C2.RiskSettings = Me.RiskSettings.Clone
            C2.SettlementAnalysisCurves = Me.SettlementAnalysisCurves

            C2.LimitShaftResistanceMode = Me.LimitShaftResistanceMode     '01.05.2017

            C2.TorqueMethod = TorqueMethod  '06.11.2019

            ' Requires Me.DownDragSettings to be set; both constructors create it.
            C2.DownDragSettings = Me.DownDragSettings.Clone
            C2.UpliftConeMethod = Me.UpliftConeMethod
            C2.UpliftDiameterMethod = Me.UpliftDiameterMethod
            C2.UpliftDiameterLimit = Me.UpliftDiameterLimit

            C2.UseTexasDOTcone = Me.UseTexasDOTcone
            C2.TXdotMethod = Me.TXdotMethod

            C2.ForceHardShale = Me.ForceHardShale

            C2.SalmanUseRockQU = Me.SalmanUseRockQU
            C2.SalmanDontLimitTCPto2INCH = Me.SalmanDontLimitTCPto2INCH

            C2.TimberPilesUseCMI = Me.TimberPilesUseCMI
            C2.TorqueMethodKt_CapacityMode = Me.TorqueMethodKt_CapacityMode

            C2.DCP_Method = Me.DCP_Method

            C2.PlugAnalysisMethod = Me.PlugAnalysisMethod
            C2.PlugDepthMode = Me.PlugDepthMode
            C2.PlugDepthUser = Me.PlugDepthUser
            C2.PlugKfactor = Me.PlugKfactor
        End Sub
        ''' <summary>
        ''' Returns the shaft friction multiplier for the selected method. For Friction_Method_Ko it
        ''' returns MyTB.DFRmult when MyTB.UseDFR_mult is True, and 1.0 otherwise. Every other
        ''' method, including MitchClement, yields 1.0. Example: Ko with UseDFR_mult True and
        ''' DFRmult 0.8 returns 0.8; with the flag False it returns 1.0.
        ''' </summary>
        Function Return_Friction_Factor() As Double
            Dim DFR As Double = 1.0
            Select Case Me.Shaft_Friction_Method
                Case Friction_Method_Ko
                    If Me.MyTB.UseDFR_mult = True Then
                        DFR = Me.MyTB.DFRmult
                    Else

                    End If

                Case Friction_Method_MitchClement
                    DFR = 1

            End Select

            Return DFR

        End Function
        ''' <summary>
        ''' Rescales the stored values in place by the factors in U. Each call multiplies again, so
        ''' it must run once per change of unit system. With DoRound set, it rounds to the decimal
        ''' counts held in U.rF, U.h and U.j, then forwards the conversion to the lateral and
        ''' downdrag settings.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            TorqueRating *= U.Moment

            ' The adhesion ratios are reset to the constructor defaults rather than scaled, so any
            ' other value is replaced on every unit change.
            MyTB.AdhesionAtLimit1 = 0.8
            MyTB.AdhesionAtLimit2 = 0.5

            ' Clim1, Clim2 and LimitSVE share the U.SectionModulus factor, the same factor the
            ' constructor uses for these limits.
            MyTB.Clim1 *= U.SectionModulus
            MyTB.Clim2 *= U.SectionModulus

            LimitSVE *= U.SectionModulus

            DeltaDepth *= U.L
            MaxDepth *= U.L

            ' Settlement_Ymax uses U.Dx, the factor the constructor also uses for it, while the
            ' depth fields use U.L.
            Settlement_Ymax *= U.Dx

            PlugDepthUser *= U.L

            ' Only the converted scalars are rounded; Clim1, Clim2 and LimitSVE keep full
            ' precision here.
            If DoRound = True Then
                TorqueRating = Math.Round(TorqueRating, U.rF)
                DeltaDepth = Math.Round(DeltaDepth, U.h)
                MaxDepth = Math.Round(MaxDepth, U.h)
                Settlement_Ymax = Math.Round(Settlement_Ymax, U.j)
                PlugDepthUser = Math.Round(PlugDepthUser, U.h)
            End If
            ' Skipped when Nothing, which is the case after the parameterless constructor unless
            ' CopyTo has since created one.
            If LateralAssume IsNot Nothing Then
                LateralAssume.ModifyUnits(U, DoRound)  'update 02.17.2014
            End If
            If Me.DownDragSettings IsNot Nothing Then
                DownDragSettings.ModifyUnits(U, DoRound)
            End If
        End Sub

    End Class
End Module
