Partial Friend Module PileAnalysisModule4
    ''' <summary>
    ''' Public module-level flag that starts enabled.
    ''' </summary>
    Public LateralAnalysisEnabled As Boolean = True

    Function StressPointDistanceFromStart(ByRef idx As Int32, ByRef PYpts As MOD_HelicalPileResults.StressPoint) As Double
        Return Math.Sqrt(Math.Pow(PYpts.X(0) - PYpts.X(idx), 2) + Math.Pow(PYpts.Z(0) - PYpts.Z(idx), 2) + Math.Pow(PYpts.Y(0) - PYpts.Y(idx), 2))
    End Function

    ''' <summary>
    ''' Same Euclidean formula, measured from the pile's own X, Y and Z to stress point StartIDX.
    ''' </summary>
    Function StressPointDistanceFromPileStart(ByRef Pt As MOD_Helical.Helical_Pile, ByRef PYpts As MOD_HelicalPileResults.StressPoint, ByRef StartIDX As Int32) As Double
        Dim L As Double
        L = Math.Pow(Pt.X - PYpts.X(StartIDX), 2) + Math.Pow(Pt.Z - PYpts.Z(StartIDX), 2) + Math.Pow(Pt.Y - PYpts.Y(StartIDX), 2)
        Return Math.Sqrt(L)
    End Function

    ''' <summary>
    ''' Distance between any two stress points; swapping node1 and node2 gives the same value
    ''' because each difference is squared.
    ''' </summary>
    Function StressPointDistanceFromNodes(ByRef node1 As Int32, ByRef node2 As Int32, ByRef PYpts As MOD_HelicalPileResults.StressPoint) As Double
        Dim L As Double
        L = Math.Pow(PYpts.X(node1) - PYpts.X(node2), 2) + Math.Pow(PYpts.Z(node1) - PYpts.Z(node2), 2) + Math.Pow(PYpts.Y(node1) - PYpts.Y(node2), 2)
        Return Math.Sqrt(L)
    End Function

    ''' <summary>
    ''' Overloaded for positioned plates and for plate results; both read only the plate's X, Y and
    ''' Z, so equal coordinates give equal distances.
    ''' </summary>
    Function StressPointDistanceToHelicalPlate(ByRef node As Int32, ByRef plate As MOD_Helical.HelicPlatePositioned, ByRef PYpts As MOD_HelicalPileResults.StressPoint) As Double

        Return Math.Sqrt(Math.Pow(PYpts.X(node) - plate.X, 2) + Math.Pow(PYpts.Z(node) - plate.Z, 2) + Math.Pow(PYpts.Y(node) - plate.Y, 2))
    End Function

    Function StressPointDistanceToHelicalPlate(ByRef node As Int32, ByRef plate As MOD_Helical.HelicPlateResults, ByRef PYpts As MOD_HelicalPileResults.StressPoint) As Double

        Return Math.Sqrt(Math.Pow(PYpts.X(node) - plate.X, 2) + Math.Pow(PYpts.Z(node) - plate.Z, 2) + Math.Pow(PYpts.Y(node) - plate.Y, 2))
    End Function
End Module
