Partial Module UnitConversions
    ''' <summary>Ends each line the analysis writes to the log (PileAnalysisModule4.45).</summary>
    Public ReadOnly LineSeparator As String = Environment.NewLine
End Module
