Partial Module SummaryTableBuilder

    Partial Public Class DesignSection

        ''' <summary>
        ''' Fields with New initializers give each DesignSection its own empty lists and helper
        ''' objects, so callers can Add to them at once. Array fields such as SectionFlags,
        ''' SteelFlags, StageFlags and Anchorages2 stay Nothing until something assigns them.
        ''' </summary>
        Public CalculationOptions As New TagNumbering.TagCounters
        Public ProjectInfo As New ProjectInfoHelper.ProjectInfo2
        Public Geometry As New ProjectInfoHelper.ProjectInfo2
        Public GroundProfile As New GraphDrawing2.GraphSettings
        ''' <summary>
        ''' The stage count and water accessors below read Walls(0), so at least one wall must exist
        ''' before they are called.
        ''' </summary>
        Public Walls As New List(Of StageHelpers.WallModel)
        Public HasToeBerm As Boolean = True
        Public HasLeftBerm As Boolean = False
        Public BermWidth As Boolean = False
        Public FemIterations As Integer = 1
        Public ActiveSupportCount As Integer = 1
        Public FEMenableK0Conditions As Boolean = True
        Public LineLoads As New List(Of Global.HelixPile.LineLoads.LineLoad)
        Public MomentLoads As New List(Of MomentLoads2.MomentLoad)
        Public Anchors2 As New List(Of PrescribedLoads.PrescribedLoad)
        Public Surcharges As New List(Of SurchargeCalculations.Surcharge)
        Public Anchors3 As New List(Of MOD_PileClass.Pile)
        Public Trains As New List(Of RailwayModel.TrackConfiguration)
        Public Supports2 As New List(Of SoilReinforcement.Support)
        Public Beams As New List(Of BeamDesignHelpers.LoadRecord)
        Public Surcharges2 As New List(Of SupportElements.SupportElement)
        Public IsModified As Boolean = False
        Public SectionFlags As Boolean()
        Public AnalysisSettings As New RedesignHelpers.RedesignSettings
        Public UseServiceConcreteCodeIfApplicable As Boolean
        Public SteelFlags As Boolean(,)
        Public ConcCodeUlt As Integer
        Public SPTindex As Integer
        Public Auto_Redesign_Supports As Boolean
        Public AutoRedesignFlag As Boolean
        Public Auto_SoilKp As Boolean
        Public Auto_SoilKp_Caquot As Boolean
        Public Auto_SoikKo_Paratie As Boolean
        ''' <summary>
        ''' An Integer; SetUpDefaultStages stores 65 here.
        ''' </summary>
        Public STAT_nITER As Integer
        Public STAT_Confidence As Double
        Public STAT_Use As Boolean
        Public STAT_AutoSTRconfidence As Boolean
        Public ControlESP As Boolean
        ''' <summary>
        ''' Keeps a reference to a Windows Forms TabPage inside this data object.
        ''' </summary>
        Public ResultsTab As System.Windows.Forms.TabPage
        Public SizeStandard As Integer
        Public CopyParatieDirectory As Boolean
        Public Hinges As New List(Of MaterialRoutines.StageMaterialChange)
        Public UseCustomMode As Boolean
        Public ExtraLayers As New List(Of WarningChecks.WarningItem)
        Public StackDiagramsTypeL As Integer
        Public StackDiagramsTypeR As Integer
        Public HasFemModel As Boolean = False
        Public UseLoadCombination As Boolean
        Public LoadCombinationIndex As Integer
        Public OptionSolveUntilStage As Boolean
        Public OptionSolveUntilStageNumber As Integer
        Public DoNotPerformStructuralDesign As Boolean
        Public ExamineHighSeismicReinfRequire As Boolean
        Public HasWarnings As Boolean
        Public Crack_AllowWidth_ShortTerm As Double
        Public Crack_AllowWidth_LongTerm As Double
        Public SoilNails As New List(Of SlopeStability2.SoilNail)
        Public StageFlags As Boolean()
        Public Anchors As New List(Of BeamDrawing.WallElement)
        Public SurfaceLines As New List(Of SurfaceLineModule.SurfaceLine)
        Public AlternateSurfaceLines As New List(Of SurfaceLineModule.SurfaceLine)
        Public OptionNoTension As Boolean
        ''' <summary>
        ''' The -1 initializer runs first, but the constructor then overwrites it, so every new
        ''' instance holds BinaryResources.GetInt(2).
        ''' </summary>
        Public CustomSoilLineTablePosition As Integer = -1
        Public UseCustomResultAxisElevation As Boolean
        Public CustomAxisElevationDifference As Double
        Public Options As New SoilModule.SoilSample
        Public ShowResults As Boolean = False
        Public FootingResults As New StagePlanning.StagePlan
        Public Soils As New PileOptimizer.OptimizationSettings
        ''' <summary>
        ''' This and several defaults below are read from BinaryResources by index as each instance
        ''' is constructed. Changing an index changes that default for every new section.
        ''' </summary>
        Public PileCount As Integer = BinaryResources.GetInt(2)
        Public MeshSetting As Integer = 0
        Public MaxIterations As Integer = BinaryResources.GetInt(2)
        Public WaterLevel As Double = BinaryResources.GetDouble(3)
        Public SolverMode As Integer = 1
        Public FE_HardeningSoil_Solution As Integer = 0
        Public HasWaterPressure As Boolean = False
        Public MinBasalStability As Double = BinaryResources.GetDouble(11)
        Public FrictionAngle As Double = BinaryResources.GetDouble(85)
        Public DilatancyAngle As Double = BinaryResources.GetDouble(92)
        Public IsStable As Boolean = True
        Public Cohesion As Double = BinaryResources.GetDouble(8)
        Public UseElastic As Boolean = True
        Public SlipFactor As Double = BinaryResources.GetDouble(17)
        Public SolverStep As Integer = 0
        ''' <summary>
        ''' ModeNone, OptionOff and SwitchOff all equal 0, and SwitchOn equals 1.
        ''' </summary>
        Public Const ModeNone As Integer = 0
        Public DistributedLoads As New List(Of TunnelData.TunnelModel)
        Public Anchorages As New List(Of StageOperations.StageSetting)
        Public Layers As New List(Of SectionModels.StageData)
        Public Details As New List(Of SectionModels.StageData)
        ''' <summary>
        ''' Both start at -1, the same value as NoStage.
        ''' </summary>
        Public ActiveStage As Integer = -1
        Public ActiveStage2 As Integer = -1
        Public TorqueFactorProfile As Integer
        Public UseCpt As Boolean
        Public CPTindex As Integer
        Public Footings As New List(Of FootingModule.Footing)
        Public SoilZones As New List(Of SoilModel.SoilZone)
        Public StageCountSetting As Integer = 0
        ''' <summary>
        ''' NoStage (-1) and FirstStage (0) can be compared against stage indexes such as
        ''' ActiveStage.
        ''' </summary>
        Public Const NoStage As Integer = -1
        Public Const FirstStage As Integer = 0
        Public CustomLoads As New List(Of Object)
        Public CustomResults As New List(Of Object)
        Public SoilChanges As New List(Of SoilChangeFunctions.SoilChange)
        Public StoneColumns As New List(Of StoneColumnCalculator.StoneColumn)
        Public DesignOptions As New ReportPrinting.EquationOptions
        Public DesignSections As New List(Of ProfileModule2.Region2)
        Public DesignMode As Integer = 1
        Public Const TypeB As Integer = 2
        Public ExcavationOffset As Double = BinaryResources.GetDouble(8)
        Public DesignStage As Integer = 0
        Public Const OptionOff As Integer = 0
        Public PressureFactor As Double = BinaryResources.GetDouble(52)
        Public PressureLimit As Double = BinaryResources.GetDouble(9)
        Public ModelIndex As Integer = 0
        Public Const SwitchOff As Integer = 0
        Public Const SwitchOn As Integer = 1
        Public Anchorages2 As WallGeometry.Wall2()
        Public Nails As New List(Of SlopeStability2.NailFacing)
        Public ControlPoints As New List(Of AnchorModule.SoilReinforcement)
        Public UseLimitState As Boolean = False
        Public FootingList As New List(Of HeelBlockModule.HeelBlock)
        Public Const Code8 As Integer = 8
        Public SuProfileTags As New List(Of String)
        Public UseSuProfile As Boolean
        Public DesignInfo As New PathDetection.PathShape
        Public DesignIndex As Integer = -1
        Public Bridge As New SeismicAnalyzer
        Public meshrefinement As Integer = BinaryResources.GetInt(3)
        Public userMesh As Boolean = False
        Public meshNpilePY As Integer = BinaryResources.GetInt(54)
        Public meshNpileFEM As Integer = BinaryResources.GetInt(23)
        Public meshSoilFEM As Double = BinaryResources.GetDouble(15)
        Public meshraftFEM As Double = BinaryResources.GetDouble(9)
        Public DeepFNDanalysisMode As Integer = 0
        Public UseDeepFoundation As Boolean = False
        Public ViewY As Double
        Public ViewWidth As Double = BinaryResources.GetDouble(11)
        Public ViewLayers As New List(Of AlignmentModule.Alignment)
        Public ViewSections As New List(Of FemPileAnalysis.LineResult)
        Public FemStageList As New FemPileAnalysis.CalculationInputs
        Public ViewItems As New List(Of UnsatAnalysisModule.StageRecord)
        Public ModelIndexAlt As Integer = -1
        Public UseModelCheck As Boolean = True
        Public ModelScale As Double = BinaryResources.GetDouble(9)
        Public DCP_Index As Integer = -1

        ''' <summary>
        ''' Runs after the field initializers, which is why this assignment replaces the -1 given
        ''' above.
        ''' </summary>
        Public Sub New()
            CustomSoilLineTablePosition = BinaryResources.GetInt(2)
        End Sub

        ''' <summary>
        ''' Returns the highest stage index of the first wall, not the number of stages: three
        ''' stages give 2. With an empty Walls list, Walls(0) throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Function GetNumberOfStages() As Integer
            Return Walls(0).Stages.Count - 1
        End Function

        ''' <summary>
        ''' Returns the highest wall index, so one wall gives 0 and no walls give -1.
        ''' </summary>
        Public Function GetNumberOfWalls() As Integer
            Return Walls.Count - 1
        End Function

        ''' <summary>
        ''' Reads the groundwater settings of the first wall only.
        ''' </summary>
        Public Function Water() As FlowBoundaryHelpers.FlowSettings
            Return Walls(0).GroundWater
        End Function

        ''' <summary>
        ''' wallIndex is ByRef but is only read.
        ''' </summary>
        Public Function Water(ByRef wallIndex As Integer) As FlowBoundaryHelpers.FlowSettings
            Return Walls(wallIndex).GroundWater
        End Function

        ''' <summary>
        ''' Per-stage water data comes from the stage list of the given wall, so both indexes must
        ''' be in range for that wall.
        ''' </summary>
        Public Function Water(ByRef wallIndex As Integer, ByRef stageIndex As Integer) As FlowBoundaryHelpers.AnalysisOptions
            Return Walls(wallIndex).Stages(stageIndex).WaterData
        End Function

    End Class

End Module
