Partial Module ConstructionTeamXml


    ''' <summary>
    ''' ExpenseGroups is module-wide, so every caller sees the groups last rebuilt by
    ''' SetDefaultExpenses. CurrentSeries and CurrentReport are likewise single shared instances of
    ''' a timeline and a report.
    ''' </summary>
    Public ExpenseGroups As New List(Of ExpenseGroup), CurrentSeries As DateBoundaries, CurrentReport As ConstructionTeam

    ''' <summary>
    ''' Rebuilds the shared expense list from scratch. The list is cleared, then each loop pass
    ''' appends one group holding a single placeholder order with blank text fields, today's date,
    ''' and quantity and cost taken from BinaryResources. A fixed set of those groups then has its
    ''' order renamed from resource strings, so calling this again discards any edits made to the
    ''' list.
    ''' </summary>
    Sub SetDefaultExpenses()
        ExpenseGroups.Clear()

        ' ExpenseGroups(i) is used right after Add, so the loop start and step must keep i equal
        ' to the index of the group just appended. If they drift, the indexer reaches the wrong
        ' group or throws ArgumentOutOfRangeException.
        For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(16) Step BinaryResources.GetInt(0)
            ExpenseGroups.Add(New ExpenseGroup)
            ' Clearing first makes the freshly added order the group's only entry, which is the
            ' one the following lines address through BinaryResources.GetInt(1).
            ExpenseGroups(i).Orders.Clear()
            ExpenseGroups(i).Orders.Add(New ExpenseItem)
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).OrderNo = Nothing
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).Name = Nothing
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).Edate = Today
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).Type = Nothing
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).Quantity = BinaryResources.GetInt(1)
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).Unit = Nothing
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).Cost = BinaryResources.GetDouble(8)
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).Contact = Nothing
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).ContactCompany = Nothing
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).ContactTel = Nothing
            ExpenseGroups(i).Orders(BinaryResources.GetInt(1)).ContactEmail = Nothing

        Next

        ' Each group index used here must fall inside the loop range above, or the lookup throws.
        ' Groups not named here keep a Nothing name on their order.
        ExpenseGroups(BinaryResources.GetInt(1)).Orders(BinaryResources.GetInt(1)).Name = My.Resources.Rez1
        ExpenseGroups(BinaryResources.GetInt(0)).Orders(BinaryResources.GetInt(1)).Name = My.Resources.Rez2
        ExpenseGroups(BinaryResources.GetInt(3)).Orders(BinaryResources.GetInt(1)).Name = My.Resources.Rez3
        ExpenseGroups(BinaryResources.GetInt(2)).Orders(BinaryResources.GetInt(1)).Name = My.Resources.Rez4
        ExpenseGroups(BinaryResources.GetInt(15)).Orders(BinaryResources.GetInt(1)).Name = My.Resources.Rez5
        ExpenseGroups(BinaryResources.GetInt(16)).Orders(BinaryResources.GetInt(1)).Name = My.Resources.Rez6

    End Sub


    Public Sub Set_StageTimes(ByRef stageCount As Integer, ByRef stages As List(Of StageSettings))

    End Sub

    ''' <summary>
    ''' Lays out a chained schedule. The first stage starts today, and every later stage starts at
    ''' its predecessor's end date pulled back by its own overlap, then ends after a duration.
    ''' Durations are written into stages, but end dates are measured from the Stage_Duration held
    ''' in section.Walls(...).Stages at the same index, so that section must hold at least as many
    ''' stages as the list. Every DateAdd uses the unit obtained by casting
    ''' BinaryResources.GetInt(15) to DateInterval.
    ''' </summary>
    Public Sub Set_Default_Dates(ByRef stages As List(Of StageSettings), ByRef section As SummaryTableBuilder.DesignSection)
        ' Stage Time Schedule

        Dim I, lastStage As Integer

        ' lastStage is the loop's upper bound and is derived from the list count.
        lastStage = stages.Count - BinaryResources.GetInt(0)

        stages(BinaryResources.GetInt(1)).Stage_StartDate = Today
        stages(BinaryResources.GetInt(1)).Stage_EndDate = stages(BinaryResources.GetInt(1)).Stage_StartDate
        stages(BinaryResources.GetInt(1)).Stage_Duration = BinaryResources.GetDouble(195)
        stages(BinaryResources.GetInt(1)).Stage_EndDate = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).Stage_Duration, stages(BinaryResources.GetInt(1)).Stage_StartDate)
        stages(BinaryResources.GetInt(1)).Stage_Overlap = BinaryResources.GetDouble(8)

        ' Later stages are scheduled only when lastStage lies above the first stage's index.
        ' Otherwise only the first stage receives dates.
        If lastStage > BinaryResources.GetInt(1) Then
            For I = BinaryResources.GetInt(0) To lastStage Step BinaryResources.GetInt(0)
                ' The stage at the loop's starting index gets the same overlap value as the first
                ' stage, while every later one gets BinaryResources.GetDouble(85).
                If I = BinaryResources.GetInt(0) Then
                    stages(BinaryResources.GetInt(0)).Stage_Overlap = BinaryResources.GetDouble(8)
                Else
                    stages(I).Stage_Overlap = BinaryResources.GetDouble(85)
                End If
                stages(I).Stage_StartDate = stages(I - BinaryResources.GetInt(0)).Stage_EndDate
                ' The start is the predecessor's end moved back by the overlap (the amount is
                ' negated), so consecutive stages share Stage_Overlap units of time. Counted in
                ' that unit, an end at 20 with an overlap of 3 starts the stage at 17. This needs
                ' the predecessor's EndDate set already, which the upward loop guarantees.
                stages(I).Stage_StartDate = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), -stages(I).Stage_Overlap, stages(I - BinaryResources.GetInt(0)).Stage_EndDate)
                stages(I).Stage_Duration = BinaryResources.GetDouble(195)
                stages(I).Stage_EndDate = DateAdd(CType(BinaryResources.GetInt(15), DateInterval), section.Walls(BinaryResources.GetInt(1)).Stages(I).Stage_Duration, stages(I).Stage_StartDate)
            Next

        End If


    End Sub

    ''' <summary>
    ''' Maps monthNumber, offset by BinaryResources.GetInt(0), onto one of twelve resource strings
    ''' for cases 0 through 11. Any other value falls into Case Else and returns Nothing, so callers
    ''' must expect Nothing for out-of-range input. The ByRef argument is only read.
    ''' </summary>
    Public Function ReturnMonthLetter(ByRef monthNumber As Integer) As String

        ReturnMonthLetter = Nothing

        Select Case monthNumber - BinaryResources.GetInt(0)
            Case 0
                ReturnMonthLetter = My.Resources.Rez7
            Case 1
                ReturnMonthLetter = My.Resources.Rez8
            Case 2
                ReturnMonthLetter = My.Resources.Rez9
            Case 3
                ReturnMonthLetter = My.Resources.Rez10
            Case 4
                ReturnMonthLetter = My.Resources.Rez11
            Case 5
                ReturnMonthLetter = My.Resources.Rez12
            Case 6
                ReturnMonthLetter = My.Resources.Rez13
            Case 7
                ReturnMonthLetter = My.Resources.Rez14
            Case 8
                ReturnMonthLetter = My.Resources.Rez15
            Case 9
                ReturnMonthLetter = My.Resources.Rez16
            Case 10
                ReturnMonthLetter = My.Resources.Rez17
            Case 11
                ReturnMonthLetter = My.Resources.Rez18
            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Builds a cumulative cost timeline from every order in groups. Orders are cloned into one
    ''' flat list and sorted by Edate with a pairwise exchange sort. They are then collapsed into
    ''' points where Dates holds a date, Weights the cost booked at that point, and Values the
    ''' running total up to it. The three timeline arrays are replaced wholesale, and the caller's
    ''' orders stay untouched because only clones are moved.
    ''' </summary>
    Public Sub GenerateExpenseTracking(ByRef timeline As DateBoundaries, ByRef groups As List(Of ExpenseGroup))

        Dim lastGroup, lastItem, I, pointIndex As Integer
        Dim iEx As New ExpenseGroup
        Dim jEx, tmpEx As ExpenseItem

        lastGroup = groups.Count - BinaryResources.GetInt(0)

        iEx.Orders.Clear()

        ' iCounter holds each group's last order index for the copy loop below.
        Dim iCounter(lastGroup + BinaryResources.GetInt(0) - 1) As Integer

        Dim jcount As Integer = -1
        lastItem = BinaryResources.GetInt(1)

        For I = BinaryResources.GetInt(1) To lastGroup Step BinaryResources.GetInt(0)
            iCounter(I) = groups(I).Orders.Count - BinaryResources.GetInt(0)
            jcount += iCounter(I) + BinaryResources.GetInt(0)
            For J = BinaryResources.GetInt(1) To iCounter(I) Step BinaryResources.GetInt(0)
                ' A clone is copied in, so reordering iEx never changes the caller's orders.
                iEx.Orders.Add(groups(I).Orders(J).Clone)
            Next
            lastItem += iCounter(I) + BinaryResources.GetInt(0)
        Next
        ' lastItem is recomputed from the flattened list, overriding the sum kept in the loop, so
        ' only the list count bounds the sort and the timeline pass.
        lastItem = iEx.Orders.Count - BinaryResources.GetInt(0)

        For I = BinaryResources.GetInt(1) To lastItem - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            For J = I + BinaryResources.GetInt(0) To lastItem Step BinaryResources.GetInt(0)
                If Date.Compare(iEx.Orders(I).Edate, iEx.Orders(J).Edate) > BinaryResources.GetInt(1) Then
                    tmpEx = iEx.Orders(I).Clone
                    jEx = iEx.Orders(J).Clone
                    iEx.Orders(I) = jEx.Clone
                    iEx.Orders(J) = tmpEx.Clone
                End If
            Next
        Next

        pointIndex = BinaryResources.GetInt(1)

        ' The ReDim drops any earlier timeline content and restarts with one point seeded from the
        ' first sorted order. With no orders at all, the iEx.Orders lookup throws
        ' ArgumentOutOfRangeException.
        ReDim timeline.Dates(BinaryResources.GetInt(0) - 1)
        ReDim timeline.Weights(BinaryResources.GetInt(0) - 1)
        ReDim timeline.Values(BinaryResources.GetInt(0) - 1)

        timeline.Dates(BinaryResources.GetInt(1)) = iEx.Orders(BinaryResources.GetInt(1)).Edate
        timeline.Weights(BinaryResources.GetInt(1)) = iEx.Orders(BinaryResources.GetInt(1)).Cost
        ' The += adds to the zero the ReDim just left, so the first running total equals the first
        ' order's cost.
        timeline.Values(BinaryResources.GetInt(1)) += iEx.Orders(BinaryResources.GetInt(1)).Cost

        If lastItem >= BinaryResources.GetInt(0) Then

            For I = BinaryResources.GetInt(0) To lastItem Step BinaryResources.GetInt(0)

                ' A new point is opened whenever the order's date compares above the current
                ' point's date. Orders failing that test are folded into the current point.
                If Date.Compare(iEx.Orders(I).Edate, timeline.Dates(pointIndex)) > BinaryResources.GetInt(1) Then
                    pointIndex += BinaryResources.GetInt(0)

                    ReDim Preserve timeline.Dates(pointIndex + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve timeline.Weights(pointIndex + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve timeline.Values(pointIndex + BinaryResources.GetInt(0) - 1)
                    ' The new point starts from the previous point's running total before this
                    ' order's cost is added, which makes Values cumulative. For example, a
                    ' previous total of 150 plus an order of 30 gives 180, while Weights at the
                    ' new point holds just 30.
                    timeline.Values(pointIndex) = timeline.Values(pointIndex - BinaryResources.GetInt(0))

                End If

                ' The point's date is rewritten by each order merged into it, so it ends with the
                ' date of the last such order.
                timeline.Dates(pointIndex) = iEx.Orders(I).Edate

                timeline.Weights(pointIndex) += iEx.Orders(I).Cost

                timeline.Values(pointIndex) += iEx.Orders(I).Cost

            Next

        End If

    End Sub

    ''' <summary>
    ''' Writes one line of text at (pX, pY) on g. The line joins resource-string labels with the
    ''' stage's start date, end date and duration, each turned into text by &amp; under the current
    ''' culture.
    ''' </summary>
    Public Sub Draw_StageTime(ByRef g As Graphics, ByRef ProjectStage1 As StageSettings, ByRef pX As Integer, ByRef pY As Integer, ByRef flag_Print As CostInputs)

        Dim bigPen1 As New Pen(Color.Black)
        Dim TextFont As Font, TextBrash1 As SolidBrush

        bigPen1.Width = BinaryResources.GetFloat(0)

        TextFont = New Font(My.Resources.Rez19, BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))

        TextBrash1 = New SolidBrush(Color.Black)

        Dim SolidBrash1 As New SolidBrush(Color.Black)

        Dim myString As String

        myString = My.Resources.Rez20 & ProjectStage1.Stage_StartDate & My.Resources.Rez21 & ProjectStage1.Stage_EndDate & My.Resources.Rez22 & ProjectStage1.Stage_Duration & My.Resources.Rez23

        g.DrawString(myString, TextFont, TextBrash1, pX, pY)

    End Sub

End Module
