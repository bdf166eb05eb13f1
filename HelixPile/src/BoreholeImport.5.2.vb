' Holds the results of processing a pile test report. DimensionStatistics carries the minimum,
' maximum and average of pile lengths and of pile dimensions. PileInvestigation bundles the
' project details, the pile list, bored and driven details per pile, counts by category and by
' material, those statistics and the geology for each pile. Both classes only store values and
' check none of them. PileInvestigation's constructor creates every member empty, while
' DimensionStatistics relies on Double defaulting to zero.
#Region "Helper Classes for Pile Test Reports"
Partial Module BoreholeImport
    ''' <summary>
    ''' Min, Max and Average values of pile lengths and dimensions
    ''' </summary>
    Public Class DimensionStatistics
        ''' <summary>
        ''' All six fields default to 0.0, so an instance that was never filled reads as zero rather
        ''' than as missing. PileProcessor.ExtractPileDimensions sets the length trio and the
        ''' dimension trio separately, each only when the count of non-null values passes its
        ''' threshold test, so one trio can stay at zero while the other is filled.
        ''' </summary>
        Private _lengthMin As Double
        Private _lengthMax As Double
        Private _lengthAverage As Double
        Private _dimensionMin As Double
        Private _dimensionMax As Double
        Private _dimensionAverage As Double

        Public Sub New()
        End Sub

        Public Property LengthMin As Double
            Get
                Return Me._lengthMin
            End Get
            Set(value As Double)
                Me._lengthMin = value
            End Set
        End Property

        Public Property LengthMax As Double
            Get
                Return Me._lengthMax
            End Get
            Set(value As Double)
                Me._lengthMax = value
            End Set
        End Property

        ''' <summary>
        ''' This is the arithmetic mean from Enumerable.Average over the non-null lengths. For
        ''' lengths 10, 12 and 14, once the count check passes, it is 12, with LengthMin 10 and
        ''' LengthMax 14.
        ''' </summary>
        Public Property LengthAverage As Double
            Get
                Return Me._lengthAverage
            End Get
            Set(value As Double)
                Me._lengthAverage = value
            End Set
        End Property

        Public Property DimensionMin As Double
            Get
                Return Me._dimensionMin
            End Get
            Set(value As Double)
                Me._dimensionMin = value
            End Set
        End Property

        Public Property DimensionMax As Double
            Get
                Return Me._dimensionMax
            End Get
            Set(value As Double)
                Me._dimensionMax = value
            End Set
        End Property

        Public Property DimensionAverage As Double
            Get
                Return Me._dimensionAverage
            End Get
            Set(value As Double)
                Me._dimensionAverage = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Represents the data of a pile test report
    ''' </summary>
    Public Class PileInvestigation
        Private _projectInfo As ProjectDetails
        Private _piles As List(Of PileRecord)
        Private _boredPileDetails As Dictionary(Of String, BoredDetail)
        Private _drivenPileDetails As Dictionary(Of String, DrivenDetail)
        Private _pileTypeCounts As Dictionary(Of String, Integer)
        Private _pileMaterialCounts As Dictionary(Of String, Integer)
        Private _pileDimensions As DimensionStatistics
        Private _geologyByPile As Dictionary(Of String, List(Of GeologyRecord))

        Public Property ProjectInfo As ProjectDetails
            Get
                Return Me._projectInfo
            End Get
            Set(value As ProjectDetails)
                Me._projectInfo = value
            End Set
        End Property

        Public Property Piles As List(Of PileRecord)
            Get
                Return Me._piles
            End Get
            Set(value As List(Of PileRecord))
                Me._piles = value
            End Set
        End Property

        ''' <summary>
        ''' OrganizeBoredPileDetailsByPileId keys this dictionary by BoredDetail.RunId. Entries with
        ''' an empty RunId are dropped, and a repeated RunId keeps only the last detail because the
        ''' indexer overwrites.
        ''' </summary>
        Public Property BoredPileDetailsById As Dictionary(Of String, BoredDetail)
            Get
                Return Me._boredPileDetails
            End Get
            Set(value As Dictionary(Of String, BoredDetail))
                Me._boredPileDetails = value
            End Set
        End Property

        ''' <summary>
        ''' This dictionary is keyed by DrivenDetail.TestId, with the same rules: empty keys are
        ''' dropped and the last entry for a key wins.
        ''' </summary>
        Public Property DrivenPileDetailsById As Dictionary(Of String, DrivenDetail)
            Get
                Return Me._drivenPileDetails
            End Get
            Set(value As Dictionary(Of String, DrivenDetail))
                Me._drivenPileDetails = value
            End Set
        End Property

        ''' <summary>
        ''' ExtractPileTypes builds these counts keyed by PileRecord.Category. PileMaterialCounts
        ''' uses PileRecord.Name3 the same way, and records with an empty key are not counted in
        ''' either.
        ''' </summary>
        Public Property PileTypeCounts As Dictionary(Of String, Integer)
            Get
                Return Me._pileTypeCounts
            End Get
            Set(value As Dictionary(Of String, Integer))
                Me._pileTypeCounts = value
            End Set
        End Property

        Public Property PileMaterialCounts As Dictionary(Of String, Integer)
            Get
                Return Me._pileMaterialCounts
            End Get
            Set(value As Dictionary(Of String, Integer))
                Me._pileMaterialCounts = value
            End Set
        End Property

        Public Property PileDimensions As DimensionStatistics
            Get
                Return Me._pileDimensions
            End Get
            Set(value As DimensionStatistics)
                Me._pileDimensions = value
            End Set
        End Property

        ''' <summary>
        ''' Keyed by PileRecord.Id. ExtractPileGeology gives each pile its own list built with
        ''' OrderBy on Stress, so every pile holds the same sublayers in ascending stress order.
        ''' Re-sorting one list leaves the others unchanged.
        ''' </summary>
        Public Property GeologyByPile As Dictionary(Of String, List(Of GeologyRecord))
            Get
                Return Me._geologyByPile
            End Get
            Set(value As Dictionary(Of String, List(Of GeologyRecord)))
                Me._geologyByPile = value
            End Set
        End Property

        ''' <summary>
        ''' Every member starts as a fresh empty instance, so a report with no piles still exposes
        ''' empty collections and zeroed statistics.
        ''' </summary>
        Public Sub New()
            ProjectInfo = New ProjectDetails()
            Me.Piles = New List(Of PileRecord)()
            Me.BoredPileDetailsById = New Dictionary(Of String, BoredDetail)()
            Me.DrivenPileDetailsById = New Dictionary(Of String, DrivenDetail)()
            Me.PileTypeCounts = New Dictionary(Of String, Integer)()
            Me.PileMaterialCounts = New Dictionary(Of String, Integer)()
            Me.PileDimensions = New DimensionStatistics()
            Me.GeologyByPile = New Dictionary(Of String, List(Of GeologyRecord))()
        End Sub
    End Class
End Module
#End Region
