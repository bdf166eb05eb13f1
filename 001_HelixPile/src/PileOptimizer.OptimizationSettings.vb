Partial Module PileOptimizer

    Public Class OptimizationSettings
    End Class

End Module
