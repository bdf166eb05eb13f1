''' <summary>
''' Fills a LaggingLimits record from BinaryResources in a fixed order: an enable flag, MaxLimit,
''' MinLimit and StepLimit, then the report and check flags. Each flag is True whenever its integer
''' is nonzero.
''' </summary>
Module ConcLagging
    Public Structure LaggingLimits
        Public LaggingEnabled As Boolean
        Public MinLimit As Double
        Public MaxLimit As Double
        Public StepLimit As Double
        Public ChecksEnabled As Boolean
        Public ReportEnabled As Boolean
    End Structure
    Public Sub ResetConcLaggingMinMaxRchecks(ByRef ConcLaggingCHECK As LaggingLimits)
        ConcLaggingCHECK.LaggingEnabled = BinaryResources.GetInt(1) <> 0
        ' MaxLimit is set before MinLimit, the reverse of their order in the structure.
        ConcLaggingCHECK.MaxLimit = BinaryResources.GetDouble(8)
        ConcLaggingCHECK.MinLimit = BinaryResources.GetDouble(8)
        ConcLaggingCHECK.StepLimit = BinaryResources.GetDouble(8)

        ' ReportEnabled is set before ChecksEnabled, also the reverse of their declared order.
        ConcLaggingCHECK.ReportEnabled = BinaryResources.GetInt(1) <> 0
        ConcLaggingCHECK.ChecksEnabled = BinaryResources.GetInt(1) <> 0
    End Sub
End Module
