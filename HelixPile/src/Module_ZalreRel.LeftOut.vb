Partial Module MOD_DesignSection
Partial Public Class DesignSection
    ''' <summary>
    ''' One design section with its inputs, options and summary results. Arrays of these are written
    ''' and read as DesignSection elements.
    ''' </summary>
    Public Name As String
    Public AngleFromY As Double
    Public Nstages As Integer     'how many stages are in the design section
    Public StageCur As Integer  'what is the current stage being analyzed
    Public CalculationState As Integer '0 no calculation; 1 partially completed; 2 widely completed (not every segment); 3 completed OK; 5 completed with (internal error)
    Public ProjectInfo As ProjectInfoHelper.ProjectInfo2
    Public MyInfo As ProjectInfoHelper.ProjectInfo2
    Public GlobalXY As GraphDrawing2.GraphSettings
    Public SurfaceSettings() As GraphDrawing2.SeriesStyle 'settings to draw surfaces
    Public WaterSettings() As GraphDrawing2.SeriesStyle 'settings to draw surfaces
    Public LayerLineSettings() As GraphDrawing2.SeriesStyle
    Public Water As MODwater.GroundWater 'water profile
    Public Stages() As MOD_StageClass.Stage 'Stages to analyze
    Public UseRightWall As Boolean
    Public UseSprings As Boolean
    Public MySteelCode As Integer           'Code used by supports (MOD_SoilCodes.GeneralCodeModes(iCode)
    Public MySupportSteelCodeALL As Integer     'Considers all loading conditions
    Public MySupportSteelCodeULT As Integer     'Considers only ultimate loading conditions
    Public UseServiceConcreteCodeIfApplicable As Boolean 'In case of CSA A23.3-04, if True, considers service earth pressure load factors only
    Public BuildingUsed(,) As Boolean        'each footing is used by at least one building configuration; first index is footing; second index is building index
    Public FootingUsed(,) As Boolean         'each footing should be investigated for at least one load condition; first index is footing; second index is load index
    Public SteelCodeIndex As Integer 'index of the code A (AISC LRFD); B (AISC ASD) or other steel code
    Public ConcCodeIndex As Integer  'index of concrete design code
    Public TimberCodeIndex As Integer 'index of timber design code
    Public MySupportConcCodeALL As Integer     'Considers all loading conditions
    Public MySupportConcCodeULT As Integer     'Considers only ultimate loading conditions
    Public BoringIndex As Integer 'Criteria used to choose boring layers (Excavation= 1; Standard Index= 0)
    Public SPTindex As Integer      'index of SPT test
    Public Auto_Redesign_Supports As Boolean  'True if automatic redesing applies
    Public Auto_SoilKp As Boolean           'True if automatic soil Kp is applied; False if Kp is directly given
    Public Auto_SoilKp_Caquot As Boolean           'True if Caquot assumptions are considered
    Public Auto_SoikKo_Paratie As Boolean          'True if Paratie is used and direct At-rest soil pressure condition is used for unsupported analysis
    Public STAT_nITER As Integer        'Number of iterations for STR
    Public STAT_Confidence As Double    '% probability of failure
    Public STAT_Use As Boolean          'True if STR analysis is applied instead of conventional analysis
    Public STAT_AutoSTRconfidence As Boolean 'True if auto STR analysis is applied
    Public IsCalculated As Boolean      'True if at least one stage has bee analyzed
    Public STRmax As Double             'maximum available MC value
    Public ControlESP As Boolean        'True if esp is considered
    Public UseSoilBonds As Boolean      'If true than anchor bonds are soil bonds
    Public BaseTab As TabPage      'Viewer Tab page
    Public SizeStandard As Integer            'Steel Shape Standard 0= USA; 1= Canada; 2=Italy
    Public CopyParatieDirectory As Boolean 'True if the Analysis directory of Paratie is copied
    Public StackDiagramsTypeL As Integer 'Set stacking for left diagram
    Public StackDiagramsTypeR As Integer 'Set stacking for right diagram
    Public LinkToDesignSection As Boolean  'True if a connection is made between sections
    Public LinkIndex As Integer            'The index of the section linked to current section
    Public IncludeInReport As Boolean       'True if the section is included in report
    Public UseLoadCombination As Boolean    'True if load combinations will be used
    Public LoadCombinationIndex As Integer 'The index of the load combination
    Public OptionSolveUntilStage As Boolean 'True if calculations are solved until a certain stage index
    Public OptionSolveUntilStageNumber As Integer 'The stage number (original one as defined in table)
    Public DoNotPerformStructuralDesign As Boolean 'True if the section will bot be designed structurally
    Public ExamineHighSeismicReinfRequire As Boolean 'True if high seismic reinforcement is required
    Public Crack_AllowWidth_ShortTerm As Double 'This is the allowable crack width for short-term loads
    Public Crack_AllowWidth_LongTerm As Double  'This is the allowable crack width for long-term loads
    Public UseCustomLineMode As Boolean        'True if the section uses custom line mode
    '******really important variables a GWT calculations for each design section; their values are dependent on the design section**********
    Public UserDrivingSide As Boolean          'True if driving side of the plate is either: right side (commercial excavation) or left side (building excavation)
    Public ProblemType As Integer              'Shows the problem type index; 0 excavation commercial; 1 excavation internal; 2 embankment
    Public OptionNoTension As Boolean         'If a possibility of a no tension is examined
    Public UseCustomResultAxisElevation As Boolean    'True if a custom axis elevation will be used; default is False
    Public CustomAxisElevationDifference As Double   'The distance (in m) between the first point of the custom axis elevation and the first point of the stratigraphy line; default is 0
    Public UpdateSuAtEveryStage As Boolean              'True if soils with active state are updated at every stage based on initial Su profile
    Public FmaxComp As Double
    Public RmaxComp As Double
    Public FmaxTension As Double
    Public RmaxTension As Double
    Public RATmaxTension As Double
    Public RATmaxCompression As Double
    Public iCritComp As Integer
    Public iCritTen As Integer
    Public RmaxComp_PY As Double
    Public YmaxComp_PY As Double
    Public RallComp_PY As Double
    Public YallComp_PY As Double
    Public TorqueFactorProfile As Integer 'Torque factor profile type (used in helical analysis)
    Public PerformTorqueAnalysis As Boolean 'True if a torque analysis is performed (helical piles)
    Public CPTindex As Integer      'index of CPT

    'Viewing Information************************************************
    Public ViewY As Double 'xyz corresponding to top-left angle of bitmap

    'ModelType
    Public ModelType As Integer 'Shows the type of model type; 0= p-y curves; 1= FEM modeling

    Public FEMenableK0Conditions As Boolean
End Class
End Module
