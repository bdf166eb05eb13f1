Partial Module MOD_HelicalPileAnalysisSettings
    Partial Public Class Helical_Analysis_Settings
        ''' <summary>
        ''' The Norlund
        ''' </summary>
        ''' <remarks></remarks>
        Public NorlandAdjustmentMethod As Integer
        ''' <summary>
        ''' Set from the main window's depth option check box and shown there again.
        ''' </summary>
        Public IgnoreStemResistance As Boolean
    End Class
End Module
