Partial Module MOD_PileSettlementAnalysis
    Public Function StressPointDistanceFromStart(ByRef i As Integer, ByRef SP As MOD_HelicalPileResults.StressPoint) As Double
        Return Math.Sqrt((SP.X(0) - SP.X(i)) ^ 2 + (SP.Z(0) - SP.Z(i)) ^ 2 + (SP.Y(0) - SP.Y(i)) ^ 2)
    End Function
    ''' <summary>
    ''' Distance is measured from the pile's own X, Y, Z, not from stress point 0.
    ''' </summary>
    Public Function StressPointDistanceFromPileStart(ByRef HP As MOD_Helical.Helical_Pile, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef i As Integer) As Double
        Return Math.Sqrt((HP.X - STRP.X(i)) ^ 2 + (HP.Z - STRP.Z(i)) ^ 2 + (HP.Y - STRP.Y(i)) ^ 2)
    End Function
    ''' <summary>
    ''' Distance between any two stress points of SP. Swapping i1 and i2 gives the same result, and
    ''' equal indices give 0.
    ''' </summary>
    Public Function StressPointDistanceFromNodes(ByRef i1 As Integer, ByRef i2 As Integer, ByRef SP As MOD_HelicalPileResults.StressPoint) As Double
        Return Math.Sqrt((SP.X(i1) - SP.X(i2)) ^ 2 + (SP.Z(i1) - SP.Z(i2)) ^ 2 + (SP.Y(i1) - SP.Y(i2)) ^ 2)
    End Function
    ''' <summary>
    ''' Distance from stress point i1 to the plate's X, Y, Z, using the same formula as the other
    ''' overload.
    ''' </summary>
    Public Function StressPointDistanceToHelicalPlate(ByRef i1 As Integer, ByRef P As MOD_Helical.HelicPlateResults, ByRef SP As MOD_HelicalPileResults.StressPoint) As Double
        Return Math.Sqrt((SP.X(i1) - P.X) ^ 2 + (SP.Z(i1) - P.Z) ^ 2 + (SP.Y(i1) - P.Y) ^ 2)
    End Function
    ''' <summary>
    ''' Overload for positioned plates. The result for a given plate position matches the
    ''' HelicPlateResults version.
    ''' </summary>
    Public Function StressPointDistanceToHelicalPlate(ByRef i1 As Integer, ByRef P As MOD_Helical.HelicPlatePositioned, ByRef SP As MOD_HelicalPileResults.StressPoint) As Double
        Return Math.Sqrt((SP.X(i1) - P.X) ^ 2 + (SP.Z(i1) - P.Z) ^ 2 + (SP.Y(i1) - P.Y) ^ 2)
    End Function
End Module
