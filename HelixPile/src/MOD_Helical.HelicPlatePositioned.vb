Partial Module MOD_Helical
    Partial Public Class HelicPlatePositioned
        ' Held only by the left-out copy CodeTables.HelixPlate2; the settlement routines of PileAnalysisModule4 read it
        Public peu As Double
    End Class
End Module
