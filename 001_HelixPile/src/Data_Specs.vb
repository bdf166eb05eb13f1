' The design parameters a redesign list of sections is ranked by.
Module Data_Specs
    ' Members numbered in the order of their callers (no file gives their values):
    ' uTonsSteel, the steel weight, for the waler redesign list (WalerAnalysis.31).
    Public Enum sgDesignParameterName As Integer
        uTonsSteel = 0
    End Enum
End Module
