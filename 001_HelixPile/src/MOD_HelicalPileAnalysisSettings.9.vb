Partial Module MOD_HelicalPileAnalysisSettings
    Partial Public Class Helical_Analysis_Settings
        ''' <summary>
        ''' The Norlund
        ''' </summary>
        ''' <remarks></remarks>
        Public NorlandAdjustmentMethod As Integer
    End Class
End Module
