Partial Friend Module PileAnalysisModule4
    Public LateralAnalysisEnabled As Boolean = True

    Function StressPointDistanceFromStart(ByRef idx As Int32, ByRef PYpts As PileResultCopier.StressPoint) As Double
        Return Math.Sqrt(Math.Pow(PYpts.XCoord(0) - PYpts.XCoord(idx), 2) + Math.Pow(PYpts.ZCoord(0) - PYpts.ZCoord(idx), 2) + Math.Pow(PYpts.YCoord(0) - PYpts.YCoord(idx), 2))
    End Function

    Function StressPointDistanceFromPileStart(ByRef Pt As CodeTables.PileModel, ByRef PYpts As PileResultCopier.StressPoint, ByRef StartIDX As Int32) As Double
        Dim L As Double
        L = Math.Pow(Pt.CoordX - PYpts.XCoord(StartIDX), 2) + Math.Pow(Pt.CoordZ - PYpts.ZCoord(StartIDX), 2) + Math.Pow(Pt.CoordY - PYpts.YCoord(StartIDX), 2)
        Return Math.Sqrt(L)
    End Function

    Function StressPointDistanceFromNodes(ByRef node1 As Int32, ByRef node2 As Int32, ByRef PYpts As PileResultCopier.StressPoint) As Double
        Dim L As Double
        L = Math.Pow(PYpts.XCoord(node1) - PYpts.XCoord(node2), 2) + Math.Pow(PYpts.ZCoord(node1) - PYpts.ZCoord(node2), 2) + Math.Pow(PYpts.YCoord(node1) - PYpts.YCoord(node2), 2)
        Return Math.Sqrt(L)
    End Function

    Function StressPointDistanceToHelicalPlate(ByRef node As Int32, ByRef plate As CodeTables.HelixPlate2, ByRef PYpts As PileResultCopier.StressPoint) As Double

        Return Math.Sqrt(Math.Pow(PYpts.XCoord(node) - plate.PositionX, 2) + Math.Pow(PYpts.ZCoord(node) - plate.TopElevation, 2) + Math.Pow(PYpts.YCoord(node) - plate.PositionY, 2))
    End Function

    Function StressPointDistanceToHelicalPlate(ByRef node As Int32, ByRef plate As CodeTables.PileStages, ByRef PYpts As PileResultCopier.StressPoint) As Double

        Return Math.Sqrt(Math.Pow(PYpts.XCoord(node) - plate.PositionX, 2) + Math.Pow(PYpts.ZCoord(node) - plate.TopElevation, 2) + Math.Pow(PYpts.YCoord(node) - plate.PositionY, 2))
    End Function
End Module
