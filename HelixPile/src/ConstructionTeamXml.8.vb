' Keeps per-stage activity flags on a construction team's crews, sub-crews and resources in step
' with a list of construction stages, and runs an automatic schedule over those stages. Every
' IsActive array is indexed by stage number, so deleting, inserting or copying a stage moves one
' column across all three levels of the hierarchy together. AUTO_SCHEDULE sizes the team to the
' stage list and switches crews on per stage through AutoACT_ConstructionTeam, which on stage 0
' first resets the wall crews through Set_ACT_WallCrews. It then chains dates so each stage starts
' from the end of the one before, and finally totals excavation, dewatering and per-stage costs.
' The crew arrays and the stage list are shared state, changed in place through ByRef parameters.
Partial Module ConstructionTeamXml

    ''' <summary>
    ''' Removes stage column StageNo by shifting every later column one place left and then trimming
    ''' the last column everywhere. Example: with upper bound 3 (stages 0..3) and StageNo 1, column
    ''' 2 goes to 1 and column 3 goes to 2, then every array is resized to upper bound 2. Deleting
    ''' the last column (StageNo equal to the upper bound) skips the shift and only trims.
    ''' </summary>
    Public Sub Delete_StageForCrews(ByRef ConTeamProgress As ConstructionTeam, ByRef StageNo As Integer)
        ' The first crew's IsActive upper bound is taken as the stage count for the whole team, so
        ' Crews must not be empty and every IsActive array must share this length, or the copies
        ' and resizes below go out of range or disagree.
        Dim c As Integer = ConTeamProgress.Crews(0).IsActive.GetUpperBound(0)
        If StageNo < c Then
            For i = StageNo To c - 1
                Copy_StageForCrews(ConTeamProgress, i + 1, i)
            Next
        End If
        Dim uu As Integer = ConTeamProgress.Crews.GetUpperBound(0)
        c = c - 1

        For i = 0 To uu
            ' ReDim Preserve keeps columns 0..c and drops the last one; sub-crew and resource
            ' arrays are trimmed in the same pass so all three levels stay the same length.
            ReDim Preserve ConTeamProgress.Crews(i).IsActive(c)
            For k1 = 0 To ConTeamProgress.Crews(i).SubCrews.GetUpperBound(0)
                ReDim Preserve ConTeamProgress.Crews(i).SubCrews(k1).IsActive(c)
                For k2 = 0 To ConTeamProgress.Crews(i).SubCrews(k1).Resources.GetUpperBound(0)
                    ReDim Preserve ConTeamProgress.Crews(i).SubCrews(k1).Resources(k2).IsActive(c)
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Copies one stage column onto another at crew, sub-crew and resource level. The source column
    ''' is left as it was, so callers that shift columns must overwrite or trim the duplicate
    ''' afterwards. Both indexes must lie inside every IsActive array.
    ''' </summary>
    Public Sub Copy_StageForCrews(ByRef ConTeamProgress As ConstructionTeam, ByRef columnCopied As Integer, ByRef columnPasted As Integer)

        For i = 0 To ConTeamProgress.Crews.GetUpperBound(0)
            ConTeamProgress.Crews(i).IsActive(columnPasted) = ConTeamProgress.Crews(i).IsActive(columnCopied)
            For k1 = 0 To ConTeamProgress.Crews(i).SubCrews.GetUpperBound(0)
                ConTeamProgress.Crews(i).SubCrews(k1).IsActive(columnPasted) = ConTeamProgress.Crews(i).SubCrews(k1).IsActive(columnCopied)
                For k2 = 0 To ConTeamProgress.Crews(i).SubCrews(k1).Resources.GetUpperBound(0)
                    ConTeamProgress.Crews(i).SubCrews(k1).Resources(k2).IsActive(columnPasted) = ConTeamProgress.Crews(i).SubCrews(k1).Resources(k2).IsActive(columnCopied)
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Appends a new column at the end, then moves columns StageNo..c-1 one place right when the
    ''' new stage belongs before the end. Example: upper bound 2 before the call makes c 3; with
    ''' StageNo 1 the loop copies 2 into 3, then 1 into 2. Column 1 keeps the flags it already had.
    ''' </summary>
    Public Sub Insert_StageForCrews(ByRef ConTeamProgress As ConstructionTeam, ByRef StageNo As Integer)
        Dim c As Integer = ConTeamProgress.Crews(0).IsActive.GetUpperBound(0)
        c = c + 1
        ' The new column is added first, so column c exists before the shifting loop writes into
        ' it.
        Add_StageForCrews(ConTeamProgress, c, False, True)

        ''''''if shifting down all of the columns to make room for new column, do that loop 
        If c > 1 And StageNo < c Then
            ' Works from the end downward so each column is copied on before the column to its
            ' left overwrites it; going upward would spread one column's flags over all the later
            ' ones.
            For i = c To StageNo + 1 Step -1
                Copy_StageForCrews(ConTeamProgress, i - 1, i)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets flags for stage Iwall from that stage's PileLayerData quantities. It only ever sets
    ''' flags to True and never clears them, so flags set earlier stay on. On stage 0 the wall crews
    ''' are first reset through Set_ACT_WallCrews.
    ''' </summary>
    Public Sub AutoACT_ConstructionTeam(ByRef Iwall As Integer, ByRef myWall As WallDesign.Wall, ByRef StageProgress As List(Of StageListHelpers.StageSettings), ByRef ConTeamProgress As ConstructionTeam, ByRef ConProgSum As CostReports.CostInputs, ByRef DrivingSide As Integer)

        If Iwall = 0 Then
            Set_ACT_WallCrews(ConTeamProgress, myWall, ConProgSum, StageProgress)
        End If

        Dim j As Integer
        ' Crew 1's sub-crews switch on whenever the stage's matching quantity exceeds the
        ' threshold from BinaryResources.GetDouble(8). These checks use the stage's own value at
        ' every stage, unlike the crew at index GetInt(3) below.
        If StageProgress(Iwall).PileLayerData.co > BinaryResources.GetDouble(8) Then
            ConTeamProgress.Crews(1).SubCrews(0).IsActive(Iwall) = True
            For j = 0 To ConTeamProgress.Crews(1).SubCrews(0).Resources.GetUpperBound(0)
                ConTeamProgress.Crews(1).SubCrews(0).Resources(j).IsActive(Iwall) = True
            Next
        End If

        If StageProgress(Iwall).PileLayerData.cr > BinaryResources.GetDouble(8) Then
            ConTeamProgress.Crews(1).SubCrews(1).IsActive(Iwall) = True
            For j = 0 To ConTeamProgress.Crews(1).SubCrews(1).Resources.GetUpperBound(0)
                ConTeamProgress.Crews(1).SubCrews(1).Resources(j).IsActive(Iwall) = True
            Next
        End If

        If StageProgress(Iwall).PileLayerData.cp > BinaryResources.GetDouble(8) Then
            ' The co, cr, cp and ct checks each enable a different sub-crew of crew 1 together
            ' with all of that sub-crew's resources.
            ConTeamProgress.Crews(1).SubCrews(BinaryResources.GetInt(3)).IsActive(Iwall) = True
            For j = 0 To ConTeamProgress.Crews(1).SubCrews(BinaryResources.GetInt(3)).Resources.GetUpperBound(0)
                ConTeamProgress.Crews(1).SubCrews(BinaryResources.GetInt(3)).Resources(j).IsActive(Iwall) = True
            Next
        End If

        If StageProgress(Iwall).PileLayerData.ct > BinaryResources.GetDouble(8) Then
            ConTeamProgress.Crews(1).SubCrews(BinaryResources.GetInt(2)).IsActive(Iwall) = True
            For j = 0 To ConTeamProgress.Crews(1).SubCrews(BinaryResources.GetInt(2)).Resources.GetUpperBound(0)
                ConTeamProgress.Crews(1).SubCrews(BinaryResources.GetInt(2)).Resources(j).IsActive(Iwall) = True
            Next
        End If

        ' For the crew at index BinaryResources.GetInt(3), stage 0 compares against the threshold,
        ' while later stages enable a sub-crew only when the quantity grew since the previous
        ' stage. Example: with aw at 5, 10 and 10 over stages 0, 1 and 2, the sub-crew is enabled
        ' at stage 1 and not at stage 2.
        If Iwall = 0 Then
            If StageProgress(Iwall).PileLayerData.aw > BinaryResources.GetDouble(8) Then
                ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(0).IsActive(Iwall) = True
                For j = 0 To ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(0).Resources.GetUpperBound(0)
                    ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(0).Resources(j).IsActive(Iwall) = True
                Next
            End If

            If StageProgress(Iwall).PileLayerData.ax > BinaryResources.GetDouble(8) Then
                ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(1).IsActive(Iwall) = True
                For j = 0 To ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(1).Resources.GetUpperBound(0)
                    ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(1).Resources(j).IsActive(Iwall) = True
                Next
            End If

            ' Either bs or bd above the threshold enables the same sub-crew.
            If StageProgress(Iwall).PileLayerData.bs > BinaryResources.GetDouble(8) Or StageProgress(Iwall).PileLayerData.bd > BinaryResources.GetDouble(8) Then
                ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(3)).IsActive(Iwall) = True
                For j = 0 To ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(3)).Resources.GetUpperBound(0)
                    ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(3)).Resources(j).IsActive(Iwall) = True
                Next
            End If

            If StageProgress(Iwall).PileLayerData.bn > BinaryResources.GetDouble(8) Then
                ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(2)).IsActive(Iwall) = True
                For j = 0 To ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(2)).Resources.GetUpperBound(0)
                    ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(2)).Resources(j).IsActive(Iwall) = True
                Next
            End If
        Else
            ' Reading stage Iwall - 1 is in range because this branch runs only when Iwall is not
            ' 0.
            If StageProgress(Iwall).PileLayerData.aw > StageProgress(Iwall - 1).PileLayerData.aw Then
                ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(0).IsActive(Iwall) = True
                For j = 0 To ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(0).Resources.GetUpperBound(0)
                    ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(0).Resources(j).IsActive(Iwall) = True
                Next
            End If

            If StageProgress(Iwall).PileLayerData.ax > StageProgress(Iwall - 1).PileLayerData.ax Then
                ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(1).IsActive(Iwall) = True
                For j = 0 To ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(1).Resources.GetUpperBound(0)
                    ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(1).Resources(j).IsActive(Iwall) = True
                Next
            End If

            ' As at stage 0, growth in either bs or bd enables one shared sub-crew.
            If StageProgress(Iwall).PileLayerData.bs > StageProgress(Iwall - 1).PileLayerData.bs Or StageProgress(Iwall).PileLayerData.bd > StageProgress(Iwall - 1).PileLayerData.bd Then
                ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(3)).IsActive(Iwall) = True
                For j = 0 To ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(3)).Resources.GetUpperBound(0)
                    ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(3)).Resources(j).IsActive(Iwall) = True
                Next
            End If

            If StageProgress(Iwall).PileLayerData.bn > StageProgress(Iwall - 1).PileLayerData.bn Then
                ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(2)).IsActive(Iwall) = True
                For j = 0 To ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(2)).Resources.GetUpperBound(0)
                    ConTeamProgress.Crews(BinaryResources.GetInt(3)).SubCrews(BinaryResources.GetInt(2)).Resources(j).IsActive(Iwall) = True
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes GeneralCrewACT into every sub-crew's flag at StageNo, and also into each sub-crew's
    ''' resources when ChangeChildrenACT is True. The crew's own IsActive entry is left to the
    ''' caller, as Set_ACT_WallCrews does for stage 0. StageNo must be inside every sub-crew and
    ''' resource array.
    ''' </summary>
    Public Sub Set_GeneralCrew_ACT(ByRef GeneralCrew As GeneralCrew, ByVal StageNo As Integer, ByVal GeneralCrewACT As Boolean, ByVal ChangeChildrenACT As Boolean)

        Dim j As Integer
        Dim k1, k2 As Integer

        j = GeneralCrew.IsActive.GetUpperBound(0)

        For k1 = 0 To GeneralCrew.SubCrews.GetUpperBound(0)
            GeneralCrew.SubCrews(k1).IsActive(StageNo) = GeneralCrewACT
            If ChangeChildrenACT Then
                For k2 = 0 To GeneralCrew.SubCrews(k1).Resources.GetUpperBound(0)
                    GeneralCrew.SubCrews(k1).Resources(k2).IsActive(StageNo) = GeneralCrewACT
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets one sub-crew's flag at StageNo and, when ChangeChildrenACT is True, the same value on
    ''' each of its resources. An empty Resources array (upper bound -1) makes the loop run zero
    ''' times.
    ''' </summary>
    Public Sub Set_SubCrew_ACT(ByRef SubCrew As CrewGroup, ByRef StageNo As Integer, ByRef SubCrewACt As Boolean, ByRef ChangeChildrenACT As Boolean)
        Dim j, k2 As Integer

        SubCrew.IsActive(StageNo) = SubCrewACt
        j = SubCrew.Resources.GetUpperBound(0)
        If ChangeChildrenACT Then
            For k2 = 0 To j
                SubCrew.Resources(k2).IsActive(StageNo) = SubCrewACt
            Next
        End If
    End Sub

#Region "WallTypeaDropdowns"

    ''' <summary>
    ''' Clears every sub-crew and resource of crew 0 for all stages and marks crew 0 active at stage
    ''' 0. It then enables, at stage 0 only, the single wall sub-crew chosen by wall type and
    ''' ConProgSum.C_WALL.SHP_Type. For wall types 4 and 5 it also enables a coupler sub-crew when
    ''' stage 0's o value exceeds the threshold. Each crew-0 IsActive array needs at least
    ''' StageProgress.Count columns.
    ''' </summary>
    Public Sub Set_ACT_WallCrews(ByRef ConTeamProgress As ConstructionTeam, ByRef myWall As WallDesign.Wall, ByRef ConProgSum As CostReports.CostInputs, ByRef StageProgress As List(Of StageListHelpers.StageSettings))

        Dim i, j As Integer
        Dim CouplerBased As Boolean
        ' The clearing runs over every stage so that auto-selection starts from an empty crew 0,
        ' dropping any earlier choice.
        For j = 0 To StageProgress.Count - 1
            Set_GeneralCrew_ACT(ConTeamProgress.Crews(0), j, False, True)
        Next

        ConTeamProgress.Crews(0).IsActive(0) = True

        ' If WallType is outside 0..5, or SHP_Type is outside 0..1 for wall types 0 and 1, i keeps
        ' its starting value 0 and sub-crew 0 is enabled.
        Select Case myWall.WallType
            Case 0
                Select Case ConProgSum.C_WALL.SHP_Type
                    Case 0
                        i = 0
                    Case 1
                        i = 1
                End Select
            Case 1
                Select Case ConProgSum.C_WALL.SHP_Type
                    Case 0
                        i = BinaryResources.GetInt(3)
                    Case 1
                        i = BinaryResources.GetInt(2)
                End Select
            Case 2
                i = 4
            Case 3
                i = BinaryResources.GetInt(16)
            Case 4
                i = BinaryResources.GetInt(17)
                If StageProgress(0).PileLayerData.o > BinaryResources.GetDouble(8) Then
                    CouplerBased = True
                End If
            Case 5
                i = BinaryResources.GetInt(17)
                If StageProgress(0).PileLayerData.o > BinaryResources.GetDouble(8) Then
                    CouplerBased = True
                End If
        End Select

        ' Both the sub-crew and its resources are switched on, and only for stage 0.
        Set_SubCrew_ACT(ConTeamProgress.Crews(0).SubCrews(i), 0, True, True)

        ' CouplerBased stays False for every wall type other than 4 and 5, so only those types can
        ' add the second sub-crew.
        If CouplerBased Then
            i = BinaryResources.GetInt(18)
            Set_SubCrew_ACT(ConTeamProgress.Crews(0).SubCrews(i), 0, True, True)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Runs the automatic schedule in a fixed order. It sizes the team to the stage list, and when
    ''' stage 0 is automatic (jg) it sets stage-0 crews, schedules the wall, and copies a block of
    ''' PileLayerData fields forward. It then walks the stages to set crews and dates, and finally
    ''' adds up excavation, dewatering and total costs per stage.
    ''' </summary>
    Public Sub AUTO_SCHEDULE(ByRef StageProgress As List(Of StageListHelpers.StageSettings), ByRef Solver As WallAnalysis.WallSolver, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2, ByRef ConProgSum As CostReports.CostInputs, ByRef ConTeamProgress As ConstructionTeam, ByRef Flow As FlowBoundaryHelpers.FlowSettings, ByRef MyBoring As BoringHelpers.Boring, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef Section As SummaryTableBuilder.DesignSection, ByRef RetWall As WallAnalysis.RetainingWall, ByRef myWall As WallDesign.Wall)

        Dim i, wc_size, ConTeamSplit As Integer
        Dim myMinst As Double
        Dim myMmat As Double
        Dim WallEndDate, TiebackEndDate, ExcTieInstallEndDate, ExcTieInstallBeginDate, myExtendBeginDate As Date
        Dim CurrentColumn, PreviousColumn As Integer
        Dim MyEXC_Levels As Double
        Dim myExcDepth As Double
        Dim My_Delta As Double
        Dim myTieDelta As Double
        Dim myWallLval As Double

        myMinst = CostReports.Get_Minst(ConProgSum)
        myMmat = CostReports.Get_Mmat(ConProgSum)

        '''''''Size Construction Team for First Stage
        Redim_ContructionTeamForStages(ConTeamProgress, StageProgress)

        ' wc_size is the last stage index; with 4 stages it is 3, and every loop below runs from 0
        ' to 3.
        wc_size = StageProgress.Count - 1

        '''''''PERFORMS AUTOMATIC CONSTRUCTION (ACT)
        If StageProgress(0).jg = True Then
            Dim jjj As Integer = 0

            ' Excavation depth for stage 0 is its ground level minus its excavation level, and is
            ' passed on to AUTO_SCHEDULE_WALL.
            myExcDepth = SummaryTableBuilder.DesignSection.GetGroundLevel(StageProgress(jjj)) - SummaryTableBuilder.DesignSection.GetExcavationLevel(StageProgress(jjj))
            ConTeamSplit = SoilSpringSetup.DrivingSide(jjj, Solver, StageProgress(jjj), StageProgress(jjj), StageProgress(jjj).WaterData, MyBoring, ProjInfo.UnitSystem, SoilLayers, CodeSet, Section, 0, Section.UseCustomLineMode, RetWall, CountryLookup.Project3D)
            ' A zero from DrivingSide is stored as -1. ConTeamSplit keeps this value for every
            ' later call to AutoACT_ConstructionTeam, and stays 0 when stage 0 is not automatic.
            If ConTeamSplit = 0 Then
                ConTeamSplit = -1
            End If
            AutoACT_ConstructionTeam(jjj, myWall, StageProgress, ConTeamProgress, ConProgSum, ConTeamSplit)

            AUTO_SCHEDULE_WALL(myMinst, StageProgress, myWall, ProjInfo, ConProgSum, ConTeamProgress, RetWall.L, myExcDepth)

            ' Copies these PileLayerData fields from stage 0 into every later stage, overwriting
            ' whatever those stages held, so all stages carry stage 0's values.
            For j = 1 To wc_size
                StageProgress(j).PileLayerData.g = StageProgress(0).PileLayerData.g
                StageProgress(j).PileLayerData.h = StageProgress(0).PileLayerData.h
                StageProgress(j).PileLayerData.i = StageProgress(0).PileLayerData.i
                StageProgress(j).PileLayerData.j = StageProgress(0).PileLayerData.j
                StageProgress(j).PileLayerData.w = StageProgress(0).PileLayerData.w
                StageProgress(j).PileLayerData.x = StageProgress(0).PileLayerData.x
                StageProgress(j).PileLayerData.y = StageProgress(0).PileLayerData.y
                StageProgress(j).PileLayerData.z = StageProgress(0).PileLayerData.z
                StageProgress(j).PileLayerData.aa = StageProgress(0).PileLayerData.aa
                StageProgress(j).PileLayerData.ab = StageProgress(0).PileLayerData.ab
                StageProgress(j).PileLayerData.ac = StageProgress(0).PileLayerData.ac
                StageProgress(j).PileLayerData.ad = StageProgress(0).PileLayerData.ad
                StageProgress(j).PileLayerData.ae = StageProgress(0).PileLayerData.ae
                StageProgress(j).PileLayerData.af = StageProgress(0).PileLayerData.af
                StageProgress(j).PileLayerData.ag = StageProgress(0).PileLayerData.ag
                StageProgress(j).PileLayerData.ah = StageProgress(0).PileLayerData.ah
                StageProgress(j).PileLayerData.ai = StageProgress(0).PileLayerData.ai
                StageProgress(j).PileLayerData.aj = StageProgress(0).PileLayerData.aj
                StageProgress(j).PileLayerData.ak = StageProgress(0).PileLayerData.ak
            Next
        End If

        ' -1 marks no excavation column chosen yet; the loop resets both trackers to -1 after each
        ' stage.
        CurrentColumn = -1
        PreviousColumn = -1
        ' All date trackers start from stage 0's current end date and are moved forward stage by
        ' stage.
        WallEndDate = StageProgress(0).Stage_EndDate
        ExcTieInstallEndDate = WallEndDate
        ExcTieInstallBeginDate = WallEndDate
        TiebackEndDate = WallEndDate
        myWallLval = Section.Walls(0).MyWall.L

        ' Stage 0 starts from the dates set above. This loop starts at stage 0, and each stage's
        ' start date is set by the stage before it.
        For i = 0 To wc_size

            ' Overlap is reset for each stage before that stage is scheduled.
            StageProgress(i).Stage_Overlap = BinaryResources.GetDouble(8)
            If StageProgress(i).jg = True Then
                ' Stage 0's crews were already set before the loop, so only later stages are set
                ' here.
                If i > 0 Then AutoACT_ConstructionTeam(i, myWall, StageProgress, ConTeamProgress, ConProgSum, ConTeamSplit)

                ' The wall delay applies once, on stage 0, pushing WallEndDate forward by
                ' Wall_Tdelay days before supports are scheduled.
                If ConTeamProgress.Use_Wall_Delay_ALL = True And i = 0 Then
                    WallEndDate = DateAdd(DateInterval.Day, ConTeamProgress.Wall_Tdelay, WallEndDate)
                End If
                AUTO_SCHEDULE_SUPPORTS(myMinst, i, StageProgress, myWall, Section.Supports2, ProjInfo, ConProgSum, ConTeamProgress, WallEndDate, TiebackEndDate, myWallLval)

                myTieDelta = TiebackEndDate.ToOADate - WallEndDate.ToOADate

                ' Excavation runs only for stages after 0. With overlap on and tiebacks ending
                ' after the wall, it starts EXC_Toverlap days before the tieback end; otherwise it
                ' starts GetDouble(9) days after the tieback end.
                If i > 0 Then
                    If ConTeamProgress.Use_EXC_Overlap Then
                        If TiebackEndDate > WallEndDate Then
                            ExcTieInstallBeginDate = DateAdd(DateInterval.Day, -ConTeamProgress.EXC_Toverlap, TiebackEndDate)
                        Else
                            ExcTieInstallBeginDate = DateAdd(DateInterval.Day, BinaryResources.GetDouble(9), TiebackEndDate)
                        End If
                    Else
                        ExcTieInstallBeginDate = DateAdd(DateInterval.Day, BinaryResources.GetDouble(9), TiebackEndDate)
                    End If

                    AUTO_SCHEDULE_EXCAVATION(myMinst, i, StageProgress, myWall, Section.Supports2, ProjInfo, ConProgSum, ConTeamProgress, ExcTieInstallBeginDate, ExcTieInstallEndDate, myExtendBeginDate, MyEXC_Levels, CurrentColumn, myWallLval)
                    Dim myDummy As Double
                    myDummy = ExcTieInstallEndDate.ToOADate
                    myDummy = ExcTieInstallBeginDate.ToOADate
                End If

                ' The stage ends at the later of the tieback end and the excavation end, but never
                ' before WallEndDate. Example: tieback day 20, excavation day 15 and wall day 25
                ' give a tieback end raised to day 25, and the stage ends on day 25. Equal tieback
                ' and excavation dates take the excavation branch.
                If TiebackEndDate > ExcTieInstallEndDate Then
                    If TiebackEndDate < WallEndDate Then
                        TiebackEndDate = WallEndDate
                    End If
                    StageProgress(i).Stage_EndDate = TiebackEndDate
                Else
                    If ExcTieInstallEndDate < WallEndDate Then
                        ExcTieInstallEndDate = WallEndDate
                    End If
                    StageProgress(i).Stage_EndDate = ExcTieInstallEndDate
                    ' Tieback downtime is charged only when excavation finishes on or after the
                    ' tieback date.
                    If ConTeamProgress.TB_ChargeDownTime = True Then
                        Charge_TiebackDownTime(i, myMinst, ConProgSum, StageProgress, ConTeamProgress, TiebackEndDate, ExcTieInstallEndDate, My_Delta, PreviousColumn)
                    End If

                End If

                ' The duration is the difference of OLE Automation dates, in days, and can be
                ' fractional.
                StageProgress(i).Stage_Duration = StageProgress(i).Stage_EndDate.ToOADate - StageProgress(i).Stage_StartDate.ToOADate
                ' Except after the last stage, the next stage starts GetDouble(9) days after this
                ' stage ends, and the wall and tieback trackers move to this end date so the next
                ' stage's supports start from it.
                If i < wc_size Then
                    StageProgress(i + 1).Stage_StartDate = DateAdd(DateInterval.Day, BinaryResources.GetDouble(9), StageProgress(i).Stage_EndDate)
                    WallEndDate = StageProgress(i).Stage_EndDate
                    TiebackEndDate = StageProgress(i).Stage_EndDate
                    ' With Use_Wall_Delay_ALL, the start just set for stage 1 is replaced by stage
                    ' 0's end plus Wall_Tdelay days, and both trackers follow it.
                    If (i = 0 AndAlso ConTeamProgress.Use_Wall_Delay_ALL = True) Then
                        WallEndDate = DateAdd(DateInterval.Day, ConTeamProgress.Wall_Tdelay, StageProgress(i).Stage_EndDate)
                        StageProgress(i + 1).Stage_StartDate = WallEndDate
                        TiebackEndDate = WallEndDate
                    End If
                End If
            Else
                ' A stage not scheduled automatically keeps its stored duration, and its end is
                ' derived from its start; the next stage's dates then chain from it as above.
                StageProgress(i).Stage_EndDate = DateAdd(DateInterval.Day, StageProgress(i).Stage_Duration, StageProgress(i).Stage_StartDate)
                If i < wc_size Then
                    StageProgress(i + 1).Stage_StartDate = DateAdd(DateInterval.Day, BinaryResources.GetDouble(9), StageProgress(i).Stage_EndDate)
                    WallEndDate = StageProgress(i).Stage_EndDate
                    TiebackEndDate = StageProgress(i).Stage_EndDate
                    If (i = 0 AndAlso ConTeamProgress.Use_Wall_Delay_ALL = True) Then
                        WallEndDate = DateAdd(DateInterval.Day, ConTeamProgress.Wall_Tdelay, StageProgress(i).Stage_EndDate)
                        StageProgress(i + 1).Stage_StartDate = WallEndDate
                        TiebackEndDate = WallEndDate
                    End If
                End If
            End If

            ' Excavation level, column and delta are reset so nothing carries over into the next
            ' stage's excavation or downtime calculation.
            MyEXC_Levels = BinaryResources.GetDouble(8)
            CurrentColumn = -1
            My_Delta = BinaryResources.GetDouble(8)
            PreviousColumn = -1

        Next

        Dim myExc_Cost As Double

        ' Excavation costs are summed across all stages before the dewatering and total passes
        ' below.
        SUM_EXC_COSTS_1(StageProgress, ConProgSum)

        '''' size down the loads of Dewering first 
        For i = 0 To wc_size

            Dim mypreviousstage As Integer
            ' Stage 0 has no earlier stage, so it is passed as its own previous stage.
            If i = 0 Then mypreviousstage = 0 Else mypreviousstage = i - 1

            CostReports.Calculate_DewateringCosts(myMinst, myMmat, RetWall, i, mypreviousstage, StageProgress(i).PileLayerData, ConProgSum, StageProgress, False)
        Next

        For i = 0 To wc_size

            ' The per-stage total is added before the unit value b is derived from that stage's
            ' nru.
            Call CostReports.COST_ADD_TOTAL(StageProgress(i).PileLayerData, ConProgSum)
            Try
                ' The rate is GetDouble(9) unless Use_Length is set, in which case Exc_L is used.
                myExc_Cost = BinaryResources.GetDouble(9)
                If ConProgSum.Use_Length Then myExc_Cost = ConProgSum.Exc_L
                ' The height is the active wall top minus the solver's elevation at index bb(i),
                ' raised to at least GetDouble(9).
                Dim sxt As Double = StageProgress(i).WallTopActive - Solver.RES.EL(Solver.RES.bb(i))
                sxt = Math.Max(sxt, BinaryResources.GetDouble(9))
                ' b is nru divided by rate times height. Double division by zero does not throw in
                ' .NET, so the Catch handles failures such as an index outside Solver.RES, and
                ' then sets b to GetDouble(8).
                StageProgress(i).PileLayerData.b = StageProgress(i).PileLayerData.nru / (myExc_Cost * sxt)
            Catch ex As Exception
                StageProgress(i).PileLayerData.b = BinaryResources.GetDouble(8)

            End Try

        Next

    End Sub

End Module
