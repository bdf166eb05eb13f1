' Walks a list of strip surcharges and hands each one, with its position, to
' Calculate_StripSurcharge along with the full stage, solver, section, code-set, formula and
' logging context. Both overloads follow the same flow: return early on an empty list, copy
' applyLoads into a local, then loop with start, end offset and step read from BinaryResources.
' The first takes the surcharge list as a parameter, while the second reads it from
' section.Surcharges and also forwards wallIndex and wall.
Partial Friend Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Overload for callers that hold the surcharge list themselves; the same status, message,
        ''' counter, failed, factor and stepIndex variables are passed to every per-surcharge call
        ''' in turn.
        ''' </summary>
        Public Shared Sub Calculate_StripSurcharges(ByVal stage As Integer,
                                                    ByRef solver As WallAnalysis.WallSolver,
                                                    ByRef stageData As StageListHelpers.StageSettings,
                                                    ByRef section As SummaryTableBuilder.DesignSection,
                                                    ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
                                                    ByRef status As Integer,
                                                    ByRef message As String,
                                                    ByRef counter As Integer,
                                                    ByRef failed As Boolean,
                                                    ByRef factor As Double,
                                                    ByVal isFinal As Boolean,
                                                    ByVal showResults As Boolean,
                                                    ByRef applyLoads As Boolean,
                                                    ByRef updated As Boolean,
                                                    ByRef formula As FormulaFormatting.FractionBuilder,
                                                    ByRef stepIndex As Integer,
                                                    ByRef boring As BoringHelpers.Boring,
                                                    ByRef layers As List(Of EarthPressure.SoilLayer2),
                                                    ByRef log As FileUtilities.LogFile,
                                                    ByRef project As CountryLookup.ProjectModel,
                                                    ByRef surcharges As List(Of SurchargeCalculations.Surcharge))

            Dim applyCopy As Boolean
            Dim index As Integer
            ' An empty list returns before applyCopy is set or the callee is invoked, so every
            ' ByRef argument is left exactly as the caller passed it.
            If surcharges.Count = 0 Then Exit Sub
            System.Math.Max(stageData.mElasticLoads, BinaryResources.GetDouble(8))
            ' The callee receives applyCopy rather than applyLoads, so the caller's applyLoads
            ' variable itself is never handed on; the copy is made once, before the loop, and the
            ' same local is reused for every item.
            applyCopy = applyLoads

            ' Start, end offset and step all come from BinaryResources lookups, so which items are
            ' visited depends on those values; each call gets the item, its index and
            ' stageData.mElasticLoads.
            For index = BinaryResources.GetInt(1) To surcharges.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Calculate_StripSurcharge(stage, solver, stageData, section, codeSet, status, message, counter, failed, factor, isFinal, showResults, applyCopy, updated, formula, stepIndex, boring, layers, surcharges(index), index, stageData.mElasticLoads, log, project)
            Next index
        End Sub


        ''' <summary>
        ''' Overload that takes its surcharges from section.Surcharges instead of a separate list
        ''' and adds wallIndex and wall to the forwarded arguments.
        ''' </summary>
        Public Shared Sub Calculate_StripSurcharges(ByVal stage As Integer,
                                                    ByRef solver As WallAnalysis.WallSolver,
                                                    ByRef stageData As StageListHelpers.StageSettings,
                                                    ByVal wallIndex As Integer,
                                                    ByRef section As SummaryTableBuilder.DesignSection,
                                                    ByRef codeSet As SoilCodeDefaults.SoilCodeSet,
                                                    ByRef status As Integer,
                                                    ByRef message As String,
                                                    ByRef counter As Integer,
                                                    ByRef failed As Boolean,
                                                    ByRef factor As Double,
                                                    ByVal isFinal As Boolean,
                                                    ByVal showResults As Boolean,
                                                    ByRef applyLoads As Boolean,
                                                    ByRef updated As Boolean,
                                                    ByRef formula As FormulaFormatting.FractionBuilder,
                                                    ByRef stepIndex As Integer,
                                                    ByRef boring As BoringHelpers.Boring,
                                                    ByRef layers As List(Of EarthPressure.SoilLayer2),
                                                    ByRef wall As WallAnalysis.RetainingWall,
                                                    ByRef log As FileUtilities.LogFile,
                                                    ByRef project As CountryLookup.ProjectModel)

            Dim applyCopy As Boolean
            Dim index As Integer
            ' Same early exit as the first overload, but tested on section.Surcharges, so a
            ' section with no surcharges leaves all arguments untouched.
            If section.Surcharges.Count = 0 Then Exit Sub
            System.Math.Max(stageData.mElasticLoads, BinaryResources.GetDouble(8))
            ' As in the first overload, only the local copy of applyLoads is passed to the
            ' per-surcharge calls.
            applyCopy = applyLoads

            ' The upper bound is taken from section.Surcharges.Count, the same list indexed in the
            ' call below, so the bound and the item source always refer to one collection.
            For index = BinaryResources.GetInt(1) To section.Surcharges.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Calculate_StripSurcharge(stage, solver, stageData, wallIndex, section, codeSet, status, message, counter, failed, factor, isFinal, showResults, applyCopy, updated, formula, stepIndex, boring, layers, wall, section.Surcharges(index), index, stageData.mElasticLoads, log, project)
            Next index

        End Sub

    End Class

End Module
