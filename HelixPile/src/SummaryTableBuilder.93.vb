Partial Module SummaryTableBuilder

    Partial Public Class DesignSection

        ''' <summary>
        ''' Values of DeepFNDanalysisMode: 0 is the single pile (Anchors3), as the 3D view, the
        ''' report and the result tables read the mode.
        ''' </summary>
        Public Enum DeepFNDanalysisModedEnum
            DeepFNDresultOnly = 0
        End Enum

    End Class

End Module
