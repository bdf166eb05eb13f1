' Stores the settings of a pile analysis as public fields, along with integer constants that name
' the values each method selector can take. The parameterless constructor creates the Adhesion
' object, the risk rating and the down-drag settings, and reads a first set of defaults from
' BinaryResources. The project constructor runs it first, then overrides more defaults and, for
' higher unit systems, rescales some of them with MaterialTable ratios. CopyTo writes these
' settings into another instance field by field. ModifyUnits converts the dimensional fields in
' place. Return_Friction_Factor picks a shaft friction multiplier from Shaft_Friction_Method and
' Adhesion.
Partial Module PileAnalysisModule3
    Partial Public Class PileAnalysisSettings

        ''' <summary>
        ''' Neither constructor assigns the two helical safety factors, so they stay 0 until a
        ''' caller sets them; CopyTo carries both across.
        ''' </summary>
        Public FS_HelicalBearing As Double
        Public FS_HelicalShaft As Double
        ''' <summary>
        ''' Both DFR values are read from resources by the project constructor only, so an instance
        ''' from the parameterless constructor keeps 0 for them.
        ''' </summary>
        Public DfrPrimary As Double
        Public DfrCurrent As Double
        Public UseLimitingEffectiveStress As Boolean
        ''' <summary>
        ''' ModifyUnits scales LimitSVE by U.SectionModulus, the same factor it applies to
        ''' Adhesion.Clim1 and Clim2, and never rounds it.
        ''' </summary>
        Public LimitSVE As Double
        'Torque parameters
        Public UseSoilBonds As Boolean
        Public IncludeShaftFriction As Boolean
        ''' <summary>
        ''' ModifyUnits converts TorqueRating with U.Moment and, when DoRound is set, rounds it to
        ''' U.rF digits; neither constructor sets it.
        ''' </summary>
        Public TorqueRating As Double
        Public UseTorqueRatingMethod As Boolean
        Public ElasticModification As Double
        ''' <summary>
        ''' Created by the parameterless constructor. The project constructor, CopyTo and
        ''' ModifyUnits assign its members rather than replacing the object, so it must exist before
        ''' any of them runs.
        ''' </summary>
        Public Adhesion As Calculations.Tieback
        Public UseShaftDisturbanceFactor As Boolean
        Public ReferenceLoad As Double
        Public ExamineDesignLife As Boolean
        Public TimeDesign As Double
        Public CorrosionApproach As Integer

        Public ExposureClassification As Integer


        ''' <summary>
        ''' Selector read by Return_Friction_Factor. The project constructor sets it to
        ''' ShaftFrictionOption7; an instance built only by the parameterless constructor keeps 0.
        ''' </summary>
        Public Shaft_Friction_Method As Integer
        Public IncludeTipResistance As Boolean


        ''' <summary>
        ''' Values for Shaft_Friction_Method. KindSixth holds 5, between ShaftFrictionOption4 and
        ''' ShaftFrictionOption6, so a Select Case on the field must use that name for 5.
        ''' </summary>
        Public Const ShaftFrictionOption2 As Integer = 2
        Public Const ShaftFrictionOption3 As Integer = 3
        Public Const ShaftFrictionOption4 As Integer = 4
        Public Const KindSixth As Integer = 5
        Public Const ShaftFrictionOption6 As Integer = 6
        Public Const ShaftFrictionOption7 As Integer = 7
        Public Const ShaftFrictionOption8 As Integer = 8
        Public Const ShaftFrictionOption9 As Integer = 9

        Public UseTexasDOTcone As Boolean
        ''' <summary>
        ''' The parameterless constructor reads this from a resource integer. The three constants
        ''' cover 0 to 2, with KindSeventh standing for 1.
        ''' </summary>
        Public TXdotMethod As Integer
        Public Const TxDotOption0 As Integer = 0
        Public Const KindSeventh As Integer = 1
        Public Const TxDotOption2 As Integer = 2
        Public ForceHardShale As Boolean


        ''' <summary>
        ''' Set from a resource integer in the parameterless constructor and copied by CopyTo; its
        ''' two constants are 0 and 1.
        ''' </summary>
        Public DCP_Method As Integer

        Public Const DcpOption0 As Integer = 0
        Public Const DcpOption1 As Integer = 1

        Public OptionLimitBearingDgamma As Boolean
        Public LimitFactorBearingDgamma As Double

        'Options for Bearing Capacity Alpha
        Public UseAlternateBearingLimit As Boolean
        ''' <summary>
        ''' Only the project constructor reads this from resources; the BearingEquationOption
        ''' constants run 0 through 11.
        ''' </summary>
        Public BearingCapEquation As Integer

        Public Const BearingEquationOption0 As Integer = 0
        Public Const BearingEquationOption1 As Integer = 1
        Public Const BearingEquationOption2 As Integer = 2
        Public Const BearingEquationOption3 As Integer = 3
        Public Const BearingEquationOption4 As Integer = 4
        Public Const BearingEquationOption5 As Integer = 5
        Public Const BearingEquationOption6 As Integer = 6
        Public Const BearingEquationOption7 As Integer = 7
        Public Const BearingEquationOption8 As Integer = 8
        Public Const BearingEquationOption9 As Integer = 9
        Public Const BearingEquationOption10 As Integer = 10
        Public Const BearingEquationOption11 As Integer = 11

        Public IncludeShaftGrout As Boolean

        ''' <summary>
        ''' Neither constructor assigns this field, so it starts at 0, the value of
        ''' FormulationOption0.
        ''' </summary>
        Public BearingCapacityFormulation As Integer

        Public Const FormulationOption0 As Integer = 0
        Public Const FormulationOption1 As Integer = 1
        Public Const FormulationOption2 As Integer = 2
        Public Const FormulationOption3 As Integer = 3
        Public Const FormulationOption4 As Integer = 4
        Public Const FormulationOption5 As Integer = 5
        Public Const FormulationOption6 As Integer = 6
        Public Const FormulationOption7 As Integer = 7
        Public Const FormulationOption8 As Integer = 8
        Public Const FormulationOption9 As Integer = 9
        Public Const FormulationOption10 As Integer = 10
        Public Const FormulationOption11 As Integer = 11
        Public Const FormulationOption12 As Integer = 12

        Public IncludeSidewallFriction As Boolean

        ''' <summary>
        ''' The compressibility depth analysis
        ''' </summary>
        ''' <remarks></remarks>
        Public PerformDepthAnalysis As Boolean
        ''' <summary>
        ''' Both depths are lengths. ModifyUnits multiplies them by U.L and rounds them to U.h
        ''' digits; for example, U.L = 0.3048 turns a DeltaDepth of 5 into 1.524.
        ''' </summary>
        Public DeltaDepth As Double
        Public MaxDepth As Double


        ''' <summary>
        ''' The compressibility analysis according to settlement
        ''' </summary>
        ''' <remarks></remarks>
        Public PerformSettlementAnalysis As Boolean
        Public DefineCapFromSettlement As Boolean
        Public Settlement_Shaft_RM As Double
        Public Settlement_Shaft_EXP As Double
        ''' <summary>
        ''' Set twice in the project constructor: first read from resources, then, for a higher unit
        ''' system, replaced by a resource value times a ratio of MaterialTable Dx entries.
        ''' ModifyUnits then scales it by U.Dx and rounds it to U.j digits.
        ''' </summary>
        Public Settlement_Ymax As Double
        Public Settlement_Aeffect As Double
        Public Settlement_IncludeCorrosion As Boolean
        Public Settlement_EXP_Rf As Double
        'settings for optimizing the settlement curve
        Public Settlement_UseForOptimization As Boolean

        ''' <summary>
        ''' Takes CurveOption0 or CurveOption1; nothing here assigns it, and CopyTo copies it as is.
        ''' </summary>
        Public SettlementAnalysisCurves As Integer
        Public Const CurveOption0 As Integer = 0
        Public Const CurveOption1 As Integer = 1

        Public ConsiderDisturbanceEffects As Boolean

        ''' <summary>
        ''' The two tip multipliers come from resources in the parameterless constructor; the flag
        ''' stays False until a caller sets it.
        ''' </summary>
        Public ConsiderCustomTipResponse As Boolean
        Public mTipBaseResistance As Double
        Public mTipElasticResponse As Double

        ''' <summary>
        ''' The correlation options for estimating the side friction and the tip resistance
        ''' </summary>
        ''' <remarks></remarks>
        Public SoilFrictionFromSPT As Integer
        ''' <summary>
        ''' Values for SoilFrictionFromSPT, 0 through 6; the project constructor reads the field
        ''' from a resource integer.
        ''' </summary>
        Public Const SptFrictionOption0 As Integer = 0
        Public Const SptFrictionOption1 As Integer = 1
        Public Const SptFrictionOption2 As Integer = 2
        Public Const SptFrictionOption3 As Integer = 3
        Public Const SptFrictionOption4 As Integer = 4
        Public Const SptFrictionOption5 As Integer = 5
        Public Const SptFrictionOption6 As Integer = 6

        Public Soil_EstimateE_FromSPT As Boolean
        Public Soil_EstimateSu_FromSPT As Boolean
        Public Soil_EstimateOCR_FromSPT As Boolean
        ''' <summary>
        ''' Unlike the three Boolean estimate flags above it, this one is an Integer, and CopyTo
        ''' copies it the same way.
        ''' </summary>
        Public Soil_EstimateRQD_FromRecord As Integer

        Public CPT_fsSideMethod As Integer
        Public Const SideMethodOption0 As Integer = 0
        Public Const SideMethodOption1 As Integer = 1
        Public Const SideMethodOption2 As Integer = 2

        Public CPT_TipMethod As Integer
        Public Const TipMethodOption0 As Integer = 0
        Public Const TipMethodOption1 As Integer = 1
        Public Const TipMethodOption2 As Integer = 2
        Public Const TipMethodOption3 As Integer = 3
        Public Const TipMethodOption4 As Integer = 4
        Public Const TipMethodOption5 As Integer = 5
        Public Const TipMethodOption6 As Integer = 6
        Public Const TipMethodOption7 As Integer = 7

        ''' <summary>
        ''' Read from resources by the project constructor, together with CPT_fsSideMethod, which
        ''' takes a SideMethodOption value from 0 to 2.
        ''' </summary>
        Public CPT_fs_PercentToUpper As Double

        Public CPT_EstTipProperties As Boolean 'This is for estimating the soil parameters via the tip values 
        Public CPT_TipSearchMethod As Integer
        ''' <summary>
        ''' Both search distances start from the same resource value in the parameterless
        ''' constructor, and CopyTo carries them over.
        ''' </summary>
        Public CPT_SearchD_aboveTip As Double
        Public CPT_SearchD_belowTip As Double
        Public CPT_TipUseGeometricAverage As Boolean
        Public Const SearchOption0 As Integer = 0
        Public Const SearchOption1 As Integer = 1
        Public Const SearchOption2 As Integer = 2


        ''' <summary>
        ''' The layer additional multiplier values
        ''' </summary>
        ''' <remarks></remarks>
        Public Use_AdditionalMultipliersOnShaft As Boolean
        ''' <summary>
        ''' The project constructor sets both shaft multipliers from the same resource value as the
        ''' other unit multipliers read with index 9.
        ''' </summary>
        Public MULT_Shaft_Friction As Double
        Public MULT_Shaft_Cohesion As Double

        ''' <summary>
        ''' The drilled pile steel settings
        ''' </summary>
        ''' <remarks></remarks>

        Public DrilledPile_SteelADH As Double
        Public DrilledPile_QRockMethod As Integer
        Public DrilledPile_NcrRock As Double
        Public Const RockQOption0 As Integer = 0
        Public Const RockQOption1 As Integer = 1
        ''' <summary>
        ''' Set in the parameterless constructor, while the other DrilledPile values are read in the
        ''' project constructor.
        ''' </summary>
        Public DrilledPile_Cfactor_Rock As Double
        Public DrilledPile_MethodSideRock As Integer
        Public Const SideRockOption0 As Integer = 0
        Public Const SideRockOption1 As Integer = 1
        Public Const SideRockOption2 As Integer = 2
        Public Const SideRockOption3 As Integer = 3
        Public Const SideRockOption4 As Integer = 4
        Public Const SideRockOption5 As Integer = 5


        ''' <summary>
        ''' The project constructor builds an empty table. CopyTo builds one from its project info
        ''' when it is still Nothing, and ModifyUnits converts it only when present.
        ''' </summary>
        Public Multipliers As DepthMultiplierTable


        Public PileSTRcode As Integer
        Public UseMobAxialForSTRcheckAxial As Boolean
        Public IncludePileWeight As Integer
        Public TorqueFactorProfile As Integer
        Public ApplyPileWeightCorrection As Boolean
        Public SelectedSoilLayer As Integer

        Public PileTestingMethod As Integer

        Public Const TestingOption0 As Integer = 0
        Public Const TestingOption1 As Integer = 1
        Public Const TestingOption2 As Integer = 2
        Public Const TestingOption3 As Integer = 3
        Public Const TestingOption4 As Integer = 4
        Public Const TestingOption5 As Integer = 5
        Public Const TestingOption6 As Integer = 6
        ''' <summary>
        ''' Holds the same value, 6, as TestingOption6, so PileTestingMethod cannot tell the two
        ''' names apart.
        ''' </summary>
        Public Const TestingOption6Alt As Integer = 6

        ''' <summary>
        ''' The percentage of piles tested
        ''' </summary>
        ''' <remarks></remarks>

        Public PercentTestedPiles As Double


        ''' <summary>
        ''' The risk factor used for the number of piles tested
        ''' </summary>
        ''' <remarks></remarks>
        Public PileRiskRating As PileRiskModule.PileRiskRating

        ''' <summary>
        ''' For the uplift test and settings
        ''' </summary>
        ''' <remarks></remarks>
        Public UseMaximumUpliftQultAsPercentageOfSVE As Boolean
        ''' <summary>
        ''' Read from resources by the parameterless constructor; the flag that goes with it keeps
        ''' its default False.
        ''' </summary>
        Public PercentMaxUpliftSVE As Double


        ''' <summary>
        ''' Shaft Resistance Limiting Mode
        ''' </summary>
        ''' <remarks></remarks>
        Public LimitShaftResistanceMode As Integer
        Public Const LimitShaftOption0 As Integer = 0
        Public Const LimitShaftOption1 As Integer = 1


        ''' <summary>
        ''' For the Torque
        ''' </summary>
        ''' <remarks></remarks>
        Public TorqueMethod As Integer
        Public Const TorqueCapacityOption0 As Integer = 0
        Public Const TorqueCapacityOption1 As Integer = 1
        Public Const TorqueCapacityOption2 As Integer = 2


        Public TorqueMethodKt_CapacityMode As Integer

        Public Const TorqueModeOption0 As Integer = 0
        Public Const TorqueModeOption1 As Integer = 1


        ''' <summary>
        ''' The down Drag's default settings
        ''' </summary>
        ''' <remarks></remarks>
        Public DownDragSettings As DownDragModule.DownDragAnalysisSettings

        ''' <summary>
        ''' Uplift capacity calculation methods
        ''' </summary>
        ''' <remarks></remarks>
        Public UpliftConeMethod As Integer

        Public UpliftDiameterMethod As Integer

        Public UpliftDiameterLimit As Double

        ''' <summary>
        ''' Both flags are True only when the resource integers they read are nonzero.
        ''' </summary>
        Public SalmanUseRockQU As Boolean
        Public SalmanDontLimitTCPto2INCH As Boolean

        ''' <summary>
        ''' The Timber piles support
        ''' </summary>
        ''' <remarks></remarks>
        Public TimberPilesUseCMI As Boolean
        Public TimberPileFactor As Double

        ''' <summary>
        ''' plug settings
        ''' </summary>
        ''' <remarks></remarks>
        Public PlugAnalysisMethod As Integer
        Public Const PlugAnalysisOption0 As Integer = 0
        Public Const PlugAnalysisOption1 As Integer = 1
        Public Const PlugAnalysisOption2 As Integer = 2

        Public PlugDepthMode As Integer
        Public Const PlugDepthOption0 As Integer = 0
        Public Const PlugDepthOption1 As Integer = 1

        ''' <summary>
        ''' A length: ModifyUnits scales it by U.L and rounds it to U.h digits. Both constructors
        ''' read the four plug settings from the same resource calls.
        ''' </summary>
        Public PlugDepthUser As Double
        Public PlugKfactor As Double

        ''' <summary>
        ''' The cpt driving
        ''' </summary>
        ''' <remarks></remarks>
        Public IgnoreCPTsoilStrengths As Boolean

        ''' <summary>
        ''' Constants for NorlandAdjustmentMethod, which the parameterless constructor reads from
        ''' resource index 3 and CopyTo carries over.
        ''' </summary>
        Public Const NorlandOption0 As Integer = 0
        Public Const NorlandOption1 As Integer = 1
        Public Const NorlandOption2 As Integer = 2

        'Option for limeStone
        Public FDOT_LimeStoneMethod As Integer
        ''' <summary>
        ''' The only named value for FDOT_LimeStoneMethod; both constructors read the field from a
        ''' resource integer.
        ''' </summary>
        Public Const LimeStoneOption1 As Integer = 1

#Region "Constructors"
        ''' <summary>
        ''' Builds the settings for a project: the defaults first, then overrides, with limits
        ''' rescaled when the project's unit system index is above the resource threshold.
        ''' </summary>
        Public Sub New(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            ' Must be the first statement. It runs the parameterless constructor, so Adhesion, the
            ' risk rating and the down-drag settings exist before the assignments below write into
            ' Adhesion.
            Me.New
            Shaft_Friction_Method = ShaftFrictionOption7
            ' Each Boolean here is True exactly when the resource integer it reads is nonzero.
            UseTorqueRatingMethod = BinaryResources.GetInt(1) <> 0
            UseSoilBonds = BinaryResources.GetInt(1) <> 0
            UseTorqueRatingMethod = BinaryResources.GetInt(1) <> 0
            UseSoilBonds = BinaryResources.GetInt(1) <> 0
            UseLimitingEffectiveStress = BinaryResources.GetInt(1) <> 0
            IncludeShaftFriction = BinaryResources.GetInt(1) <> 0
            UseShaftDisturbanceFactor = BinaryResources.GetInt(1) <> 0
            ReferenceLoad = BinaryResources.GetDouble(9)
            CPT_fsSideMethod = BinaryResources.GetInt(1)
            CPT_fs_PercentToUpper = BinaryResources.GetDouble(288)
            DfrCurrent = BinaryResources.GetDouble(291)
            DfrPrimary = BinaryResources.GetDouble(87)
            ' These assignments write into the Adhesion instance that Me.New created. Clim1 and
            ' Clim2 take their default values here before any unit rescaling below.
            Adhesion.Adhesion_Mode = BinaryResources.GetInt(1)
            SelectedSoilLayer = -1
            Adhesion.Cmult = BinaryResources.GetDouble(9)
            Adhesion.Clim1 = BinaryResources.GetDouble(9)
            Adhesion.Clim2 = BinaryResources.GetDouble(11)
            Adhesion.AdhesionAtLimit1 = BinaryResources.GetDouble(155)
            Adhesion.AdhesionAtLimit2 = BinaryResources.GetDouble(17)
            Adhesion.UseDFR_mult = BinaryResources.GetInt(0) <> 0
            Adhesion.IsPressured = BinaryResources.GetInt(1) <> 0
            Adhesion.Pressure = BinaryResources.GetDouble(97)
            Adhesion.GeoSafetyFactor = BinaryResources.GetDouble(11)
            Adhesion.AllSTR = BinaryResources.GetDouble(17)
            Adhesion.UseWire = BinaryResources.GetInt(0) <> 0
            Adhesion.StrandColor = Color.Black
            Adhesion.FixColor = Color.LightGray
            ElasticModification = BinaryResources.GetDouble(60)
            BearingCapEquation = BinaryResources.GetInt(1)
            ConsiderDisturbanceEffects = BinaryResources.GetInt(1) <> 0
            Settlement_Ymax = BinaryResources.GetDouble(11)
            Settlement_Aeffect = BinaryResources.GetDouble(88)
            Settlement_IncludeCorrosion = BinaryResources.GetInt(1) <> 0
            DrilledPile_SteelADH = BinaryResources.GetDouble(22)
            DrilledPile_NcrRock = BinaryResources.GetDouble(101)
            DrilledPile_QRockMethod = BinaryResources.GetInt(0)
            DrilledPile_MethodSideRock = BinaryResources.GetInt(0)
            ' Runs only for a unit system above the resource threshold. Each factor divides the
            ' MaterialTable entry at the threshold index by the entry at UnitSystem minus that
            ' index; a SectionModulus ratio of 0.5 halves Clim1 and Clim2 before they are rounded.
            If projectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                Settlement_Ymax = BinaryResources.GetDouble(60) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(projectInfo.UnitSystem - BinaryResources.GetInt(0)).Dx
                Adhesion.Clim1 *= (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(projectInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus)
                Adhesion.Clim2 *= (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(projectInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus)
                Adhesion.Clim1 = Math.Round(Adhesion.Clim1, BinaryResources.GetInt(2))
                Adhesion.Clim2 = Math.Round(Adhesion.Clim2, BinaryResources.GetInt(2))
                ' Pressure takes the same SectionModulus ratio times an extra resource factor, and
                ' it is not rounded afterwards.
                Adhesion.Pressure *= (BinaryResources.GetDouble(240) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(projectInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus)
            End If
            SoilFrictionFromSPT = BinaryResources.GetInt(1)
            Soil_EstimateE_FromSPT = BinaryResources.GetInt(1) <> 0
            Soil_EstimateSu_FromSPT = BinaryResources.GetInt(1) <> 0
            Settlement_EXP_Rf = BinaryResources.GetDouble(247)
            Use_AdditionalMultipliersOnShaft = BinaryResources.GetInt(1) <> 0
            MULT_Shaft_Cohesion = BinaryResources.GetDouble(9)
            MULT_Shaft_Friction = BinaryResources.GetDouble(9)
            ' Replaces any table with an empty one made by the parameterless DepthMultiplierTable
            ' constructor.
            Multipliers = New DepthMultiplierTable()
            UseMobAxialForSTRcheckAxial = BinaryResources.GetInt(1) <> 0
            IncludePileWeight = BinaryResources.GetInt(1)
            Settlement_Shaft_EXP = BinaryResources.GetDouble(9)
            Settlement_Shaft_RM = BinaryResources.GetDouble(15)
            Settlement_EXP_Rf = BinaryResources.GetDouble(247)
            PlugAnalysisMethod = BinaryResources.GetInt(1)
            PlugDepthMode = BinaryResources.GetInt(1)
            PlugDepthUser = BinaryResources.GetDouble(8)
            PlugKfactor = BinaryResources.GetDouble(9)
            FDOT_LimeStoneMethod = BinaryResources.GetInt(1)
        End Sub

        ''' <summary>
        ''' Sets the defaults shared by both constructors and creates the nested objects that CopyTo
        ''' and ModifyUnits rely on.
        ''' </summary>
        Public Sub New()
            ' Adhesion is built from CountryLookup's general information and its 3D project.
            Adhesion = New Calculations.Tieback(CountryLookup.GeneralInfo(), CountryLookup.Project3D)
            ExposureClassification = BinaryResources.GetInt(1)
            TXdotMethod = BinaryResources.GetInt(1)
            ForceHardShale = BinaryResources.GetInt(1) <> 0
            DCP_Method = BinaryResources.GetInt(1)
            IncludeSidewallFriction = BinaryResources.GetInt(1) <> 0
            DeltaDepth = BinaryResources.GetDouble(9)
            Settlement_EXP_Rf = BinaryResources.GetDouble(247)
            mTipBaseResistance = BinaryResources.GetDouble(9)
            mTipElasticResponse = BinaryResources.GetDouble(9)

            'settings for estimating values from CPT
            CPT_SearchD_aboveTip = BinaryResources.GetDouble(15)
            CPT_SearchD_belowTip = BinaryResources.GetDouble(15)

            'Settings for Drilled Piles
            DrilledPile_Cfactor_Rock = BinaryResources.GetDouble(58)
            ' -1 lies outside every zero-based index, so this starting value points at no soil
            ' layer in a list.
            SelectedSoilLayer = -1
            PileTestingMethod = BinaryResources.GetInt(1)
            PercentTestedPiles = BinaryResources.GetDouble(9)
            ' Creating these two here means the Clone calls in CopyTo have an object to act on for
            ' any constructed instance.
            PileRiskRating = New PileRiskModule.PileRiskRating()
            PercentMaxUpliftSVE = BinaryResources.GetDouble(373)
            TorqueMethodKt_CapacityMode = BinaryResources.GetInt(1)
            DownDragSettings = New DownDragModule.DownDragAnalysisSettings()

            'For uplift methodology
            UpliftConeMethod = BinaryResources.GetInt(1)
            UpliftDiameterMethod = BinaryResources.GetInt(1)
            UpliftDiameterLimit = BinaryResources.GetDouble(92)

            SalmanUseRockQU = BinaryResources.GetInt(1) <> 0
            SalmanDontLimitTCPto2INCH = BinaryResources.GetInt(1) <> 0

            ''''''TIMBER piles
            TimberPilesUseCMI = BinaryResources.GetInt(1) <> 0
            TimberPileFactor = BinaryResources.GetDouble(9)

            'Plugs
            PlugAnalysisMethod = BinaryResources.GetInt(1)
            PlugDepthMode = BinaryResources.GetInt(1)
            PlugDepthUser = BinaryResources.GetDouble(8)
            PlugKfactor = BinaryResources.GetDouble(9)

            IgnoreCPTsoilStrengths = BinaryResources.GetInt(1) <> 0
            NorlandAdjustmentMethod = BinaryResources.GetInt(3)

            FDOT_LimeStoneMethod = BinaryResources.GetInt(1)
        End Sub
#End Region


        ''' <summary>
        ''' Writes this instance's settings into C2, which must already be constructed, because its
        ''' Adhesion and Multipliers are written into rather than replaced. MyI is used only to
        ''' build a multiplier table when this instance has none.
        ''' </summary>
        Public Sub CopyTo(ByRef C2 As PileAnalysisSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2)


            'soil
            C2.FS_HelicalBearing = FS_HelicalBearing
            C2.FS_HelicalShaft = FS_HelicalShaft

            C2.UseTorqueRatingMethod = Me.UseTorqueRatingMethod
            C2.UseSoilBonds = UseSoilBonds
            C2.UseSoilBonds = UseSoilBonds
            C2.UseLimitingEffectiveStress = Me.UseLimitingEffectiveStress
            C2.LimitSVE = Me.LimitSVE

            C2.TorqueFactorProfile = Me.TorqueFactorProfile
            C2.ApplyPileWeightCorrection = ApplyPileWeightCorrection
            C2.TorqueRating = Me.TorqueRating

            C2.IncludeShaftFriction = Me.IncludeShaftFriction
            C2.DfrCurrent = Me.DfrCurrent
            C2.DfrPrimary = Me.DfrPrimary
            'drag load
            C2.Adhesion.Adhesion_Mode = Me.Adhesion.Adhesion_Mode
            C2.Adhesion.Cmult = Me.Adhesion.Cmult
            C2.Adhesion.Clim1 = Me.Adhesion.Clim1
            C2.Adhesion.Clim2 = Me.Adhesion.Clim2
            C2.Adhesion.AdhesionAtLimit1 = Me.Adhesion.AdhesionAtLimit1
            C2.Adhesion.AdhesionAtLimit2 = Me.Adhesion.AdhesionAtLimit2
            C2.Adhesion.UseDFR_mult = Me.Adhesion.UseDFR_mult
            C2.Adhesion.IsPressured = Me.Adhesion.IsPressured

            C2.Adhesion.Pressure = Me.Adhesion.Pressure
            C2.Adhesion.GeoSafetyFactor = Me.Adhesion.GeoSafetyFactor
            C2.Adhesion.AllSTR = Me.Adhesion.AllSTR
            C2.Adhesion.UseWire = Me.Adhesion.UseWire
            C2.Adhesion.StrandColor = Me.Adhesion.StrandColor
            C2.Adhesion.FixColor = Me.Adhesion.FixColor

            C2.UseShaftDisturbanceFactor = Me.UseShaftDisturbanceFactor
            C2.ReferenceLoad = Me.ReferenceLoad

            'Rock
            C2.DrilledPile_SteelADH = Me.DrilledPile_SteelADH
            C2.DrilledPile_NcrRock = Me.DrilledPile_NcrRock
            C2.DrilledPile_QRockMethod = Me.DrilledPile_QRockMethod

            C2.DrilledPile_Cfactor_Rock = Me.DrilledPile_Cfactor_Rock
            C2.DrilledPile_MethodSideRock = Me.DrilledPile_MethodSideRock

            C2.ElasticModification = Me.ElasticModification

            C2.SelectedSoilLayer = Me.SelectedSoilLayer

            'corrosion and design life
            C2.ExamineDesignLife = Me.ExamineDesignLife
            C2.TimeDesign = Me.TimeDesign
            C2.CorrosionApproach = Me.CorrosionApproach
            'corrosion exposure
            C2.ExposureClassification = Me.ExposureClassification

            'Shaft friction method
            C2.Shaft_Friction_Method = Me.Shaft_Friction_Method
            C2.IncludeTipResistance = Me.IncludeTipResistance

            'Limit bearing to Dgamma
            C2.OptionLimitBearingDgamma = Me.OptionLimitBearingDgamma
            C2.LimitFactorBearingDgamma = Me.LimitFactorBearingDgamma

            'Bearing Cap
            C2.BearingCapEquation = Me.BearingCapEquation
            C2.BearingCapacityFormulation = Me.BearingCapacityFormulation

            C2.IncludeSidewallFriction = Me.IncludeSidewallFriction
            C2.PerformDepthAnalysis = Me.PerformDepthAnalysis
            C2.DeltaDepth = Me.DeltaDepth
            C2.MaxDepth = Me.MaxDepth

            'Settlement settings
            C2.PerformSettlementAnalysis = Me.PerformSettlementAnalysis
            C2.DefineCapFromSettlement = Me.DefineCapFromSettlement
            C2.Settlement_Shaft_RM = Me.Settlement_Shaft_RM
            C2.Settlement_Shaft_EXP = Me.Settlement_Shaft_EXP

            C2.Settlement_Ymax = Me.Settlement_Ymax

            C2.Settlement_Aeffect = Me.Settlement_Aeffect

            C2.Settlement_IncludeCorrosion = Me.Settlement_IncludeCorrosion
            C2.Settlement_EXP_Rf = Me.Settlement_EXP_Rf
            'settings for optimizing the settlement curve
            C2.Settlement_UseForOptimization = Me.Settlement_UseForOptimization

            'Disturbance effects settings
            C2.ConsiderDisturbanceEffects = Me.ConsiderDisturbanceEffects
            'settings for tip response
            C2.ConsiderCustomTipResponse = Me.ConsiderCustomTipResponse
            C2.mTipBaseResistance = Me.mTipBaseResistance
            C2.mTipElasticResponse = Me.mTipElasticResponse

            'Soil correlations
            C2.SoilFrictionFromSPT = Me.SoilFrictionFromSPT
            C2.Soil_EstimateE_FromSPT = Me.Soil_EstimateE_FromSPT
            C2.Soil_EstimateSu_FromSPT = Me.Soil_EstimateSu_FromSPT
            C2.Soil_EstimateOCR_FromSPT = Me.Soil_EstimateOCR_FromSPT

            C2.Soil_EstimateRQD_FromRecord = Me.Soil_EstimateRQD_FromRecord

            C2.Use_AdditionalMultipliersOnShaft = Me.Use_AdditionalMultipliersOnShaft
            C2.MULT_Shaft_Cohesion = Me.MULT_Shaft_Cohesion
            C2.MULT_Shaft_Friction = Me.MULT_Shaft_Friction

            ' This may assign this instance's own Multipliers, so CopyTo can change the source as
            ' well as the target.
            If Multipliers Is Nothing Then Multipliers = New DepthMultiplierTable(MyI)

            ' Copy is called on the source with the target's table as its argument, so
            ' C2.Multipliers is passed as it stands.
            Multipliers.Copy(C2.Multipliers)


            C2.PileSTRcode = Me.PileSTRcode
            C2.UseMobAxialForSTRcheckAxial = Me.UseMobAxialForSTRcheckAxial
            C2.IncludePileWeight = Me.IncludePileWeight

            ''CPT values
            C2.CPT_fsSideMethod = Me.CPT_fsSideMethod
            C2.CPT_fs_PercentToUpper = Me.CPT_fs_PercentToUpper

            C2.CPT_TipMethod = Me.CPT_TipMethod
            C2.CPT_TipSearchMethod = Me.CPT_TipSearchMethod
            C2.CPT_TipUseGeometricAverage = CPT_TipUseGeometricAverage
            C2.CPT_SearchD_aboveTip = Me.CPT_SearchD_aboveTip
            C2.CPT_SearchD_belowTip = Me.CPT_SearchD_belowTip

            'Piletestingsettings
            C2.PileTestingMethod = Me.PileTestingMethod
            C2.PercentTestedPiles = Me.PercentTestedPiles
            C2.UseMaximumUpliftQultAsPercentageOfSVE = Me.UseMaximumUpliftQultAsPercentageOfSVE
            C2.PercentMaxUpliftSVE = Me.PercentMaxUpliftSVE
            ' C2 gets the result of Clone, not this instance's reference.
            C2.PileRiskRating = Me.PileRiskRating.Clone

            C2.SettlementAnalysisCurves = SettlementAnalysisCurves

            'For shaft limiting.....
            C2.LimitShaftResistanceMode = Me.LimitShaftResistanceMode

            C2.TorqueMethod = Me.TorqueMethod

            ' DownDragSettings also goes through Clone; the fields after it are plain value
            ' copies.
            C2.DownDragSettings = Me.DownDragSettings.Clone
            C2.UpliftConeMethod = UpliftConeMethod
            C2.UpliftDiameterMethod = UpliftDiameterMethod
            C2.UpliftDiameterLimit = UpliftDiameterLimit

            C2.UseTexasDOTcone = UseTexasDOTcone
            C2.TXdotMethod = Me.TXdotMethod
            C2.ForceHardShale = Me.ForceHardShale

            C2.SalmanUseRockQU = Me.SalmanUseRockQU
            C2.SalmanDontLimitTCPto2INCH = Me.SalmanDontLimitTCPto2INCH
            'for timber piles
            C2.TimberPilesUseCMI = TimberPilesUseCMI

            C2.TorqueMethodKt_CapacityMode = Me.TorqueMethodKt_CapacityMode

            C2.DCP_Method = DCP_Method
            'Plugs
            C2.PlugAnalysisMethod = PlugAnalysisMethod
            C2.PlugDepthMode = PlugDepthMode
            C2.PlugDepthUser = PlugDepthUser
            C2.PlugKfactor = PlugKfactor

            'cpt bearing request
            C2.IgnoreCPTsoilStrengths = Me.IgnoreCPTsoilStrengths
            C2.NorlandAdjustmentMethod = Me.NorlandAdjustmentMethod
            'Limestone option
            C2.FDOT_LimeStoneMethod = Me.FDOT_LimeStoneMethod

        End Sub


        ''' <summary>
        ''' Starts from a resource default. Select Case takes the first case that matches, in order:
        ''' FormulationDefault, then two values read from resources. Only the FormulationDefault
        ''' case with UseDFR_mult set returns Adhesion.DFRmult.
        ''' </summary>
        Public Function Return_Friction_Factor() As Double
            Dim myresult As Double = BinaryResources.GetDouble(9)
            Select Case Shaft_Friction_Method
                Case FormulationDefault
                    If Adhesion.UseDFR_mult = True Then
                        myresult = Adhesion.DFRmult
                    End If

                ' These case expressions are evaluated at run time, in order, so a value equal to
                ' FormulationDefault is handled by the first case, not by this one.
                Case BinaryResources.GetInt(0)
                    myresult = BinaryResources.GetDouble(9)
                Case BinaryResources.GetInt(20)
                    myresult = BinaryResources.GetDouble(9)
            End Select


            Return myresult
        End Function

        ''' <summary>
        ''' Converts the dimensional settings in place by multiplying them by the factors in U, so
        ''' calling it twice converts twice. DoRound rounds each converted value to the digit count
        ''' that U gives for its kind.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            'sets
            TorqueRating *= U.Moment

            ' Both adhesion limits are reset to their resource values instead of being multiplied
            ' by a factor of U.
            Adhesion.AdhesionAtLimit1 = BinaryResources.GetDouble(155)
            Adhesion.AdhesionAtLimit2 = BinaryResources.GetDouble(17)

            'drag load
            Adhesion.Clim1 *= U.SectionModulus
            Adhesion.Clim2 *= U.SectionModulus

            'Limit SVE for pile capacity calculations
            LimitSVE *= U.SectionModulus

            'depth analysis settings
            DeltaDepth *= U.L
            MaxDepth *= U.L
            'settlement
            Me.Settlement_Ymax *= U.Dx

            PlugDepthUser *= U.L

            ' With U.h = 2, a converted DeltaDepth of 1.524 becomes 1.52; TorqueRating and
            ' Settlement_Ymax use U.rF and U.j digits instead.
            If DoRound = True Then
                TorqueRating = Math.Round(TorqueRating, U.rF)
                DeltaDepth = Math.Round(DeltaDepth, U.h)
                MaxDepth = Math.Round(MaxDepth, U.h)
                Settlement_Ymax = Math.Round(Settlement_Ymax, U.j)

                PlugDepthUser = Math.Round(PlugDepthUser, U.h)
            End If
            ' Nested settings convert themselves with the same U and DoRound, and only when they
            ' are present.
            If Multipliers Is Nothing = False Then Multipliers.ModifyUnits(U, DoRound)

            If DownDragSettings Is Nothing = False Then DownDragSettings.ModifyUnits(U, DoRound)
        End Sub


    End Class
End Module
