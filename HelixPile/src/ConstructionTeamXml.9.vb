' Schedules one wall stage and writes its timing back into the shared stage list, at the entry
' that index BinaryResources.GetInt(1) selects. The wall type picks the quantity to schedule and a
' work precedence code. CrewDensityEff then gives a crew density, and if it is too low the sub
' warns and returns without changing anything. ProductionRate runs for each active shift kind
' (regular, Saturday, Sunday), and Schedule_Task turns the results into dates and a returned
' amount, with an optional second pass for casting locks. The returned amounts are scaled by
' MultiTemplatesCoeff, stored in PileLayerData fields by wall type, and summed into totals.
Partial Module ConstructionTeamXml


    Public Sub AUTO_SCHEDULE_WALL(ByRef MultiTemplatesCoeff As Double, ByRef ComponentsList As List(Of StageListHelpers.StageSettings), ByRef FinalWall As WallDesign.Wall, ByRef Mtotal As ProjectInfoHelper.ProjectInfo2, ByRef Project As CostReports.CostInputs, ByRef p1 As ConstructionTeam, ByRef ActivityCrewDensity As Double, ByRef ActivityCrewRealDensity As Double)

        ' Serves two roles: it is passed to every ProductionRate call, and it is then reused at
        ' the end to hold the sum of six PileLayerData fields.
        Dim Resources As Double
        Dim Wall_WorkTypeIndex As Integer
        Dim WORK_Precedence As Integer
        Dim crew As Double
        Dim Working_Area As Double
        Dim Daily_Production As Double
        Dim Weekend_Daily_Production As Double
        Dim REB_Working_Postions As Double
        Dim SAT_Working_postions As Double
        '#### Parameters for Advanced Schedule Sequence ############
        Dim Volume As Double
        Dim StartDate As DateTime
        Dim EndDate As DateTime
        ' Receives the main Schedule_Task amount, which is later scaled and stored in a
        ' PileLayerData field chosen by wall type.
        Dim EndDateReturn As Double
        ' Receives the casting-lock pass amount from the second Schedule_Task call; it is stored
        ' only for wall types 4 and 5 when that pass ran.
        Dim DELAY_CONC9721 As Double
        Dim TimeLag As Double
        ' This starting value is always replaced by the CrewDensityEff result before any use.
        Dim CrewDensity As Double = BinaryResources.GetDouble(9)
        ' Wall types 4 and 5 may reset this flag when the Binder value exceeds
        ' BinaryResources.GetDouble(8); it decides whether the casting-lock pass runs.
        Dim CastinglockIncluded As Boolean = BinaryResources.GetInt(1) <> 0
        ' Passed unchanged to both CrewDensityEff calls.
        Dim Concrete_removalflag As Integer = -1


        ' A wall type outside 0–5 leaves Volume and WORK_Precedence at 0, their default values.
        ' For types 0 and 1, an SHP_Type that matches neither inner case also leaves
        ' WORK_Precedence at 0.
        Select Case FinalWall.WallType
            Case 0
                ' The source field for Volume depends on wall type: Width for types 0, 2 and 3,
                ' Spacing for type 1, and Pigment for types 4 and 5.
                Volume = ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Width
                Select Case Project.C_WALL.SHP_Type
                    Case 0
                        WORK_Precedence = BinaryResources.GetInt(1)
                    Case BinaryResources.GetInt(0)
                        WORK_Precedence = BinaryResources.GetInt(0)
                End Select
            Case 1
                Volume = ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Spacing
                Select Case Project.C_WALL.SHP_Type
                    Case 0
                        WORK_Precedence = BinaryResources.GetInt(3)
                    Case BinaryResources.GetInt(0)
                        WORK_Precedence = BinaryResources.GetInt(2)
                End Select
            Case 2
                Volume = ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Width
                WORK_Precedence = BinaryResources.GetInt(15)
            Case 3
                Volume = ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Width
                WORK_Precedence = BinaryResources.GetInt(16)
            Case 4
                WORK_Precedence = BinaryResources.GetInt(17)
                Volume = ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Pigment
                ' Types 4 and 5 take identical branches.
                If ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Binder > BinaryResources.GetDouble(8) Then
                    CastinglockIncluded = BinaryResources.GetInt(0) <> 0
                End If
            Case 5
                WORK_Precedence = BinaryResources.GetInt(17)
                Volume = ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Pigment
                If ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Binder > BinaryResources.GetDouble(8) Then
                    CastinglockIncluded = BinaryResources.GetInt(0) <> 0
                End If

        End Select

        ' Uses the wall-type precedence chosen above. The result decides below whether scheduling
        ' can go ahead at all.
        CrewDensity = CrewDensityEff(BinaryResources.GetInt(1), Wall_WorkTypeIndex, WORK_Precedence, p1, FinalWall, ComponentsList, Concrete_removalflag, Project, TimeLag, BinaryResources.GetInt(0) <> 0)
        ' When the density is at or below BinaryResources.GetDouble(8), a message box warns that
        ' there are not enough workers. The sub then exits before any stage dates or PileLayerData
        ' fields are written.
        If CrewDensity <= BinaryResources.GetDouble(8) Then
            MsgBox("Οι εργαζόμενοι δεν επαρκούν για να ελαχιστοποιηθεί ακόμα και το ελάχιστο εύρος του συστήματος." & vbCrLf &
                "Εξετάστε την περίπτωση να μειώσετε την διάρκεια του έργου, ή καταστήστε κρίσιμο το εύρος του συστήματος." &
                "Εαν αυτό δεν είναι εφεικτό τότε επιλέξτε άλλους τύπους τάφρων (πρόβολο κ.λπ)" & vbCrLf,
                BinaryResources.GetInt(1), UnitConversions.AppTitle & ": Δεν επιτρέπεται η υπέρβαση των οδηγιών για το επιλεγμένο ελάχιστο εύρος του συστήματος.")
            Exit Sub
        End If


        ' Each ProductionRate call runs only when its shift count is above
        ' BinaryResources.GetDouble(8). Saturday and Sunday also need their work flags.
        If p1.SHIFTS_REG > BinaryResources.GetDouble(8) Then
            Call ProductionRate(
            BinaryResources.GetInt(1),
            BinaryResources.GetInt(1),
            WORK_Precedence,
            BinaryResources.GetInt(1) <> 0,
            p1,
            CrewDensity, FinalWall, ComponentsList, Project, Mtotal, BinaryResources.GetInt(1), REB_Working_Postions, Daily_Production, Resources, ActivityCrewDensity, ActivityCrewRealDensity)
        End If
        ' The Saturday and Sunday calls pass the same SAT_Working_postions and
        ' Weekend_Daily_Production variables, and differ only in the day selector argument.
        If p1.SAT_WORK And p1.SHIFTS_SAT > BinaryResources.GetDouble(8) Then
            Call ProductionRate(
            BinaryResources.GetInt(1),
            BinaryResources.GetInt(1),
            WORK_Precedence,
            BinaryResources.GetInt(1) <> 0,
            p1,
            CrewDensity, FinalWall, ComponentsList, Project, Mtotal, BinaryResources.GetInt(0), SAT_Working_postions, Weekend_Daily_Production, Resources, ActivityCrewDensity, ActivityCrewRealDensity)
        End If
        If p1.SUN_WORK And p1.SHIFTS_SUN > BinaryResources.GetDouble(8) Then
            Call ProductionRate(
            BinaryResources.GetInt(1),
            BinaryResources.GetInt(1),
            WORK_Precedence,
            BinaryResources.GetInt(1) <> 0,
            p1,
            CrewDensity, FinalWall, ComponentsList, Project, Mtotal, BinaryResources.GetInt(3), SAT_Working_postions, Weekend_Daily_Production, Resources, ActivityCrewDensity, ActivityCrewRealDensity)
        End If

        ' Scheduling starts at the stage's own start date. EndDate is seeded with the same value
        ' before both are handed to Schedule_Task.
        StartDate = ComponentsList.Item(BinaryResources.GetInt(1)).Stage_StartDate
        EndDate = StartDate

        Call Schedule_Task(
            Project,
            Volume, REB_Working_Postions, SAT_Working_postions, crew, Daily_Production,
            Weekend_Daily_Production, Working_Area, StartDate, EndDate, EndDateReturn
            )

        '##################### Add Casting locks #########################
        If CastinglockIncluded Then
            'Set REBAR And CASTING LOCKS AVAILABILITY
            WORK_Precedence = BinaryResources.GetInt(18)

            ' This second pass uses the casting-lock precedence and passes
            ' BinaryResources.GetInt(1) where the first call passed Wall_WorkTypeIndex. Unlike the
            ' first pass, its density is not checked against the threshold.
            CrewDensity = CrewDensityEff(BinaryResources.GetInt(1), BinaryResources.GetInt(1), WORK_Precedence, p1, FinalWall, ComponentsList, Concrete_removalflag, Project, TimeLag, BinaryResources.GetInt(0) <> 0)

            If p1.SHIFTS_REG > BinaryResources.GetDouble(8) Then
                Call ProductionRate(
                BinaryResources.GetInt(1),
                BinaryResources.GetInt(1),
                WORK_Precedence,
                BinaryResources.GetInt(1) <> 0,
                p1,
                CrewDensity, FinalWall, ComponentsList, Project, Mtotal, BinaryResources.GetInt(1), REB_Working_Postions, Daily_Production, Resources, ActivityCrewDensity, ActivityCrewRealDensity)
            End If
            If p1.SAT_WORK And p1.SHIFTS_SAT > BinaryResources.GetDouble(8) Then
                Call ProductionRate(
                BinaryResources.GetInt(1),
                BinaryResources.GetInt(1),
                WORK_Precedence,
                BinaryResources.GetInt(1) <> 0,
                p1,
                CrewDensity, FinalWall, ComponentsList, Project, Mtotal, BinaryResources.GetInt(0), SAT_Working_postions, Weekend_Daily_Production, Resources, ActivityCrewDensity, ActivityCrewRealDensity)

            End If
            If p1.SUN_WORK And p1.SHIFTS_SUN > BinaryResources.GetDouble(8) Then
                Call ProductionRate(
                BinaryResources.GetInt(1),
                BinaryResources.GetInt(1),
                WORK_Precedence,
                BinaryResources.GetInt(1) <> 0,
                p1,
                CrewDensity, FinalWall, ComponentsList, Project, Mtotal, BinaryResources.GetInt(3), SAT_Working_postions, Weekend_Daily_Production, Resources, ActivityCrewDensity, ActivityCrewRealDensity)
            End If

            ' The casting-lock task starts at an offset from EndDate, as that value stands after
            ' the first Schedule_Task call.
            StartDate = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), BinaryResources.GetDouble(9), EndDate)
            EndDate = StartDate

            ' Its returned amount goes to DELAY_CONC9721 rather than EndDateReturn, so the main
            ' result is kept.
            Call Schedule_Task(
            Project,
            Volume, REB_Working_Postions, SAT_Working_postions, crew, Daily_Production,
            Weekend_Daily_Production, Working_Area, StartDate, EndDate, DELAY_CONC9721
            )
        End If
        '--------------------------------------------------------

        EndDateReturn = EndDateReturn * MultiTemplatesCoeff
        ' Both returned amounts are scaled by the same factor, while StartDate and EndDate are
        ' not. For example, EndDateReturn 10 with MultiTemplatesCoeff 0.5 becomes 5.
        DELAY_CONC9721 = DELAY_CONC9721 * MultiTemplatesCoeff

        ' At this point WORK_Precedence holds the casting-lock value if that pass ran, and the
        ' wall-type value otherwise. The curing time p1.Slabs_Tcuring is added only when that
        ' value lies strictly between the two bounds.
        If p1.Use_Wall_CONC_Delay AndAlso ((WORK_Precedence < BinaryResources.GetInt(3)) = True And (WORK_Precedence > BinaryResources.GetInt(18)) = True) Then
            EndDate = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), p1.Slabs_Tcuring, EndDate)
        End If

        ComponentsList.Item(BinaryResources.GetInt(1)).Stage_EndDate = EndDate
        ' ToOADate gives fractional days, so the difference is the duration in days. For example,
        ' 45003.5 − 45000.0 gives 3.5.
        ComponentsList.Item(BinaryResources.GetInt(1)).Stage_Duration = EndDate.ToOADate - StartDate.ToOADate


        ' The scaled main amount goes to Rounding for types 0, 2 and 3, to Flags for type 1, and
        ' to Style for types 4 and 5. Types 4 and 5 also get the casting-lock amount in Alignment.
        Select Case FinalWall.WallType
            Case 0
                ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Rounding = EndDateReturn
            Case 1
                ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Flags = EndDateReturn
            Case 2
                ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Rounding = EndDateReturn
            Case 3
                ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Rounding = EndDateReturn
            Case 4
                ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Style = EndDateReturn
                If CastinglockIncluded Then
                    ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Alignment = DELAY_CONC9721
                End If
            Case 5
                ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Style = EndDateReturn
                If CastinglockIncluded Then
                    ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Alignment = DELAY_CONC9721
                End If

        End Select

        ' Precision is always recomputed from the current Alignment and Style, even for wall types
        ' that did not set them here. For example, Alignment 2 and Style 3 give 4.5 if Style is
        ' 2.5, so 2 + 2.5 = 4.5.
        ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Precision = ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Alignment + ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Style
        ' Rounding, Decimals, Flags, Precision, Tolerance and Weight are summed, so Precision must
        ' be updated first. For example, 1 + 0 + 2 + 4.5 + 0 + 0.5 gives 8.
        Resources = ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Rounding + ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Decimals + ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Flags + ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Precision + ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Tolerance + ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Weight
        ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Pattern = Resources
        ' Revision adds Texture to the Pattern total just stored, so it depends on the order of
        ' the two lines above.
        ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Revision = ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Texture + ComponentsList.Item(BinaryResources.GetInt(1)).PileLayerData.Pattern
    End Sub

End Module
