Partial Module ConstructionTeamXml

    ''' <summary>
    ''' Parses a team written by TEAM_TO_STRING, starting at position. It leaves position just past
    ''' the last flag read, so the caller can keep reading from there. Each field is the text from
    ''' position to the next separator, and position then moves by the value's length plus 1. A
    ''' field that ends a line is found with the decoded marker instead and skipped by its length
    ''' plus 3. If any terminator is missing, IndexOf returns -1 and Substring throws.
    ''' </summary>
    Public Sub TEAM_From_String(ByRef text As String, ByRef position As Integer, ByRef team As ConstructionTeam, ByRef separator As String)
        Dim index As Integer
        Dim value As String


        'EXC_ChargeDownTime
        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.EXC_ChargeDownTime = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.EXC_Toverlap = value
        position += value.Length + 1

        'TB_ChargeDownTime
        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.TB_ChargeDownTime = value
        position += value.Length + 1

        ' The last field of each settings line uses the decoded marker and a step of 3, so the
        ' next read starts three characters after the value.
        index = text.IndexOf(TextDecoder.Decode("", 59528), position)
        value = text.Substring(position, index - position)
        team.Use_EXC_Overlap = value
        position += value.Length + 3

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.Use_Wall_Delay_ALL = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.Use_Wall_CONC_Delay = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.Wall_Tdelay = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.SLABS_UseCuring = value
        position += value.Length + 1

        index = text.IndexOf(TextDecoder.Decode("", 59528), position)
        value = text.Substring(position, index - position)
        team.Slabs_Tcuring = value
        position += value.Length + 3

        ' The third line holds the regular, Saturday and Sunday overtime factors, each followed by
        ' its use flag, in the writer's order.
        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.OVER_REG = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.OVER_REG_USE = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.OVER_SAT = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.OVER_SAT_USE = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.OVER_SUN = value
        position += value.Length + 1

        index = text.IndexOf(TextDecoder.Decode("", 59528), position)
        value = text.Substring(position, index - position)
        team.OVER_SUN_USE = value
        position += value.Length + 3

        ' The fourth line holds the regular shift count, then the Saturday and Sunday work flags,
        ' each followed by its shift count.
        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.SHIFTS_REG = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.SAT_WORK = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.SHIFTS_SAT = value
        position += value.Length + 1

        index = text.IndexOf(separator, position)
        value = text.Substring(position, index - position)
        team.SUN_WORK = value
        position += value.Length + 1

        index = text.IndexOf(TextDecoder.Decode("", 59528), position)
        value = text.Substring(position, index - position)
        team.SHIFTS_SUN = value
        position += value.Length + 3

        Dim crewCount As Integer
        Dim crewIndex As Integer
        ' This is the crew upper bound, not a count: the text 2 gives three crews at indices 0 to
        ' 2. ReDim Preserve keeps existing crews up to the new size and drops any beyond it.
        index = text.IndexOf(TextDecoder.Decode("", 59528), position)
        value = text.Substring(position, index - position)
        crewCount = CInt(value)
        position += value.Length + 3
        ReDim Preserve team.Crews(crewCount)
        For crewIndex = 0 To crewCount
            'GeneralBlock From_String
            index = text.IndexOf(TextDecoder.Decode("", 59528), position)
            value = text.Substring(position, index - position)
            Dim subCount As Integer
            subCount = CInt(value)
            ' SubCrews, Resources and Counts are each sized from their own upper-bound line.
            ' Resources and Counts share one bound, so they stay index-aligned.
            ReDim Preserve team.Crews(crewIndex).SubCrews(subCount)
            position += value.Length + 3
            Dim subIndex As Integer
            For subIndex = 0 To subCount
                index = text.IndexOf(TextDecoder.Decode("", 59528), position)
                value = text.Substring(position, index - position)
                Dim resourceCount As Integer
                resourceCount = CInt(value)
                ReDim Preserve team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceCount)
                ReDim Preserve team.Crews(crewIndex).SubCrews(subIndex).Counts(resourceCount)
                position += value.Length + 3
                Dim resourceIndex As Integer
                For resourceIndex = 0 To resourceCount
                    'REAL INDEXES
                    index = text.IndexOf(TextDecoder.Decode("", 59528), position)
                    value = text.Substring(position, index - position)
                    ' A resource's Counts entry comes before its fields, matching the order
                    ' TEAM_TO_STRING writes.
                    team.Crews(crewIndex).SubCrews(subIndex).Counts(resourceIndex) = CInt(value)
                    position += value.Length + 3

                    ' Crew_From_String moves position by reference past the resource's seven
                    ' fields.
                    Crew_From_String(text, position, team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceIndex), separator)
                Next resourceIndex
            Next subIndex
        Next crewIndex

        'active
        index = text.IndexOf(TextDecoder.Decode("", 59528), position)
        ' This single stage upper bound sizes every IsActive array below, at all three levels.
        value = text.Substring(position, index - position)
        Dim stageCount As Integer
        Dim stageIndex As Integer
        stageCount = CInt(value)
        position += value.Length + 3

        ' Each crew reads its own flag line, then for each subcrew a flag line followed by its
        ' resources' lines. Within a line, values before the last end at separator with a step of
        ' 1, and the last ends at the marker with a step of 3. With stageCount 2, that is two
        ' separator-ended values, then one marker-ended value.
        For crewIndex = 0 To crewCount
            ReDim Preserve team.Crews(crewIndex).IsActive(stageCount)
            For stageIndex = 0 To stageCount
                Dim stepLength As Integer
                Dim endMark As String
                If stageIndex < stageCount Then
                    stepLength = 1
                    endMark = separator
                Else
                    endMark = TextDecoder.Decode("", 59528)
                    stepLength = 3
                End If

                index = text.IndexOf(endMark, position)
                value = text.Substring(position, index - position)
                ' Only crew-level flags are guarded. If CBool fails, the flag keeps its value and
                ' position does not move, so the next read starts at the same text. Subcrew and
                ' resource flags below have no guard, and a bad value throws out of the method.
                Try
                    team.Crews(crewIndex).IsActive(stageIndex) = CBool(value)
                    position += value.Length + stepLength
                Catch ex As Exception
                End Try
            Next stageIndex

            ' These loops use the upper bounds that the tree section above has just set.
            For subIndex As Integer = 0 To team.Crews(crewIndex).SubCrews.GetUpperBound(0)
                ReDim Preserve team.Crews(crewIndex).SubCrews(subIndex).IsActive(stageCount)
                For stageIndex = 0 To stageCount
                    Dim endMark As String
                    Dim stepLength As Integer
                    If stageIndex < stageCount Then
                        stepLength = 1
                        endMark = separator
                    Else
                        endMark = TextDecoder.Decode("", 59528)
                        stepLength = 3
                    End If

                    index = text.IndexOf(endMark, position)
                    value = text.Substring(position, index - position)
                    team.Crews(crewIndex).SubCrews(subIndex).IsActive(stageIndex) = CBool(value)
                    position += value.Length + stepLength
                Next stageIndex

                For resourceIndex As Integer = 0 To team.Crews(crewIndex).SubCrews(subIndex).Resources.GetUpperBound(0)

                    ReDim Preserve team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceIndex).IsActive(stageCount)
                    For stageIndex = 0 To stageCount
                        Dim endMark As String
                        Dim stepLength As Integer
                        If stageIndex < stageCount Then
                            stepLength = 1
                            endMark = separator
                        Else
                            endMark = TextDecoder.Decode("", 59528)
                            stepLength = 3
                        End If

                        index = text.IndexOf(endMark, position)
                        value = text.Substring(position, index - position)
                        team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceIndex).IsActive(stageIndex) = CBool(value)
                        position += value.Length + stepLength
                    Next stageIndex
                Next resourceIndex
            Next subIndex
        Next crewIndex
    End Sub
    ''' <summary>
    ''' Reads one resource starting at position. ID, Name, DES, PROD, UN and MAT each end at one
    ''' decoded marker with a step of 1, and INST ends at another with a step of 3, the order
    ''' Crew_To_String writes them in. position is left after INST's terminator. CDbl follows the
    ''' current culture, so a number read under a different decimal symbol than it was written with
    ''' misparses or throws.
    ''' </summary>
    Public Sub Crew_From_String(ByRef text As String, ByRef position As Integer, ByRef crew As Crew, ByRef separator As String)
        Dim index As Integer
        Dim value As String

        index = text.IndexOf(TextDecoder.Decode("", 58977), position)
        value = text.Substring(position, index - position)
        crew.ID = value
        position += value.Length + 1
        index = text.IndexOf(TextDecoder.Decode("", 58977), position)
        value = text.Substring(position, index - position)
        crew.Name = value
        position += value.Length + 1
        index = text.IndexOf(TextDecoder.Decode("", 58977), position)
        value = text.Substring(position, index - position)
        crew.DES = value
        position += value.Length + 1
        index = text.IndexOf(TextDecoder.Decode("", 58977), position)
        value = text.Substring(position, index - position)
        crew.PROD = CDbl(value)
        position += value.Length + 1

        index = text.IndexOf(TextDecoder.Decode("", 58977), position)
        value = text.Substring(position, index - position)
        crew.UN = value
        position += value.Length + 1

        index = text.IndexOf(TextDecoder.Decode("", 58977), position)
        value = text.Substring(position, index - position)
        crew.MAT = CDbl(value)
        position += value.Length + 1
        index = text.IndexOf(TextDecoder.Decode("", 62607), position)
        value = text.Substring(position, index - position)
        crew.INST = CDbl(value)
        position += value.Length + 3
    End Sub
    ''' <summary>
    ''' Appends one resource to the caller's text through ByRef, in the field order Crew_From_String
    ''' expects. CStr formats PROD, MAT and INST with the current culture, matching the CDbl used
    ''' when reading.
    ''' </summary>
    Public Sub Crew_To_String(ByRef text As String, ByRef crew As Crew, ByRef separator As String)

        text += crew.ID + TextDecoder.Decode("", 61398)
        text += crew.Name + TextDecoder.Decode("", 61398)
        text += crew.DES + TextDecoder.Decode("", 61398)
        text += CStr(crew.PROD) + TextDecoder.Decode("", 61398)
        text += crew.UN + TextDecoder.Decode("", 61398)
        text += CStr(crew.MAT) + TextDecoder.Decode("", 61398)

        ' INST gets a different terminator from the six fields before it, which is what lets the
        ' reader find the end of a resource.
        text += CStr(crew.INST) + TextDecoder.Decode("", 60641)
    End Sub
    ''' <summary>
    ''' Computes one day's production, cost and cost per unit for one crew group at one stage,
    ''' returned through production, cost and costRatio. It picks size factors and a subgroup from
    ''' the group and wall type and turns them into an efficiency. Then it sums the active
    ''' resources' output and cost, splits the day's shift count into up to three weighted shifts,
    ''' and prices the shifts with overtime factors. stage indexes the IsActive arrays, so those
    ''' must already cover it.
    ''' </summary>
    Public Sub ProductionRate(ByRef stage As Integer, ByVal group As Integer, ByVal subGroup As Integer, ByVal alternate As Boolean, ByRef team As ConstructionTeam, ByRef userFactor As Double, ByRef wall As WallDesign.Wall, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef costs As CostReports.CostInputs, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef dayType As Integer, ByRef production As Double, ByRef cost As Double, ByRef costRatio As Double, ByRef wallSize As Double, ByRef excavationSize As Double)
        Dim factorF As Double
        Dim factorM As Double
        Dim size As Double
        Dim standardSize As Double
        Dim shift1Production As Double
        Dim shift2Production As Double
        Dim shift3Production As Double

        Dim efficiency As Double = 1
        Dim useSizeFactors As Boolean = False
        Dim noLessThanOne As Boolean = False


        'Get Geometry for avg size
        Select Case group
            ' Group 0 takes its factors from C_WALL. For wall types 0 to 5 the subGroup passed in
            ' is replaced; being ByVal, the caller's value is unaffected.
            Case 0
                factorF = costs.C_WALL.FactorF
                factorM = costs.C_WALL.FactorM
                useSizeFactors = costs.C_WALL.Use_SizeFactors
                noLessThanOne = costs.C_WALL.DoNotAllowLessThan1
                Select Case wall.WallType
                    Case Is = 0
                        Select Case costs.C_WALL.SHP_Type
                            Case Is = 0
                                'Beam
                                subGroup = 0
                                size = wall.Beam.D
                                standardSize = costs.C_WALL.SP_ST_D
                            Case Is = 1
                                'Column
                                subGroup = 1
                                Select Case project.UnitSystem
                                    Case Is = 1
                                        ' size is Width × 0.3048, since the × 1000 / 1000 cancels,
                                        ' for UnitSystem 1 and 3 alike; Width 2 gives 0.6096. Any
                                        ' other UnitSystem leaves size at 0.
                                        size = wall.Width * 0.3048 * 1000 / 1000
                                    Case Is = 3
                                        size = wall.Width * 0.3048 * 1000 / 1000 'mm
                                End Select
                                standardSize = costs.C_WALL.SP_ST_D
                        End Select
                    Case Is = 1
                        Select Case costs.C_WALL.SHP_Type
                            Case Is = 0
                                subGroup = 3
                            Case Is = 1
                                subGroup = 2
                        End Select
                        size = wallSize
                        standardSize = costs.C_WALL.SHP_ST_D
                    Case Is = 2
                        subGroup = 15
                        Select Case project.UnitSystem
                            Case Is = 1
                                size = wall.Width * 0.3048 * 1000 / 1000
                            Case Is = 3
                                size = wall.Width * 0.3048 * 1000 / 1000 'mm
                        End Select
                        standardSize = costs.C_WALL.SCP_ST_D
                    Case Is = 3
                        subGroup = 16
                        Select Case project.UnitSystem
                            Case Is = 1
                                size = wall.Width * 0.3048 * 1000 / 1000
                            Case Is = 3
                                size = wall.Width * 0.3048 * 1000 / 1000 'mm
                        End Select
                        standardSize = costs.C_WALL.SCP_ST_D
                    Case Is = 4
                        subGroup = 17
                        ' For wall types 4 and 5, alternate selects subgroup 18 instead of 17.
                        If alternate Then
                            subGroup = 18
                        End If
                        size = wallSize
                        standardSize = costs.C_WALL.SHP_ST_D
                    Case Is = 5
                        subGroup = 17
                        If alternate Then
                            subGroup = 18
                        End If
                        size = wallSize
                        standardSize = costs.C_WALL.SHP_ST_D
                End Select
            Case Is = 1
                ' Group 1 takes excavation factors only for subGroup 0 or 1. Other subgroups keep
                ' size factors off, so their efficiency is just userFactor.
                If subGroup <= 1 Then
                    factorF = costs.C_EXC.FrictionFactor
                    factorM = costs.C_EXC.MassFactor
                    size = excavationSize
                    standardSize = costs.C_EXC.ST_D
                    useSizeFactors = costs.C_EXC.Use_Sizefactors
                End If
            Case Is = 2
                ' Group 2 with subGroup 1 leaves every factor at 0, and other subgroups get fixed
                ' values. useSizeFactors stays False in this group either way, so none of these
                ' reach Size_M.
                Select Case subGroup
                    Case Is = 1

                    Case Else
                        size = 1
                        standardSize = 1
                        factorF = 1
                        factorM = 2
                        noLessThanOne = False
                End Select
        End Select
        'EFFICIENCY FACTOR for CrewDENSITY
        If useSizeFactors Then

            ' Size_M's result is inverted: 1.25 gives efficiency 0.8, which a userFactor of 1.1
            ' then turns into 0.88.
            efficiency = CostReports.Size_M(factorM, size, standardSize, factorF, noLessThanOne)
            'User - if user uses by area set this to 1
            efficiency = 1 / efficiency
        End If

        'EXTRA FACTOR BY USER multiply efficiency
        efficiency *= userFactor


        Dim totalCost As Double = 0.0
        Dim totalProduction As Double = 0.0
        ' Only resources active at stage count. Each adds PROD × Counts to output and PROD ×
        ' Counts × INST to cost; PROD 10, Count 2 and INST 5 add 20 and 100.
        For resourceIndex As Integer = 0 To team.Crews(group).SubCrews(subGroup).Resources.GetUpperBound(0)
            If team.Crews(group).SubCrews(subGroup).Resources(resourceIndex).IsActive(stage) Then
                totalProduction += team.Crews(group).SubCrews(subGroup).Resources(resourceIndex).PROD * team.Crews(group).SubCrews(subGroup).Counts(resourceIndex)
                totalCost += team.Crews(group).SubCrews(subGroup).Resources(resourceIndex).PROD * team.Crews(group).SubCrews(subGroup).Counts(resourceIndex) * team.Crews(group).SubCrews(subGroup).Resources(resourceIndex).INST
            End If
        Next resourceIndex

        Dim effShift2 As Double = 1
        Dim effShift3 As Double = 1
        Dim effExtra As Double = 1
        ' SHIFT_EFF_USE(0) gates SHIFT_EFF(1), USE(1) gates SHIFT_EFF(3), and USE(3) gates
        ' SHIFT_EFF(2). Each value is divided by 540 and multiplied by 60, so 450 gives 50. An
        ' unused flag leaves its factor at 1.
        If team.SHIFT_EFF_USE(0) Then
            effShift2 = team.SHIFT_EFF(1) / 540 * 60 'min/sh
        End If
        If team.SHIFT_EFF_USE(1) Then
            effShift3 = team.SHIFT_EFF(3) / 540 * 60 'min/sh
        End If
        If team.SHIFT_EFF_USE(3) Then
            effExtra = team.SHIFT_EFF(2) / 540 * 60 'min/sh
        End If

        '****WORKING DAYS*****
        Dim dayProduction As Double = 0
        Dim shifts As Double
        ' dayType 0 is regular, 1 Saturday and 2 Sunday. A non-working Saturday or Sunday jumps to
        ' Done with production, cost and ratio all 0. Any other dayType, such as 3, matches no
        ' case and leaves shifts at 0.
        Select Case dayType

            Case 0
                shifts = team.SHIFTS_REG
            Case 1
                shifts = team.SHIFTS_SAT
                If Not team.SAT_WORK Then
                    shifts = 0
                    GoTo Done
                End If
            Case 2
                shifts = team.SHIFTS_SUN
                If Not team.SUN_WORK Then
                    shifts = 0
                    GoTo Done
                End If
        End Select

        Dim shift1 As Double = 0
        Dim shift2 As Double = 0
        Dim shift3 As Double = 0
        'MAX 1 shift for day
        If shifts <= 1 Then
            shift1 = 1
            shift2 = 0
            shift3 = 0
        End If

        If shifts > 1 And shifts <= 2 Then
            shift1 = 1
            shift2 = shifts - 1
            shift3 = 0
        End If

        If shifts > 2 And shifts <= 3 Then
            shift1 = 1
            shift2 = 1
            shift3 = shifts - 2
        End If


        'FACTOR by WORKING DAY
        dayProduction = totalProduction * (shift1 * 1 + shift2 * effShift2 + shift3 * effShift3)
        ' The day total above weights the second and third shifts by their factors, but the
        ' per-shift figures here do not. Total 20 with shifts 1.5 and effShift2 0.8 gives 20 × 1.4
        ' = 28 before efficiency.
        shift1Production = totalProduction * shift1 * efficiency
        shift2Production = totalProduction * shift2 * efficiency
        shift3Production = totalProduction * shift3 * efficiency
        ' Sunday and dayType 3 also take the extra factor gated by SHIFT_EFF_USE(3).
        If dayType = 3 Or dayType = 2 Then
            dayProduction *= effExtra
            shift1Production *= effExtra
            shift2Production *= effExtra
            shift3Production *= effExtra
        End If
        ' Efficiency reaches the day total only here, while the per-shift values above already
        ' include it.
        dayProduction *= efficiency


        Dim firstShiftFactor As Double = 1
        Dim overtimeFactor As Double = 1
        Dim dayCost As Double = 0
        Dim ratio As Double = 0
        ' On regular days only the later shifts use OVER_REG. Saturday and Sunday overtime, when
        ' used, also prices the first shift: totalCost 100, shifts 1.5 and OVER_SAT 1.5 give 150 +
        ' 75 = 225.
        Select Case dayType
            Case Is = 0
                If team.OVER_REG_USE Then
                    overtimeFactor = team.OVER_REG
                End If

            Case Is = 1
                If team.OVER_SAT_USE Then
                    overtimeFactor = team.OVER_SAT
                    firstShiftFactor = overtimeFactor
                End If

            Case Is = 2
                If team.OVER_SUN_USE Then
                    overtimeFactor = team.OVER_SUN
                    firstShiftFactor = overtimeFactor
                End If
        End Select

        If shift1 >= 1 Then
            dayCost = totalCost * shift1 * firstShiftFactor
        End If
        If shift2 >= 0 Then
            Dim shift2Cost As Double = totalCost * shift2 * overtimeFactor
            dayCost += shift2Cost
        End If
        If shift3 >= 0 Then
            Dim shift3Cost As Double = totalCost * shift3 * overtimeFactor
            dayCost += shift3Cost
        End If
        ' This is floating-point division, so a zero dayProduction yields Infinity or NaN instead
        ' of an exception.
        ratio = dayCost / dayProduction

' Done is reached both normally and by the non-working jump, and all three outputs are written in
' either case.
Done:   production = dayProduction
        cost = dayCost
        costRatio = ratio

    End Sub
    ''' <summary>
    ''' Returns a factor from 0 to 1 from crew density. The working length per crew is compared with
    ''' the group's Index and Count, with a straight-line ramp between them. length is ByRef: when
    ''' computeLength is set it is recomputed from the stage surfaces, and when the group is
    ''' selected and active it is divided by totalCrews, so the caller sees the per-crew value.
    ''' </summary>
    Public Function CrewDensityEff(ByRef stage As Integer, ByRef group As Integer, ByRef subGroup As Integer, ByRef team As ConstructionTeam, ByRef wall As WallDesign.Wall, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef side As Integer, ByRef costs As CostReports.CostInputs, ByRef length As Double, ByVal computeLength As Boolean) As Double
        Dim factor As Double = 1

        'CHOOSE SCHEMA DENSITY
        If computeLength Then
            ' Side -1 uses the X span from the first to the last RightSurface point. Side 1 uses
            ' Width minus the first LeftSurface X, and any other side keeps the length passed in.
            ' Exc_L then scales it when Use_Length is set.
            Select Case side
                Case -1
                    Dim last As Integer = stages(stage).RightSurface.GetUpperBound(0)
                    length = stages(stage).RightSurface(last).X - stages(stage).RightSurface(0).X
                Case Is = 1
                    length = wall.Width - stages(stage).LeftSurface(0).X
            End Select
            'APPLY FACTORs
            If costs.Use_Length Then
                length *= costs.Exc_L
            End If
        End If


        Dim resourceCount As Integer
        Dim totalCrews As Integer


        resourceCount = team.Crews(group).SubCrews(subGroup).Resources.GetUpperBound(0) + 1

        ' Group 0 uses the requested subgroup's resource count. Group 1 adds Counts(p) of subcrew
        ' p of crew 3 for each active p from 0 to 3, and group 2 does the same with crew 1 and p 0
        ' to 1. Any other group leaves totalCrews at 0.
        Select Case group
            Case Is = 0
                totalCrews = resourceCount
                If team.Crews(group).IsActive(stage) Then
                    totalCrews = resourceCount
                End If
            Case Is = 1
                If team.Crews(3).IsActive(stage) Then
                    For p As Integer = 0 To 3
                        If team.Crews(3).SubCrews(p).IsActive(stage) Then
                            totalCrews += team.Crews(3).SubCrews(p).Counts(p)
                        End If
                    Next p
                End If
            Case Is = 2
                If team.Crews(1).IsActive(stage) Then
                    For p As Integer = 0 To 1
                        If team.Crews(1).SubCrews(p).IsActive(stage) Then
                            totalCrews += team.Crews(1).SubCrews(p).Counts(p)
                        End If
                    Next p
                End If
        End Select

        ' A totalCrews of 0 makes the division give Infinity, or NaN when length is 0, rather than
        ' an error. With Index 5 and Count 15, a per-crew length of 10 gives (10 - 5) / (15 - 5) =
        ' 0.5, 4 gives 0 and 20 gives 1. An unselected or inactive group returns 1.
        If team.Crews(group).IsSelected And team.Crews(group).IsActive(stage) Then
            length /= totalCrews
            If length <= team.Crews(group).Index Then
                factor = 0
            End If

            If length > team.Crews(group).Index And length <= team.Crews(group).Count = True Then
                factor = (length - team.Crews(group).Index) / (team.Crews(group).Count - team.Crews(group).Index)
            End If

            If length > team.Crews(group).Count Then
                factor = 1
            End If

        End If

        Return factor

    End Function
    ''' <summary>
    ''' Resizes every IsActive array at all three levels to stages.Count entries. Existing flags are
    ''' kept and new entries start False. An empty list gives zero-length arrays.
    ''' </summary>
    Public Sub Redim_ContructionTeamForStages(ByRef team As ConstructionTeam, ByRef stages As List(Of StageListHelpers.StageSettings))
        Dim crewIndex As Integer
        Dim subIndex As Integer
        Dim resourceIndex As Integer
        Dim upper As Integer = stages.Count - 1

        For crewIndex = 0 To team.Crews.GetUpperBound(0)

            ReDim Preserve team.Crews(crewIndex).IsActive(upper)
            For subIndex = 0 To team.Crews(crewIndex).SubCrews.GetUpperBound(0)
                ReDim Preserve team.Crews(crewIndex).SubCrews(subIndex).IsActive(upper)
                For resourceIndex = 0 To team.Crews(crewIndex).SubCrews(subIndex).Resources.GetUpperBound(0)
                    ReDim Preserve team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceIndex).IsActive(upper)
                Next resourceIndex
            Next subIndex

        Next crewIndex
    End Sub
    ''' <summary>
    ''' Sets the flag at index stage to active on every crew, subcrew and resource. stage must lie
    ''' inside each array, or an IndexOutOfRangeException is thrown partway through.
    ''' </summary>
    Public Sub Reset_ConstructionTeamActive(ByRef stage As Integer, ByRef team As ConstructionTeam, ByRef active As Boolean)
        Dim crewIndex As Integer
        Dim subIndex As Integer
        Dim resourceIndex As Integer
        Dim stageCount As Integer
        stageCount = team.Crews(0).IsActive.GetUpperBound(0)
        For crewIndex = 0 To team.Crews.GetUpperBound(0)


            team.Crews(crewIndex).IsActive(stage) = active
            For subIndex = 0 To team.Crews(crewIndex).SubCrews.GetUpperBound(0)
                team.Crews(crewIndex).SubCrews(subIndex).IsActive(stage) = active
                For resourceIndex = 0 To team.Crews(crewIndex).SubCrews(subIndex).Resources.GetUpperBound(0)
                    team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceIndex).IsActive(stage) = active
                Next resourceIndex
            Next subIndex

        Next crewIndex
    End Sub
    ''' <summary>
    ''' Resizes every IsActive array so its upper bound is stage, then sets that last entry to
    ''' active at every level. A stage below the current upper bound shrinks the arrays, and ReDim
    ''' Preserve drops the later flags.
    ''' </summary>
    Public Sub Add_StageForCrews(ByRef team As ConstructionTeam, ByRef stage As Integer, ByVal active As Boolean, ByVal copyPrevious As Boolean)
        Dim crewIndex As Integer
        Dim subIndex As Integer
        Dim resourceIndex As Integer
        Dim newStage As Integer
        Dim crewUpper As Integer
        newStage = stage
        crewUpper = team.Crews.GetUpperBound(0)
        For crewIndex = 0 To crewUpper

            ReDim Preserve team.Crews(crewIndex).IsActive(newStage)
            team.Crews(crewIndex).IsActive(newStage) = active
            For subIndex = 0 To team.Crews(crewIndex).SubCrews.GetUpperBound(0)
                ReDim Preserve team.Crews(crewIndex).SubCrews(subIndex).IsActive(newStage)
                team.Crews(crewIndex).SubCrews(subIndex).IsActive(newStage) = active
                For resourceIndex = 0 To team.Crews(crewIndex).SubCrews(subIndex).Resources.GetUpperBound(0)
                    ReDim Preserve team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceIndex).IsActive(newStage)
                    team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceIndex).IsActive(newStage) = active
                Next resourceIndex
            Next subIndex

        Next crewIndex
        ' This copy runs after the pass above, so copyPrevious overrides active. It reads index
        ' stage - 1, which needs stage to be at least 1.
        If copyPrevious Then
            Dim crewLast As Integer = crewUpper
            For crewIndex = 0 To crewLast
                team.Crews(crewIndex).IsActive(newStage) = team.Crews(crewIndex).IsActive(newStage - 1)
                Dim subLast As Integer = team.Crews(crewIndex).SubCrews.GetUpperBound(0)
                For subIndex = 0 To subLast
                    team.Crews(crewIndex).SubCrews(subIndex).IsActive(newStage) = team.Crews(crewIndex).SubCrews(subIndex).IsActive(newStage - 1)

                    Dim resourceLast As Integer = team.Crews(crewIndex).SubCrews(subIndex).Resources.GetUpperBound(0)
                    For resourceIndex = 0 To resourceLast
                        team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceIndex).IsActive(newStage) = team.Crews(crewIndex).SubCrews(subIndex).Resources(resourceIndex).IsActive(newStage - 1)
                    Next resourceIndex
                Next subIndex
            Next crewIndex
        End If
    End Sub
End Module
