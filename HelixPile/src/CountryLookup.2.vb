Imports DeepExCloud
Imports GeometryLibNet
Imports correlationControl

Partial Friend Module CountryLookup
    Partial Public Class ProjectModel
        Public DxLink As New DxLinkWrapperClass
        ''' <summary>
        ''' NextPerimeterIndex and the counters after it, down to ViewIndex, take their start value
        ''' from BinaryResources.GetInt(1) rather than a literal. All of them therefore begin at the
        ''' same number, and changing that one resource entry shifts every starting point together.
        ''' </summary>
        Public NextPerimeterIndex As Integer = BinaryResources.GetInt(1)
        Public WallCount As Integer = BinaryResources.GetInt(1)
        Public SegmentCount As Integer = BinaryResources.GetInt(1)
        Public EdgeCount As Integer = BinaryResources.GetInt(1)
        Public BearingPlateCount As Integer = BinaryResources.GetInt(1)
        Public FootingCount As Integer = BinaryResources.GetInt(1)
        Public ConnectionCount As Integer = BinaryResources.GetInt(1)
        Public LevelIndex As Integer = BinaryResources.GetInt(1)
        Public GroupIndex As Integer = BinaryResources.GetInt(1)
        Public KeyIndex As Integer = BinaryResources.GetInt(1)
        Public NextBearingPlateIndex As Integer = BinaryResources.GetInt(1)
        Public NextProfileTagIndex As Integer = BinaryResources.GetInt(1)
        Public AnchorCount As Integer = BinaryResources.GetInt(1)
        Public BoringIdCounter As Integer = BinaryResources.GetInt(1)
        Public EmbankmentTemplateTAG_counter As Integer = BinaryResources.GetInt(1)
        Public SubwayLineTemplateTAG_counter As Integer = BinaryResources.GetInt(1)
        Public RowIndex As Integer = BinaryResources.GetInt(1)
        Public BasementWallTemplateTAG_counter As Integer = BinaryResources.GetInt(1)
        Public SlopeSearches As Integer = BinaryResources.GetInt(1)
        Public TunnelBoltTAG_counter As Integer = BinaryResources.GetInt(1)
        Public ViewIndex As Integer = BinaryResources.GetInt(1)
        ''' <summary>
        ''' SelectedIndex starts at -1, which is never a valid index into the zero-based lists
        ''' below. Check it before using it as an index, or the list access throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public SelectedIndex As Integer = -1
        ''' <summary>
        ''' Shared fields belong to the type, not to one project. Every ProjectModel instance reads
        ''' and writes the same HasVisibleItems, DefaultDepth, ActiveCount, IsLocked, IsLoaded,
        ''' ShowNodes, IsDesignDirty, IsDirty and the SharedFlag values, so creating or loading
        ''' another model does not reset them.
        ''' </summary>
        Public Shared HasVisibleItems As Boolean = BinaryResources.GetInt(1)
        ''' <summary>
        ''' DefaultDepth passes ConfirmReplaceOption to GetDouble as the resource key. Its starting
        ''' value therefore comes from that key's entry in the resource table, whatever the key's
        ''' name suggests.
        ''' </summary>
        Public Shared DefaultDepth As Double = BinaryResources.GetDouble(ConfirmReplaceOption)
        Public Shared ActiveCount As Integer = BinaryResources.GetInt(1)
        Public Shared IsLocked As Boolean = BinaryResources.GetInt(1)
        ''' <summary>
        ''' Boolean fields here are set from an Integer resource. Visual Basic converts any nonzero
        ''' integer to True and zero to False, so each flag's default follows the stored value, not
        ''' the key passed in: GetInt(1) and GetInt(0) can give either result.
        ''' </summary>
        Public HasProjectPath As Boolean = BinaryResources.GetInt(1)
        Public OptionFlagA As Boolean = BinaryResources.GetInt(0)
        Public OptionFlagB As Boolean = BinaryResources.GetInt(1)
        ''' <summary>
        ''' CurrentLevelIndex has no initializer, so it starts at 0, the Integer default, unlike the
        ''' -1 start values used for SelectedIndex, ActiveStage and the other indexes below.
        ''' </summary>
        Public CurrentLevelIndex As Integer
        Public ElevationList As New List(Of Double)
        ''' <summary>
        ''' BaseElevation reads the Double resource keyed by DtmPadding, a Const declared further
        ''' down. Const values are fixed at compile time, so the forward reference is valid, and
        ''' renumbering DtmPadding changes this default.
        ''' </summary>
        Public BaseElevation As Double = BinaryResources.GetDouble(DtmPadding)
        Public OptionFlagC As Boolean = BinaryResources.GetInt(1)
        Public Shared IsLoaded As Boolean = BinaryResources.GetInt(0)
        Public Shared ShowNodes As Boolean = BinaryResources.GetInt(1)
        Public Shared IsDesignDirty As Boolean = BinaryResources.GetInt(1)
        Public Shared IsDirty As Boolean = BinaryResources.GetInt(1)
        Public Shared SharedFlagA As Boolean = BinaryResources.GetInt(1)
        ''' <summary>
        ''' ActiveStage starts at -1, outside any zero-based index range, so treat it as "no stage
        ''' chosen" until it is set to a value of 0 or more.
        ''' </summary>
        Public ActiveStage As Integer = -1
        ''' <summary>
        ''' AllSectionsReset has no initializer and starts as False.
        ''' </summary>
        Public AllSectionsReset As Boolean
        ''' <summary>
        ''' MapRef is created with the model. WriteToXML still tests it for Nothing, so assigning
        ''' Nothing here later only drops the map from the written XML.
        ''' </summary>
        Public MapRef As New MapDataHelpers.MapData
        Public ProjectAreaInfo As New AreaDetector.ProjectArea
        ''' <summary>
        ''' List fields from here down are created empty along with the model, so callers can Add to
        ''' them or loop over them without first checking for Nothing. InitialSurface and
        ''' PerformStageConsistencyCheck3DFEM depend on TopoSurfaces, Struts, Walers and Anchors
        ''' existing in this way.
        ''' </summary>
        Public ExtrudedStructures As New List(Of BuildingDamageAnalysis.Building)
        Public Struts As New List(Of StrutHelpers.Strut)
        Public IndexListA As New List(Of Integer)
        Public Anchors As New List(Of AnchorModule2.Anchor)
        Public WallPerimeters As New List(Of WallModel.WallPerimeter)
        Public Perimeters As New List(Of Perimeters2.Perimeter)
        Public DesignSectionLinks As New List(Of SlabHelpers.Slab)
        Public TopoSurfaces As New List(Of SurfaceModel.Surface3D)
        Public SecondaryPerimeters As New List(Of SurfaceModel.Surface3D)
        Public Walers As New List(Of WalerAnalysis.Waler)
        Public StructureIndices As New List(Of Integer)
        Public Codes As New List(Of Integer)
        Public IndexListB As New List(Of Integer)
        Public Flags As New List(Of Integer)
        Public Piles As New List(Of CapacityModule.WallResult)
        Public IndexListC As New List(Of Integer)
        Public Nodes As New List(Of NodeTools.Node)
        Public Connectors As New List(Of GeometryHelpers.NodeWithLayers)
        Public Corners As New List(Of StrutFunctions.StrutSection)
        Public DesignLoads As New List(Of WaleSectionModule.WaleSection)
        ''' <summary>
        ''' Fields declared as arrays, such as Slabs, TimberLaggings, ConcreteLaggings, the material
        ''' arrays, BuildingBeams, PointLoads, Vehicles, ExtraSettings, Rebars and the load test
        ''' arrays, have no initializer. They stay Nothing until assigned or ReDim'd, so reading
        ''' Length or indexing them before that throws NullReferenceException.
        ''' </summary>
        Public Slabs() As SectionModule.ConcreteSection
        Public Ledgers As New List(Of ConnectionLayout.SteelConnection)
        Public TimberLaggings() As LaggingDesign.TimberLagging
        Public ConcreteLaggings() As LaggingDesign.ConcreteLagging
        Public IndexListD As New List(Of Integer)
        Public ItemLineGroups As New List(Of ItemLineModel.ConstructionItem)
        Public Groups As New List(Of CountryLookup.Group)
        Public OptionFlagD As Boolean = BinaryResources.GetInt(0)
        Public Concrete() As MaterialRoutines.Material
        Public Steel() As MaterialRoutines.Material
        Public RebarSteel() As MaterialRoutines.Material
        Public StructuralMaterials() As MaterialRoutines.Material
        Public SupplementaryMaterials() As MaterialRoutines.Material
        Public FoundationElements As New List(Of BuildingModel.Building)
        Public BuildingBeams() As BuildingModel.Beam2
        Public Footings As New List(Of FootingModule.Footing)
        Public Sleeves As New List(Of EarthPressure.SoilLayer2)
        Public Borings As New List(Of BoringHelpers.Boring)
        Public CptRecords As New List(Of CptAnalysis.CptSounding)
        Public SptRecords As New List(Of SptAnalysis.BoringRecord)
        Public DCP_Records As New List(Of MOD_DCP.DCP_Record)
        Public SuProfiles As New List(Of ProfileStore.Profile)
        Public WallDataItems As New List(Of WallStressCalculator.WallData)
        Public LiningSections As New List(Of LiningSection)
        Public Stages2 As New List(Of TunnelData.TunnelSection)
        Public ConstructionStages As New List(Of TunnelStages.ConstructionStage)
        Public TrainSections As New List(Of RailwayModel.TrainSection)
        Public TimeHistoryMultipliers As New List(Of timeHistoryMultiplier)
        Public PointLoads() As LoadCalculator.PointLoad
        Public UniformSurcharges As New List(Of UniformSurchargeTools.UniformSurcharge)
        Public Vehicles() As LoadCalculator.Vehicle
        Public BearingPlates As New List(Of SlopeStability2.BearingPlate)
        Public Hangers As New List(Of StrutModel.Strut)
        Public Connectors2 As New List(Of BeamJackModule.JackBeam)
        Public Stiffeners As New List(Of TimberSectionLibrary.TimberSection)
        Public Bearings As New List(Of TimberSectionLibrary.TimberSection)
        Public PileFinConfigs As New List(Of PileFinModule.PileFinConfiguration)
        Public ExtraSettings() As MOD_Helical.Helical_Anchor
        ''' <summary>
        ''' NonHelicalSections is Friend, so it is visible only inside this assembly, unlike the
        ''' Public fields around it. It is a List(Of Object), so items come back as Object and must
        ''' be cast to their real type before their members can be used.
        ''' </summary>
        Friend NonHelicalSections As New List(Of Object)
        Public GeneralInfo As New ProjectInfoHelper.ProjectInfo2
        ''' <summary>
        ''' The array is declared with upper bound GetInt(0) - 1, and a Visual Basic array bound
        ''' names the last index, not the length. It therefore holds exactly GetInt(0) elements,
        ''' each Nothing until filled; a resource value of 0 gives an empty array.
        ''' </summary>
        Public CostInputs As CostReports.CostInputs() = New CostReports.CostInputs(BinaryResources.GetInt(0) - 1) {}
        Public OptionFlagE As Boolean
        ''' <summary>
        ''' ExtraText has no initializer and is Nothing, not an empty string, until assigned.
        ''' Calling string methods on it before that throws NullReferenceException.
        ''' </summary>
        Public ExtraText As String
        Public ModelItems As New List(Of ModelData.ModelItem)
        Public MemberForces As New List(Of ForceCalculation.MemberForce)
        Public StructureClassifications As New List(Of AssessmentData.StructureClassificationSet)
        Public ExtraItems As New List(Of AssessmentData.BuildingDisplacementGroup)
        Public StrainRecommendations As New List(Of AssessmentData.StrainRecommendationGroup)
        Public LoadCases As New List(Of ModelData.ModelItem)
        Public Timeline As New DeepEx2.TimeEvents.TimeLine
        Public BuildingDamageProfiles As New List(Of BuildingDamageCosts.CostProfile)
        Public DamageAnalysisSettings As New BuildingDamageCosts.AnalysisSettings
        Public DamageResult As New DamageModule.DamageResult
        Public DamageResults As New List(Of DamageModule.DamageResult)
        Public UnitSettings As New BuildingDamageCosts.CostAtStrain
        Public StoneColumnSections As New List(Of StoneColumnCalculator.StoneColumn)
        Public LoadImports As New List(Of LoadImportData.LoadImporter)
        Public Excavations As New List(Of SupportGroupUtils.SupportGroup)
        Public IndexListE As New List(Of Integer)
        Public SteelStrips As New List(Of ReinforcementLists.SteelStrip)
        Public Connections As New List(Of ReinforcementLists.GeoGrid)
        Public GeoTextiles As New List(Of ReinforcementLists.GeoTextile)
        Public Solver As New SegmentalJointTools.PanelSet
        Public SourceSettings As New CountryLookup.ProjectSettings
        Public Options As New CountryLookup.ProjectOptions
        Public TopoConnectors As New List(Of TopoData.TopoConnectorContainer)
        Public DataPointA As New GraphDrawing2.DataPoint
        Public DataPointB As New GraphDrawing2.DataPoint
        Public DataPointC As New GraphDrawing2.DataPoint
        Public DataPointD As New GraphDrawing2.DataPoint
        Public Alignments As New List(Of AlignmentModule.Alignment)
        Public LineSegments As New List(Of Perimeters2.LineSegment)
        ''' <summary>
        ''' SharedFlagB is Shared and uninitialized, so it starts False and keeps one value for all
        ''' ProjectModel instances.
        ''' </summary>
        Public Shared SharedFlagB As Boolean
        Public ExtraValue As Double
        Public Pipes As New List(Of SectionGeometry2.CrossSectionLine)
        Public EmbankmentTemplates As New List(Of EmbankmentTemplateModule.EmbankmentTemplate)
        Public ConstructionItems As New List(Of ItemLineModel.ConstructionItem)
        Public DamageProfiles As New List(Of AlignmentModule.Alignment)
        Public IndexListF As New List(Of Integer)
        Public IndexListG As New List(Of Integer)
        Public IndexListH As New List(Of Integer)
        Public OwnerResults As New List(Of ResultModels.OwnerResult)
        ''' <summary>
        ''' MetricScale and LengthOffset take their defaults from the Double resources keyed by
        ''' UnitScaleMetric and BaseLengthOffset. Like the other resource-backed fields, they are
        ''' read once, when each ProjectModel is constructed.
        ''' </summary>
        Public MetricScale As Double = BinaryResources.GetDouble(UnitScaleMetric)
        Public LengthOffset As Double = BinaryResources.GetDouble(BaseLengthOffset)
        Public TunnelCostSettings As New TunnelCostLibrary.CostSettings
        Public OptionFlagF As Boolean
        Public Rebars() As SlabDesign.Rebar
        Public Strands As New List(Of StrandLibrary.Strand)
        Public RebarUnitEntries As New List(Of RebarUnits.UnitEntry)
        Public GFRP_Materials As New List(Of MaterialLibrary.Laminate)
        Public SoilStratigraphy As New SoilStratigraphy3DFEM
        ''' <summary>
        ''' FeModel is declared without New, so it is Nothing until an FeModelImporter is assigned.
        ''' Every use must be guarded or come after that assignment.
        ''' </summary>
        Public FeModel As FeModelImporter
        Public StageProperties As New List(Of FEM3D_Stage_properties)
        Public ModelProperties As New FEM3D_Model_properties
        Public OptionFlagG As Boolean = BinaryResources.GetInt(0)
        Public Pads As New List(Of SoilModel.Boring)
        Public WallAreaLoads As New List(Of WallAreaLoadModule.WallAreaLoadItem)
        Public SecondaryPads As New List(Of SoilModel.Boring)
        Public CalculationInputs As New FemPileAnalysis.CalculationInputs
        Public LineResults As New List(Of FemPileAnalysis.LineResult)
        Public LoadTestRecords() As LoadTestModule.LoadTestData
        Public SecondaryLoadTests() As LoadTestModule.LoadTestData
        Public BasementWalls As New List(Of BasementWallModule.BasementWall)
        Public OptionFlagH As Boolean
        Public StationSettings As New StationPlanning.StationSettings
        Public RoadProject As New RoadNetwork.RoadProject
        ''' <summary>
        ''' IndexGroups is not created with the model, so the outer list is Nothing until assigned.
        ''' Each inner List(Of Integer) must also be created before integers can be added to it.
        ''' </summary>
        Public IndexGroups As List(Of List(Of Integer))
        Public AlignmentBuilders As New List(Of AlignmentModule.AligmentBuilder)
        ''' <summary>
        ''' SelectedSectionIndex and ActiveIndex follow the same -1 convention as SelectedIndex. A
        ''' value below 0 must not be used as a list index.
        ''' </summary>
        Public SelectedSectionIndex As Integer = -1
        Public SlabPoint As New SlabReinforcement.SlabPoint
        Public ActiveIndex As Integer = -1
        Public LinearLoads As New List(Of LinearLoadModule.LinearLoad)
        Public LoadGroups As New List(Of Loads.LoadGroup)
        Public PageEntries As New List(Of PageCache.Entry)
        Public Materials As New List(Of MaterialData.Material)
        Public OptionFlagI As Boolean = BinaryResources.GetInt(1)
        Public OptionFlagJ As Boolean = BinaryResources.GetInt(1)

        ''' <summary>
        ''' The constants below are compile-time Integers, and most of their names give nothing
        ''' beyond the value itself. Several values appear under more than one name: 0 is Value0,
        ''' ZeroValue and Slot0; 1 is FirstKind, Code1 and Slot1. A comparison against either name
        ''' gives the same result.
        ''' </summary>
        Public Const Value0 As Integer = 0
        ''' <summary>
        ''' The ...Kind names do not follow numeric order: FirstKind is 1, SecondKind 5, ThirdKind
        ''' 86, FourthKind 129 and SixthKind 4. Do not derive one from another by arithmetic.
        ''' </summary>
        Public Const FirstKind As Integer = 1
        Public Const Value2 As Integer = 2
        Public Const Value3 As Integer = 3
        Public Const Value4 As Integer = 4
        Public Const SecondKind As Integer = 5
        Public Const Value6 As Integer = 6
        Public Const Value7 As Integer = 7
        Public Const Value8 As Integer = 8
        Public Const Value9 As Integer = 9
        ''' <summary>
        ''' The ValueN run skips some integers, for example 10, 17, 52, 85, 88 and 101. At a few
        ''' positions it uses a descriptive name instead, such as 12 for DefaultRowCount, 18 for
        ''' ConfirmCode and 60 for DtmPadding. Look a number up here before assuming a ValueN
        ''' constant exists for it.
        ''' </summary>
        Public Const Value11 As Integer = 11
        Public Const DefaultRowCount As Integer = 12
        Public Const Value13 As Integer = 13
        Public Const Value14 As Integer = 14
        Public Const Value15 As Integer = 15
        Public Const Value16 As Integer = 16
        Public Const ConfirmCode As Integer = 18
        Public Const Value19 As Integer = 19
        Public Const Value20 As Integer = 20
        Public Const Value21 As Integer = 21
        Public Const Value22 As Integer = 22
        Public Const Value23 As Integer = 23
        Public Const Value24 As Integer = 24
        Public Const Value25 As Integer = 25
        Public Const Value26 As Integer = 26
        Public Const Value27 As Integer = 27
        Public Const Value28 As Integer = 28
        Public Const Value29 As Integer = 29
        Public Const Value30 As Integer = 30
        Public Const Value31 As Integer = 31
        Public Const Value32 As Integer = 32
        Public Const Value33 As Integer = 33
        Public Const Value34 As Integer = 34
        Public Const Value35 As Integer = 35
        Public Const Value36 As Integer = 36
        Public Const Value37 As Integer = 37
        Public Const Value38 As Integer = 38
        Public Const Value39 As Integer = 39
        Public Const Value40 As Integer = 40
        Public Const Value41 As Integer = 41
        Public Const Value42 As Integer = 42
        Public Const Value43 As Integer = 43
        Public Const Value44 As Integer = 44
        Public Const Value45 As Integer = 45
        Public Const Value46 As Integer = 46
        Public Const Value47 As Integer = 47
        Public Const Value48 As Integer = 48
        Public Const Value49 As Integer = 49
        Public Const Value50 As Integer = 50
        Public Const Value51 As Integer = 51
        Public Const Value53 As Integer = 53
        Public Const Value54 As Integer = 54
        Public Const Value55 As Integer = 55
        Public Const Value56 As Integer = 56
        Public Const Value57 As Integer = 57
        Public Const Value58 As Integer = 58
        Public Const Value59 As Integer = 59
        Public Const DtmPadding As Integer = 60
        Public Const Value61 As Integer = 61
        Public Const Value62 As Integer = 62
        Public Const Value63 As Integer = 63
        Public Const Value64 As Integer = 64
        Public Const Value65 As Integer = 65
        Public Const Value66 As Integer = 66
        Public Const Value67 As Integer = 67
        Public Const Value68 As Integer = 68
        Public Const DefaultBoringDepth As Integer = 69
        Public Const Value70 As Integer = 70
        Public Const Value71 As Integer = 71
        Public Const RightAngleDegrees As Integer = 72
        Public Const Value73 As Integer = 73
        Public Const Value74 As Integer = 74
        Public Const Value75 As Integer = 75
        Public Const Value76 As Integer = 76
        Public Const Value77 As Integer = 77
        Public Const Value78 As Integer = 78
        Public Const Value79 As Integer = 79
        Public Const Value80 As Integer = 80
        Public Const Value81 As Integer = 81
        Public Const Value82 As Integer = 82
        Public Const Value83 As Integer = 83
        Public Const Value84 As Integer = 84
        Public Const ThirdKind As Integer = 86
        Public Const DefaultCptRadius As Integer = 87
        Public Const Value89 As Integer = 89
        Public Const AngleOffsetDegrees As Integer = 90
        Public Const ExportMode As Integer = 91
        Public Const Value92 As Integer = 92
        Public Const Value93 As Integer = 93
        Public Const Value94 As Integer = 94
        Public Const Value95 As Integer = 95
        Public Const Value96 As Integer = 96
        Public Const Value97 As Integer = 97
        Public Const Value98 As Integer = 98
        Public Const Value99 As Integer = 99
        Public Const Value100 As Integer = 100
        Public Const Value102 As Integer = 102
        Public Const Value103 As Integer = 103
        Public Const Value104 As Integer = 104
        Public Const Value105 As Integer = 105
        Public Const Value106 As Integer = 106
        Public Const Value107 As Integer = 107
        Public Const Value108 As Integer = 108
        Public Const Value109 As Integer = 109
        Public Const Value110 As Integer = 110
        Public Const Value111 As Integer = 111
        Public Const Value112 As Integer = 112
        Public Const Value113 As Integer = 113
        Public Const Value114 As Integer = 114
        Public Const Value115 As Integer = 115
        Public Const Value116 As Integer = 116
        Public Const Value117 As Integer = 117
        Public Const Value118 As Integer = 118
        Public Const Value119 As Integer = 119
        Public Const Value120 As Integer = 120
        Public Const Value121 As Integer = 121
        Public Const Value122 As Integer = 122
        Public Const Value123 As Integer = 123
        Public Const Value124 As Integer = 124
        Public Const Value125 As Integer = 125
        Public Const Value126 As Integer = 126
        Public Const Value127 As Integer = 127
        ''' <summary>
        ''' Names such as StructureCodeValue (128), GfrpMaterialCode (148), DamageProfileCode (157),
        ''' DcpRecordCode (209), ExtraSettingsCode (231), CptCode (232) and MaterialCode (234) sit
        ''' inside the same numeric run. Adding a new constant with one of these numbers would give
        ''' the same value two meanings.
        ''' </summary>
        Public Const StructureCodeValue As Integer = 128
        Public Const FourthKind As Integer = 129
        Public Const Value130 As Integer = 130
        Public Const Value131 As Integer = 131
        Public Const Value132 As Integer = 132
        Public Const Value133 As Integer = 133
        Public Const Value134 As Integer = 134
        Public Const Value135 As Integer = 135
        Public Const Value136 As Integer = 136
        Public Const Value137 As Integer = 137
        Public Const Value138 As Integer = 138
        Public Const Value139 As Integer = 139
        Public Const Value140 As Integer = 140
        Public Const Value141 As Integer = 141
        Public Const Value142 As Integer = 142
        Public Const Value143 As Integer = 143
        Public Const Value144 As Integer = 144
        Public Const Value145 As Integer = 145
        Public Const Value146 As Integer = 146
        Public Const Value147 As Integer = 147
        Public Const GfrpMaterialCode As Integer = 148
        Public Const Value149 As Integer = 149
        Public Const Value150 As Integer = 150
        Public Const Value151 As Integer = 151
        Public Const Value152 As Integer = 152
        Public Const Value153 As Integer = 153
        Public Const Value154 As Integer = 154
        Public Const Value155 As Integer = 155
        Public Const Value156 As Integer = 156
        Public Const DamageProfileCode As Integer = 157
        Public Const Value158 As Integer = 158
        Public Const Value159 As Integer = 159
        Public Const Value161 As Integer = 161
        Public Const Value162 As Integer = 162
        Public Const Value163 As Integer = 163
        Public Const Value164 As Integer = 164
        Public Const Value165 As Integer = 165
        Public Const Value167 As Integer = 167
        Public Const Value168 As Integer = 168
        Public Const Value169 As Integer = 169
        Public Const Value170 As Integer = 170
        Public Const Value171 As Integer = 171
        Public Const Value172 As Integer = 172
        Public Const Value173 As Integer = 173
        Public Const Value174 As Integer = 174
        Public Const Value175 As Integer = 175
        Public Const Value176 As Integer = 176
        Public Const Value177 As Integer = 177
        Public Const Value178 As Integer = 178
        Public Const Value179 As Integer = 179
        Public Const Value180 As Integer = 180
        Public Const Value181 As Integer = 181
        Public Const Value182 As Integer = 182
        Public Const Value183 As Integer = 183
        Public Const Value184 As Integer = 184
        Public Const Value185 As Integer = 185
        Public Const StationOptionKindCode As Integer = 186
        Public Const Value187 As Integer = 187
        Public Const Value188 As Integer = 188
        Public Const Value189 As Integer = 189
        Public Const Value190 As Integer = 190
        Public Const Value191 As Integer = 191
        Public Const Value192 As Integer = 192
        Public Const Value193 As Integer = 193
        Public Const Value194 As Integer = 194
        Public Const Value196 As Integer = 196
        Public Const Value197 As Integer = 197
        Public Const BuildingProfileCode As Integer = 198
        Public Const Value200 As Integer = 200
        Public Const Value201 As Integer = 201
        Public Const Value202 As Integer = 202
        Public Const Value203 As Integer = 203
        Public Const Value204 As Integer = 204
        Public Const Value205 As Integer = 205
        Public Const SlopeMode As Integer = 206
        Public Const Value207 As Integer = 207
        Public Const Value208 As Integer = 208
        Public Const DcpRecordCode As Integer = 209
        Public Const Value210 As Integer = 210
        Public Const Value211 As Integer = 211
        Public Const Value212 As Integer = 212
        Public Const Value213 As Integer = 213
        Public Const Value214 As Integer = 214
        Public Const Value215 As Integer = 215
        Public Const Value216 As Integer = 216
        Public Const Value217 As Integer = 217
        Public Const Value218 As Integer = 218
        Public Const Value219 As Integer = 219
        Public Const Value220 As Integer = 220
        Public Const Value221 As Integer = 221
        Public Const DrawingBoundsKindCode As Integer = 222
        Public Const Value226 As Integer = 226
        Public Const Value227 As Integer = 227
        Public Const Value228 As Integer = 228
        Public Const Value230 As Integer = 230
        Public Const ExtraSettingsCode As Integer = 231
        Public Const CptCode As Integer = 232
        Public Const Value233 As Integer = 233
        Public Const MaterialCode As Integer = 234
        Public Const Value236 As Integer = 236
        Public Const Value237 As Integer = 237
        Public Const Value238 As Integer = 238
        Public Const Value239 As Integer = 239
        Public Const Value240 As Integer = 240
        Public Const Value242 As Integer = 242
        Public Const Value243 As Integer = 243
        Public Const Value244 As Integer = 244
        Public Const Value245 As Integer = 245
        Public Const Value246 As Integer = 246
        Public Const Value247 As Integer = 247
        Public Const Value248 As Integer = 248
        Public Const Value249 As Integer = 249
        ''' <summary>
        ''' A second series restarts at 0 with ZeroValue and Code1 to Code43, overlapping the ValueN
        ''' range, so 11, for example, is both Value11 and Code11. This series skips 5, 6 and 17 to
        ''' 19, and 4 is named SixthKind.
        ''' </summary>
        Public Const ZeroValue As Integer = 0
        Public Const Code1 As Integer = 1
        Public Const Code2 As Integer = 2
        Public Const Code3 As Integer = 3
        Public Const SixthKind As Integer = 4
        Public Const Code7 As Integer = 7
        Public Const Code8 As Integer = 8
        Public Const Code9 As Integer = 9
        Public Const Code10 As Integer = 10
        Public Const Code11 As Integer = 11
        Public Const Code12 As Integer = 12
        Public Const Code13 As Integer = 13
        Public Const Code14 As Integer = 14
        Public Const Code15 As Integer = 15
        Public Const Code16 As Integer = 16
        Public Const Code20 As Integer = 20
        Public Const Code21 As Integer = 21
        Public Const Code22 As Integer = 22
        Public Const Code23 As Integer = 23
        Public Const Code24 As Integer = 24
        Public Const Code25 As Integer = 25
        Public Const Code26 As Integer = 26
        Public Const Code27 As Integer = 27
        Public Const Code28 As Integer = 28
        Public Const Code29 As Integer = 29
        Public Const Code30 As Integer = 30
        Public Const Code31 As Integer = 31
        Public Const Code32 As Integer = 32
        Public Const Code33 As Integer = 33
        Public Const Code34 As Integer = 34
        Public Const Code35 As Integer = 35
        Public Const Code36 As Integer = 36
        Public Const Code37 As Integer = 37
        Public Const Code38 As Integer = 38
        Public Const Code39 As Integer = 39
        Public Const Code40 As Integer = 40
        Public Const Code41 As Integer = 41
        Public Const Code42 As Integer = 42
        Public Const Code43 As Integer = 43
        ''' <summary>
        ''' Slot0 to Slot11 form the only unbroken run here: twelve consecutive values from 0 to 11
        ''' with no gaps.
        ''' </summary>
        Public Const Slot0 As Integer = 0
        Public Const Slot1 As Integer = 1
        Public Const Slot2 As Integer = 2
        Public Const Slot3 As Integer = 3
        Public Const Slot4 As Integer = 4
        Public Const Slot5 As Integer = 5
        Public Const Slot6 As Integer = 6
        Public Const Slot7 As Integer = 7
        Public Const Slot8 As Integer = 8
        Public Const Slot9 As Integer = 9
        Public Const Slot10 As Integer = 10
        Public Const Slot11 As Integer = 11

        ''' <summary>
        ''' Let k be the value of BinaryResources.GetInt(1). The test Count &gt; k is exactly the
        ''' condition that index k exists in TopoSurfaces, so a list holding k or fewer surfaces
        ''' returns Nothing instead of throwing. Callers must handle that Nothing, which is the
        ''' default value of sDtmLite.
        ''' </summary>
        Public Function InitialSurface() As ObbeNiaMark2.Dtm.sDtmLite
            If TopoSurfaces.Count > BinaryResources.GetInt(1) Then Return TopoSurfaces(BinaryResources.GetInt(1)).DtmLite Else Return Nothing
        End Function
        ''' <summary>
        ''' The stage limits are brought into line in a fixed order. Matching start and end nodes on
        ''' the initial perimeter are cleared first. The first excavation surface is then fitted to
        ''' the current stage count, and finally every strut, waler and anchor is rechecked against
        ''' the count read again afterwards.
        ''' </summary>
        Public Sub PerformStageConsistencyCheck3DFEM(Optional ByVal updateSurface As Boolean = False, Optional updatePerimeters As Boolean = False)
            ' first, check the end condition, that belongs to the initial perimeter
            Perimeter3DclearMatchingStartEndNodes()
            ' _strt's initial 0 is never read: it is overwritten before the member loops use it.
            ' _end holds the stage count taken after the node clearing and is the limit passed to
            ' the excavation surface.
            Dim _strt = 0, _end = MaxNumberOfStages()
            For Each bnd In TopoSurfaces
                ' Only the first surface whose Type equals TypeExcavation is adjusted. Exit For
                ' ends the loop right after that call, so any later excavation surfaces keep their
                ' stage settings.
                If bnd.Type = SurfaceModel.Surface3D.TypeExcavation Then
                    bnd.AdjustStagesToNMAX(_end) : Exit For
                End If
            Next

            ' MaxNumberOfStages is called again after the surface adjustment, rather than reusing
            ' _end. Struts, walers and anchors are therefore checked against the count as it
            ' stands after that step.
            _strt = MaxNumberOfStages()
            ' All three member lists are rechecked with the same limit, one list after another;
            ' the anchors call passes it through the parameter named nmax. An empty list simply
            ' skips its loop.
            For Each ss In Me.Struts
                ss.RecheckStages(_strt)
            Next
            For Each nl In Me.Walers
                nl.RecheckStages(_strt)
            Next
            For Each lrg In Me.Anchors
                lrg.RecheckStages(nmax:=_strt)
            Next
        End Sub

        ''' <summary>
        ''' The tag is "WL_" followed by FootingCount's current value. The return value is assigned
        ''' before the counter moves on, so the tag reflects the count before the increment: with
        ''' FootingCount at 4 the call returns "WL_4", and FootingCount then grows by GetInt(0).
        ''' Because the counter is per instance, tags only differ from one another within the same
        ''' ProjectModel.
        ''' </summary>
        Public Function SetNextWallSectionTag() As String
            SetNextWallSectionTag = "WL_" & FootingCount
            FootingCount += BinaryResources.GetInt(0)
        End Function

        ''' <summary>
        ''' Walls, then their segments, then each segment's bracing lines are scanned in order, and
        ''' the first bracing line whose tag matches is returned. On a match, the indexes of the
        ''' wall and segment that hold it are written back through wallIndex and segmentIndex. With
        ''' no match the result is Nothing and both ByRef arguments keep what the caller passed in,
        ''' -1 when they were omitted.
        ''' </summary>
        Public Function GetBracingLineByTag(ByRef tagName As String, Optional ByRef wallIndex As Integer = -1, Optional ByRef segmentIndex As Integer = -1) As BracingModel.BracingLine
            GetBracingLineByTag = Nothing
            ' A WallPerimeters of Nothing ends the search at once with Nothing. An empty list
            ' gives the same result, because the loop body never runs.
            If WallPerimeters Is Nothing Then Exit Function
            ' Each loop runs from the index GetInt(1) up to Count - GetInt(0). The wall, segment
            ' and bracing-line loops all use these same two resource values as their bounds.
            For i As Integer = BinaryResources.GetInt(1) To WallPerimeters.Count - BinaryResources.GetInt(0)
                For va As Integer = BinaryResources.GetInt(1) To WallPerimeters(i).SEGS.Count - BinaryResources.GetInt(0)
                    ' A segment whose BracingLines.Count is not above GetInt(1) is skipped without
                    ' entering the inner loop. The inner loop's bounds would otherwise be read for
                    ' a list that has too few items to reach its start index.
                    If WallPerimeters(i).SEGS(va).BracingLines.Count > BinaryResources.GetInt(1) Then
                        For j As Integer = BinaryResources.GetInt(1) To WallPerimeters(i).SEGS(va).BracingLines.Count - BinaryResources.GetInt(0)
                            ' Both tags are upper-cased before comparing, so "br1" matches "BR1".
                            ' ToUpper uses the current culture, and both tagName and every visited
                            ' Tag must be non-Nothing, or ToUpper throws NullReferenceException.
                            If WallPerimeters(i).SEGS(va).BracingLines(j).Tag.ToUpper = tagName.ToUpper Then
                                ' The Return leaves all three loops at once, so when several
                                ' segments hold the same tag, the one found first in wall order,
                                ' then segment order, wins.
                                wallIndex = i : segmentIndex = va : Return WallPerimeters(i).SEGS(va).BracingLines(j)
                            End If
                        Next
                    End If
                Next
            Next
        End Function

        ''' <summary>
        ''' A default stone column section is added only when the list is short. Its size depends on
        ''' the project's unit system, and it carries a single stage property, so later code finds
        ''' at least one section with soil data attached.
        ''' </summary>
        Public Sub SetDefaultStoneColSections()

            ' When StoneColumnSections already holds more entries than GetInt(1), the sub does
            ' nothing. Repeated calls therefore stop adding defaults once the list is past that
            ' count, and user-defined sections are never replaced.
            If StoneColumnSections.Count > BinaryResources.GetInt(1) Then Exit Sub
            ' The section name comes from TextDecoder.Decode with a fixed key, so the default name
            ' is stored in the encoded text table rather than in this code.
            Dim column As StoneColumnCalculator.StoneColumn = New StoneColumnCalculator.StoneColumn With {.Name = TextDecoder.Decode("", 60610)}


            ' These resource values are the defaults for the first unit system. The block below
            ' replaces both values when the unit system check is met.
            column.Diameter = BinaryResources.GetDouble(11)
            column.Area = BinaryResources.GetDouble(Value137)

            ' When GeneralInfo.UnitSystem exceeds GetInt(0), Diameter and Area are both taken from
            ' the second pair of resources. The two values always change together, so the section
            ' never mixes sizes from the two systems.
            If GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then
                column.Diameter = BinaryResources.GetDouble(Value111)
                column.Area = BinaryResources.GetDouble(875)
            End If

            ' The stage property ties the column's zone to one stage with an OCR and a soil index,
            ' all read from the resource table. It is built in full before it is added.
            Dim stageProperty As New SoilModel.StageProperty
            stageProperty.MyStage = BinaryResources.GetInt(1)
            stageProperty.OCR = BinaryResources.GetDouble(9)
            stageProperty.SoilIndex = BinaryResources.GetInt(0)

            ' The stage property is added to the column's zone before the column is appended.
            ' StoneColumnSections therefore never holds a column whose zone is still empty.
            column.Zone.StageProperties.Add(stageProperty)
            StoneColumnSections.Add(column)


        End Sub

        ''' <summary>
        ''' One element named GENNAME, "Project3D" unless the caller passes another name, is
        ''' written, tagged with ID and holding the child data below. The order of the children is
        ''' fixed by these calls. Only the lists written here, the string element and MapRef go into
        ''' this element; the other fields of ProjectModel are not written by this method.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "Project3D")
            ' Everything written before WriteEndElement nests inside this element. The writer must
            ' already be at a point where a new element is allowed, such as inside an open parent
            ' or at the document start.
            w.WriteStartElement(GENNAME)
            ' The attribute must be written right after WriteStartElement, before any child
            ' content. XmlWriter throws InvalidOperationException if an attribute follows child
            ' elements.
            w.WriteAttributeString(TextDecoder.Decode("", 57476), ID)


            ' ADD STONE COLUMN SECTIONS
            StoneColumnCalculator.StoneColumn.WriteXMLlist(w, StoneColumnSections, TextDecoder.Decode("", 60730), TextDecoder.Decode("", 59060))

            ' ADD GEOTEXTILES
            ReinforcementLists.GeoTextile.WriteXMLlist(w, GeoTextiles, TextDecoder.Decode("", 60730), TextDecoder.Decode("", 59282))

            ' ADD IMPORTED LOADS
            LoadImportData.LoadImporter.WriteXMLlist(w, TextDecoder.Decode("", 60730), LoadImports, TextDecoder.Decode("", 59158))

            ' ADD PILE FINDER CONFIGURATIONS
            PileFinModule.PileFinConfiguration.WriteListXML(w, PileFinConfigs, TextDecoder.Decode("", 60834), TextDecoder.Decode("", 58073))

            ' ADD SOIL PROFILES
            ProfileStore.Profile.WriteXMLlist(w, SuProfiles, TextDecoder.Decode("", 59199))
            ' After the lists, a single text element is written whose content is the string
            ' returned by UnitConversions.ReadCanadianSteelMemberDatabase. Note that
            ' LoadImporter.WriteXMLlist, a few calls above, takes the list as its third argument,
            ' unlike the other WriteXMLlist calls.
            w.WriteElementString(TextDecoder.Decode("", 63133), UnitConversions.ReadCanadianSteelMemberDatabase)
            ' MapRef is created with the model, but if it has been set to Nothing its element is
            ' simply left out and the surrounding output is unchanged.
            If MapRef IsNot Nothing Then MapRef.WriteToXML(w, TextDecoder.Decode("", 61403))

            ' This closes GENNAME and must stay the last write. Moving any child write after it
            ' would place that data outside this element, as a sibling.
            w.WriteEndElement()

        End Sub

    End Class

End Module
