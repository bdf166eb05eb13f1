Module LoadAnalysis
    Public Class LoadSeries
        Public Values As New List(Of Double)
        Public IsValid As Boolean
        Public IsYreduction As Boolean
        ' the reduction factors per stage, as the pile-group analyses name them
        Public Property Pred As List(Of Double)
            Get
                Return Values
            End Get
            Set(value As List(Of Double))
                Values = value
            End Set
        End Property
        Sub New()
        End Sub
        Sub Copy(ByRef P2 As LoadSeries)
            P2 = New LoadSeries
            For Each c As Double In Values
                P2.Values.Add(c)
            Next
        End Sub

        Public Shared Function GetShareOfLoad(ByRef seriesList() As LoadSeries, ByRef betaIndex As Integer, ByRef elementIndex As Integer) As Double
            ' This is all the beta incremental changes for cross-secting element groups regardless of grouping
            Dim AllWeights As Double = Nothing
            For k = 0 To seriesList.GetUpperBound(0)
                'note this returns the share of load for ALL CROSS SECTIONS,
                'once you know the control CS you can grab by index
                AllWeights += seriesList(k).Values(betaIndex)
            Next
            Return seriesList(elementIndex).Values(betaIndex) / AllWeights
        End Function


    End Class


End Module
