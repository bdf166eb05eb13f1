' Schedules one row of support work by turning the row's quantities into a chain of timed tasks
' and cumulative durations. AUTO_SCHEDULE_SUPPORTS reads the straight and inclined support
' lengths, the drain volumes and a perimeter length from the row's PileLayerData. For each
' quantity above the threshold it asks CrewDensityEff for a crew factor, GET_PRODUCTIONRATES for
' production rates and Schedule_Task for a finish time and duration. Tasks are chained through
' prevTime and newTime, with fixed pauses between them, and the final time is returned in EndDate.
' For rows after the first, durations are added to totals held by the row at idx minus
' BinaryResources.GetInt(0), so that row must already be filled when this one is handled.
Partial Module ConstructionTeamXml

    ''' <summary>
    ''' Every parameter is ByRef, but the body itself writes only EndDate and fields of
    ''' TaskLines_TIMELIMITED(idx).PileLayerData. ResourceDemand scales the durations that are
    ''' recorded for straight supports, drains and perimetra. If any crew factor check fails, a
    ''' message box is shown and the sub returns before the assignments, so EndDate and the row's
    ''' durations keep their earlier values.
    ''' </summary>
    Public Sub AUTO_SCHEDULE_SUPPORTS(ByRef ResourceDemand As Double, ByRef idx As Integer, ByRef TaskLines_TIMELIMITED As List(Of StageListHelpers.StageSettings), ByRef SECTION As WallDesign.Wall, ByRef ShortCystSupportList As List(Of SoilReinforcement.Support), ByRef RESOURCES As ProjectInfoHelper.ProjectInfo2, ByRef ProjSchdl As CostReports.CostInputs, ByRef DenseConst_Slabs As ConstructionTeam, ByRef StartDate As DateTime, ByRef EndDate As DateTime, ByRef EchovedReinfTimes As Double)

        Dim prevTime As DateTime
        Dim newTime As DateTime
        Dim ProducEff As Double
        ' The starting value from GetDouble(9) is never used, because CrewDensityEff replaces it
        ' before every check.
        Dim CrewDensEff As Double = BinaryResources.GetDouble(9)
        ' Both time cursors start at StartDate, so if no quantity passes its threshold, no task is
        ' scheduled and EndDate ends equal to StartDate.
        prevTime = StartDate
        newTime = StartDate
        Dim SubTask As Integer, TaskType As Integer
        Dim HORIZ_PROD_BENCHING As Double, HORIZ_PROD_PARALLEL As Double, HORIZ_PROD_CRITICPART As Double, VERT_PROD_BENCHING As Double, MORTAR_PROD_BENCHING As Double, DRILLING_PROD_BENCHING As Double, DurationEff As Double
        Dim I As Integer
        Dim liquidDem = 0.0
        Dim HZVolume = 0.0, VTVolume = 0.0
        Dim Perimetra = 0.0
        Dim strLineLen = 0.0, inclLineLen = 0.0

        ' For idx 0 the quantities are read whole from the row at BinaryResources.GetInt(1) rather
        ' than from row idx. Each quantity stays 0 unless it exceeds the GetDouble(8) threshold.
        If idx = 0 Then
            ' Both lengths are taken together when either exceeds the threshold, so one of them
            ' may still be at or below it; the later checks then skip that one.
            If TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.SupportInclLength > BinaryResources.GetDouble(8) Or TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.SupportStrLength > BinaryResources.GetDouble(8) Then
                inclLineLen = TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.SupportInclLength
                strLineLen = TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.SupportStrLength
            End If
            If TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.HorizontalDrainsVolume > BinaryResources.GetDouble(8) Then
                HZVolume = TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.HorizontalDrainsVolume
            End If
            If TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.VerticalDrainsVolume > BinaryResources.GetDouble(8) Then
                VTVolume = TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.VerticalDrainsVolume
            End If
            If TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.SupportPerimLength > BinaryResources.GetDouble(8) Then
                Perimetra = TaskLines_TIMELIMITED(BinaryResources.GetInt(1)).PileLayerData.SupportPerimLength
            End If

        Else
            ' For later rows the stored values are treated as running totals, and each quantity is
            ' the difference between row idx and the row at idx minus GetInt(0). Example: inclined
            ' lengths of 30 on that earlier row and 42 on row idx give inclLineLen 12. A
            ' difference at or below the threshold schedules nothing.
            If TaskLines_TIMELIMITED(idx).PileLayerData.SupportInclLength > BinaryResources.GetDouble(8) Or TaskLines_TIMELIMITED(idx).PileLayerData.SupportStrLength > BinaryResources.GetDouble(8) Then
                inclLineLen = TaskLines_TIMELIMITED(idx).PileLayerData.SupportInclLength - TaskLines_TIMELIMITED(idx - BinaryResources.GetInt(0)).PileLayerData.SupportInclLength
                strLineLen = TaskLines_TIMELIMITED(idx).PileLayerData.SupportStrLength - TaskLines_TIMELIMITED(idx - BinaryResources.GetInt(0)).PileLayerData.SupportStrLength
            End If
            If TaskLines_TIMELIMITED(idx).PileLayerData.HorizontalDrainsVolume > BinaryResources.GetDouble(8) Then
                HZVolume = TaskLines_TIMELIMITED(idx).PileLayerData.HorizontalDrainsVolume - TaskLines_TIMELIMITED(idx - BinaryResources.GetInt(0)).PileLayerData.HorizontalDrainsVolume
            End If
            If TaskLines_TIMELIMITED(idx).PileLayerData.VerticalDrainsVolume > BinaryResources.GetDouble(8) Then
                VTVolume = TaskLines_TIMELIMITED(idx).PileLayerData.VerticalDrainsVolume - TaskLines_TIMELIMITED(idx - BinaryResources.GetInt(0)).PileLayerData.VerticalDrainsVolume
            End If
            If TaskLines_TIMELIMITED(idx).PileLayerData.SupportPerimLength > BinaryResources.GetDouble(8) Then
                Perimetra = TaskLines_TIMELIMITED(idx).PileLayerData.SupportPerimLength - TaskLines_TIMELIMITED(idx - BinaryResources.GetInt(0)).PileLayerData.SupportPerimLength
            End If
        End If

        ' Per-task durations default to 0, so a task that is skipped adds nothing to the
        ' cumulative fields written at the end.
        Dim HorDurUse = 0.0
        Dim VertDurUse = 0.0
        Dim STANDCOMPR = 0.0
        Dim InclDurUse = 0.0
        Dim StraightDurUse = 0.0


        ' The straight support length is scheduled first, starting from StartDate. Each block
        ' follows the same order: crew factor, abort check, production rates, then Schedule_Task
        ' on the block's quantity.
        If strLineLen > BinaryResources.GetDouble(8) Then
            TaskType = BinaryResources.GetInt(3)
            SubTask = BinaryResources.GetInt(1)
            ' The rates depend on TaskType and SubTask. All task blocks use the same TaskType and
            ' differ only in SubTask, and both drain tasks share one SubTask and therefore one set
            ' of rates.
            CrewDensEff = CrewDensityEff(idx, TaskType, SubTask, DenseConst_Slabs, SECTION, TaskLines_TIMELIMITED, I, ProjSchdl, liquidDem, BinaryResources.GetInt(0) <> 0)
            ' A crew factor at or below the threshold stops the whole row. The message names the
            ' task, and the sub exits before EndDate or any duration is written.
            If CrewDensEff <= BinaryResources.GetDouble(8) Then
                MsgBox("RUNTIME ERROR!" + vbNewLine + "CREW DENSITY WAS LOWER THAN ZERO IN PAV_AUTO SCHEDULING OPTION" + vbNewLine + "WITH SUPPORT PANELS AND PAV. ON STRAIGHT LENGTH", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 57450))
                Exit Sub
            End If
            ' The rate variables are shared outputs. Each block recomputes them just before its
            ' own Schedule_Task call, so no block schedules with another block's rates.
            GET_PRODUCTIONRATES(idx, TaskType, SubTask, CrewDensEff, TaskLines_TIMELIMITED, SECTION, RESOURCES, ProjSchdl, DenseConst_Slabs, HORIZ_PROD_BENCHING, HORIZ_PROD_PARALLEL, HORIZ_PROD_CRITICPART, VERT_PROD_BENCHING, MORTAR_PROD_BENCHING, DRILLING_PROD_BENCHING, STANDCOMPR, EchovedReinfTimes)
            ProducEff = strLineLen
            ' prevTime is the task start. After the call, newTime and DurationEff are read as this
            ' task's finish and duration, and the next task starts from newTime.
            Schedule_Task(ProjSchdl, ProducEff, HORIZ_PROD_BENCHING, HORIZ_PROD_PARALLEL, HORIZ_PROD_CRITICPART, VERT_PROD_BENCHING, MORTAR_PROD_BENCHING, DRILLING_PROD_BENCHING, prevTime, newTime, DurationEff)
            ' Durations are per unit of resource demand, so they are scaled up. Example:
            ' DurationEff 2.5 with ResourceDemand 4 records 10.
            StraightDurUse = DurationEff * ResourceDemand
            prevTime = newTime
        End If

        If inclLineLen > BinaryResources.GetDouble(8) Then
            TaskType = BinaryResources.GetInt(3)
            SubTask = BinaryResources.GetInt(0)
            CrewDensEff = CrewDensityEff(idx, TaskType, SubTask, DenseConst_Slabs, SECTION, TaskLines_TIMELIMITED, I, ProjSchdl, liquidDem, BinaryResources.GetInt(0) <> 0)
            If CrewDensEff <= BinaryResources.GetDouble(8) Then
                MsgBox("RUNTIME ERROR!" + vbNewLine + "CREW DENSITY WAS LOWER THAN ZERO IN PAV_AUTO SCHEDULING OPTION" + vbNewLine + "WITH SUPPORT PANELS AND PAV. ON INCLINED LENGTH", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 57450))
                Exit Sub
            End If
            GET_PRODUCTIONRATES(idx, TaskType, SubTask, CrewDensEff, TaskLines_TIMELIMITED, SECTION, RESOURCES, ProjSchdl, DenseConst_Slabs, HORIZ_PROD_BENCHING, HORIZ_PROD_PARALLEL, HORIZ_PROD_CRITICPART, VERT_PROD_BENCHING, MORTAR_PROD_BENCHING, DRILLING_PROD_BENCHING, STANDCOMPR, EchovedReinfTimes)
            ' A pause of GetDouble(9) units of the GetInt(15) date interval separates the inclined
            ' task from a straight task scheduled before it. Without a straight task, the inclined
            ' task starts directly at StartDate.
            If strLineLen > BinaryResources.GetDouble(8) Then
                prevTime = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), prevTime)
            End If
            ProducEff = inclLineLen
            Schedule_Task(ProjSchdl, ProducEff, HORIZ_PROD_BENCHING, HORIZ_PROD_PARALLEL, HORIZ_PROD_CRITICPART, VERT_PROD_BENCHING, MORTAR_PROD_BENCHING, DRILLING_PROD_BENCHING, prevTime, newTime, DurationEff)
            ' The inclined duration is stored as returned, without the ResourceDemand factor
            ' applied in the other blocks.
            InclDurUse = DurationEff
            prevTime = newTime
        End If

        'VERTICAL AND HORIZONTAL DRAINS STARTING ONLY AFTER THE COMPLETION OF SHOTCRETE
        If HZVolume > BinaryResources.GetDouble(8) Or VTVolume > BinaryResources.GetDouble(8) Then
            ' The drain tasks start from prevTime, which is the finish of whichever support task
            ' ran last.
            TaskType = BinaryResources.GetInt(3)
            SubTask = BinaryResources.GetInt(3)
            CrewDensEff = CrewDensityEff(idx, TaskType, SubTask, DenseConst_Slabs, SECTION, TaskLines_TIMELIMITED, I, ProjSchdl, liquidDem, BinaryResources.GetInt(0) <> 0)
            If CrewDensEff <= BinaryResources.GetDouble(8) Then
                MsgBox("RUNTIME ERROR!" & vbNewLine & "CREW DENSITY WAS LOWER THAN ZERO IN PAV_AUTO SCHEDULING OPTION" & vbNewLine & "WITH HOR. AND VERT. DRAINS", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 57450))
                Exit Sub
            End If
            GET_PRODUCTIONRATES(idx, TaskType, SubTask, CrewDensEff, TaskLines_TIMELIMITED, SECTION, RESOURCES, ProjSchdl, DenseConst_Slabs, HORIZ_PROD_BENCHING, HORIZ_PROD_PARALLEL, HORIZ_PROD_CRITICPART, VERT_PROD_BENCHING, MORTAR_PROD_BENCHING, DRILLING_PROD_BENCHING, STANDCOMPR, EchovedReinfTimes)

            'COMMENCEMENT OF HOR AND VER DRAINS AT NEW ROW (PAUSE)
            If strLineLen > BinaryResources.GetDouble(8) Or inclLineLen > BinaryResources.GetDouble(8) Then
                ' A pause is inserted only when at least one support task was scheduled before the
                ' drains.
                prevTime = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), prevTime) 'NEW ROW
            End If

            'VERTICAL DRAINS
            If VTVolume > BinaryResources.GetDouble(8) Then

                ' When both volumes are present, vertical drains are scheduled before horizontal
                ' ones.
                ProducEff = VTVolume
                Schedule_Task(ProjSchdl, ProducEff, HORIZ_PROD_BENCHING, HORIZ_PROD_PARALLEL, HORIZ_PROD_CRITICPART, VERT_PROD_BENCHING, MORTAR_PROD_BENCHING, DRILLING_PROD_BENCHING, prevTime, newTime, DurationEff)
                'These are durations for one unit of resource demand. Therefore, for the total demand they should be multiplied by this Demand
                VertDurUse = DurationEff * ResourceDemand
                prevTime = newTime
            End If
            'HORIZONTAL DRAINS
            If HZVolume > BinaryResources.GetDouble(8) Then
                ' Horizontal drains get an extra pause only when a vertical drain task comes
                ' before them.
                If VTVolume > BinaryResources.GetDouble(8) Then
                    prevTime = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), prevTime)
                End If
                ProducEff = HZVolume
                Schedule_Task(ProjSchdl, ProducEff, HORIZ_PROD_BENCHING, HORIZ_PROD_PARALLEL, HORIZ_PROD_CRITICPART, VERT_PROD_BENCHING, MORTAR_PROD_BENCHING, DRILLING_PROD_BENCHING, prevTime, newTime, DurationEff)
                'These are durations for one unit of resource demand. Therefore, for the total demand they should be multiplied by this Demand
                HorDurUse = DurationEff * ResourceDemand
                prevTime = newTime
            End If

        End If

        'PERIMETRA, AT SECTION EXTREMITIES
        If Perimetra > BinaryResources.GetDouble(8) Then
            TaskType = BinaryResources.GetInt(3)
            SubTask = BinaryResources.GetInt(2)
            CrewDensEff = CrewDensityEff(idx, TaskType, SubTask, DenseConst_Slabs, SECTION, TaskLines_TIMELIMITED, I, ProjSchdl, liquidDem, BinaryResources.GetInt(0) <> 0)
            If CrewDensEff <= BinaryResources.GetDouble(8) Then
                MsgBox("RUNTIME ERROR!" & vbNewLine & "CREW DENSITY WAS LOWER THAN ZERO IN PAV_AUTO SCHEDULING OPTION" & vbNewLine & "WITH PERIMETRA AND ON LANDSLIDE BODY", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 57450))
                Exit Sub
            End If
            GET_PRODUCTIONRATES(idx, TaskType, SubTask, CrewDensEff, TaskLines_TIMELIMITED, SECTION, RESOURCES, ProjSchdl, DenseConst_Slabs, HORIZ_PROD_BENCHING, HORIZ_PROD_PARALLEL, HORIZ_PROD_CRITICPART, VERT_PROD_BENCHING, MORTAR_PROD_BENCHING, DRILLING_PROD_BENCHING, STANDCOMPR, EchovedReinfTimes)

            'BLOCK WAIT
            If strLineLen > BinaryResources.GetDouble(8) Or inclLineLen > BinaryResources.GetDouble(8) Or HZVolume > BinaryResources.GetDouble(8) Or VTVolume > BinaryResources.GetDouble(8) Then
                ' The perimetra waits a pause if any earlier task in this row was scheduled.
                ' Otherwise it starts at StartDate.
                prevTime = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), prevTime)
            End If

            'PERIMETRA INSERTION
            ProducEff = Perimetra
            Schedule_Task(ProjSchdl, ProducEff, HORIZ_PROD_BENCHING, HORIZ_PROD_PARALLEL, HORIZ_PROD_CRITICPART, VERT_PROD_BENCHING, MORTAR_PROD_BENCHING, DRILLING_PROD_BENCHING, prevTime, newTime, DurationEff)
            VertDurUse = DurationEff * ResourceDemand
            prevTime = newTime

            'CURING
            If DenseConst_Slabs.SLABS_UseCuring Then
                ' Curing moves only newTime, so the returned EndDate includes Slabs_Tcuring units
                ' of the GetInt(15) interval after the perimetra finishes.
                newTime = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), DenseConst_Slabs.Slabs_Tcuring, newTime)
            End If

        End If


        'ASSIGNMENTS 

        If idx = 0 Then
            ' For row 0 the fields are set from this call's durations alone. The Bars, Shotcrete
            ' and Total sums also use StraightDurNeeded, MeshDurNeeded, PanelsDurNeeded and
            ' SprayDurNeeded, which this sub never sets and which must already hold their values.
            TaskLines_TIMELIMITED(idx).PileLayerData.TransvRFTsDurNeeded = StraightDurUse    'TRANSVERSE REFORCEMENT TENDONS SHOULD BE CALLED AS STRAIGHT DURATION
            TaskLines_TIMELIMITED(idx).PileLayerData.InclDurNeeded = InclDurUse
            ' BarsDurNeeded must follow the two assignments above, because it sums the
            ' InclDurNeeded and TransvRFTsDurNeeded values just written.
            TaskLines_TIMELIMITED(idx).PileLayerData.BarsDurNeeded = TaskLines_TIMELIMITED(idx).PileLayerData.StraightDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.InclDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.TransvRFTsDurNeeded
            TaskLines_TIMELIMITED(idx).PileLayerData.ShotcreteDurNeeded = TaskLines_TIMELIMITED(idx).PileLayerData.MeshDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.PanelsDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.SprayDurNeeded
            ' TotalDurNeeded depends on ShotcreteDurNeeded and BarsDurNeeded from the two
            ' preceding lines, so this order is required.
            TaskLines_TIMELIMITED(idx).PileLayerData.TotalDurNeeded = TaskLines_TIMELIMITED(idx).PileLayerData.ShotcreteDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.BarsDurNeeded
            TaskLines_TIMELIMITED(idx).PileLayerData.HorizontalDrainsDuration = HorDurUse
            ' The horizontal drain total adds the stored preparation time to the drain duration
            ' just set, and the vertical total below does the same.
            TaskLines_TIMELIMITED(idx).PileLayerData.Duration_HorizDrains = TaskLines_TIMELIMITED(idx).PileLayerData.HorizontalDrainsPrepDuration + TaskLines_TIMELIMITED(idx).PileLayerData.HorizontalDrainsDuration
            TaskLines_TIMELIMITED(idx).PileLayerData.VerticalDrainsDuration = VertDurUse
            TaskLines_TIMELIMITED(idx).PileLayerData.Duration_VerticalDrains = TaskLines_TIMELIMITED(idx).PileLayerData.VerticalDrainsDuration + TaskLines_TIMELIMITED(idx).PileLayerData.VerticalDrainsPrepDuration
            ' Duration_Perimetra and Duration_Extremities are built only from fields already on
            ' the row, not from any duration computed in this call.
            TaskLines_TIMELIMITED(idx).PileLayerData.Duration_Perimetra = TaskLines_TIMELIMITED(idx).PileLayerData.PerimetreDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.OnLandsldeBodyDuration
            TaskLines_TIMELIMITED(idx).PileLayerData.Duration_Extremities = TaskLines_TIMELIMITED(idx).PileLayerData.ExtremitiesPrepDuration + TaskLines_TIMELIMITED(idx).PileLayerData.Duration_Perimetra

        Else

            ' Running totals carry forward from the earlier row. Example: a stored
            ' TransvRFTsDurNeeded of 4 plus a StraightDurUse of 6 gives 10.
            TaskLines_TIMELIMITED(idx).PileLayerData.TransvRFTsDurNeeded = TaskLines_TIMELIMITED(idx - BinaryResources.GetInt(0)).PileLayerData.TransvRFTsDurNeeded + StraightDurUse
            TaskLines_TIMELIMITED(idx).PileLayerData.InclDurNeeded = TaskLines_TIMELIMITED(idx - BinaryResources.GetInt(0)).PileLayerData.InclDurNeeded + InclDurUse

            'ACCUMULATED DURATIONS FOR CHECKS AND PLOTTINGS
            TaskLines_TIMELIMITED(idx).PileLayerData.BarsDurNeeded = TaskLines_TIMELIMITED(idx).PileLayerData.StraightDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.InclDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.TransvRFTsDurNeeded
            ' ShotcreteDurNeeded is recomputed from row idx's own fields and is not accumulated
            ' from the earlier row.
            TaskLines_TIMELIMITED(idx).PileLayerData.ShotcreteDurNeeded = TaskLines_TIMELIMITED(idx).PileLayerData.MeshDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.PanelsDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.SprayDurNeeded
            ' TotalDurNeeded needs the Bars and Shotcrete values from the two lines above it.
            TaskLines_TIMELIMITED(idx).PileLayerData.TotalDurNeeded = TaskLines_TIMELIMITED(idx).PileLayerData.ShotcreteDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.BarsDurNeeded
            ' The drain durations accumulate like the support durations, while the preparation
            ' durations are used as stored on row idx.
            TaskLines_TIMELIMITED(idx).PileLayerData.HorizontalDrainsDuration = TaskLines_TIMELIMITED(idx - BinaryResources.GetInt(0)).PileLayerData.HorizontalDrainsDuration + HorDurUse
            TaskLines_TIMELIMITED(idx).PileLayerData.Duration_HorizDrains = TaskLines_TIMELIMITED(idx).PileLayerData.HorizontalDrainsPrepDuration + TaskLines_TIMELIMITED(idx).PileLayerData.HorizontalDrainsDuration
            TaskLines_TIMELIMITED(idx).PileLayerData.VerticalDrainsDuration = TaskLines_TIMELIMITED(idx - BinaryResources.GetInt(0)).PileLayerData.VerticalDrainsDuration + VertDurUse
            TaskLines_TIMELIMITED(idx).PileLayerData.Duration_VerticalDrains = TaskLines_TIMELIMITED(idx).PileLayerData.VerticalDrainsDuration + TaskLines_TIMELIMITED(idx).PileLayerData.VerticalDrainsPrepDuration
            ' Perimetra and extremity totals are rebuilt from row idx's stored fields only, so
            ' this call's perimetra scheduling does not change them.
            TaskLines_TIMELIMITED(idx).PileLayerData.Duration_Perimetra = TaskLines_TIMELIMITED(idx).PileLayerData.PerimetreDurNeeded + TaskLines_TIMELIMITED(idx).PileLayerData.OnLandsldeBodyDuration
            TaskLines_TIMELIMITED(idx).PileLayerData.Duration_Extremities = TaskLines_TIMELIMITED(idx).PileLayerData.ExtremitiesPrepDuration + TaskLines_TIMELIMITED(idx).PileLayerData.Duration_Perimetra

        End If

        ' EndDate is the finish of the last scheduled task, plus curing when that applied, or
        ' StartDate when nothing was scheduled.
        EndDate = newTime

    End Sub

End Module
