' Holds the parsed contents of a borings report as one object: project details, a list of field
' records, geology layers and SPT records grouped under string keys, and the soil laboratory
' properties. Each property passes straight through to its backing field with no validation, so a
' setter accepts Nothing and replaces the whole collection. The constructor creates every member
' empty, so callers can enumerate or add to any collection right after construction without a null
' check.
#Region "Helper Classes for Borings Report (Dev2025)"
Partial Module BoreholeImport
    ''' <summary>
    ''' Represents the data of a borings report
    ''' </summary>
    Public Class SiteInvestigation
        Private _projectInfo As ProjectDetails
        Private _fieldRecords As List(Of FieldRecord)
        ''' <summary>
        ''' Each key maps to its own list. Looking up a missing key through the indexer throws
        ''' KeyNotFoundException, while DictionaryHelpers.GetValueOrDefault returns a default
        ''' instead.
        ''' </summary>
        Private _geologyLayers As Dictionary(Of String, List(Of GeologyRecord))
        Private _groundSamples As Dictionary(Of String, List(Of SptRecord))
        Private _soilProperties As SoilProperties

        Public Property ProjectInfo As ProjectDetails
            Get
                Return Me._projectInfo
            End Get
            Set(value As ProjectDetails)
                Me._projectInfo = value
            End Set
        End Property

        Public Property FieldRecords As List(Of FieldRecord)
            Get
                Return Me._fieldRecords
            End Get
            Set(value As List(Of FieldRecord))
                Me._fieldRecords = value
            End Set
        End Property

        Public Property GeologyLayers As Dictionary(Of String, List(Of GeologyRecord))
            Get
                Return Me._geologyLayers
            End Get
            Set(value As Dictionary(Of String, List(Of GeologyRecord)))
                Me._geologyLayers = value
            End Set
        End Property

        Public Property GroundSamples As Dictionary(Of String, List(Of SptRecord))
            Get
                Return Me._groundSamples
            End Get
            Set(value As Dictionary(Of String, List(Of SptRecord)))
                Me._groundSamples = value
            End Set
        End Property

        Public Property SoilProperties As SoilProperties
            Get
                Return Me._soilProperties
            End Get
            Set(value As SoilProperties)
                Me._soilProperties = value
            End Set
        End Property

        Public Sub New()
            ProjectInfo = New ProjectDetails()
            Me.FieldRecords = New List(Of FieldRecord)()
            Me.GeologyLayers = New Dictionary(Of String, List(Of GeologyRecord))()
            Me.GroundSamples = New Dictionary(Of String, List(Of SptRecord))()
            Me.SoilProperties = New SoilProperties()
        End Sub
    End Class
End Module
#End Region
