' Holds the in-memory records for FHWA foundation data: foundation section values, load tests with
' their load–displacement steps, CPT and SPT readings, soil layers, borings, interpreted
' exploration layers and links from an exploration to a boring or CPT index. Records point to each
' other through shared keys rather than object references: FoundationKey ties load tests and soil
' layers to a foundation, and ProjectKey with ExplorationName groups borings, soundings and
' exploration layers. The unit converter keeps its lookup tables in shared state that is built
' once, before the converter is first used.
Partial Module MOD_ImportFHWAdatabase

#Region "FHWA Data Classes"

    Partial Public Class FHWAFoundation
        ''' <summary>
        ''' The step-taper values are nullable, so Nothing marks a value that is absent, kept apart
        ''' from a real zero.
        ''' </summary>
        Public Property StepTaperSurfaceArea As Double?
        Public Property StepTaperCrossSectionArea As Double?
        Public Property StepTaperMomentInertia As Double?
        Public Property StepTaperModulus As Double?
        ''' <summary>
        ''' The auto-property initializer gives every new foundation its own empty dictionary, so
        ''' entries can be added at once without a Nothing check. Values are typed Object, so
        ''' readers must cast them.
        ''' </summary>
        Public Property SectionProperties As New Dictionary(Of String, Object)

    End Class

    ''' <summary>
    ''' One load test on one foundation, matched to it through FoundationKey. PileKey is a String,
    ''' unlike the Integer keys.
    ''' </summary>
    Public Class FHWALoadTest
        Public Property LoadTestKey As Integer
        Public Property FoundationKey As Integer
        Public Property TestDate As Date?
        Public Property TestType As String
        Public Property LoadDirection As String
        Public Property MaxLoad As Double?
        Public Property MaxDisplacement As Double?
        Public Property TestProcedure As String
        Public Property Contractor As String
        Public Property PileKey As String
        Public Property Easting As Double?
        Public Property Northing As Double?
        ''' <summary>
        ''' Starts as an empty list, never Nothing on construction, so steps can be appended
        ''' directly.
        ''' </summary>
        Public Property LoadSteps As New List(Of FHWALoadTestStep)
    End Class

    Public Class FHWALoadTestStep
        Public Property StepNumber As Integer
        ''' <summary>
        ''' Load and Displacement are not nullable, so a step with a missing reading holds 0. Time
        ''' may be Nothing.
        ''' </summary>
        Public Property Load As Double
        Public Property Displacement As Double
        Public Property Time As Double?
    End Class

    ''' <summary>
    ''' One reading at one depth of a sounding. Readings belong together when they share
    ''' ExplorationName and ProjectKey.
    ''' </summary>
    Public Class FHWACPTPoint
        Public Property CPTKey As Integer
        Public Property ExplorationName As String
        Public Property Depth As Double
        Public Property ConeResistance As Double?
        Public Property SleeveFriction As Double?
        Public Property PorePressure As Double?
        Public Property CorrectedQT As Double?
        Public Property FrictionRatio As Double?
        Public Property SoilType As String
        Public Property ProjectKey As Integer
    End Class

    Public Class FHWASPTPoint
        Public Property SPTKey As Integer
        Public Property ExplorationName As String
        Public Property Depth As Double
        ''' <summary>
        ''' SPTValue defaults to 0 when unset, while each blow count can stay Nothing. RQD is
        ''' likewise a plain Double.
        ''' </summary>
        Public Property SPTValue As Integer
        Public Property BlowCount1 As Integer?
        Public Property BlowCount2 As Integer?
        Public Property BlowCount3 As Integer?
        Public Property ProjectKey As Integer
        Public Property RQD As Double
    End Class

    Public Class FHWASoilLayer
        Public Property LayerKey As Integer
        Public Property FoundationKey As Integer
        ''' <summary>
        ''' Only the bottom depth of a layer is stored; no top depth is kept in this record.
        ''' </summary>
        Public Property DepthToBottom As Double
        Public Property PrimarySoilDescriptionCode As String
        Public Property SoilDescription As String
        Public Property USCSCode As String
        Public Property UnitWeight As Double?
        Public Property FrictionAngle As Double?
        Public Property Cohesion As Double?
        Public Property UndrainedShearStrength As Double?
    End Class

    Public Class FHWABoring
        Public Property BoringKey As Integer
        Public Property ProjectKey As Integer
        Public Property BoringName As String
        Public Property Easting As Double?
        Public Property Northing As Double?
        Public Property GroundElevation As Double?
        Public Property FinalDepth As Double?
        Public Property WaterLevel As Double?
    End Class

    Public Class FHWAExplorationSoilLayer
        Public Property ExplorationName As String
        Public Property ProjectKey As Integer
        Public Property DepthToBottom As Double
        Public Property USCSCode As String
        Public Property ASTMCode As String
        Public Property PrimarySoilDescriptionCode As String
        Public Property SecondarySoilDescriptionCode As String
        Public Property PlasticityDescriptionCode As String
        Public Property LayerDescription As String
        Public Property GeologicUnit As String
        ''' <summary>
        ''' Every interpreted value is nullable, so a layer can carry any subset of them.
        ''' </summary>
        Public Property BlowCountInterpreted As Integer?
        Public Property BlowIncrement As Double?
        Public Property CohesionInterpreted As Double?
        Public Property FrictionAngleInterpreted As Double?
        Public Property CptqcInterpreted As Double?
        Public Property CptfsInterpreted As Double?
        Public Property UnitWeightInterpreted As Double?
        Public Property ShearVelocityInterpreted As Double?
        Public Property YoungsModulusInterpreted As Double?
        Public Property ShearModulusInterpreted As Double?
        Public Property KoInterpreted As Double?
        Public Property OCRInterpreted As Double?
        Public Property WaterContentInterpreted As Double?
        Public Property LLInterpreted As Double?
        Public Property PLInterpreted As Double?
        Public Property PIInterpreted As Double?
        Public Property RQDInterpreted As Double?
    End Class

    ''' <summary>
    ''' Uses public fields, not properties. Both indexes start at -1, which no zero-based list index
    ''' takes, so -1 means no boring or CPT is linked.
    ''' </summary>
    Public Class FHWAExplorationAssignment
        Public ExplorationName As String
        Public ExplorationType As String
        Public Distance As Double?
        Public IsManualAssignment As Boolean
        Public BoringIndex As Integer = -1
        Public CPTIndex As Integer = -1
    End Class

    Partial Public Class FHWAUnitConverter
        ' Dictionary to store FHWA unit enumerations and their conversion factors
        Private Shared ConversionToSI As Dictionary(Of String, Double)
        ''' <summary>
        ''' Maps a String key to a String value, unlike ConversionToSI, which maps to a Double
        ''' factor.
        ''' </summary>
        Private Shared TargetUnits As Dictionary(Of String, String)
        Private Shared FHWAFieldUnits As Dictionary(Of String, FHWAFieldUnit)

        ''' <summary>
        ''' Runs once per application domain, before the first use of the class, and fills the
        ''' shared tables in this order. If either call throws, .NET wraps the error in a
        ''' TypeInitializationException and the class stays unusable.
        ''' </summary>
        Shared Sub New()
            InitializeConversionDictionaries()
            InitializeFHWAFieldUnits()
        End Sub


    End Class

#End Region

End Module
