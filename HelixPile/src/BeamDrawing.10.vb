Partial Module BeamDrawing
    Partial Public Class WallElement
        ' The element's design check results that the section status check reads
        ' (SummaryTableBuilder.Examine_CalculationStateDesignSection: any over its tolerance marks the
        ' section as failing): no file holds them under other names, so they stand under the names it reads,
        ' typed from its reads (per stage where it indexes them by stage).
        Public [as], au, at, bk, bm As Double
        Public bg(), bu(), by(), bx() As Boolean
        Public bz(), bv(), cc(), ca() As Double
    End Class
End Module
