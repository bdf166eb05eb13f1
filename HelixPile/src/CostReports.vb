' Holds shared module-wide state: a state code and a batch-mode flag.
Partial Module CostReports

    Public StateCode As Integer
    ''' <summary>
    ''' True when resource integer zero is nonzero, read once at initialization.
    ''' </summary>
    Public IsBatchMode As Boolean = If(BinaryResources.GetInt(0) <> 0, True, False)

End Module
