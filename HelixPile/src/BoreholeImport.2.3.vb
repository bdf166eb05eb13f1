#Region "Project Classes for Pile Test Reports"
Partial Module BoreholeImport
    ''' <summary>
    ''' Find Pile types and dimensions and geotech of pile groups in net profile
    ''' </summary>
    Public Class PileProcessor
        Private ReadOnly _reportContext As BoreholeRowExtractor

        Public Sub New()
            Me._reportContext = New BoreholeRowExtractor()
        End Sub

        ''' <summary>
        ''' Organizes Bored Pile Details by Pile ID
        ''' </summary>
        ''' <param name="boredPiles">List of bored pile details</param>
        ''' <returns>Dictionary with Pile ID as key and bored pile detail as value</returns>
        Private Function OrganizeBoredPileDetailsByPileId(boredPiles As List(Of BoredDetail)) As Dictionary(Of String, BoredDetail)
            Dim organizedPiles As New Dictionary(Of String, BoredDetail)

            For Each pile In boredPiles
                If Not String.IsNullOrEmpty(pile.RunId) Then
                    organizedPiles(pile.RunId) = pile
                End If
            Next

            Return organizedPiles
        End Function
        ''' <summary>
        ''' Organizes Driven Pile Details by Pile ID
        ''' </summary>
        ''' <param name="drivenPiles">List of driven pile details</param>
        ''' <returns>Dictionary with Pile ID as key and driven pile detail as value</returns>
        Private Function OrganizeDrivenPileDetailsByPileId(drivenPiles As List(Of DrivenDetail)) As Dictionary(Of String, DrivenDetail)
            Dim organizedPiles As New Dictionary(Of String, DrivenDetail)

            For Each pile In drivenPiles
                If Not String.IsNullOrEmpty(pile.TestId) Then
                    organizedPiles(pile.TestId) = pile
                End If
            Next

            Return organizedPiles
        End Function
        ''' <summary>
        ''' Extracts pile types from list of pile under profile or geometry data
        ''' </summary>
        ''' <param name="pileUnderProfile">List of pile tests under profile</param>
        ''' <returns>Dictionary with pile type as key and count as value</returns>
        Private Function ExtractPileTypes(pileUnderProfile As List(Of PileRecord)) As Dictionary(Of String, Integer)
            Dim pileTypes As New Dictionary(Of String, Integer)

            For Each pile In pileUnderProfile
                If Not String.IsNullOrEmpty(pile.Category) Then
                    If Not pileTypes.ContainsKey(pile.Category) Then
                        pileTypes(pile.Category) = BinaryResources.GetInt(1)
                    End If
                    pileTypes(pile.Category) += BinaryResources.GetInt(0)
                End If
            Next

            Return pileTypes
        End Function
        ''' <summary>
        ''' Extracts pile materials from list of pile under profile or geometry data
        ''' </summary>
        ''' <param name="pileUnderProfile">List of pile tests under profile</param>
        ''' <returns>Dictionary with material type as key and count as value</returns>
        Private Function ExtractPileMaterials(pileUnderProfile As List(Of PileRecord)) As Dictionary(Of String, Integer)
            Dim materials As New Dictionary(Of String, Integer)

            For Each pile In pileUnderProfile
                If Not String.IsNullOrEmpty(pile.Name3) Then
                    If Not materials.ContainsKey(pile.Name3) Then
                        materials(pile.Name3) = BinaryResources.GetInt(1)
                    End If
                    materials(pile.Name3) += BinaryResources.GetInt(0)
                End If
            Next

            Return materials
        End Function
        ''' <summary>
        ''' Extracts pile dimensions from list of pile under profile or geometry data
        ''' </summary>
        ''' <param name="pileUnderProfile">List of pile tests under profile</param>
        ''' <returns>DimensionStatistics object with Min, Max, and Average values for Length and Dimension</returns>
        Private Function ExtractPileDimensions(pileUnderProfile As List(Of PileRecord)) As DimensionStatistics
            Dim dimensions As New DimensionStatistics()

            ' Statistiche delle lunghezze dei pali
            Dim lengths As New List(Of Double)

            For Each pile In pileUnderProfile
                If pile.Length.HasValue Then
                    lengths.Add(pile.Length.Value)
                End If
            Next

            If lengths.Count > BinaryResources.GetInt(1) Then
                dimensions.LengthMin = lengths.Min()
                dimensions.LengthMax = lengths.Max()
                dimensions.LengthAverage = lengths.Average()
            End If

            ' Statistiche della dimensione dei pali
            Dim diameters As New List(Of Double)

            For Each pile In pileUnderProfile
                If pile.Dimension.HasValue Then
                    diameters.Add(pile.Dimension.Value)
                End If
            Next

            If diameters.Count > BinaryResources.GetInt(1) Then
                dimensions.DimensionMin = diameters.Min()
                dimensions.DimensionMax = diameters.Max()
                dimensions.DimensionAverage = diameters.Average()
            End If

            Return dimensions
        End Function
        ''' <summary>
        ''' Extracts pile geology from list of pile under profile and geological sublayer data
        ''' </summary>
        ''' <param name="pileUnderProfile">List of pile tests under profile</param>
        ''' <param name="GeolSublayerDataList">List of geological sublayer data</param>
        ''' <returns>Dictionary with geological layer data for each pile (Id) as key</returns>
        Private Function ExtractPileGeology(pileUnderProfile As List(Of PileRecord), GeolSublayerDataList As List(Of GeologyRecord)) As Dictionary(Of String, List(Of GeologyRecord))
            Dim pileGeology As New Dictionary(Of String, List(Of GeologyRecord))

            If GeolSublayerDataList.Count > BinaryResources.GetInt(1) Then
                For Each pile In pileUnderProfile
                    If Not String.IsNullOrEmpty(pile.Id) Then
                        pileGeology(pile.Id) = GeolSublayerDataList.OrderBy(Function(g) g.Stress).ToList()
                    End If
                Next
            End If

            Return pileGeology
        End Function
    End Class
End Module
#End Region
