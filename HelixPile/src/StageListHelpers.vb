Option Strict Off

Imports System.Math

''' <summary>
''' Holds the per-stage settings of a wall design section and the helpers that list, copy, reset and
''' query them. The UpdateStageListComboBox overloads fill a combo box with one entry per stage, in
''' stage order. StageSettings keeps each stage's analysis options, ground surfaces, water data and
''' results as public fields. Its methods reset defaults, read surface elevations, clean and edit
''' the surface point arrays, copy settings to another stage and read or write stage lists as XML.
''' SoilCodeEntry records are kept in StageSettings.MultCode and drive the multiple-code lookups.
''' WedgeSettings is a value type held in each stage as WedgeSettingsData.
''' </summary>
Module StageListHelpers
    ''' <summary>
    ''' These values are matched against TiebackSTRMethod in ReturnTiebackSTRfactor to choose how
    ''' the tieback structural factor is found.
    ''' </summary>
    Public Const ModeZero = 0
    Public Const ModeOne = 1
    Public Const ModeTwo = 2
    Public Const ModeThree = 3

    'Construction stage is considered as the unit of individual calculation

    Public Sub UpdateStageListComboBox(ByRef stages As List(Of StageSettings), ByRef combo As ComboBox)
        ' The items are cleared before the null check, so a call with no stage list leaves an
        ' empty combo rather than the previous stage names.
        combo.Items.Clear()


        Dim dpt As Integer
        Dim MyString As String

        If stages Is Nothing Then Exit Sub

        ' Items are added in list order, so a combo index selects the stage with the same index in
        ' the list.
        For dpt = 0 To stages.Count - 1
            MyString = stages(dpt).Name
            ' In VB a Nothing name also compares equal to "", so both unnamed and null-named
            ' stages get a label built from the index. For example, an unnamed stage at index 3
            ' shows 3 followed by the decoded suffix.
            If MyString = "" Then
                MyString = dpt & TextDecoder.Decode("", 62104)
            End If
            combo.Items.Add(MyString)
        Next dpt

    End Sub

    ''' <summary>
    ''' Same as the list overload but reads the stages through the wall model; only the model itself
    ''' is null-checked, so model.Stages must exist.
    ''' </summary>
    Public Sub UpdateStageListComboBox(ByRef model As StageHelpers.WallModel, ByRef combo As ComboBox)
        combo.Items.Clear()


        Dim dpt As Integer
        Dim MyString As String

        If model Is Nothing Then Exit Sub

        ' Count - 1 is -1 for an empty stage list, so the loop adds nothing and the combo stays
        ' empty.
        For dpt = 0 To model.Stages.Count - 1
            MyString = model.Stages(dpt).Name
            If MyString = "" Then
                MyString = dpt & TextDecoder.Decode("", 61325)
            End If
            combo.Items.Add(MyString)
        Next dpt

    End Sub

    ''' <summary>
    ''' Array overload; GetUpperBound(0) is -1 for a zero-length array, so an empty array adds no
    ''' items.
    ''' </summary>
    Public Sub UpdateStageListComboBox(ByRef stages As StageSettings(), ByRef combo As ComboBox)
        combo.Items.Clear()


        Dim dpt As Integer
        Dim MyString As String

        If stages Is Nothing Then Exit Sub

        For dpt = 0 To stages.GetUpperBound(0)
            MyString = stages(dpt).Name
            If MyString = "" Then
                MyString = dpt & TextDecoder.Decode("", 61183)
            End If
            combo.Items.Add(MyString)
        Next dpt

    End Sub

    ''' <summary>
    ''' Mutable record of one construction stage, read and written field by field by the analysis,
    ''' the forms and the XML code. Many fields start from BinaryResources values at construction.
    ''' SetDefaultStageMethods later resets only a subset, so fields it does not touch keep their
    ''' values.
    ''' </summary>
    Public Class StageSettings

        ''' <summary>
        ''' An empty or Nothing name makes UpdateStageListComboBox show an index-based label in its
        ''' place. Copy only passes the name on when asked to.
        ''' </summary>
        Public Name As String
        Public Converge As Double
        ''' <summary>
        ''' The methods below treat the last LeftSurface point and the first RightSurface point as
        ''' the pair whose elevation difference is the excavation height. Most of them index
        ''' LeftSurface without a null check, so it must exist before they run.
        ''' </summary>
        Public LeftSurface() As GraphDrawing2.DataPoint
        ''' <summary>
        ''' Unlike LeftSurface, RightSurface may be Nothing. Several getters then fall back to
        ''' LeftSurface or to a resource value, and MoveDX and SetLevel skip it.
        ''' </summary>
        Public RightSurface() As GraphDrawing2.DataPoint
        ''' <summary>
        ''' Read by both GetLeftRightWaterElev overloads and copied field by field by
        ''' CopyStage_WaterData. MoveDX shifts its CustomSurface together with the ground surfaces.
        ''' </summary>
        Public WaterData As New FlowBoundaryHelpers.AnalysisOptions
        Public DR_Side As Integer
        Public GeneralInfo As New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings
        Public UseConventional As Boolean
        Public UseSprings As Boolean
        Public UseFE As Boolean
        ' With the finite element analysis, the nails' forces of the stage are the FE beams' (the
        ' nail stress checks skip their own): no file sets it, False.
        Public UseBeamMethod As Boolean
        Public SpringIsCalculated As Boolean

        'RIGID BLOCK-HELIX SOLUTION
        Public UseRigidBlockHelix As Boolean 'Use rigid block helix solution
        Public RigidBlockIsMatrix As Boolean 'RigidBlock is RigidMatrix
        Public SkinFrictionActiveOnly As Boolean 'skin friction is active force only
        Public DriveMethod As Integer
        Public Drive_Ka, Drive_Ko, Drive_Peck As Boolean
        Public Drive_KaTrapezoid As Boolean
        Public Drive_Ka_Mult As Double
        Public Drive_Ka_Htri As Double
        Public Drive_Ka_HtriBot As Double
        Public Drive_Zero_BelowSubgrade As Boolean
        Public Drive_Custom As Boolean
        Public Drive_TwoStep_Rect As Boolean
        Public DriveOption As Boolean = True
        Public Drive_ForceKaBelowSubgrade As Boolean
        Public Drive_FHWA As Boolean
        ''' <summary>
        ''' SetDefaultStageMethods resets this to the same resource value. GET_ClassicalAssumptions
        ''' prints it, rounded to 3 decimals, when DriveMethod is 8.
        ''' </summary>
        Public DriveLimitFS As Double = BinaryResources.GetDouble(17)
        Public Drive_TwoStep_RM1 As Double
        Public Drive_TwoStep_RM2 As Double
        'Resist
        Public ActiveCohesionLimit As Double = BinaryResources.GetDouble(87) 'qlim of cohesion active
        ''' <summary>
        ''' Compared against the ActiveMode0 to ActiveMode4 constants below; SetDefaultStageMethods
        ''' sets it to 0.
        ''' </summary>
        Public ActiveMode As Integer
        Public Const ActiveMode0 = 0
        Public Const ActiveMode1 = 1
        Public Const ActiveMode2 = 2
        Public Const ActiveMode3 = 3
        Public Const ActiveMode4 = 4

        ''' <summary>
        ''' SetDefaultStageMethods rebuilds this and the other three pressure profiles as two
        ''' points: wall top and wall top minus wall length, both with the same resource pressure.
        ''' </summary>
        Public PressureRecord As New UnitConversions.PressureProfile
        Public UseCustomPressure As Boolean
        Public PressureMode As Integer
        Public PressureTop As Double
        Public PressureBottom As Double

        Public Const PressureMode0 = 0
        Public Const PressureMode1 = 1
        Public SurchargeMode As Integer
        Public SurchargeFactor As Double = BinaryResources.GetDouble(4)
        Public UseSurchargeLimit As Boolean
        Public SurchargeLimit As Double
        Public Const SurchargeMode0 = 0
        Public Const SurchargeMode1 = 1
        Public Const SurchargeMode2 = 2
        Public Const SurchargeMode3 = 3
        Public FrictionMode As Integer = 0
        Public FrictionActive As Double = BinaryResources.GetDouble(8)
        Public FrictionPassive As Double = BinaryResources.GetDouble(8)
        Public ActiveLine As StageArrayUtils.LineState
        Public UseActiveLine As Boolean
        Public UseActiveLimit As Boolean
        Public UseActiveCutoff As Boolean = True
        ''' <summary>
        ''' PassiveMethod picks the labels in ReturnKpShortString and ReturnKpLongString.
        ''' AtRestMethod 0 to 3 picks the at-rest text in GET_ClassicalAssumptions, and both default
        ''' to 1.
        ''' </summary>
        Public PassiveMethod, AtRestMethod As Integer
        Public Resist_Ko, Resist_Kp As Boolean
        Public Resist_Ko_Custom As Boolean
        Public Resist_Ko_M As Double
        Public Resist_KpDIV As Double
        Public Resist_KpMult As Boolean

        Public Resist_UseCaquot As Boolean
        Public Resist_CaquotEquation As Boolean '0=[Kp1]   1=[Kp2+1]
        Public Resist_UseLancellotta As Boolean
        Public PassiveMultiply As Boolean
        Public PassiveSearchStep As Double
        Public UpperPressure As New UnitConversions.PressureProfile
        Public PassiveCrossing As New StageArrayUtils.SurfaceCrossing
        Public UsePassiveCrossing, UsePassiveLimit As Boolean
        Public PassiveLimit As Double
        Public FreeEarth As Boolean
        Public FixedEarth As Boolean
        Public ActiveWallInFreeEarth As Boolean

        Public Multi_Auto As Boolean
        Public Multi_Fixed As Boolean
        Public Mutli_PreviousDx As Boolean
        Public Multi_DistributeF As Boolean

        Public Use_FS_ROT As Boolean
        Public Use_FS_Moment As Boolean
        Public Use_FS_PAS As Boolean
        Public Use_FS_Embed As Boolean

        Public UseActiveFriction, UsePassiveFriction As Boolean

        Public SoilModel As Integer = 0
        Public Const SoilModel0 = 0
        Public Const SoilModel1 = 1
        Public Const SoilModel2 = 2

        Public StiffnessMode As Integer = 0
        Public Const StiffnessMode0 = 0
        Public Const StiffnessMode1 = 1
        Public StiffnessFactor As Double = BinaryResources.GetDouble(8)
        Public SlopeIndex As Integer
        Public SlopeResult As SlopeStability2.SlopeAnalysis
        Public HasSlopeResult As Boolean
        Public ResultValue1, ResultValue2, ResultValue3, ResultValue4, ResultValue5, ResultValue6, ResultValue7, ResultValue8, ResultValue9, ResultValue10, ResultValue11, ResultValue12, ResultValue13, ResultValue14, ResultValue15, ResultValue16, ResultValue17, ResultValue18 As Double
        Public UseStageResults As Boolean = False
        Public UseStageChecks As Boolean = False
        Public ResultMode As Integer = 0
        Public WaterCalculation As WallAnalysis2.ArchingRatios
        Public UseWaterCalculation As Boolean = False
        Public IsCalculated As Boolean
        Public CodeSettings As New SoilCodeDefaults.FactorSetBasic()
        Public UseNetWaterForceMethod As Boolean
        Public ReferenceFactors(,) As FlowBoundaryHelpers.FlowNode

        Public UseReferenceFactors As Boolean
        Public ReferenceLeft, ReferenceRight As Double

        Public UseStrengthReduction As Boolean

        Public UseWallFRA As Boolean
        Public UseWallFRP As Boolean
        Public UseWallKaC As Boolean
        Public UseWallKpC As Boolean
        Public UseWallAxial As Boolean
        Public UseWallFS As Boolean
        Public FS_STR_Wall As Double
        Public CalculateStrengthRatios As Boolean
        Public SurfaceBoundaries(,) As SlopeStability2.SlipPoint
        Public WallBoundary As SlopeStability2.SlopeSurfaceData
        Public SoilProfileData As SlopeStability2.SlopeAnalysis
        Public WallSpacing As SlopeStability2.SlipPoint
        Public SurfaceLines() As SurfaceLineModule.SurfaceLine
        ''' <summary>
        ''' Cleared by SetDefaultStageMethods and shifted line by line in MoveDX.
        ''' </summary>
        Public SurfaceLineList As New List(Of SurfaceLineModule.SurfaceLine)
        Public UseSurfaceLines As Boolean
        Public MainSurfaceLine As New SurfaceLineModule.SurfaceLine()
        Public OptionStoreIntermediateSlopes As Boolean
        ''' <summary>
        ''' SetDefaultStageMethods staggers the start date by stage index and sets the end date from
        ''' the default duration, so these dates start out consistent with Stage_Duration.
        ''' </summary>
        Public Stage_StartDate As Date
        Public Stage_EndDate As Date
        Public Stage_Overlap As Double
        Public Stage_Duration As Double
        Public Calculate_BasalFS As Boolean
        Public FS_BasalStability As Double
        Public UseEquations As Boolean
        Public SoilLayerList As New List(Of EquationModule.Equation)
        Public StabilityValue1 As Double
        Public StabilityValue2 As Double
        Public StabilityValue3 As Double
        Public StabilityValue4 As Double
        Public StabilityValue5 As Double
        Public Clough_Calculate As Boolean
        Public Clough_Factors As Boolean
        Public UseClough3D As Boolean
        'Undrained
        Public UndrainedAnalysis As Integer
        Public SoilCode_Use As Boolean
        Public SoilCode_Index As Integer
        Public SoilCode_Case As Integer
        Public UseZBuffer As Boolean
        Public UseRiskLateral As Boolean
        Public UseRiskVertical As Boolean

        Public MaxIterations As Integer
        Public WallPoints() As GraphDrawing2.DataPoint
        Public WallXValues() As Double
        Public WallYValues() As Double
        Public BasalValue1 As Double
        Public BasalValue2 As Double
        Public BasalValue3 As Double
        Public BasalValue4 As Double
        Public BasalValue5 As Double
        Public BasalValue6 As Double
        Public PseudoVerticalRatio As Double
        Public PseudoVerticalDefault As Double
        Public BasalValue7 As Double
        Public BasalMinDepth As Double
        Public UseBasalValues As Boolean
        Public BasalValue8 As Double
        Public BasalValue9 As Double
        Public MaterialTension As Double
        Public MaterialModulus As Double
        Public MaterialYield As Double
        Public MaterialValue1 As Double
        Public MaterialValue2 As Double
        Public MaterialValue3 As Double
        Public MaterialValue4 As Double
        Public MaterialValue5 As Double
        Public SlopeFactor As Double
        Public MaterialValue6 As Double
        Public MaterialValue7 As Double
        Public MaterialValue8 As Double
        Public UPRESSL As New UnitConversions.PressureProfile
        Public LowerPressure As New UnitConversions.PressureProfile
        Public CalculateFromToe As Boolean
        Public STRIP_BETA As Double
        Public StrutArray() As UnitConversions.WallForces
        Public StrutData As UnitConversions.WallForces
        Public UseMultipleCodes As Boolean
        ''' <summary>
        ''' List of per-code switches queried by Mult_Codes and Mult_CodesIsIncluded.
        ''' SetDefaultStageMethods leaves exactly one fresh entry in it, and Copy_Methods makes sure
        ''' the target list is not left empty.
        ''' </summary>
        Public MultCode As New List(Of SoilCodeEntry)

        Public mClay As Double 'depth
        Public mElasticLoads As Double

        Public Use50PerCentLimitStiffProfiles As Boolean

        Public Zcut As Double
        Public Use_Zcut As Boolean

        Public EQ_Use As Boolean
        'Stage DEFAULTS SPECIFIED BY THE EQ_Apply to methodology will be applied here
        Public EQ_ApplyStageDefaults As Boolean

        Public EQ_Method As Integer
        Public EQ_UseCodeAx As Boolean
        Public EQ_CodeIndex As Integer
        Public EQ_ax As Double
        Public EQ_ay As Double
        Public EQ_az As Double
        Public EQ_B As Double
        Public EQ_Hexc As Boolean
        Public EQ_Utop As Double
        Public EQ_Ubot As Double
        Public EQ_Ztop As Double
        Public EQ_Zbot As Double
        Public EQ_Ru As Double
        Public EQ_kFlag As Integer
        Public EQ_St As Double
        Public EQ_AutoDisplacement As Boolean
        Public EQ_aHbase As Double
        'Method III
        Public EQ_S As Double
        Public EQ_R As Double
        Public EQ_Gamma As Double
        'Method IV
        Public EQ_kH As Double
        Public EQ_Kv_UH As Double
        Public EQ_Kv_DH As Double
        Public EQ_ZS As Double
        Public EQ_DXallowDes As Double
        Public EQ_VmaxByAmax As Double
        Public EQ_aMax As Double
        Public EQ_Tc As Double
        Public EQ_vMax As Double
        'for R-factor
        Public EQ_Fo As Double
        Public EQ_SoilType As String
        Public EQ_WallIsRigid As Boolean
        Public EQ_UseCustomHwall As Boolean
        Public EQ_UseWallInertia As Boolean

        Public EQ_Hwall As Double
        Public EQ_ITA_alpha As Double
        Public EQ_ITA_beta As Double
        Public EQ_ITA_Us As Double
        Public EQ_Rmethod As Integer
        Public EQ_HydroDynamic_UsePressures As Boolean
        Public EQ_Factor1 As Double
        Public EQ_Factor2 As Double

        Public EQ_UseCustomTrapezoid As Boolean
        Public EQ_TrapTopPercent As Double

        Public EQ_IgnoreFreeWaterHydrodynamic As Boolean

        Public EQ_UseAutoActiveSearchFX_EQ As Boolean
        Public EQ_MO_TO_ROCK As Boolean
        'Only for MO
        Public MononobeFormulation As Integer = 0
        Public Const MononobeFormulation0 = 0
        Public Const MononobeFormulation1 = 1

        'FREE AND FIXED FACTOR OF SAFETIES
        Public PressureSettings As New UnitConversions.PressureProfile
        Public UseFreeFixedFS As Boolean = False
        Public FreeFixedFS As Double
        Public IncludeInReport As Boolean
        Public Use_UserTiebackGEOFS As Boolean
        Public FS_TiebackGEO As Double
        Public Use_UserTiebackSTRFS As Boolean
        Public TiebackSTRMethod As Integer
        Public FS_TiebackSTR As Double
        Public TiebackSTRDefaultFS As Double = BinaryResources.GetDouble(17)

        Public UseMaxPassivePressure As Boolean
        Public PassiveMaxPressure As Double

        Public UseElasticityRigidityEquations As Boolean
        'Paratie
        Public PARATIE_UseConventionalFS As Boolean
        Public UseLongTermConditions As Boolean
        Public UseWedgeOptimization As Boolean

        Public IsRightTopLimited As Boolean = False
        Public IsLeftTopLimited As Boolean = False
        'EQ
        Public WallBottomActive As Double
        Public WallTopActive As Double

        ''' <summary>
        ''' A Structure held in a field, so SetDefaultStageMethods can assign its members in place.
        ''' If this became a property, those member assignments would not compile, because a
        ''' property returns a copy of the value.
        ''' </summary>
        Public WedgeSettingsData As StageListHelpers.WedgeSettings

        Public UseUpperLimit As Boolean
        Public UseLowerLimit As Boolean
        Public LimitValue1, LimitValue2 As Double
        Public LimitValue3, LimitValue4 As Double
        Public LimitValue5, LimitValue6 As Double

        'MULTIPLE GROUNDWATER TABLES
        Public UseDifferentCenterWaterEL As Boolean
        Public WaterElevationCenter As Double
        Public UseCenterWaterDrawdown As Boolean

        Public UseSeepage As Boolean
        Public IncludeWallFrictionForClays As Boolean

        Public SlopeCharacterize As Integer
        Public FSslopeMinSuggested As Double
        'XLOAD
        Public Calculate_AxialGEO As Boolean
        Public UseAxialMethod As Boolean
        'XROCK
        Public RockMode As Integer
        Public RockValue As Double
        Public UseSimpleSpanMoments As Boolean

        Public UseTipWedge As Boolean
        Public TipWedgeValue As Double

        ''' <summary>
        ''' Also a Structure held in a field, so its HasMin, HasMax, MinValue and MaxValue members
        ''' are set directly by SetDefaultStageMethods.
        ''' </summary>
        Public WedgeSettings As New StageArrayUtils.ValueFlags
        Public FactorSettingsLeft As WallAnalysis2.AnalysisSettings
        Public FactorSettingsRight As WallAnalysis2.AnalysisSettings
        Public SoilSettings As New SlopeWedgeModule.TipWedgeCase()
        Public FactorSet As New ArchingCalculator.ArchingSettings()

        Public ShearSettings As New SheetPileDesign.CorrosionParameters()
        Public LoadTestIndex As Integer

        'factor of safety
        Public SafetyFactorMode As Integer
        Public UseCustomTolerance As Boolean
        Public CustomTolerancePercent As Double

        Public ToleranceMode As Integer
        Public Const ToleranceMode0 = 0
        Public Const ToleranceMode1 = 1
        Public Const ToleranceMode2 = 2
        Public Const ToleranceMode3 = 3
        Public Const ToleranceMode4 = 4
        Public ToleranceIndex As Integer
        Public DX() As Double
        Public DXCount As Integer

        Public WaveBaseValue As Double
        Public WaveSettings As New WaveAnalysisModule.WaveAnalysisSettings
        Public FloodSettings As New DebrisLoadModule.FloodAnalysisSettings
        Public WaveMode As Integer = 0
        Public UseWave As Boolean

        Public WaveValue1 As Double
        Public WaveValue2 As Double

        Public PileSTRcode As Integer
        Public SupportSettings As New SectionModels.SectionParams
        Public PileMode As Integer = 0
        Public UsePileOption1 As Boolean = False
        Public UsePileOption2 As Boolean = False

        Public MyXML As New FormulaFormatting.FractionBuilder()
        Public StageFlag As Boolean
        'MAIN
        Public MainFactor As Double = BinaryResources.GetDouble(9)
        Public EquationSettings As New WallPressureModule.WallPressureSettings()

        Public LayerCodeList As New List(Of CompactorCalculations.RollerSegment)
        Public SoilLayerData As New ReinforcementLists.RFactorModel()

        Public LoadSettings As New AnchorModule.ReinforcementParameters()

        ''' <summary>
        ''' The three envelopes differ only in the resource values given to Span and LowerPressure
        ''' when the stage is constructed.
        ''' </summary>
        Public CurveSettingsA As New AnchorModule.PressureEnvelope() With {.Span = BinaryResources.GetDouble(83), .LowerPressure = BinaryResources.GetDouble(9)}
        Public CurveSettingsB As New AnchorModule.PressureEnvelope() With {.Span = BinaryResources.GetDouble(475), .LowerPressure = BinaryResources.GetDouble(51)}
        Public CurveSettingsC As New AnchorModule.PressureEnvelope() With {.Span = BinaryResources.GetDouble(101), .LowerPressure = BinaryResources.GetDouble(51)}

        Public CurveMode As Integer = 0
        Public Const CurveMode0 = 0
        Public Const CurveMode1 = 1
        Public Const CurveMode2 = 2
        Public CurveType As Integer = 0
        Public Const CurveType0 = 0
        Public Const CurveType1 = 1
        Public UseCurveLimit As Boolean = False
        Public MaxIterationFactor As Double
        Public LimitMode As Integer = 0
        Public Const LimitMode0 = 0
        Public Const LimitMode1 = 1
        Public UseLimit As Boolean = False
        Public LimitLower As Double
        Public LimitUpper As Double
        Public UseMSE As Boolean = True
        Public UseMSEStrips As Boolean = False
        Public MSEMethod As Integer = 0
        Public Const MSEMethod0 = 0
        Public Const MSEMethod1 = 1
        Public Const MSEMethod2 = 2
        Public Const MSEMethod3 = 3
        Public UseLoadDistance As Boolean = False
        Public LoadDistance As Double = BinaryResources.GetDouble(83)
        Public UseResultCode As Boolean = True
        Public ResultCodeMode As Integer = 0
        Public Const ResultCodeDefault = 0
        Public Const ResultCodeNone = 1
        Public IterationLimit As Integer = 0
        Public IterationText As String = CStr(0)

        Public CalculationFlag As Boolean
        Public ShearCheckValue As Double = BinaryResources.GetDouble(15)
        Public ShearCheckFlag As Boolean = False
        Public ArcLengthFlag As Boolean = False

        Public UseArcLengthControl As Boolean = True

        Public UseSubSteps As Boolean = False
        Public FeSubStepValue As Double = BinaryResources.GetDouble(134)
        Public FE_InitialSubStepIncrement As Double = BinaryResources.GetDouble(82)
        Public FE_SubStepRelativeTolerance As Double = BinaryResources.GetDouble(134)
        Public FE_resetdisps As Boolean = False

        Public FeMode As Integer = 0
        Public UseFeDamping As Boolean
        Public UseFeRestart As Boolean
        Public FeStep As Integer

        Public Const Algorithm0 = 0
        Public Const Algorithm1 = 1
        Public Const Algorithm2 = 2
        Public Const Algorithm3 = 3

        ''' <summary>
        ''' The primary and fallback algorithms start on the same constant, Algorithm2, and so does
        ''' SubstepFallback.
        ''' </summary>
        Public Algorithm As Integer = Algorithm2
        Public AlgorithmSecondary As Integer = 0
        Public SubstepCount As Integer = 1
        Public AlgorithmFallback As Integer = Algorithm2
        Public combineAlgos As Boolean = False
        Public substepMethod As Integer = 0
        Public SubstepAlgorithm As Integer = 0
        Public SubstepLevels As Integer = 1
        Public SubstepFallback As Integer = Algorithm2
        Public desired_max_it As Integer = BinaryResources.GetInt(76)
        Public desired_min_it As Integer = 5
        Public max_iterations As Integer = BinaryResources.GetInt(290)
        Public over_relaxation As Double = BinaryResources.GetDouble(9)
        Public dynaDt As Double = BinaryResources.GetDouble(241)
        Public dynaN As Integer = BinaryResources.GetInt(45)
        Public currentDtIndex As Integer = -1

        Public DynImport As Boolean = False
        Public EQanalysisType As Integer = EQanalysisConventional 'conventional = 0  Dynamic=1
        Public Const EQanalysisConventional = 0
        Public Const EQanalysisDynamic = 1
        Public UseEQx As Boolean = False
        Public UseEQz As Boolean = False

        Public multiplyEQx As Boolean = False
        Public multiplyEQz As Boolean = False
        Public EQzTimeHistoryId As Integer = 0
        Public EQxTimeHistoryId As Integer = 0

        Public DynamicFactor As Double = BinaryResources.GetDouble(11)
        Public PileLayerSettings As New UnsatAnalysisModule.UnsatAnalysisSettings(2)


        Public PileLayerData As New CostReports.CostResult

        '~~~~~ Set Default Soil Drive Method to Limiting Equilibrium
        Public UseLimitEquilibriumDrive As Boolean
        Public UseConsolidatedStaticEQ As Boolean
        '~~~~~ Centrifuge model
        Public UseCentrifugeModel As Boolean
        Public fa As Boolean
        Public bl As Double
        Public bm As Double
        Public co As Boolean
        Public bn As Double
        Public bq As Double
        Public bk As Boolean
        Public AnchorStructuralShear() As Object
        Public fb As Boolean
        Public an As Integer
        Public l As Integer
        Public fp As Integer
        Public g As Boolean
        Public CCSL As Object
        Public ck As Boolean
        Public BasicSoilInfo As Object
        Public br As Double
        Public FS_Min As Double
        Public StageInfo As Object
        Public bs As Double
        Public FS_Passive As Double
        Public [as] As Object
        Public computation As Boolean
        Public IsActive As Boolean
        Public fz As Double
        Public fn As Boolean
        Public fs As Double
        Public fr As Boolean
        Public da As Double
        Public fm As Boolean
        Public FS_Rotation As Double
        Public aj As Object
        Public jg As Boolean
        Public cv As Boolean
        Public FS_Cantilever As Double
        Public bt As Double
        Public IsSolved As Boolean
        Public jf As Boolean
        Public cl As Double
        Public cn As Boolean
        Public From_Left_FS As Double
        Public ActiveSlopeResXML As WallAnalysis2.AnalysisSettings
        Public ActiveSlopeXML As WallAnalysis2.AnalysisSettings
        Public db As Double
        Public ey As Integer
        Public Calculate_Progress As Boolean
        Public fl As Double
        Public SS_Type As Integer
        Public Main As Object
        Public cf As Integer
        Public From_Left_FS_PAS As Double
        Public ToeRotationFS As Double
        Public CalculateStability As Boolean
        Public UseJanbu As Boolean
        Public CI_AnchorStructuralShear As Object
        Public Clough_Stiffness As Double
        Public SettSTART_CLOUGH_TB As Double
        Public ak As Boolean
        Public at As Boolean
        Public Model As Object
        Public bu As Double
        Public HasResult As Boolean
        Public BasalFS_Calculated As Boolean
        Public IsWaterAffected As Boolean
        Public SofteningDepth As Double
        Public gp As Double
        Public y As Integer
        Public EmbedmentFS As Double
        Public EmbedmentRatio As Double
        Public From_Left_FS_ROT As Double
        Public aq As Double
        Public df As Boolean
        Public FSrotBasAnchorAtTheBeginning As Double
        Public FSvert As Double
        Public LateralForce As Object
        Public IsBounded As Boolean
        Public WallActive As Boolean
        Public CircularFS As Double
        Public IsLocked As Boolean
        Public UseUserPileFactors As Boolean
        Public SurchargeLoad As Object
        Public cy As New List(Of Object)
        Public cx As Boolean
        Public Clough_xext As Double
        Public Clough_xped As Double
        Public Clough_xear As Double
        Public SettSTART_CLOUGH_BT As Double
        Public CalculateSettWithDiaphragmMethod As Boolean
        Public Basal As SlopeStability2.SlopeAnalysis
        Public im As Integer
        Public aw As Boolean
        Public NegativeMomentPercent As Double
        Public jh As Boolean
        Public UseGroundwaterFlow As Boolean
        Public HasFlowNet As Boolean
        Public cm As Double
        Public IsStageSeismic As Boolean
        Public AnalysisData As Object
        Public Include_BasalFS As Boolean
        Public Include_SoilNails As Boolean
        Public Output_FS_SoilNail As Boolean
        Public Plot_u As Boolean
        Public FS_CircularSlope As Double
        Public LimitScale As Double
        Public KaKoRatio As Double
        Public CalculateSoilLoadsFromThisWall As Boolean
        Public ch As Boolean
        Public s As Boolean
        Public Is3DPassive As Boolean
        Public IsValid As Boolean
        Public RequiredEmbedment As Double
        Public ResistMethod As Integer
        Public RetainingToes_ROT_Active As Integer
        Public RetainingToes_ROT_Passive As Integer
        Public bo As Double
        Public bp As Double
        Public UseBaseResistance As Boolean
        Public CriticalMoment As Double
        Public IsCritical As Boolean
        Public ToeReaction As Double
        Public FS_OK As Boolean
        Public From_Right_FS As Double
        Public Unstable As Boolean
        Public FS_increas_local_data_bl As Double
        Public e As Boolean
        Public IsDefined_Fs_PAS As Boolean
        Public IsDefined_FS_R As Boolean
        Public IsDefined_Fs_ROT As Boolean
        Public Use_SecantForce As Boolean
        Public UseWaterPoint As Boolean
        Public IsNewStage As Boolean
        Public WallInstalled As Boolean
        Public FirstAnalysisDone As Boolean
        Public ToeChecksActive As Boolean
        Public DoAnalysis As Boolean
        Public ez As Double
        Public de As Integer
        Public cz As Double
        Public Clough_Computed As Boolean
        Public SettMethodCalculated As Boolean
        Public OCR_Choice As Boolean
        Public PointStress_Choice As Boolean
        Public cd As Boolean
        Public ce As Boolean
        Public ga As Integer
        Public WallMode As Integer
        Public ft As Object
        Public gq As Boolean
        Public gr As Boolean
        Public Allowed As Boolean
        Public ip As Integer
        Public cc As Double
        Public LateralLoadTestIndex As Integer
        Public HasWall As Boolean
        Public LeftLined As Boolean
        Public RightLined As Boolean
        Public HeadLevels As Double
        Public HeadLevelsSet As Boolean
        Public jc As Double
        Public Res_EQ_Pe As Double
        Public EQ_Pe As Double
        Public EQ_pa As Double
        Public EQ_pp As Double
        Public KpMethod As Integer
        Public NailForcesCopied As Boolean
        Public results_valid As Boolean
        Public DONE_COMPUT As Boolean
        Public BottomPoints() As GraphDrawing2.DataPoint
        Public Is3D As Boolean
        Public HasShapeLimits As Boolean
        Public AnalysisMethod As Integer
        Public VariableWallAnalysisLEM As Integer ' SummaryTableBuilder.Library.VariableAnalysisType set by the wall analysis LEM command
        Public LateralPressureMode As Integer
        Public cb As Double
        Public bw As Double
        Public BelowSubgradeMethod As Integer
        Public UseKa As Integer
        Public Use3DRatios As Boolean
        Public DauVaoCaoTrinh As Integer
        Public Is_Cantilever As Boolean
        Public FS_GroundAnchor As Double
        Public FS_Passive_Security As Double
        Public FS_OverTurning As Double
        Public Basal_IsCalculated As Boolean
        Public RTWall_DepthFollowerDist As Double
        Public RTWall_DepthFollowerDist_Fix As Double
        Public Cantilever_EL_bottomwall As Double
        Public Cantilever_EL_Start_Steel_Pile As Double
        Public HasFooting As Boolean
        Public PassiveOutput1 As Double
        Public PassiveOutput2 As Double
        Public SupportCount As Integer
        Public PassiveFactorA As Double
        Public PassiveFactorB As Double
        Public From_Right_Kh As Double
        Public From_Right_Kpw As Double
        Public WallCapacityMode As Integer
        ' The stage checks the wall's capacity when a toe capacity is given (FS_Toe_Adjust_ForWallCapacityMode).
        Public ReadOnly Property UsesWallCapacity As Boolean
            Get
                ' ToeCapacity is an Integer, so any value of 1 or more turns the check on, while
                ' zero and negative values both leave it off.
                Return ToeCapacity > 0
            End Get
        End Property
        Public ToeRotationLimit As Double
        Public ToeRotationFSWithST As Double
        Public GoverningFS As Double
        Public SD_UpliftSafety As Boolean
        Public UpliftFactorOfSafety_Available As Boolean
        Public UpliftFactorOfSafety As Double
        Public GeneralBasalstabFS_PAS_BeginningOfTheStage As Double
        Public BasalStabilityRotationalBasalSlidingFS_ROT As Double
        Public Embed_FS_Embed As Double
        Public FE_FS_Circular As Double
        Public MaxDisplacement As Double
        Public bz As Double
        Public FactorA As Double
        Public FactorB As Double
        Public UseSetSpecialSetting As Boolean
        Public DistributionMode As Integer
        Public fj As Double
        Public fk As Double
        Public fe As Double
        Public fd As Double
        Public fg As Double
        Public ff As Double
        Public fi As Double
        Public fh As Double
        Public CheckCircular As Boolean
        Public CheckTipWedge As Boolean
        Public UserBearingFactor As Boolean
        Public UserShaftFactor As Boolean
        Public DistributionType As Integer
        Public SlopeCheck_OK As Boolean
        Public AnchorsExist As Boolean
        Public bx As Double
        Public EarthPressureMethod As Integer
        Public CutIndex As Integer
        Public dd As Double
        Public ActiveMethod As Integer
        Public CapacityData As Double
        Public StageActive As Boolean
        Public FS_ROT_EC As Double
        Public FS_PAS_EC As Double
        Public FS_Embed_EC As Double
        Public dc As Double
        Public cpExists As Boolean
        Public Clough_Done As Boolean
        Public AlphaC As Double
        Public BetaC As Double
        Public LambdaC As Double
        Public GammaC As Double
        Public XiC As Double
        Public disp_shallow As Double
        Public settle_shallow As Double
        Public settle_deep As Double
        Public settle_ps As Double
        Public settle_total As Double
        Public Consv_collapse_factor As Double
        Public Point_stress_mean As Double
        Public SoilStress_Tresoil As Boolean
        Public OCR As Double
        Public SkemptonA As Double
        Public Vertical_effective_stress As Double
        Public AnalysisType As Integer
        Public BaseResistanceValue As Double
        Public [in] As Boolean
        Public io As Boolean
        Public IsConstructed As Boolean
        Public STA As Boolean
        Public GeoStaticPressureDistribution As Integer
        Public GravityWallAnalysisRotation As Integer
        Public MSE_SlidingMethod As Integer
        Public MSE_BearingMethod As Integer
        Public GravityWall_BearingStress_MultipleSupports_ComputeMethod As Integer
        Public UseHighFsBearingLimitsInGravityWallDesign As Boolean
        Public PilesUseFSsetbyUser As Boolean
        Public PilesFSshaft As Double
        Public PilesFSbearing As Double
        Public TiebackCode As Integer
        Public StrFactorMode As Integer
        Public Boundaries() As GraphDrawing2.DataPoint
        Public CostFlag As Integer
        Public Calculate_TimeCost As Boolean
        Public Pier As Object
        Public HasUpperBoring As Boolean
        Public DrawWaterDashedLine As Boolean
        Public Excavation As Object
        Public Calculated As Boolean
        Public BearingFSmin As Double
        Public slideFSmin As Double
        Public ClipAtLeftSurface As Boolean
        Public ClipAtRightSurface As Boolean
        Public CoeffType As Integer
        Public SlopeSurfacesStored As Boolean
        Public SlopeSurfaces As Object
        Public cr As SlopeStability2.SlopeAnalysis
        Public UseInitialSearch As Boolean
        Public hx As Boolean
        Public hf As Double
        Public ConstantPatialCoefficientEarthPressures As Double
        Public ia As Integer
        Public hz As Boolean
        Public user_surf_input As Boolean
        Public DEEP_SEARCH As Boolean
        Public C_elevation_Right As Double
        Public f As Boolean
        Public CompletedAnalysis As Boolean
        Public TiebackStrMode As Integer
        Public wa As Integer
        Public SearchFB As Boolean
        Public UseRtSoilPressure As Boolean
        Public MyType As Integer
        Public id As Double
        Public RTLineDefault As Double
        Public gk As Double
        Public hp As Double
        Public IncludeExternalLoads As Boolean
        Public WallType As Integer
        Public Calculate_CircularFS As Boolean
        Public Calculate_ToeFS As Boolean
        Public IsWaterRise As Boolean
        Public k As Double
        Public WaterPressureModel As Integer
        Public EmbedmentDepth As Double
        Public CheckAxialCapacity As Boolean
        Public StabilityCheckDone As Boolean
        Public StabilityFS As Double
        Public UseStabilityCheck As Boolean
        Public CalcMethodKp As Integer
        Public PassiveKpMethod As Integer
        Public UsePassive As Boolean
        Public IgnorePassiveDepth As Boolean
        Public UseIgnorePassiveDepth As Boolean
        Public i As Boolean
        Public UseUserDriveStress As Boolean
        Public LIQUEFACTION As Boolean
        Public t As Integer
        Public PassiveCoefficientMethod As Integer
        Public LeftSideLining As Boolean
        Public RightSideLining As Boolean
        Public Is3DActive As Boolean
        Public ResultScale As Double
        Public MultiSupportMethod As Integer
        Public ShowFemNote As Boolean
        Public SlidingCheckMode As Integer
        Public BearingCheckMode As Integer
        Public NoSlopeCheck As Boolean
        Public SeismicEs As Double
        Public SeismicEr As Double
        Public KaKoFactor As Double
        Public PeckOptions As Integer
        Public CheckPassiveSlope As Boolean
        Public UseCohesionSoftening As Boolean
        Public IgnorePassiveOverDepth As Boolean
        Public IgnoredPassiveDepth As Boolean
        Public Interact As Boolean
        Public FS_Basal As Double
        Public SupportPointCount As Integer
        Public RotationOutput1 As Double
        Public RotationOutput2 As Double
        Public FS_Base As Double
        Public MomentRedistribution As Double
        Public RotationFactorA As Double
        Public RotationFactorB As Double
        Public From_Left_FS_Basal As Double
        Public KA As Double
        Public UnBalancedMethod As Boolean
        Public From_Left_Fpas_Ho As Double
        Public From_Left_Fpas_Vo As Double
        Public ax As Boolean
        ''' <summary>
        ''' Read through UsesWallCapacity, which treats only positive values as a given capacity.
        ''' </summary>
        Public ToeCapacity As Integer
        Public ToeDisplacementMode As Integer
        Public HorizontalFS As Double
        Public ToeResistingMoment As Double
        Public RequiredToeRotation As Double
        Public ToeRotationFSAtNativeDepth As Double
        Public UseNativeDepth As Boolean
        Public BottomElev_WaterTableProfile As Double
        Public TopElev_WaterTableProfile As Double
        Public BL1 As Double
        Public FS_RotStability As Double
        Public IsInContactWithSurface As Boolean
        Public CreepIsCalculated As Boolean
        Public SlideIsCalculated As Boolean
        Public DraplineIsCalculated As Boolean
        Public DraplineSlideHaveBeenComputed As Boolean
        Public FS_EmbedmentStability As Double
        Public FS_PullOutStability As Double
        Public HasBasalLayer As Boolean
        Public CalculateHeave As Boolean
        Public HasHeaveLayer As Boolean
        Public ai As Double
        Public ah As Double
        Public HasSettlementResult As Boolean
        Public SettlementResult As Object
        Public UseRingCheck As Boolean
        Public RingFS As Double
        Public SolverType As Integer
        Public GlobalFS As Double
        Public SD_z_FSfirstWallBaseStability As Double
        Public FE_CircularStabilityCheck As Boolean
        Public UseSlopeStability As Boolean
        Public SlopeStability As Object
        Public dy As Double
        Public je As Object
        Public UseStandardRect As Boolean
        Public UseParameterSetA As Boolean
        Public UseParameterSetB As Boolean
        Public ToleranceA As Double
        Public ToleranceB As Double
        Public RatioA As Double
        Public RatioB As Double
        Public PP As Integer
        Public ShowEnding As Boolean
        Public Enable_FoS As Boolean
        Public UseSoilNails As Boolean
        Public BaseWallActive As Boolean
        Public DeadmanImpactFactor As Double
        Public StageSoilSu As New FlowBoundaryHelpers.AnalysisOptions
        Public ResultBm As Double
        Public ResultBu As Double
        Public ResultBt As Double
        Public ResultBq As Double
        Public ResultBn As Double
        Public MemberKind As Integer
        Public CurveStrut As Boolean
        Public UseMseFS1 As Boolean
        Public MseFS1 As Double
        Public UseMseFS2 As Boolean
        Public MseFS2 As Double
        Public MseFS3 As Double
        Public DoSlopeCheck As Boolean
        Public TrapezoidalConstrcutionEmbankment As Boolean
        Public ToeFSRotation As Double
        Public ToeFSPassive As Double
        Public ToeFSBearing As Double
        Public ay As Boolean
        Public KoWeight As Double
        Public eh As Double
        Public ej As Double
        Public ef As Double
        Public eg As Double
        Public dh As Boolean
        Public ek As Double
        Public StageOption As Integer
        Public ExtraWallOption As Integer
        Public ExtraLoadOption As Integer
        Public CodeOptions As Object
        Public ew As Boolean
        Public ap As Boolean
        Public ToePressure As Double
        Public ToePressureSurcharge As Double
        Public HeelPressure As Double
        Public fo As Boolean
        Public ToeCheck As Boolean
        Public ToeElevation As Double
        Public fq As Integer
        Public hasResults_Auto As Boolean
        Public hasResults_MseStep3 As Boolean
        Public Mse_MseStep3 As Double
        Public Mse_MseStep2 As Double
        Public WaterUnitWeight As Double
        Public SatUnitWeight As Double
        Public BearingFS As Double
        Public BearingPressure As Double
        Public BearingFlag As Boolean
        Public SlidingFlag As Boolean
        Public u As Double
        Public v As Double
        Public z As Double
        Public aa As Boolean
        Public ab As Double
        Public MStar As Double
        Public PeckSettings As Integer
        Public SpanSettings As Double
        Public Cu As Double

        ''' <summary>
        ''' Resets the method options of this stage to defaults for the wall at wallIndex in
        ''' designSection. designSection.Walls(wallIndex).MyWall must exist, because its Top and L
        ''' shape the pressure profiles. stageIndex is only read, to offset the start date. Results,
        ''' surfaces, water data and most flags are left as they are.
        ''' </summary>
        Sub SetDefaultStageMethods(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, Optional ByVal wallIndex As Integer = 0)

            ' After the clear, the list holds one entry with default fields, so code that reads
            ' MultCode afterwards never meets an empty list.
            MultCode.Clear()
            MultCode.Add(New SoilCodeEntry)

            SurfaceLineList.Clear()
            'Don't set SoilCodeIndex it is a project wide parameter


            DriveLimitFS = BinaryResources.GetDouble(17)
            DriveMethod = 0

            Drive_Ka_Mult = BinaryResources.GetDouble(4)
            Drive_Ka_Htri = BinaryResources.GetDouble(288)
            UseSurchargeLimit = True
            ' ConversionRAT is only assigned in the Else branch; it scales the two-step moment
            ' defaults to the project's unit system.
            Dim ConversionRAT As Double
            ' Unit system 1 takes its two values straight from the resource table. Any other
            ' system scales a second pair of resource values by a section-modulus ratio.
            If designSection.ProjectInfo.UnitSystem = 1 Then
                Drive_TwoStep_RM1 = BinaryResources.GetDouble(498)
                Drive_TwoStep_RM2 = BinaryResources.GetDouble(499)
            Else
                ' The ratio divides MaterialTable(1) by MaterialTable(UnitSystem - 1). For
                ' UnitSystem 2 both indexes are 1, so the ratio is 1 and the values are only
                ' rounded. For UnitSystem 3 the ratio is MaterialTable(1) over MaterialTable(2).
                ConversionRAT = UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(designSection.ProjectInfo.UnitSystem - 1).SectionModulus
                ' Rounded to 2 decimals after scaling, so, for example, a scaled value of 12.3456
                ' is stored as 12.35.
                Drive_TwoStep_RM1 = System.Math.Round(BinaryResources.GetDouble(500) * ConversionRAT, 2)
                Drive_TwoStep_RM2 = System.Math.Round(BinaryResources.GetDouble(501) * ConversionRAT, 2)
            End If
            ActiveMode = 0
            '--
            'TIEBACKS
            WedgeSettings.HasMax = False
            WedgeSettings.MinValue = BinaryResources.GetDouble(502)
            WedgeSettings.HasMin = False
            WedgeSettings.MaxValue = BinaryResources.GetDouble(96)

            ' Each of the four profiles is rebuilt the same way. Points 0 and 1 sit at the wall
            ' top and at the top minus the wall length, with equal pressure, so each default
            ' profile is uniform over the wall.
            PressureRecord.Resize(1)
            PressureRecord.SetPoint(0, designSection.Walls(wallIndex).MyWall.Top, BinaryResources.GetDouble(8))
            PressureRecord.SetPoint(1, designSection.Walls(wallIndex).MyWall.Top - designSection.Walls(wallIndex).MyWall.L, BinaryResources.GetDouble(8))
            UpperPressure.Resize(1)
            UpperPressure.SetPoint(0, designSection.Walls(wallIndex).MyWall.Top, BinaryResources.GetDouble(8))
            UpperPressure.SetPoint(1, designSection.Walls(wallIndex).MyWall.Top - designSection.Walls(wallIndex).MyWall.L, BinaryResources.GetDouble(8))
            UPRESSL.Resize(1)
            UPRESSL.SetPoint(0, designSection.Walls(wallIndex).MyWall.Top, BinaryResources.GetDouble(8))
            UPRESSL.SetPoint(1, designSection.Walls(wallIndex).MyWall.Top - designSection.Walls(wallIndex).MyWall.L, BinaryResources.GetDouble(8))
            LowerPressure.Resize(1)
            LowerPressure.SetPoint(0, designSection.Walls(wallIndex).MyWall.Top, BinaryResources.GetDouble(8))
            LowerPressure.SetPoint(1, designSection.Walls(wallIndex).MyWall.Top - designSection.Walls(wallIndex).MyWall.L, BinaryResources.GetDouble(8))

            AtRestMethod = 1
            Resist_Ko_M = BinaryResources.GetDouble(83)
            Resist_KpDIV = BinaryResources.GetDouble(83)
            PassiveMethod = 1
            PassiveMultiply = False
            ' A general default step is set first, then replaced for unit system 1; the order of
            ' these two assignments matters.
            PassiveSearchStep = BinaryResources.GetDouble(17)
            If designSection.ProjectInfo.UnitSystem = 1 Then
                PassiveSearchStep = BinaryResources.GetDouble(11)
            End If

            FreeEarth = True
            FixedEarth = False
            ActiveWallInFreeEarth = False

            Multi_Auto = False
            Multi_Fixed = True
            Mutli_PreviousDx = False

            Use_FS_PAS = True
            Use_FS_ROT = True
            Use_FS_Embed = True
            UseWallFRA = False
            UseWallFRP = False
            UseWallKaC = False
            UseWallKpC = False
            UseWallAxial = False
            UseWallFS = True
            FS_STR_Wall = BinaryResources.GetDouble(83)
            SkinFrictionActiveOnly = False
            CalculateStrengthRatios = False
            EQ_Use = False
            EQ_ax = BinaryResources.GetDouble(8)
            EQ_ay = BinaryResources.GetDouble(8)
            EQ_Method = 0
            EQ_CodeIndex = 0
            EQ_B = BinaryResources.GetDouble(234)
            EQ_St = BinaryResources.GetDouble(9)

            Clough_Calculate = True
            Calculate_BasalFS = True
            mElasticLoads = BinaryResources.GetDouble(9)
            UseZBuffer = True

            MaxIterations = BinaryResources.GetInt(42)
            BasalMinDepth = BinaryResources.GetDouble(503)
            'EQ
            UseRiskLateral = False
            PseudoVerticalRatio = BinaryResources.GetDouble(103)
            PseudoVerticalDefault = BinaryResources.GetDouble(52)

            MaterialTension = BinaryResources.GetDouble(9)
            MaterialModulus = BinaryResources.GetDouble(251)
            MaterialYield = BinaryResources.GetDouble(102)
            mClay = BinaryResources.GetDouble(5)
            ' The start date is today plus GetInt(76) days for each stage index, so stage 0 starts
            ' today and later stages follow at equal spacing. Only the date part of today is used.
            Stage_StartDate = Today.Date.AddDays(BinaryResources.GetInt(76) * stageIndex)
            Stage_Duration = BinaryResources.GetDouble(195)
            ' The end date is the start plus the same resource value stored in Stage_Duration,
            ' keeping the two consistent.
            Stage_EndDate = Stage_StartDate.AddDays(BinaryResources.GetDouble(195))

            Stage_Overlap = BinaryResources.GetDouble(8)
            EQ_Fo = BinaryResources.GetDouble(8)
            EQ_R = BinaryResources.GetDouble(9)
            EQ_Gamma = BinaryResources.GetDouble(9)
            EQ_S = BinaryResources.GetDouble(9)
            EQ_DXallowDes = BinaryResources.GetDouble(8)
            EQ_aHbase = BinaryResources.GetDouble(8)
            EQ_aMax = BinaryResources.GetDouble(8)
            EQ_vMax = BinaryResources.GetDouble(8)
            EQ_VmaxByAmax = BinaryResources.GetDouble(8)
            EQ_Tc = BinaryResources.GetDouble(8)
            EQ_kFlag = 0
            EQ_Kv_DH = BinaryResources.GetDouble(8)
            EQ_Kv_UH = BinaryResources.GetDouble(8)

            EQ_ZS = BinaryResources.GetDouble(8)
            EQ_Ubot = BinaryResources.GetDouble(8)
            EQ_Utop = BinaryResources.GetDouble(8)
            EQ_Zbot = BinaryResources.GetDouble(8)
            EQ_Ztop = BinaryResources.GetDouble(8)
            EQ_UseCodeAx = False
            EQ_SoilType = TextDecoder.Decode("", 60688)
            EQ_WallIsRigid = False
            EQ_ITA_alpha = BinaryResources.GetDouble(8)
            EQ_ITA_Us = BinaryResources.GetDouble(8)
            EQ_ITA_beta = BinaryResources.GetDouble(8)
            EQ_UseCustomHwall = False
            EQ_UseWallInertia = False
            IncludeInReport = True
            UseNetWaterForceMethod = True
            UndrainedAnalysis = 2
            UseMaxPassivePressure = False
            PassiveMaxPressure = BinaryResources.GetDouble(43)
            PARATIE_UseConventionalFS = False
            CalculateFromToe = True
            STRIP_BETA = BinaryResources.GetDouble(309)

            ' WedgeSettingsData is a Structure field, so these assignments change the stage's own
            ' copy in place.
            WedgeSettingsData.UseWedgeOptimization = True
            WedgeSettingsData.UseWedgeFlag = False
            WedgeSettingsData.Flag = False
            WedgeSettingsData.IncludeSafetyPortion = False
            WedgeSettingsData.UsePolygon = True
            WedgeSettingsData.MaxTotalDhPercent = BinaryResources.GetDouble(1)
            WedgeSettingsData.MaxNewDhPercent = BinaryResources.GetDouble(1)
            WedgeSettingsData.MaxDepthFactor = BinaryResources.GetDouble(50)
            WedgeSettingsData.MaxDepth = BinaryResources.GetDouble(234)
            WedgeSettingsData.MaxSpacingFactor = BinaryResources.GetDouble(50)
            WedgeSettingsData.MaxSpacing = BinaryResources.GetDouble(234)
            WedgeSettingsData.Index = 1
            WedgeSettingsData.AutomaticSearch = False
            WedgeSettingsData.THETA = BinaryResources.GetDouble(309)

            TiebackSTRMethod = 0

            FS_TiebackSTR = BinaryResources.GetDouble(111)

            UseDifferentCenterWaterEL = False
            IncludeWallFrictionForClays = False

            IncludeInReport = True

            SlopeCharacterize = 0
            FSslopeMinSuggested = BinaryResources.GetDouble(3)
            ' If the SlopeAnalysis constructor throws, the exception is swallowed and
            ' SoilProfileData keeps whatever it held before.
            Try
                SoilProfileData = New SlopeStability2.SlopeAnalysis()
            Catch ex As Exception

            End Try

            EQ_UseCustomTrapezoid = False
            EQ_TrapTopPercent = BinaryResources.GetDouble(504)
            'GEODM
            FactorSettingsLeft = New WallAnalysis2.AnalysisSettings(designSection.ProjectInfo, False)
            FactorSettingsRight = New WallAnalysis2.AnalysisSettings(designSection.ProjectInfo, True)

            'Soil Drive
            FactorSet = New ArchingCalculator.ArchingSettings()

            'XLoad
            ShearSettings = New SheetPileDesign.CorrosionParameters(designSection.ProjectInfo.UnitSystem)

            StageFlag = False
            MainFactor = BinaryResources.GetDouble(9)
            'Piles
            SupportSettings.SetDefault(designSection.ProjectInfo.UnitSystem)

            CalculationFlag = False
            ShearCheckValue = BinaryResources.GetDouble(15)
            DynamicFactor = BinaryResources.GetDouble(11)
        End Sub
        ''' <summary>
        ''' Maps PassiveMethod 1 to 5 to a short label; 0 and any other value fall to the Else
        ''' label. GET_ClassicalAssumptions uses this when UseWallFRP is set.
        ''' </summary>
        Public Function ReturnKpShortString() As String
            Select Case Me.PassiveMethod
                Case 3 : Return TextDecoder.Decode("", 59971)
                Case 2 : Return TextDecoder.Decode("", 63266)
                Case 1 : Return TextDecoder.Decode("", 58243)
                Case 4 : Return TextDecoder.Decode("", 63005)
                Case 5 : Return TextDecoder.Decode("", 61174)
                Case Else : Return TextDecoder.Decode("", 60023)
            End Select
        End Function
        ''' <summary>
        ''' The long-label counterpart of ReturnKpShortString, with the same case values and its own
        ''' Else label.
        ''' </summary>
        Public Function ReturnKpLongString() As String
            Select Case Me.PassiveMethod
                Case 3 : Return TextDecoder.Decode("", 58943)
                Case 2 : Return TextDecoder.Decode("", 62161)
                Case 1 : Return TextDecoder.Decode("", 61505)
                Case 4 : Return TextDecoder.Decode("", 61887)
                Case 5
                    Return TextDecoder.Decode("", 60290)
                Case Else : Return TextDecoder.Decode("", 61789)
            End Select
        End Function
        ''' <summary>
        ''' A negative side reads the last LeftSurface point; zero or positive reads the first
        ''' RightSurface point. These are the two points that meet at the excavation. Both arrays
        ''' must exist for the branch that is taken.
        ''' </summary>
        Public Function ReturnSideElev(ByRef side As Integer) As Double
            If side < 0 Then
                Return LeftSurface(LeftSurface.GetUpperBound(0)).Y
            Else
                Return Me.RightSurface(0).Y
            End If
        End Function
        ''' <summary>
        ''' Mode 0 picks one of two resource factors according to useLowFactor. Mode 1 returns the
        ''' stage's FS_TiebackSTR. Mode 2 also starts from FS_TiebackSTR, but replaces it with the
        ''' steel profile's ReturnAlpha(index, value, info) when the steel is flagged and has a
        ''' profile.
        ''' </summary>
        Public Function ReturnTiebackSTRfactor(ByRef useLowFactor As Boolean, ByVal steel As SteelCodes.SteelCode, ByRef index As Integer, _
                                               ByRef value As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case Me.TiebackSTRMethod
                Case ModeZero
                    If useLowFactor Then
                        Return BinaryResources.GetDouble(17)
                    Else : Return BinaryResources.GetDouble(111)
                    End If
                Case ModeOne : Return FS_TiebackSTR 'backward compatible
                Case ModeTwo
                    Dim dpt As Double = FS_TiebackSTR
                    ' Both conditions must hold; a flagged steel with no profile, or an unflagged
                    ' one, keeps FS_TiebackSTR.
                    If steel.IsFlagged Then
                        If steel.Profile IsNot Nothing Then
                            dpt = steel.Profile.ReturnAlpha(index, value, info)
                        End If
                    End If
                    Return dpt
            End Select
        End Function
        ''' <summary>
        ''' Returns the X of the last LeftSurface point, the end of the left surface nearest the
        ''' right side.
        ''' </summary>
        Public Function GetRightXLimit() As Double
            Dim dpt As Integer = LeftSurface.GetUpperBound(0)
            Return LeftSurface(dpt).X
        End Function
        ''' <summary>
        ''' Returns the Y of the last RightSurface point; RightSurface must not be Nothing here.
        ''' </summary>
        Public Function GetRightLimitEL() As Double
            Dim dpt As Integer = Me.RightSurface.GetUpperBound(0)
            Return Me.RightSurface(dpt).Y
        End Function
        Public Function Return_ActiveWallFrictionDeltaRAD(ByVal delta As Double) As Double
            Return BinaryResources.GetDouble(8)
        End Function
        ''' <summary>
        ''' Reads the water elevation at the solver result's x and at x + W, giving the left and
        ''' right values across that width.
        ''' </summary>
        Public Sub GetLeftRightWaterElev(ByRef leftEl As Double, ByRef rightEl As Double, ByRef solver As WallAnalysis.WallSolver)
            leftEl = FlowBoundaryHelpers.Y_water(Me.WaterData, solver.RES.x)
            rightEl = FlowBoundaryHelpers.Y_water(Me.WaterData, solver.RES.x + solver.RES.W)

        End Sub
        ''' <summary>
        ''' Without a water line, the left value is WaterData.Z and the right is PrimaryValue. With
        ''' UseWaterLine, both sides take the custom surface's elevation at x, so they come out
        ''' equal.
        ''' </summary>
        Public Sub GetLeftRightWaterElev(ByRef leftEl As Double, ByRef rightEl As Double, ByRef x As Double)
            leftEl = Me.WaterData.Z
            rightEl = Me.WaterData.PrimaryValue

            If Me.WaterData.UseWaterLine Then
                leftEl = Me.WaterData.CustomSurface.Y_Surface(x)
                rightEl = leftEl
            End If
        End Sub

        ''' <summary>
        ''' Difference between the end of the left surface and the start of the right surface. For
        ''' example, 10 and 4 give 6, and Abs also gives 6 if the right side is the higher one.
        ''' </summary>
        Public Function GetExcavationHeight() As Double
            ' With no right surface, the result is a fixed resource value instead.
            If Me.RightSurface Is Nothing Then Return BinaryResources.GetDouble(8)

            Dim iLeft As Integer = LeftSurface.GetUpperBound(0)
            Return Abs(LeftSurface(iLeft).Y - Me.RightSurface(0).Y)

        End Function

        Public Function GetSurfaceELleft() As Double
            Dim iLeft As Integer = LeftSurface.GetUpperBound(0)
            Return LeftSurface(iLeft).Y
        End Function
        Public Function GetSurfaceELleftX() As Double
            Dim iLeft As Integer = LeftSurface.GetUpperBound(0)
            Return LeftSurface(iLeft).X
        End Function
        ''' <summary>
        ''' When there is no right surface, this returns the left end elevation, so
        ''' GetExcavationLevel then equals the left elevation.
        ''' </summary>
        Public Function GetSurfaceELright() As Double
            If Me.RightSurface Is Nothing Then
                Dim iRight As Integer = LeftSurface.GetUpperBound(0)
                Return LeftSurface(iRight).Y
            Else
                Return Me.RightSurface(0).Y
            End If
        End Function
        ''' <summary>
        ''' The lower of the two elevations that meet at the excavation; for example, 10 and 4 give
        ''' 4.
        ''' </summary>
        Public Function GetExcavationLevel() As Double
            Return Min(GetSurfaceELleft(), GetSurfaceELright())
        End Function

        ''' <summary>
        ''' Seeds the maximum with the first point, so a one-point surface returns its own Y; a
        ''' zero-length array would fail on LeftSurface(0).
        ''' </summary>
        Public Function GetMaxSurfaceELleft() As Double
            Dim dpt As Double = LeftSurface(0).Y
            For i As Integer = 0 To LeftSurface.GetUpperBound(0)
                dpt = Max(dpt, LeftSurface(i).Y)
            Next i
            Return dpt
        End Function

        Public Function GetMaxSurfaceELright() As Double
            ' With no right surface, the maximum of the left surface is returned instead.
            If Me.RightSurface Is Nothing Then Return GetMaxSurfaceELleft()

            Dim dpt As Double = Me.RightSurface(0).Y
            For i As Integer = 0 To Me.RightSurface.GetUpperBound(0)
                dpt = Max(dpt, Me.RightSurface(i).Y)
            Next i
            Return dpt
        End Function

        ''' <summary>
        ''' Copies the right surface into two parallel arrays, resized to its upper bound. A missing
        ''' right surface makes both outputs Nothing.
        ''' </summary>
        Public Sub GetRightSurfaceToArray(ByRef xs() As Double, ByRef ys() As Double)
            If Me.RightSurface Is Nothing Then xs = Nothing : ys = Nothing : Exit Sub

            Dim dpt As Integer = Me.RightSurface.GetUpperBound(0)
            ReDim xs(dpt)
            ReDim ys(dpt)

            For i As Integer = 0 To dpt
                xs(i) = Me.RightSurface(i).X
                ys(i) = Me.RightSurface(i).Y
            Next i

        End Sub
        ''' <summary>
        ''' Same as the right-side version, but without a null check, so LeftSurface must exist.
        ''' </summary>
        Public Sub GetLeftSurfaceToArray(ByRef xs() As Double, ByRef ys() As Double)
            Dim dpt As Integer = LeftSurface.GetUpperBound(0)
            ReDim xs(dpt)
            ReDim ys(dpt)

            For i As Integer = 0 To dpt
                xs(i) = LeftSurface(i).X
                ys(i) = LeftSurface(i).Y
            Next i

        End Sub

        ''' <summary>
        ''' Shifts the whole stage geometry horizontally by dx: both ground surfaces, each surface
        ''' line and the custom water surface. Point elevations are left alone. The lines and the
        ''' water surface get a fixed resource value as Move's second argument.
        ''' </summary>
        Public Sub MoveDX(ByRef dx As Double)
            'move left surface
            Dim mxx, mxxNOD As Integer
            mxx = LeftSurface.GetUpperBound(0)
            For mxxNOD = 0 To mxx
                LeftSurface(mxxNOD).X += dx
            Next mxxNOD
            'move right surface
            If Me.RightSurface IsNot Nothing Then
                mxx = Me.RightSurface.GetUpperBound(0)
                For mxxNOD = 0 To mxx
                    Me.RightSurface(mxxNOD).X += dx
                Next mxxNOD
            End If

            For Each line In SurfaceLineList
                line.Move(dx, BinaryResources.GetDouble(8))
            Next

            If Me.WaterData.CustomSurface IsNot Nothing Then
                Me.WaterData.CustomSurface.Move(dx, BinaryResources.GetDouble(8))
            End If

        End Sub
        ''' <summary>
        ''' Builds the text that summarizes the classical earth pressure assumptions. It has an
        ''' undrained part chosen by UndrainedAnalysis 0 to 2, a driving part chosen by DriveMethod
        ''' with its parameters rounded, optional wall friction, the separator, an at-rest part with
        ''' optional passive friction, another separator, and a seismic part when EQ_Use is set.
        ''' </summary>
        Public Function GET_ClassicalAssumptions(ByRef separator As String) As String

            Dim MY_PASS_RANKINESE, MyWt As String
            Dim soilindex As Integer = SoilCode_Index
            Dim soilcase As Integer = SoilCode_Case
            MY_PASS_RANKINESE = TextDecoder.Decode("", 58012)
            Select Case UndrainedAnalysis
                Case 0 : MY_PASS_RANKINESE += TextDecoder.Decode("", 61916)
                Case 1 : MY_PASS_RANKINESE += TextDecoder.Decode("", 59373)
                Case 2 : MY_PASS_RANKINESE += TextDecoder.Decode("", 58862)
            End Select
            MY_PASS_RANKINESE += TextDecoder.Decode("", 60300)

            ' A DriveMethod not listed below leaves strCond as Nothing, which the & operator joins
            ' as an empty string.
            Dim strCond As String
            Select Case Me.DriveMethod
                Case 0 : strCond = TextDecoder.Decode("", 58268)
                ' DriveLimitFS is printed to 3 decimals; for example, 1.23456 appears as 1.235.
                Case 8 : strCond = TextDecoder.Decode("", 59829) & System.Math.Round(Me.DriveLimitFS, 3) & TextDecoder.Decode("", 62685)
                Case 9 : strCond = TextDecoder.Decode("", 61913) & System.Math.Round(Drive_Ka_Mult, 3)
                Case 3
                    strCond = TextDecoder.Decode("", 60589)
                    strCond = strCond & TextDecoder.Decode("", 61522) & System.Math.Round(Drive_Ka_Mult, 3)
                    ' The two Htri values are rounded to whole numbers, unlike the 3-decimal
                    ' multiplier.
                    strCond = strCond & TextDecoder.Decode("", 63340) & System.Math.Round(Drive_Ka_Htri, 0) & TextDecoder.Decode("", 57601) & System.Math.Round(Drive_Ka_HtriBot, 0)
                Case 15 : strCond = TextDecoder.Decode("", 61861)
                Case 6
                    strCond = TextDecoder.Decode("", 60874)
                    strCond = strCond & TextDecoder.Decode("", 63197) & System.Math.Round(Drive_Ka_Mult, 3)
                    strCond = strCond & TextDecoder.Decode("", 59665) & System.Math.Round(Me.mClay, 3)
                Case 14
                    strCond = TextDecoder.Decode("", 60998)
                    ' Case 14 uses the same text pieces as case 6, but prints a fixed resource
                    ' multiplier in place of Drive_Ka_Mult.
                    strCond = strCond & TextDecoder.Decode("", 63197) & System.Math.Round(BinaryResources.GetDouble(505), 3)
                    strCond = strCond & TextDecoder.Decode("", 59665) & System.Math.Round(Me.mClay, 3)
                Case 1 : strCond = TextDecoder.Decode("", 63342)

                Case 2
                    strCond = TextDecoder.Decode("", 59601)
                    strCond = strCond & TextDecoder.Decode("", 59665) & System.Math.Round(Me.mClay, 3)
                Case 5
                    strCond = TextDecoder.Decode("", 59841)
                    strCond = strCond & TextDecoder.Decode("", 57417) & System.Math.Round(Drive_TwoStep_RM1, 3) & TextDecoder.Decode("", 63047)
                    strCond = strCond & TextDecoder.Decode("", 62387) & System.Math.Round(Drive_TwoStep_RM2, 3) & TextDecoder.Decode("", 63047)
                Case 4 : strCond = TextDecoder.Decode("", 63723)
            End Select
            If Me.UseWallFRA Then
                strCond = strCond & TextDecoder.Decode("", 60530) & GeometryHelpers.ConfigTextTen
            End If
            MY_PASS_RANKINESE = MY_PASS_RANKINESE & TextDecoder.Decode("", 59606) & strCond
            MY_PASS_RANKINESE = MY_PASS_RANKINESE & separator

            ' These are separate If tests. An AtRestMethod outside 0 to 3 leaves MyWt as Nothing,
            ' so the at-rest part prints empty.
            If Me.AtRestMethod = 0 Then MyWt = TextDecoder.Decode("", 63342)
            If Me.AtRestMethod = 2 Then MyWt = TextDecoder.Decode("", 63009) & System.Math.Round(Me.Resist_Ko_M, 3)
            If Me.AtRestMethod = 1 Then MyWt = TextDecoder.Decode("", 58475)
            If Me.AtRestMethod = 3 Then MyWt = TextDecoder.Decode("", 58662) & System.Math.Round(Me.Resist_KpDIV, 3)

            If Me.UseWallFRP Then
                ' Passive wall friction text ends with the short Kp label, so it follows
                ' PassiveMethod.
                MyWt = MyWt & TextDecoder.Decode("", 62771) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 62217) & ReturnKpShortString()
            End If

            MY_PASS_RANKINESE = MY_PASS_RANKINESE & TextDecoder.Decode("", 60859) & MyWt & separator
            If Me.EQ_Use Then
                ' The seismic coefficients are printed to 2 decimals, unlike the 3 used for the
                ' drive parameters.
                MY_PASS_RANKINESE = MY_PASS_RANKINESE & TextDecoder.Decode("", 59206) & System.Math.Round(Me.EQ_ax, 2) & TextDecoder.Decode("", 59760) & System.Math.Round(Me.EQ_ay, 2) & TextDecoder.Decode("", 57900)
            End If

            Return MY_PASS_RANKINESE
        End Function
        ''' <summary>
        ''' MSEMethod 0 chooses by case: 1 when caseIndex equals resource integer 19, otherwise 2.
        ''' MSEMethod 1 to 3 are returned as they are, and any other value gives 0.
        ''' </summary>
        Public Function GetMSEpreferredMethod(ByRef caseIndex As Integer) As Integer
            Select Case Me.MSEMethod

                Case 0
                    Select Case caseIndex
                        Case BinaryResources.GetInt(19) : Return 1
                        Case Else : Return 2
                    End Select

                Case 1 : Return 1
                Case 2 : Return 2
                Case 3 : Return 3

            End Select
            Return 0

        End Function
#Region " Copy "

        ''' <summary>
        ''' Because ST2 is ByRef, a Nothing target is replaced with a new stage that the caller
        ''' receives. Method settings are always copied, including soil codes and the upper pressure
        ''' profile; the name, surfaces, IsRightTopLimited and water data are copied only when their
        ''' flags ask for it.
        ''' </summary>
        Public Sub Copy(ByRef ST2 As StageSettings, ByVal CopyWallActive As Boolean, ByVal CopySurface As Boolean, _
                        ByVal OptCopyWater As Boolean, ByVal OptCopyName As Boolean)

            If ST2 Is Nothing Then ST2 = New StageSettings
            If OptCopyName Then ST2.Name = Me.Name

            ' copyUpperPressure is True here, so the target's UPRESSL is replaced by a clone of
            ' this stage's profile.
            Me.Copy_Methods(ST2, True, True, True, False, False)

            If CopySurface Then Me.CopyStage_Surface(ST2)
            If CopyWallActive Then ST2.IsRightTopLimited = Me.IsRightTopLimited
            ' The water data is copied field by field into the target's existing WaterData object,
            ' or into a new one if it has none.
            If OptCopyWater Then Me.CopyStage_WaterData(Me.WaterData, ST2.WaterData)

        End Sub

        ''' <summary>
        ''' Copies the analysis method options to target field by field. Surfaces, results and water
        ''' data are not touched. The target must already exist, since it is not created here.
        ''' Missing WaveSettings or FloodSettings on this stage are created first, so the copy can
        ''' modify the source as well as the target.
        ''' </summary>
        Sub Copy_Methods(ByRef target As StageSettings, ByRef copySoilCodes As Boolean, ByRef copyUpperPressure As Boolean, ByRef option3 As Boolean, _
                         Optional ByRef option4 As Boolean = False, Optional ByRef option5 As Boolean = False)
            ' GeneralInfo is copied into the target's own object through CopyTo, so the target
            ' gets one built from the country defaults if it lacks one.
            If target.GeneralInfo Is Nothing Then target.GeneralInfo = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(CountryLookup.GeneralInfo())
            Me.GeneralInfo.CopyTo(target.GeneralInfo)
            If target.WaveSettings Is Nothing Then target.WaveSettings = New WaveAnalysisModule.WaveAnalysisSettings
            If Me.WaveSettings Is Nothing Then Me.WaveSettings = New WaveAnalysisModule.WaveAnalysisSettings

            If Me.FloodSettings Is Nothing Then FloodSettings = New DebrisLoadModule.FloodAnalysisSettings
            ' Flood and wave settings are cloned, so the target gets its own objects rather than
            ' references to this stage's.
            target.FloodSettings = Me.FloodSettings.Clone

            target.WaveSettings = Me.WaveSettings.Clone
            target.LoadTestIndex = Me.LoadTestIndex
            target.IncludeInReport = Me.IncludeInReport
            target.Calculate_BasalFS = Me.Calculate_BasalFS
            target.Clough_Calculate = Me.Clough_Calculate
            target.Converge = Me.Converge
            target.Drive_Custom = Me.Drive_Custom
            target.Drive_ForceKaBelowSubgrade = Me.Drive_ForceKaBelowSubgrade
            target.Drive_Ka = Me.Drive_Ka
            target.Drive_Ka_Htri = Me.Drive_Ka_Htri
            target.Drive_Ka_HtriBot = Me.Drive_Ka_HtriBot
            target.Drive_Ka_Mult = Me.Drive_Ka_Mult
            target.Drive_KaTrapezoid = Me.Drive_KaTrapezoid
            target.Drive_Ko = Me.Drive_Ko
            target.Drive_Peck = Me.Drive_Peck
            target.Drive_TwoStep_Rect = Me.Drive_TwoStep_Rect
            target.Drive_TwoStep_RM1 = Me.Drive_TwoStep_RM1
            target.Drive_TwoStep_RM2 = Me.Drive_TwoStep_RM2

            target.Drive_Zero_BelowSubgrade = Me.Drive_Zero_BelowSubgrade
            target.mClay = Me.mClay
            target.Drive_FHWA = Me.Drive_FHWA

            target.FixedEarth = Me.FixedEarth
            target.FreeEarth = Me.FreeEarth
            target.FS_STR_Wall = Me.FS_STR_Wall
            target.Multi_Auto = Me.Multi_Auto
            target.Multi_DistributeF = Me.Multi_DistributeF
            target.Multi_Fixed = Me.Multi_Fixed
            target.Mutli_PreviousDx = Me.Mutli_PreviousDx

            target.Resist_Ko = Me.Resist_Ko
            target.Resist_Ko_Custom = Me.Resist_Ko_Custom
            target.Resist_Ko_M = Me.Resist_Ko_M
            target.Resist_Kp = Me.Resist_Kp
            target.Resist_KpDIV = Me.Resist_KpDIV
            target.Resist_KpMult = Me.Resist_KpMult

            target.Stage_Duration = Me.Stage_Duration
            target.Stage_EndDate = Me.Stage_EndDate
            target.Stage_Overlap = Me.Stage_Overlap
            target.Stage_StartDate = Me.Stage_StartDate

            target.UndrainedAnalysis = Me.UndrainedAnalysis
            target.Use_FS_Embed = Me.Use_FS_Embed
            target.Use_FS_PAS = Me.Use_FS_PAS
            target.Use_FS_ROT = Me.Use_FS_ROT
            target.UseConventional = Me.UseConventional
            target.UseFE = Me.UseFE
            target.UseSprings = Me.UseSprings

            target.UseWallAxial = Me.UseWallAxial
            target.UseWallFRA = Me.UseWallFRA

            target.UseWallFRP = Me.UseWallFRP
            target.UseWallFS = Me.UseWallFS
            target.UseWallKaC = Me.UseWallKaC
            target.UseWallKpC = Me.UseWallKpC
            target.Resist_UseCaquot = Me.Resist_UseCaquot
            target.Resist_CaquotEquation = Me.Resist_CaquotEquation
            target.Clough_Factors = Me.Clough_Factors
            target.STRIP_BETA = Me.STRIP_BETA
            target.Use_Zcut = Me.Use_Zcut
            target.Zcut = Me.Zcut
            target.UseSimpleSpanMoments = Me.UseSimpleSpanMoments
            ' With copySoilCodes, the code selectors are copied and MultCode is rebuilt entry by
            ' entry from clones, so later edits to one stage's entries do not reach the other. If
            ' the copy throws, the catch makes sure the target holds at least one enabled entry.
            If copySoilCodes Then
                target.SoilCode_Case = Me.SoilCode_Case
                target.SoilCode_Index = Me.SoilCode_Index
                target.SoilCode_Use = Me.SoilCode_Use
                target.UseMultipleCodes = Me.UseMultipleCodes
                target.MultCode.Clear()
                Try
                    Dim i As Integer = MultCode.Count - 1
                    For Each code In MultCode
                        target.MultCode.Add(code.Clone)
                    Next code
                Catch ex As Exception
                    Dim i As Integer = SoilCodeDefaults.ColumnList.Count - 1
                    If target.MultCode.Count = 0 Then
                        target.MultCode.Add(New SoilCodeEntry With {.Enabled = True})
                    End If
                End Try

            Else
                ' Without copySoilCodes, the target keeps its own code list; only an empty list
                ' gets a single disabled entry.
                Try
                    Dim i As Integer = SoilCodeDefaults.ColumnList.Count - 1
                    If target.MultCode.Count = 0 Then
                        target.MultCode.Add(New SoilCodeEntry With {.Enabled = False})
                    End If
                Catch ex As Exception

                End Try

            End If

            target.mElasticLoads = Me.mElasticLoads
            target.Resist_UseLancellotta = Me.Resist_UseLancellotta

            target.EQ_ax = Me.EQ_ax
            target.EQ_az = Me.EQ_az
            target.EQ_UseCodeAx = Me.EQ_UseCodeAx
            target.EQ_CodeIndex = Me.EQ_CodeIndex
            target.EQ_Hexc = Me.EQ_Hexc
            target.EQ_Method = Me.EQ_Method
            target.EQ_Use = Me.EQ_Use
            target.EQ_B = Me.EQ_B
            target.EQ_kFlag = Me.EQ_kFlag
            target.EQ_Ru = Me.EQ_Ru

            target.EQ_Ubot = Me.EQ_Ubot
            target.EQ_Utop = Me.EQ_Utop
            target.EQ_Zbot = Me.EQ_Zbot
            target.EQ_Ztop = Me.EQ_Ztop

            target.EQ_aHbase = Me.EQ_aHbase
            target.EQ_aMax = Me.EQ_aMax
            'NEC
            target.EQ_DXallowDes = Me.EQ_DXallowDes
            target.EQ_Gamma = Me.EQ_Gamma
            target.EQ_R = Me.EQ_R
            target.EQ_kH = Me.EQ_kH
            target.EQ_Kv_DH = Me.EQ_Kv_DH
            target.EQ_S = Me.EQ_S
            target.EQ_St = Me.EQ_St
            target.EQ_Tc = Me.EQ_Tc
            target.EQ_vMax = Me.EQ_vMax
            target.EQ_VmaxByAmax = Me.EQ_VmaxByAmax
            target.EQ_ZS = Me.EQ_ZS

            target.EQ_Fo = Me.EQ_Fo
            target.EQ_UseCodeAx = Me.EQ_UseCodeAx
            target.EQ_SoilType = Me.EQ_SoilType

            target.EQ_WallIsRigid = Me.EQ_WallIsRigid
            target.EQ_Rmethod = Me.EQ_Rmethod
            target.EQ_ITA_alpha = Me.EQ_ITA_alpha
            target.EQ_ITA_beta = Me.EQ_ITA_beta
            target.EQ_ITA_Us = Me.EQ_ITA_Us
            target.EQ_UseWallInertia = Me.EQ_UseWallInertia
            target.EQ_UseCustomHwall = Me.EQ_UseCustomHwall
            target.EQ_Hwall = Me.EQ_Hwall
            target.UseNetWaterForceMethod = Me.UseNetWaterForceMethod
            target.Use50PerCentLimitStiffProfiles = Me.Use50PerCentLimitStiffProfiles
            target.EQ_HydroDynamic_UsePressures = Me.EQ_HydroDynamic_UsePressures
            target.EQ_UseCustomTrapezoid = Me.EQ_UseCustomTrapezoid
            target.EQ_TrapTopPercent = Me.EQ_TrapTopPercent
            target.EQ_IgnoreFreeWaterHydrodynamic = Me.EQ_IgnoreFreeWaterHydrodynamic

            target.EQ_UseAutoActiveSearchFX_EQ = Me.EQ_UseAutoActiveSearchFX_EQ

            target.EQ_MO_TO_ROCK = Me.EQ_MO_TO_ROCK
            target.UseNetWaterForceMethod = Me.UseNetWaterForceMethod
            target.Use50PerCentLimitStiffProfiles = Me.Use50PerCentLimitStiffProfiles
            target.MononobeFormulation = Me.MononobeFormulation

            target.Use_UserTiebackGEOFS = Me.Use_UserTiebackGEOFS
            target.FS_TiebackGEO = Me.FS_TiebackGEO
            target.Use_UserTiebackSTRFS = Me.Use_UserTiebackSTRFS
            target.FS_TiebackSTR = Me.FS_TiebackSTR

            target.PassiveMaxPressure = Me.PassiveMaxPressure
            target.UseMaxPassivePressure = Me.UseMaxPassivePressure

            target.UseElasticityRigidityEquations = Me.UseElasticityRigidityEquations

            target.PARATIE_UseConventionalFS = Me.PARATIE_UseConventionalFS
            target.UseLongTermConditions = Me.UseLongTermConditions

            target.UseWedgeOptimization = Me.UseWedgeOptimization

            target.LimitValue5 = Me.LimitValue5
            target.LimitValue6 = Me.LimitValue6

            target.UseLowerLimit = Me.UseLowerLimit
            target.UseUpperLimit = Me.UseUpperLimit

            target.LimitValue2 = Me.LimitValue2
            target.LimitValue1 = Me.LimitValue1

            target.LimitValue4 = Me.LimitValue4
            target.LimitValue3 = Me.LimitValue3

            target.UseDifferentCenterWaterEL = Me.UseDifferentCenterWaterEL
            target.OptionStoreIntermediateSlopes = Me.OptionStoreIntermediateSlopes

            target.IncludeWallFrictionForClays = Me.IncludeWallFrictionForClays
            target.SlopeCharacterize = Me.SlopeCharacterize
            target.FSslopeMinSuggested = Me.FSslopeMinSuggested

            target.Calculate_AxialGEO = Me.Calculate_AxialGEO
            ' UPRESSL is copied only on request; CopyStage_Surfaces passes False here, so copying
            ' surfaces with methods keeps the target's profile.
            If copyUpperPressure Then
                target.UPRESSL = Me.UPRESSL.Clone
            End If
        End Sub
        ''' <summary>
        ''' Copies both surfaces, then optionally the method settings with soil codes but without
        ''' the upper pressure profile.
        ''' </summary>
        Public Sub CopyStage_Surfaces(ByRef target As StageSettings, ByRef copyMethods As Boolean, ByVal option2 As Boolean)

            CopyStage_Surface(target)

            If copyMethods Then
                Copy_Methods(target, True, False, True, True, True)
            End If

        End Sub
        ''' <summary>
        ''' Resizes each target array to the source's upper bound with ReDim Preserve, which also
        ''' creates the array when the target has none, then assigns each element. A missing source
        ''' surface sets the target's to Nothing.
        ''' </summary>
        Public Sub CopyStage_Surface(ByRef target As StageSettings)

            'USE resizeARRAY ONLY when array is rebuilt
            Dim ksUB, ix As Integer

            If Me.LeftSurface IsNot Nothing Then
                ksUB = Me.LeftSurface.GetUpperBound(0)
                ReDim Preserve target.LeftSurface(ksUB)
                For ix = 0 To ksUB
                    target.LeftSurface(ix) = Me.LeftSurface(ix)
                Next ix
            Else
                target.LeftSurface = Nothing
            End If

            If Me.RightSurface IsNot Nothing Then
                ksUB = Me.RightSurface.GetUpperBound(0)
                ReDim Preserve target.RightSurface(ksUB)
                For ix = 0 To ksUB
                    target.RightSurface(ix) = Me.RightSurface(ix)
                Next ix
            Else : target.RightSurface = Nothing
            End If

        End Sub
        ''' <summary>
        ''' Left-only version of CopyStage_Surface; the target's right surface is not changed.
        ''' </summary>
        Public Sub CopyStage_SurfaceLeft(ByRef target As StageSettings)

            'USE resizeARRAY ONLY when array is rebuilt
            Dim ksUB, ix As Integer

            If Me.LeftSurface IsNot Nothing Then
                ksUB = Me.LeftSurface.GetUpperBound(0)
                ReDim Preserve target.LeftSurface(ksUB)
                For ix = 0 To ksUB
                    target.LeftSurface(ix) = Me.LeftSurface(ix)
                Next ix
            Else : target.LeftSurface = Nothing
            End If

        End Sub
        ''' <summary>
        ''' Right-only version of CopyStage_Surface; the target's left surface is not changed.
        ''' </summary>
        Public Sub CopyStage_SurfaceRight(ByRef target As StageSettings)
            'USE resizeARRAY ONLY when array is rebuilt
            Dim ksUB, ix As Integer

            If Me.RightSurface IsNot Nothing Then
                ksUB = Me.RightSurface.GetUpperBound(0)
                ReDim Preserve target.RightSurface(ksUB)
                For ix = 0 To ksUB
                    target.RightSurface(ix) = Me.RightSurface(ix)
                Next ix
            Else : target.RightSurface = Nothing
            End If

        End Sub
        ''' <summary>
        ''' A Nothing target is replaced with a new object that the caller receives through ByRef.
        ''' The target always gets a new custom surface, filled by SurfaceLine.Copy from the
        ''' source's. A source without a custom surface is first given an empty one, so the source
        ''' can change here.
        ''' </summary>
        Sub CopyStage_WaterData(ByRef source As FlowBoundaryHelpers.AnalysisOptions, ByRef target As FlowBoundaryHelpers.AnalysisOptions)
            If target Is Nothing Then target = New FlowBoundaryHelpers.AnalysisOptions
            target.ConstantHead = source.ConstantHead
            target.CustomSurface = New SurfaceLineModule.SurfaceLine
            If source.CustomSurface Is Nothing Then source.CustomSurface = New SurfaceLineModule.SurfaceLine
            source.CustomSurface.Copy(source.CustomSurface, target.CustomSurface)

            target.SecondaryValue = source.SecondaryValue
            target.Mode = source.Mode
            target.Type = source.Type
            target.UpdatePressures = source.UpdatePressures

            target.UseWaterLine = source.UseWaterLine
            target.UseLining = source.UseLining
            target.UsePorePressureLines = source.UsePorePressureLines
            target.Z = source.Z
            target.PrimaryValue = source.PrimaryValue
        End Sub
#End Region

        ''' <summary>
        ''' With multiple codes, the stage reads case 0 of the column picked by designSection's
        ''' current user soil code. Otherwise it reads the stage's own column and case, but only
        ''' when SoilCode_Use is set. The result is True when that case's risk-based pile capacity
        ''' method is above 0.
        ''' </summary>
        Function SoilCodesUseRisk(ByRef designSection As SummaryTableBuilder.DesignSection) As Boolean
            If Me.UseMultipleCodes Then
                Dim ksSoilList As Integer = designSection.Return_CurrentUserSoilCode()
                If SoilCodeDefaults.ColumnList(ksSoilList).Cases(0).RiskBasedMethodForPileCapacity > 0 Then Return True
            Else
                If Me.SoilCode_Use Then
                    If SoilCodeDefaults.Columns(SoilCode_Index).Cases(SoilCode_Case).RiskBasedMethodForPileCapacity > 0 Then Return True
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Same lookup as SoilCodesUseRisk, but returns the method number itself, or 0 when neither
        ''' multiple codes nor a single code is in use.
        ''' </summary>
        Function SoilCodesReturnRiskMethod(ByRef designSection As SummaryTableBuilder.DesignSection) As Integer
            SoilCodesReturnRiskMethod = 0

            If Me.UseMultipleCodes Then
                Dim ksSoilList As Integer = designSection.Return_CurrentUserSoilCode()
                Return SoilCodeDefaults.ColumnList(ksSoilList).Cases(0).RiskBasedMethodForPileCapacity
            ElseIf Me.SoilCode_Use Then
                Return SoilCodeDefaults.Columns(SoilCode_Index).Cases(SoilCode_Case).RiskBasedMethodForPileCapacity
            End If

            Return SoilCodesReturnRiskMethod
        End Function
        '------------------------
        'These functions also shown in the stage quick form 
        Function Mult_Codes(ByVal codeIndex As Integer) As Boolean
            For Each code In MultCode
                If code.CodeIndex = codeIndex AndAlso (code.Enabled = True) Then Return True
            Next code
            Return False
        End Function

        ''' <summary>
        ''' Returns IsIncluded of the first enabled entry with codeIndex, or False when no enabled
        ''' entry matches.
        ''' </summary>
        Function Mult_CodesIsIncluded(ByVal codeIndex As Integer) As Boolean
            For Each code In MultCode
                If (code.CodeIndex = codeIndex) AndAlso (code.Enabled = True) Then Return code.IsIncluded
            Next code
            Return False
        End Function

        ''' <summary>
        ''' Sets IsIncluded on every entry with codeIndex, enabled or not. The flag becomes True
        ''' when value differs from the resource value GetDouble(8).
        ''' </summary>
        Sub Mult_CodesIsIncludedSet(ByVal codeIndex As Integer, ByVal value As Double)
            For Each entry In MultCode
                If entry.CodeIndex = codeIndex Then entry.IsIncluded = Not value = BinaryResources.GetDouble(8)
            Next entry
        End Sub

#Region " XML Reading Writing "

        ''' <summary>
        ''' Writes one wrapper element named ID with a single attribute, then one stage per list
        ''' item through StageToXML. The counter starts at -1 and is raised before use, so the
        ''' stages are numbered 0, 1, 2 in list order.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef ID As String, ByRef L As List(Of StageSettings))

            w.WriteStartElement(ID)
            w.WriteAttributeString(TextDecoder.Decode("", 62865), TextDecoder.Decode("", 58208))
            Dim dpt As Integer = -1
            For Each st In L
                dpt += 1
                UnitConversions.StageToXML(w, st, dpt)
            Next st
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Empties the target list first, then adds a stage for each node whose local name matches;
        ''' other nodes are skipped. Stages keep their document order.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef stages As List(Of StageSettings))
            stages.Clear()
            For Each node As Xml.XmlNode In nodes
                Dim MyName As String = node.LocalName
                Select Case MyName
                    Case TextDecoder.Decode("", 57748)
                        Dim ST As New StageSettings()
                        UnitConversions.StageFromXML(node, ST)
                        stages.Add(ST)
                End Select

            Next

        End Sub

#End Region

        ''' <summary>
        ''' Single-code use reads F_C from the selected column and case. Multiple codes read case 0
        ''' of codeSet, or return a resource value when codeSet is Nothing. Otherwise the result is
        ''' 1. F_C passes through CInt, which rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
        ''' </summary>
        Public Function ReturnFScohesion(ByRef codeSet As SoilCodeDefaults.SoilCodeSet) As Double
            Dim MyCohesion As Integer = 1
            If Me.SoilCode_Use And Me.UseMultipleCodes = False Then
                MyCohesion = CInt(SoilCodeDefaults.Columns(SoilCode_Index).Cases(SoilCode_Case).F_C)
            Else
                If Me.UseMultipleCodes Then
                    If codeSet Is Nothing Then Return BinaryResources.GetDouble(9) Else MyCohesion = CInt(codeSet.Cases(0).F_C)
                End If
            End If
            Return MyCohesion
        End Function
        '===================================
        Public Function CheckSurfaceIntegrity() As Integer
            Dim mxx As Integer

            'remove duplicates
            Dim inlt As Integer = 0
            Try
DONODUPS:
                mxx = LeftSurface.GetUpperBound(0)
                ' Needs at least three points. For example, X/Y points (0,5),(2,5),(2,5),(6,5)
                ' lose the second (2,5); the restart finds no more pairs, and one removal is
                ' counted.
                If mxx > 1 Then
                    For i As Integer = 0 To mxx - 1
                        If LeftSurface(i).X = LeftSurface(i + 1).X And LeftSurface(i).Y = LeftSurface(i + 1).Y Then
                            inlt += 1
                            SummaryTableBuilder.Erase_SurfacePoint(Me, i + 1, True)
                            GoTo DONODUPS
                        End If
                    Next i
                End If

            Catch ex As Exception

            End Try

            'remove points where x points are in order (left surface)

            Try
NODUPS:
                mxx = LeftSurface.GetUpperBound(0)
                If mxx > 1 Then
                    'get the original left and right bounds of surface. These will remain constant, points will be
                    'removed only from the interior.
                    Dim xLEFT, xRIGHT As Double
                    ' The end X values stay fixed, and an interior point is removed when its X
                    ' lies outside them. For example, X values 0,12,3,10 lose the 12 because it is
                    ' greater than 10.
                    xLEFT = LeftSurface(0).X
                    xRIGHT = LeftSurface(mxx).X
                    For i As Integer = 1 To mxx - 1
                        If LeftSurface(i).X < xLEFT Or LeftSurface(i).X > xRIGHT Then
                            inlt += 1
                            SummaryTableBuilder.Erase_SurfacePoint(Me, i, True)
                            GoTo NODUPS
                        End If
                    Next i
                End If
            Catch ex As Exception

            End Try

            'remove duplicates (right surface)
            Try
NODUPS2:
                ' Unlike the left pass, this pass has no minimum-length test; a one-point surface
                ' simply runs no loop.
                mxx = Me.RightSurface.GetUpperBound(0)
                For i As Integer = 0 To mxx - 1
                    If Me.RightSurface(i).X = Me.RightSurface(i + 1).X And Me.RightSurface(i).Y = Me.RightSurface(i + 1).Y Then
                        inlt += 1
                        SummaryTableBuilder.Erase_SurfacePoint(Me, i + 1, False)
                        GoTo NODUPS2
                    End If
                Next i
            Catch ex As Exception
            End Try

            'remove points where x points are in order (right surface)
            Try
NODUPS3:
                mxx = Me.RightSurface.GetUpperBound(0)
                If mxx > 1 Then
                    'get the original left and right bounds of surface. These will remain constant, points will be
                    'removed only from the interior.
                    Dim xLEFT, xRIGHT As Double
                    xLEFT = Me.RightSurface(0).X
                    xRIGHT = Me.RightSurface(mxx).X
                    For i As Integer = 1 To mxx - 1
                        If Me.RightSurface(i).X < xLEFT Or Me.RightSurface(i).X > xRIGHT Then
                            inlt += 1
                            SummaryTableBuilder.Erase_SurfacePoint(Me, i, False)
                            GoTo NODUPS3
                        End If
                    Next i
                End If
            Catch ex As Exception
            End Try

            'left
            inlt += CleanSurfaceProgression(LeftSurface)
            'right
            inlt += CleanSurfaceProgression(Me.RightSurface)
            Return inlt
        End Function
        '---

        Shared Function CleanSurfaceProgression(ByRef points() As GraphDrawing2.DataPoint) As Integer

            Dim pps As Integer = 0
            Dim mxx As Integer

            Try

                'check right ends are the same
                mxx = points.GetUpperBound(0)
                If mxx < 2 Then Return pps

                'get the original left and right bounds of surface. These will remain constant, points will be
                'removed only from the interior.
                Dim xLEFT, xRIGHT As Double
                xLEFT = points(0).X
                xRIGHT = points(mxx).X
                ' For X values 0,4,10,7,10, the upper bound is 4 and the loop checks indexes 1 and
                ' 2. Index 2 has X 10, which is at least 10, so the array keeps only 0,4,10.
                For i As Integer = 1 To mxx - 2
                    If points(i).X >= xRIGHT Then
                        ReDim Preserve points(i)
                        Exit For
                    End If
                Next i

                'check left
REDO:
                mxx = points.GetUpperBound(0)
                If mxx < 2 Then Return pps

                xLEFT = points(0).X
                ' For X values 0,0,0,5, the point at index 2 is removed first, then the one at
                ' index 1. That leaves 0,5, the length test returns, and 2 is reported.
                For i As Integer = mxx - 1 To 1 Step -1
                    If points(i).X = xLEFT Then
                        RemovePointFromArray(points, i)
                        pps += 1
                        GoTo REDO
                    End If
                Next i
            Catch ex As Exception
            End Try
            Return pps
        End Function
        ''' <summary>
        ''' Shifts the X and Y of every later point down one slot, then drops the last slot. For
        ''' example, removing index 1 of four points moves points 2 and 3 to slots 1 and 2. Removing
        ''' the last index only shrinks the array.
        ''' </summary>
        Shared Sub RemovePointFromArray(ByRef points() As GraphDrawing2.DataPoint, ByVal index As Integer)
            Dim mxx As Integer = points.GetUpperBound(0)
            If index < mxx Then
                For ix As Integer = index To mxx - 1
                    points(ix).X = points(ix + 1).X
                    points(ix).Y = points(ix + 1).Y
                Next ix
            End If
            ReDim Preserve points(mxx - 1)
        End Sub
        ''' <summary>
        ''' Sets every point of both surfaces to the given elevation and keeps their X values, so
        ''' the ground becomes flat at that level.
        ''' </summary>
        Public Sub SetLevel(ByRef elevation As Double)
            'elevation at which the surface does not change
            'under the surcharge
            Dim ub As Integer
            If LeftSurface IsNot Nothing Then

                ub = LeftSurface.GetUpperBound(0)
                For k = 0 To ub
                    LeftSurface(k).Y = elevation
                Next k
            End If
            If Me.RightSurface IsNot Nothing Then

                ub = Me.RightSurface.GetUpperBound(0)
                For k = 0 To ub
                    Me.RightSurface(k).Y = elevation
                Next k
            End If

        End Sub
        ''' <summary>
        ''' Rounds both surfaces' coordinates through the shared helper, to the given number of
        ''' decimals.
        ''' </summary>
        Public Sub RoundCoordinates(ByRef decimals As Integer)

            GeometryHelpers.RoundCoordinatesDpoint(LeftSurface, decimals)
            GeometryHelpers.RoundCoordinatesDpoint(Me.RightSurface, decimals)

        End Sub
        ''' <summary>
        ''' A point strictly inside the left surface's X range is handled on the left only. If it
        ''' matches an existing point to the tolerance 3 passed to PointsMatch, that point is
        ''' replaced; otherwise it is inserted after the last point with a smaller X. The right
        ''' surface is tried only when the point is outside the left range or the left surface has
        ''' fewer than two points.
        ''' </summary>
        Public Sub InsertPointIfUnique(ByRef point As GraphDrawing2.DataPoint)
            Dim Ideal As Integer
            If LeftSurface IsNot Nothing Then
                If LeftSurface.GetUpperBound(0) > 0 Then

                    If (point.X > LeftSurface(0).X) And (point.X < LeftSurface(LeftSurface.GetUpperBound(0)).X) Then
                        For Ideal = 0 To LeftSurface.GetUpperBound(0) - 1
                            If GeometryHelpers.PointsMatch(LeftSurface(Ideal), point, 3) = True Then
                                LeftSurface(Ideal) = New GraphDrawing2.DataPoint With {.X = point.X, .Y = point.Y}
                                Exit Sub
                            End If
                        Next Ideal

                        ' Scans backward for the last point with a smaller X. For example, with
                        ' left X values 0,5,10, a new point at X 7 goes in at index 2, giving
                        ' 0,5,7,10.
                        For Ideal = LeftSurface.GetUpperBound(0) - 1 To 0 Step -1

                            If (point.X > LeftSurface(Ideal).X) Then
                                GeometryHelpers.InsertDpointInArray(point, LeftSurface, (Ideal + 1))
                                Exit Sub
                            End If
                        Next Ideal
                        Exit Sub
                    End If
                End If
            End If

            'right side
            If Me.RightSurface IsNot Nothing Then
                If Me.RightSurface.GetUpperBound(0) > 0 Then

                    ' Points at or beyond either end of the right surface are not inserted, since
                    ' both comparisons are strict.
                    If (point.X > Me.RightSurface(0).X) And (point.X < Me.RightSurface(Me.RightSurface.GetUpperBound(0)).X) Then
                        For Ideal = 0 To Me.RightSurface.GetUpperBound(0) - 1

                            If GeometryHelpers.PointsMatch(Me.RightSurface(Ideal), point, 3) = True Then
                                Me.RightSurface(Ideal) = New GraphDrawing2.DataPoint With {.X = point.X, .Y = point.Y}
                                Exit Sub
                            End If

                        Next Ideal

                        For Ideal = Me.RightSurface.GetUpperBound(0) - 1 To 0 Step -1

                            If (point.X > Me.RightSurface(Ideal).X) Then
                                GeometryHelpers.InsertDpointInArray(point, Me.RightSurface, (Ideal + 1))
                                Exit Sub
                            End If
                        Next Ideal

                    End If
                End If
            End If
        End Sub
        '===================================
        Function ToeFSreqString(ByRef newd As SoilCodeDefaults.FsOption) As String
            ' When the option is enabled, the label shows its value rounded to 3 decimals between
            ' two decoded text pieces.
            If newd.Enabled Then
                Return TextDecoder.Decode("", 61553) & System.Math.Round(newd.Value, 3) & TextDecoder.Decode("", 57738)
            End If
        End Function
        '--------
        Function ToeFSvalWarning(ByRef fsOption As SoilCodeDefaults.FsOption, ByVal defaultValue As Double) As Double
            Dim ToeFS As Double = defaultValue
            If fsOption.Enabled Then
                ToeFS = fsOption.Value
            End If
            Return ToeFS
        End Function
        ''' <summary>
        ''' A start index of 0 or less searches the left surface leftwards; a larger one searches
        ''' the right surface rightwards. STARTDirection is preset to -1, and it stays -1 when no
        ''' crossing is found.
        ''' </summary>
        Function PointClosestToELFound(ByRef X As Double, ByRef EL As Double, _
                                       ByRef Start_i_SurfacePoint As Integer, ByRef PointSolution As GraphDrawing2.DataPoint, ByRef STARTDirection As Integer) As Boolean
            STARTDirection = -1

            If Start_i_SurfacePoint <= 0 Then
                Return PointClosestToELFound(X, EL, Start_i_SurfacePoint, PointSolution, LeftSurface, -1, STARTDirection)
            Else
                Return PointClosestToELFound(X, EL, Start_i_SurfacePoint, PointSolution, Me.RightSurface, 1, STARTDirection)
            End If

        End Function
        ''' <summary>
        ''' Looks along SURFACE for the first segment that lies beyond X in the search direction and
        ''' whose Y span contains EL, then interpolates the crossing point at that elevation. When
        ''' no segment qualifies, the function returns False, the Boolean default.
        ''' Start_i_SurfacePoint is only passed through by the overload.
        ''' </summary>
        Public Function PointClosestToELFound(ByRef X As Double, ByRef EL As Double, _
                                              ByRef Start_i_SurfacePoint As Integer, ByRef PointSolution As GraphDrawing2.DataPoint, _
                                              ByRef SURFACE() As GraphDrawing2.DataPoint, ByRef nodDirection As Integer, ByRef STARTDirection As Integer) As Boolean


            'ycent = new elevation
            'pointsolution = solved point
            'nodDirection: direction in which the surface is searched

            Dim mxx As Integer = SURFACE.GetUpperBound(0) 'MAXIMUM INDEX
            If nodDirection >= 0 Then
                '-----Upwards Right
                For t = 0 To mxx - 1

                    ' Rightwards, segment t to t+1 must start at or past X and end beyond it. For
                    ' example, with X 2 and points (0,10),(4,10),(8,2), the segment from X 4 to 8
                    ' is the first to contain EL 6.
                    If (SURFACE(t).X >= X) And ((SURFACE(t + 1).X) > X) Then

                        'If y is in between the initial point and final point
                        If PointELisWithin(EL, SURFACE(t), SURFACE(t + 1)) = True Then

                            'find the x value in between the
                            'different surface points
                            PointSolution.X = GeometryHelpers.Find_xVALinBetweenY(EL, SURFACE(t), SURFACE(t + 1))
                            PointSolution.Y = EL

                            ' A rightward hit reports 2, while a leftward hit reports the index of
                            ' the segment's left point.
                            STARTDirection = 2
                            Return True
                        End If
                    End If
                Next t
            Else
                '---downwards to left
                For t = mxx To 1 Step -1

                    ' Leftwards, the search starts at the last segment, and segment t-1 to t must
                    ' end at or before X and start before it.
                    If (SURFACE(t).X <= X) And ((SURFACE(t - 1).X) < X) Then

                        'If y is in between the initial point and final point
                        If PointELisWithin(EL, SURFACE(t - 1), SURFACE(t)) = True Then

                            'find the x value in between the
                            'different surface points
                            PointSolution.X = GeometryHelpers.Find_xVALinBetweenY(EL, SURFACE(t - 1), SURFACE(t))
                            PointSolution.Y = EL

                            STARTDirection = t - 1
                            Return True
                        End If
                    End If
                Next t
            End If

        End Function
        ''' <summary>
        ''' Inclusive range test that works whichever point is higher; for example, y 6 between 10
        ''' and 2 is within, and y equal to either end also counts.
        ''' </summary>
        Public Function PointELisWithin(ByRef y As Double, ByRef mBelowPt As GraphDrawing2.DataPoint, ByRef mAbovePt As GraphDrawing2.DataPoint) As Boolean

            'check to see y is in between y1 and y2
            If (y >= Min(mBelowPt.Y, mAbovePt.Y)) = False Or (y <= Max(mBelowPt.Y, mAbovePt.Y)) = False Then
                Return False
            Else : Return True
            End If

        End Function
    End Class

    '------------------------

    Public Class SoilCodeEntry
        ''' <summary>
        ''' Only enabled entries count in Mult_Codes and Mult_CodesIsIncluded, but
        ''' Mult_CodesIsIncludedSet and ReturnFromCodeIndex ignore this flag.
        ''' </summary>
        Public Enabled As Boolean
        Public CodeIndex As Integer
        Public IsIncluded As Boolean


        ''' <summary>
        ''' A Nothing list gives Nothing; otherwise a new list of entry clones in the same order, so
        ''' the two lists share no entries.
        ''' </summary>
        Public Shared Function CloneList(ByRef entries As List(Of SoilCodeEntry)) As List(Of SoilCodeEntry)
            If entries Is Nothing Then
                Return Nothing
            Else
                Dim x As New List(Of SoilCodeEntry)
                For Each entry In entries
                    x.Add(entry.Clone)
                Next entry
                Return x
            End If
        End Function

        ''' <summary>
        ''' All three fields are value types, so the clone is fully independent of the original.
        ''' </summary>
        Public Function Clone() As SoilCodeEntry
            Return New SoilCodeEntry With {.Enabled = Me.Enabled, .CodeIndex = Me.CodeIndex, .IsIncluded = Me.IsIncluded}

        End Function

#Region " XML Reading Writing "

        ''' <summary>
        ''' The Integer counter is passed to WriteToXML's String ID parameter; with Option Strict
        ''' Off it is converted, so entries are written with IDs "0", "1", and so on.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef ID As String, ByRef L As List(Of SoilCodeEntry))

            w.WriteStartElement(ID)
            w.WriteAttributeString(TextDecoder.Decode("", 57622), TextDecoder.Decode("", 63407))
            Dim dpt As Integer = -1
            For Each st In L
                dpt += 1
                st.WriteToXML(w, dpt)
            Next st
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Clears entries first, then adds an entry for each node with the matching local name,
        ''' reading it from that node's children; other nodes are ignored.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef entries As List(Of SoilCodeEntry))
            entries.Clear()
            For Each node As Xml.XmlNode In nodes
                Dim MyName As String = node.LocalName
                Select Case MyName
                    Case TextDecoder.Decode("", 58016)
                        Dim ST As New SoilCodeEntry()
                        Dim port As Xml.XmlNodeList = node.ChildNodes
                        ST.ReadXML(port)
                        entries.Add(ST)
                End Select

            Next

        End Sub


#Region " Reading "
        ''' <summary>
        ''' Writes one element with an ID attribute and three child elements. The Boolean values are
        ''' written by CStr as True or False, which CBool in ReadXML can parse back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 57629))
            w.WriteAttributeString(TextDecoder.Decode("", 63324), ID)

            w.WriteElementString(TextDecoder.Decode("", 62518), CStr(Me.Enabled))
            w.WriteElementString(TextDecoder.Decode("", 57632), CStr(Me.CodeIndex))
            w.WriteElementString(TextDecoder.Decode("", 58798), CStr(Me.IsIncluded))

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Child elements with other names are ignored, and a field with no matching element keeps
        ''' its current value. Text that CBool or CInt cannot convert throws an InvalidCastException
        ''' to the caller.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)

            For Each xmlNode As Xml.XmlNode In nodes
                Select Case xmlNode.LocalName
                    Case TextDecoder.Decode("", 58049)
                        Me.Enabled = CBool(xmlNode.InnerText)

                    Case TextDecoder.Decode("", 59314)
                        CodeIndex = CInt(xmlNode.InnerText)

                    Case TextDecoder.Decode("", 59704)
                        Me.IsIncluded = CBool(xmlNode.InnerText)

                End Select
            Next

        End Sub

#End Region

#End Region
        ''' <summary>
        ''' Returns the first entry with that code index, whether enabled or not, or Nothing when
        ''' none matches; entries itself must not be Nothing.
        ''' </summary>
        Shared Function ReturnFromCodeIndex(ByRef entries As List(Of SoilCodeEntry), ByRef index As Integer) As SoilCodeEntry
            For Each entry In entries
                If entry.CodeIndex = index Then Return entry
            Next entry
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Value type, so assigning it to another variable copies all its fields. StageSettings keeps
    ''' one as WedgeSettingsData, and SetDefaultStageMethods sets its defaults.
    ''' </summary>
    Public Structure WedgeSettings
        'This is the lower bound, the uppper bound is easliy found using the array
        Public Index As Integer
        Public Flag As Boolean
        Public UseWedgeFlag As Boolean
        Public MaxDepth, MaxDepthFactor, MaxSpacing, MaxSpacingFactor, MaxNewDhPercent, MaxTotalDhPercent As Double
        Public UsePolygon As Boolean
        Public UseWedgeOptimization As Boolean
        Public UseFixedStep As Boolean
        Public THETA As Double
        Public AutomaticSearch As Boolean
        Public UseCustomStart As Boolean
        Public UseCustomEnd As Boolean
        Public StepSize As Double

        Public StepCount As Integer
        Public IncludeSafetyPortion As Boolean
        Public m, n, q As Boolean
        Public WedgeMethod, AnalysisMode As Integer
        Public UseKaApproach, UseSurchargeWedge, UsePassiveWedge, UseActiveWedge, RefineSolution As Boolean
        Public UseSmoothing, UseSlopeAdjust, ExtendSearch, ScaleToWedgeForce, DistributeByIncrements, ForceWedgeAnalysis As Boolean
        Public MinRatio, MaxRatio As Double
    End Structure

End Module
