Partial Module BuildingModel

    ''' <summary>
    ''' Vertical stress at the point from the footings of the buildings, each footing summed as
    ''' the deep calculator sums the project's footings (active in stage MyN only).
    ''' </summary>
    Public Function Calculate_SZ_BuildingFootings_AtPoint(ByRef MyN As Integer, ByRef BL As List(Of Building), ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef P3 As CountryLookup.ProjectModel) As Double
        Dim tot As Double = 0
        Dim tempSZ As Double
        If BL Is Nothing Then Return 0
        For Each B As Building In BL
            If B.Foot Is Nothing Then Continue For
            For Each F As FootingModule.Footing In B.Foot
                If F IsNot Nothing AndAlso F.IsActive(MyN) Then
                    tempSZ = 0
                    MOD_DeepCalculator.DeepCalculatorSimple.Footing_Sz(F, MyN, ST, x, y, z, tempSZ, MyW, v, 0, P3)
                    tot += tempSZ
                End If
            Next
        Next
        Return tot
    End Function

    ''' <summary>
    ''' Horizontal stress at the point from the footings of the buildings, each footing taken with
    ''' the load factor MyLF and the side filter IgnoreSide of Calc_SX3D_Footing_AtPoint.
    ''' </summary>
    Public Function Calculate_SX_BuildingFootings_AtPoint(ByRef MyN As Integer, ByRef BL As List(Of Building), ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByVal IgnoreSide As Integer, ByRef THETArad As Double, ByVal MyLF As Double, ByRef tempWarningMindlin As Boolean, ByRef P3 As CountryLookup.ProjectModel) As Double
        Dim tot As Double = 0
        If BL Is Nothing Then Return 0
        For Each B As Building In BL
            If B.Foot Is Nothing Then Continue For
            For Each F As FootingModule.Footing In B.Foot
                If F IsNot Nothing Then
                    tot += MOD_DeepCalculator.DeepCalculatorSimple.Calc_SX3D_Footing_AtPoint(MyN, F, ST, x, y, z, IgnoreSide, THETArad, MyW, v, MyLF, tempWarningMindlin, DS, P3)
                End If
            Next
        Next
        Return tot
    End Function

End Module
