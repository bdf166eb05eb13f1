' Codes that the cost reports name under bi.
Public Class bi
    ' how a cost item's duration is given (CostInputs.TimeType): 0 from each stage's own duration
    ' (by productivity), 1 a time per stage, 2 a total time shared over the stages
    Public Enum t_type
        As_Stage = 0
        Per_Stage = 1
        Total_Time = 2
    End Enum
End Class
