''' <summary>
''' Bundles a lagging reinforcement check: whether it applies, the minimum, maximum and current
''' areas, and a pass flag for each limit.
''' </summary>
Module MOD_ConcreteLaggingMinReinforcement
    Public Structure ConcreteLagging_MinMaxReinforcement
        Dim IsApplicable As Boolean
        Dim AsMin As Double
        Dim AsMax As Double
        Dim AsCurrent As Double
        Dim MeetsMinReinf As Boolean
        Dim MeetsMaxReinf As Boolean
    End Structure

    Public Sub ResetConcLaggingMinMaxRchecks(ByRef C As ConcreteLagging_MinMaxReinforcement)

        ' The argument is passed by reference, so the caller's own structure is cleared rather
        ' than a copy.
        C.IsApplicable = False
        C.AsMax = 0
        C.AsMin = 0
        C.AsCurrent = 0
        C.MeetsMaxReinf = False
        C.MeetsMinReinf = False

    End Sub
End Module
