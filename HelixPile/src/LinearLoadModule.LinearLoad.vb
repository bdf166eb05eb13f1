Partial Module LinearLoadModule

    Partial Public Class LinearLoad
        ''' <summary>
        ''' Spacing of the wall the load was generated from (MOD_DeepCalculator's uplift wave
        ''' load sets it from the wall solver's Spacing).
        ''' </summary>
        Public Spacing As Double
    End Class

End Module
