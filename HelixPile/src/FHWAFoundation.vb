' Defines plain data classes that hold one project's records from an FHWA SQLite source, grouped
' in a region of the import module. FHWAProjectData is the root object: it carries one
' FHWAProjectInfo and a list for each record kind, such as foundations, load tests, CPT and SPT
' points, soil layers and borings. The classes only store values and do no reading or checking
' themselves. Optional numeric and date columns are nullable, so a missing value stays Nothing
' rather than becoming zero.
Imports HelixPile.MOD_2D_Section
Imports System.ComponentModel
Imports System.Data.OleDb
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_ElementA
Imports CBIOS4NET.MOD_ONE_GEOTECH_INTERFACE
Imports OpenTK.Input
Imports HelixPile.MOD_Geotechnical

Partial Module MOD_ImportFHWAdatabase
#Region "FHWA SQLite Data Structures"
    ''' <summary>
    ''' Every collection is created by its property initializer, so a new instance starts with empty
    ''' lists rather than Nothing, and callers can Add without checking first.
    ''' </summary>
    Public Class FHWAProjectData
        Public Property ProjectInfo As New FHWAProjectInfo
        Public Property DeepFoundations As New List(Of FHWAFoundation)
        Public Property LoadTests As New List(Of FHWALoadTest)
        Public Property CPTData As New List(Of FHWACPTPoint)
        Public Property SPTData As New List(Of FHWASPTPoint)
        Public Property SoilLayers As New List(Of FHWASoilLayer)
        Public Property ExplorationSoilLayers As New List(Of FHWAExplorationSoilLayer)
        Public Property Borings As New List(Of FHWABoring)
    End Class

    ''' <summary>
    ''' Holds the single project record; ProjectKey is the value that FHWAFoundation.ProjectKey
    ''' carries to tie foundations to their project.
    ''' </summary>
    Public Class FHWAProjectInfo
        Public Property ProjectKey As Integer
        Public Property ProjectName As String
        Public Property Description As String
        Public Property Location As String
        Public Property Engineer As String
        ''' <summary>
        ''' Date and level fields are nullable so an absent column can be told apart from a real
        ''' zero, such as a water level at zero.
        ''' </summary>
        Public Property DateCreated As Date?
        Public Property GroundWaterLevel As Double?
        Public Property ReferenceElevation As Double?
        Public Property UnitSystem As Integer
        Public Property Owner As String
        ''' <summary>
        ''' Coordinates are kept as text here, while FHWAFoundation stores its own Latitude and
        ''' Longitude as Double?, so values moved between the two need converting.
        ''' </summary>
        Public Property Latitude As String
        Public Property Longitude As String
        Public Property GeneralSoilDescription As String
        Public Property MyAddress As String
        Public Property MyCity As String
        Public Property MyState As String
        Public Property MyCountry As String
        Public Property MyYear As String
        Public Property County As String
        Public Property StateCode As String
        Public Property CountryCode As String
        Public Property DataSourceCompany As String
        Public Property GeotechnicalConsultant As String
        Public Property GeneralContractor As String
        Public Property ProjectID As String
        Public Property Title As String
    End Class

    Partial Public Class FHWAFoundation
        ''' <summary>
        ''' FoundationKey identifies this foundation, and ProjectKey matches
        ''' FHWAProjectInfo.ProjectKey of the owning project.
        ''' </summary>
        Public Property FoundationKey As Integer
        Public Property ProjectKey As Integer
        Public Property PileDesignation As String
        Public Property PileType As String
        Public Property ConstructionMethod As String
        ''' <summary>
        ''' Geometry values are nullable, so code that computes with them must check HasValue first.
        ''' </summary>
        Public Property Length As Double?
        Public Property EmbeddedLength As Double?
        Public Property Diameter As Double?
        Public Property GroundElevation As Double?
        Public Property TipElevation As Double?
        Public Property InstallDate As Date?
        Public Property Latitude As Double?
        Public Property Longitude As Double?
        Public Property Remarks As String
        ''' <summary>
        ''' Material grades and the descriptive fields are kept as raw text, with no units or
        ''' parsing applied.
        ''' </summary>
        Public Property ConcreteStrength As String
        Public Property SteelGrade As String
        Public Property PileTypeDescription As String
        Public Property ConstructionMethodDescription As String
        Public Property TipTreatmentDescription As String
        Public Property GeometryCode As String
        Public Property TipTreatmentCode As String
        Public Property BottomCleanOutMethod As String
        Public Property BottomCleanOutDescription As String
        Public Property PermanentCasedLength As Double?
        Public Property InstallationSubcontractor As String
        Public Property StepTaperDiameter As Double?
        Public Property StepTaperGauge As Double?
        Public Property StepTaperConcreteFilledYN As String
    End Class
#End Region
End Module
