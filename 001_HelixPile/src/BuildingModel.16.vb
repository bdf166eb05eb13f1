Partial Module BuildingModel

    ''' <summary>
    ''' Lateral surcharge of a building on the wall: the load of each of its footings (Foot) that is
    ''' active at the stage, times the building's load factor, is placed on the wall as the footings'
    ''' own surcharges are (MseCalculator.Calculate_Footing_Sx_Wall).
    ''' </summary>
    Public Sub Calculate_BuildingSurchargeOnWall(ByVal Stage As Integer, ByRef Bld As Building, ByRef Foot(,) As FootingModule.Footing,
                                                 ByRef Solver As WallAnalysis.WallSolver, ByRef Boring As BoringHelpers.Boring,
                                                 ByRef StageData As StageListHelpers.StageSettings, ByRef Section As SummaryTableBuilder.DesignSection,
                                                 ByVal LoadFactor As Double, ByRef Wall As WallAnalysis.RetainingWall,
                                                 ByRef Log As FileUtilities.LogFile, ByRef Project As CountryLookup.ProjectModel)
        If Foot Is Nothing Then Exit Sub
        For Each Ft As FootingModule.Footing In Foot
            If Ft Is Nothing OrElse Ft.IsActive Is Nothing OrElse Stage > Ft.IsActive.GetUpperBound(0) Then Continue For
            If Ft.IsActive(Stage) Then
                SoilSpringSetup.MseCalculator.Calculate_Footing_Sx_Wall(Ft, Stage, StageData, Solver, False, Section, LoadFactor, Wall, Log, Project)
            End If
        Next
    End Sub

End Module
