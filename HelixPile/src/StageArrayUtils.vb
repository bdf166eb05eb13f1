' Extends per-stage data when a new construction stage is added. AddStage_ForStage appends a
' StageSettings entry and fills it from the entry before it, while the other routines grow the
' per-stage arrays of each support, surcharge, line load and wall stage to reach the new index and
' carry earlier values forward. Every routine finds its source stage by subtracting a
' BinaryResources value from stageIndex. Callers must therefore pass an index whose preceding
' stage is already filled in. The support and line-load routines read their arrays at that earlier
' index, so those arrays must already cover it.
Partial Module StageArrayUtils
    Public Const Zero As Integer = 0
    Public Const One As Integer = Zero + 1
    Public Const Two As Integer = One + 1
    Public Const Nil As Integer = 0
    ''' <summary>
    ''' The new StageSettings is appended with Add, but every later write goes to
    ''' stages(stageIndex). The method therefore needs stageIndex to equal the list's Count before
    ''' the call, or it will write into the wrong entry.
    ''' </summary>
    Public Sub AddStage_ForStage(ByRef stages As List(Of StageSettings), ByVal stageIndex As Integer, ByVal copyFlag As Boolean)
        Dim upperBound, i As Integer
        Dim previousIndex As Integer = stageIndex - BinaryResources.GetInt(0)
        stages.Add(New StageSettings())
        ' The surface arrays are sized from the previous stage's upper bound. ReDim Preserve on
        ' the new instance creates the array if it is Nothing, or resizes it and keeps any
        ' existing contents.
        upperBound = stages(previousIndex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        ReDim Preserve stages(stageIndex).LeftSurface(upperBound + BinaryResources.GetInt(0) - 1)
        For i = BinaryResources.GetInt(1) To upperBound Step BinaryResources.GetInt(0)
            ' Elements are copied one at a time instead of assigning the array reference, so the
            ' new stage owns a separate array that can be resized later without changing the
            ' previous stage.
            stages(stageIndex).LeftSurface(i) = stages(previousIndex).LeftSurface(i)
        Next i
        ' fa is carried forward unchanged from the previous stage.
        stages(stageIndex).fa = stages(previousIndex).fa
        upperBound = stages(previousIndex).RightSurface.GetUpperBound(BinaryResources.GetInt(1))
        ReDim Preserve stages(stageIndex).RightSurface(upperBound + BinaryResources.GetInt(0) - 1)
        For i = BinaryResources.GetInt(1) To upperBound Step BinaryResources.GetInt(0)
            stages(stageIndex).RightSurface(i).Y = stages(previousIndex).RightSurface(i).Y
            stages(stageIndex).RightSurface(i).X = stages(previousIndex).RightSurface(i).X
            ' The whole element is assigned after its Y and X, so any other members of the element
            ' are carried over as well.
            stages(stageIndex).RightSurface(i) = stages(previousIndex).RightSurface(i)
        Next i
        ' ck is not inherited; it is set from a fixed resource value.
        stages(stageIndex).ck = CBool(BinaryResources.GetInt(1))
        ' The previous stage copies its method settings into the new stage. The caller's copyFlag
        ' is passed through in the fourth position, and the other four flags are fixed resource
        ' values.
        stages(previousIndex).Copy_Methods(stages(stageIndex), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), copyFlag, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
        ' Water data is copied by the previous stage's object, taking its own WaterData as the
        ' source and the new stage's WaterData as the destination.
        stages(previousIndex).CopyStage_WaterData(stages(previousIndex).WaterData, stages(stageIndex).WaterData)
        ' If reading the previous end date or the DateAdd call throws, for example when the result
        ' falls outside the Date range, the Catch block restarts the new stage at today.
        Try
            stages(stageIndex).Stage_StartDate = stages(previousIndex).Stage_EndDate
            ' The end date is the start plus a resource-supplied count in a resource-chosen
            ' DateInterval. Stage_Duration is set from the same count so the two stay consistent.
            stages(stageIndex).Stage_EndDate = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(195), stages(stageIndex).Stage_StartDate)
            stages(stageIndex).Stage_Overlap = BinaryResources.GetDouble(8)
            stages(stageIndex).Stage_Duration = BinaryResources.GetDouble(195)
        Catch ex As Exception
            ' The fallback keeps the same overlap and duration and changes only the start date.
            stages(stageIndex).Stage_StartDate = DateTime.Today
            stages(stageIndex).Stage_EndDate = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(195), stages(stageIndex).Stage_StartDate)
            stages(stageIndex).Stage_Overlap = BinaryResources.GetDouble(8)
            stages(stageIndex).Stage_Duration = BinaryResources.GetDouble(195)
        End Try
    End Sub
    ''' <summary>
    ''' Each support keeps parallel arrays with one slot per stage. All of them are grown so the new
    ''' stage index is valid, and then selected values are filled in. An empty list is skipped
    ''' entirely.
    ''' </summary>
    Public Sub AddStageForSupports(ByRef supports As List(Of SoilReinforcement.Support), ByVal stageIndex As Integer)
        If supports.Count <> 0 Then
            Dim previousIndex As Integer = stageIndex - BinaryResources.GetInt(0)
            Dim lastSupport As Integer = supports.Count - BinaryResources.GetInt(0)
            Dim j As Integer
            For j = BinaryResources.GetInt(1) To lastSupport Step BinaryResources.GetInt(0)
                ' ReDim Preserve keeps existing slots, but a bound below an array's current size
                ' drops its trailing stages. Arrays that are resized here and never assigned below
                ' keep their type's default value at the new index.
                ReDim Preserve supports(j).IsActive(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AxialForces(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).Depth(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).DisplacementsEnd(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).FxBasic(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).IsPrestressed(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).Prestress(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).IsActive(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).IsFixedatEnd(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).IsFixedatWall(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AutoLength(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).Pall(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).Pthermal(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).PallGEO(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).Pult(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).PallSTR(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).PultGEO(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).PultSTR(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).ResultsExist(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).StressCheck(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).LiveLoads(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).ThermalE(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).Temperature(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).PaccidentH(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).PaccidentY(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AuxValue11(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).LeftMoments(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).RightMoments(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AuxValue2(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AuxValue3(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AuxValue4(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AdhesionFactors(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AuxValue6(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AuxValue7(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AuxValue8(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AuxValue9(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).AuxValue10(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).TreatSlabAsPlug(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).StageLabel1(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve supports(j).StageLabel2(stageIndex + BinaryResources.GetInt(0) - 1)
                ' Results, stress check and prestress are set to fixed resource values instead of
                ' being inherited. This gives the new stage no carried-over analysis state.
                supports(j).ResultsExist(stageIndex) = CBool(BinaryResources.GetInt(1))
                supports(j).StressCheck(stageIndex) = BinaryResources.GetDouble(8)
                ' Activity, fixity, length mode, loads, temperature data and accidental loads are
                ' copied from the previous stage. This needs each array to already hold
                ' previousIndex.
                supports(j).IsActive(stageIndex) = supports(j).IsActive(previousIndex)
                supports(j).AxialForces(stageIndex) = supports(j).AxialForces(previousIndex)
                supports(j).IsPrestressed(stageIndex) = CBool(BinaryResources.GetInt(1))
                supports(j).Prestress(stageIndex) = BinaryResources.GetDouble(8)
                supports(j).IsActive(stageIndex) = supports(j).IsActive(previousIndex)
                supports(j).IsFixedatEnd(stageIndex) = supports(j).IsFixedatEnd(previousIndex)
                supports(j).IsFixedatWall(stageIndex) = supports(j).IsFixedatWall(previousIndex)
                supports(j).AutoLength(stageIndex) = supports(j).AutoLength(previousIndex)
                supports(j).LiveLoads(stageIndex) = supports(j).LiveLoads(previousIndex)
                supports(j).ThermalE(stageIndex) = supports(j).ThermalE(previousIndex)
                supports(j).Temperature(stageIndex) = supports(j).Temperature(previousIndex)
                supports(j).TreatSlabAsPlug(stageIndex) = supports(j).TreatSlabAsPlug(previousIndex)
                supports(j).PaccidentH(stageIndex) = supports(j).PaccidentH(previousIndex)
                supports(j).PaccidentY(stageIndex) = supports(j).PaccidentY(previousIndex)
            Next j
        End If
    End Sub
    ''' <summary>
    ''' Surcharges handle their own per-stage storage. Each one is resized to include stageIndex and
    ''' then copies its earlier stage into the new one.
    ''' </summary>
    Public Sub AddStageForSurcharges(ByRef surcharges As List(Of SurchargeCalculations.Surcharge), ByVal stageIndex As Integer)
        If surcharges.Count <> 0 Then
            Dim lastSurcharge As Integer = surcharges.Count - BinaryResources.GetInt(0)
            Dim j As Integer
            For j = BinaryResources.GetInt(1) To lastSurcharge Step BinaryResources.GetInt(0)
                surcharges(j).RedimPreserveStages(stageIndex)
                ' The source index is derived the same way as previousIndex in the other routines.
                surcharges(j).CopyStage(stageIndex - BinaryResources.GetInt(0), stageIndex)
            Next j
        End If
    End Sub
    ''' <summary>
    ''' This routine checks for Nothing instead of an empty list; an empty list simply runs no
    ''' iterations.
    ''' </summary>
    Public Sub AddStageForLineLoads(ByRef lineLoads As List(Of LineLoads.LineLoad), ByVal stageIndex As Integer)
        Dim load As LineLoads.LineLoad
        Dim previousIndex As Integer
        If lineLoads IsNot Nothing Then
            previousIndex = stageIndex - BinaryResources.GetInt(0)
            For Each load In lineLoads
                ReDim Preserve load.IsActive(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve load.ZPositions(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve load.PxLoads(stageIndex + BinaryResources.GetInt(0) - 1)
                ReDim Preserve load.PzLoads(stageIndex + BinaryResources.GetInt(0) - 1)
                ' All four per-stage values of a line load (activity, Z position, and the Px and
                ' Pz loads) are carried forward unchanged.
                load.IsActive(stageIndex) = load.IsActive(previousIndex)
                load.ZPositions(stageIndex) = load.ZPositions(previousIndex)
                load.PxLoads(stageIndex) = load.PxLoads(previousIndex)
                load.PzLoads(stageIndex) = load.PzLoads(previousIndex)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Only fa is carried forward from the previous stage. wall.Stages must already contain
    ''' stageIndex. The ByRef stageIndex is read but never changed.
    ''' </summary>
    Public Sub AddStageWall(ByRef wall As StageHelpers.WallModel, ByRef stageIndex As Integer)
        wall.Stages(stageIndex).fa = wall.Stages(stageIndex - BinaryResources.GetInt(0)).fa
    End Sub
End Module
