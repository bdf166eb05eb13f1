''' <summary>
''' Gives the population standard deviation, dividing the summed squared deviations by the full
''' count; empty input throws.
''' </summary>
Public Module Extensions
    Public Function StandardDeviation(values As IEnumerable(Of Double)) As Double
        Dim average As Double = values.Average()
        Return Math.Sqrt(values.Sum(Function(x) (x - average) ^ 2) / values.Count)
    End Function

End Module
