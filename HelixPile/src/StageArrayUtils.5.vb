Partial Module StageArrayUtils
    Public Const LastIndex As Integer = 3

    ' The supports of a design section copy their stage MyN1 input onto stage MyN2 each (as the
    ' program's support elements do), the list counterpart of ModMain's array routine.
    Private Sub CopyStage_Supports(ByRef SP As List(Of SoilReinforcement.Support), ByVal MyN1 As Integer, ByVal MyN2 As Integer)
        For Each s As SoilReinforcement.Support In SP
            s.CopyStage(MyN1, MyN2)
        Next
    End Sub


#Region "Include other stage when insert or deleting a stage"






    ''' <summary>
    ''' Each surcharge's Stages list loses its entry at DeleteStage only when the list reaches that
    ''' index. For example, with four entries, DeleteStage 3 removes the last one, while DeleteStage
    ''' 4 leaves the list untouched. The early return covers an empty list. WallIndex does not
    ''' affect the result.
    ''' </summary>
    Public Sub Del_Stage_Surcharges(ByRef Surcharges As List(Of SurchargeCalculations.Surcharge), ByVal DeleteStage As Integer, ByVal WallIndex As Integer)
        If Surcharges.Count = 0 Then Return

        For i = 0 To Surcharges.Count - 1
            If Surcharges(i).Stages.Count - 1 >= DeleteStage Then
                Surcharges(i).Stages.RemoveAt(DeleteStage)
            End If
        Next

    End Sub

    ''' <summary>
    ''' A new stage is inserted at index InsertStage as a duplicate of the stage already there,
    ''' which moves up one place. Every wall, support, load and other element that keeps per-stage
    ''' data is then brought into line. Per-stage input is shifted only when the insertion is below
    ''' the former top index. The elements handled after the shifting block, and the naming, run in
    ''' both cases.
    ''' </summary>
    Public Sub InsertStage(ByVal InsertStage As Integer, ByRef MyFND As SummaryTableBuilder.DesignSection, ByRef myFoundation As ProjectModel)

        ' Nstages is refreshed first, so UpperStage is the current top stage index. The later
        ' loops treat GetNumberOfStages as an inclusive upper bound.
        MyFND.Nstages = MyFND.GetNumberOfStages()
        Dim UpperStage As Integer = MyFND.Nstages
        If InsertStage = UpperStage Then
            Dim lastStage As String = MyFND.Walls(0).Stages(InsertStage).Name
        End If

        ' The count is raised before the Add… helpers run, so they receive the new top index.
        MyFND.Nstages += 1
        Dim i As Integer

        ' GetNumberOfWalls is used as an inclusive top index, so every wall, including wall 0,
        ' gets the new stage.
        For w As Integer = 0 To MyFND.GetNumberOfWalls()

            Dim StageToCopy As New StageSettings
            ' The current stage is copied into a fresh object, which is then inserted at the same
            ' index. The original moves to InsertStage + 1, so both slots start with identical
            ' settings.
            MyFND.Walls(w).Stages(InsertStage).Copy(StageToCopy, True, True, True, True)
            MyFND.Walls(w).Stages.Insert(InsertStage, StageToCopy)
        Next

        'Supports
        AddStageForSupports(MyFND.Supports2, MyFND.Nstages)

        ' All footings share one Try, so an exception in one footing skips the rest of them.
        If MyFND.FootingList.Count > 0 Then
            Try
                For i = 0 To MyFND.FootingList.Count - 1
                    MyFND.FootingList(i).InsertStage(InsertStage)
                Next
            Catch ex As Exception
                'Skip
            End Try
        End If
        'Line Load
        AddStageForLineLoads(MyFND.LineLoads, MyFND.Nstages)

        'Surcharges
        AddStageForSurcharges(MyFND.Surcharges, MyFND.Nstages)

        'Force Prescribed Displacements to all stages:
        PrescribedLoad.AddStage_PrescribedLoads(MyFND.Anchors2)

        'Now copy the properties of the other stage to the inserted stage
        If InsertStage < UpperStage Then
            ' The loop runs downward so that each slot is read before it is overwritten. For
            ' example, with UpperStage 3 and InsertStage 1, Nstages becomes 4 and the copies are
            ' 3→4, 2→3, then 1→2. Stage 1 keeps its values as the duplicate.
            For i = MyFND.Nstages To InsertStage + 1 Step -1
                'Copy Surcharges
                Try
                    If MyFND.Surcharges.Count = 0 Then Exit Try
                    CopyStage_Surcharges(MyFND.Surcharges, i - 1, i)
                    ' Surface loads are readjusted after every single-stage copy, not once after
                    ' the loop.
                    SummaryTableBuilder.AdjustSurfaceLoads(MyFND)
                Catch ex As Exception
                    'Don't do anything
                End Try

                'Copy Line Loads

                Try
                    If MyFND.LineLoads.Count > 0 Then LineLoads.LineLoad.CopyStage_LineLoads(MyFND.LineLoads, i - 1, i)
                Catch ex As Exception
                    'Don't do anything
                End Try


                'Copy Supports
                Try
                    CopyStage_Supports(MyFND.Supports2, i - 1, i)
                Catch ex As Exception
                    'Skip
                End Try

            Next

            ' These surcharges shift themselves through their own InsertStage instead of through
            ' the copy loop above.
            For Each CSR In MyFND.Surcharges2
                CSR.InsertStage(InsertStage)
            Next

            ' These are the project model's footings, which are separate from the section's
            ' FootingList handled earlier.
            Try
                For i = 0 To myFoundation.Footings.Count - 1
                    myFoundation.Footings(i).Insert_Stage(InsertStage, MyFND)
                Next
            Catch ex As Exception

            End Try

            Try
                ' The call is made on the first anchor with the whole list passed in. An empty
                ' list throws, the Catch absorbs it, and nothing happens.
                MyFND.Anchors(0).InsertStage(InsertStage, MyFND.Anchors)
            Catch ex As Exception

            End Try

            Try
                MyFND.Beams(0).InsertStage(InsertStage, False, MyFND.Beams)
            Catch ex As Exception

            End Try

            Try
                ' Only wall 0 holds the schedule. The new stage starts and ends on the start date
                ' of the stage that now follows it, with duration and overlap both set to 1.
                MyFND.Walls(0).Stages(InsertStage).Stage_StartDate = MyFND.Walls(0).Stages(InsertStage + 1).Stage_StartDate
                MyFND.Walls(0).Stages(InsertStage).Stage_EndDate = MyFND.Walls(0).Stages(InsertStage + 1).Stage_StartDate
                MyFND.Walls(0).Stages(InsertStage).Stage_Duration = 1
                MyFND.Walls(0).Stages(InsertStage).Stage_Overlap = 1
            Catch ex As Exception
            End Try


            Try
                ConstructionTeamXml.Insert_StageForCrews(ConstructionTeamXml.CurrentReport, InsertStage)
            Catch ex As Exception

            End Try

            Try
                For j = 0 To myFoundation.FoundationElements.Count - 1
                    myFoundation.FoundationElements(j).InsertStage(InsertStage, MyFND, myFoundation)
                Next
            Catch ex As Exception

            End Try
            Try
                For w = 0 To MyFND.Anchors2.Count - 1
                    ' The same top-down shift as in the loop above is applied to each prescribed
                    ' load's IsActive flags. The new stage starts with the flag of the stage it
                    ' duplicates.
                    If InsertStage >= MyFND.GetNumberOfStages Then Exit For
                    For i = MyFND.GetNumberOfStages To InsertStage + 1 Step -1
                        MyFND.Anchors2(w).IsActive(i) = MyFND.Anchors2(w).IsActive(i - 1)
                    Next i
                Next
            Catch ex As Exception

            End Try

            Try
                For i = 0 To MyFND.MomentLoads.Count - 1
                    MyFND.MomentLoads(i).InsertStage(InsertStage)
                Next
            Catch ex As Exception

            End Try
            Try
                For i = 0 To MyFND.SoilChanges.Count - 1
                    ' A soil change that activates at or after the inserted index is pushed up one
                    ' stage, so it still refers to the same physical stage. For example, with
                    ' InsertStage 2, nACT 2 becomes 3 while nACT 1 stays. nFIN is raised in every
                    ' case.
                    If MyFND.SoilChanges(i).nACT >= InsertStage Then MyFND.SoilChanges(i).nACT += 1
                    MyFND.SoilChanges(i).nFIN += 1
                Next
            Catch ex As Exception

            End Try

        End If

        ' Trains, soil zones, stone columns and distributed loads are updated whether or not the
        ' insertion was at the top index.
        TrackConfiguration.InsertStageForList(MyFND.Trains, InsertStage)

        SoilModel.SoilZone.InsertStage(InsertStage, MyFND.SoilZones)

        StoneColumnCalculator.StoneColumn.InsertStage(InsertStage, MyFND.StoneColumns)

        For Each vb In MyFND.DistributedLoads
            vb.InsertStage(InsertStage)
        Next

        'Put a default name:
        MyFND.Walls(0).Stages(InsertStage).Name = "Initial Stage  " & InsertStage
        ' When the new stage was added at the former top index, the stage pushed above it gets a
        ' final-stage name. For example, with UpperStage 3, the copy at 3 is named "Initial Stage
        ' 3", and index 4 is named "Final Stage  4" if GetNumberOfStages reports 4.
        If InsertStage = UpperStage Then
            Dim NewStage As Integer = MyFND.GetNumberOfStages
            Dim lastStageName As String = "Final Stage  " & NewStage
            MyFND.Walls(0).Stages(NewStage).Name = lastStageName
        End If

        'Assign stage name for each wall
        If MyFND.GetNumberOfWalls > 0 Then
            ' Walls after the first take the stage name from wall 0, so all walls show one name
            ' per stage.
            For w = 1 To MyFND.GetNumberOfWalls()
                MyFND.Walls(w).Stages(InsertStage).Name = MyFND.Walls(0).Stages(InsertStage).Name
            Next
        End If

        StageSetting.InsertStage(InsertStage, MyFND.Anchorages)


        ' Soil nails and nails are checked for Nothing before looping. An absent list is skipped,
        ' not created.
        If Not MyFND.SoilNails Is Nothing Then
            For Each TC In MyFND.SoilNails
                TC.InsertStage(InsertStage)
            Next
        End If

        If Not MyFND.Nails Is Nothing Then
            For Each Tie In MyFND.Nails
                Tie.InsertStage(InsertStage)
            Next
        End If

    End Sub


    ''' <summary>
    ''' The target's left and right arrays are resized to the source's bounds and then filled point
    ''' by point. A null pressure profile on the source is first replaced by an empty one, so Clone
    ''' can always be called. As a result, the source stage can be modified by this copy.
    ''' </summary>
    Public Sub CopyStage_Surface(ByRef Surface As List(Of StageSettings), ByVal StageFrom As Integer, ByVal StageTo As Integer)
        Dim ic, LeftCount, RightCount, i As Integer
        LeftCount = Surface(StageFrom).LeftSurface.GetUpperBound(0)
        RightCount = Surface(StageFrom).RightSurface.GetUpperBound(0)
        ReDim Preserve Surface(StageTo).LeftSurface(LeftCount)
        ReDim Preserve Surface(StageTo).RightSurface(RightCount)
        For ic = 0 To LeftCount
            Surface(StageTo).LeftSurface(ic) = Surface(StageFrom).LeftSurface(ic)
        Next
        For i = 0 To RightCount
            Surface(StageTo).RightSurface(i) = Surface(StageFrom).RightSurface(i)
        Next
        Surface(StageTo).PressureRecord = New PressureProfile
        If Surface(StageFrom).PressureRecord Is Nothing Then Surface(StageFrom).PressureRecord = New PressureProfile
        Surface(StageTo).PressureRecord = Surface(StageFrom).PressureRecord.Clone
        Surface(StageTo).UPRESSL = New PressureProfile
        If Surface(StageFrom).UPRESSL Is Nothing Then Surface(StageFrom).UPRESSL = New PressureProfile
        Surface(StageTo).UPRESSL = Surface(StageFrom).UPRESSL.Clone
        Surface(StageTo).LowerPressure = New PressureProfile
        If Surface(StageFrom).LowerPressure Is Nothing Then Surface(StageFrom).LowerPressure = New PressureProfile
        Surface(StageTo).LowerPressure = Surface(StageFrom).LowerPressure.Clone
        Surface(StageFrom).Copy_Methods(Surface(StageTo), False, True, False, False, False)
    End Sub


    ''' <summary>
    ''' An empty source, whose upper bound is -1, leaves the target as it was. Otherwise the target
    ''' is grown or shrunk to the source's length; ReDim Preserve also allocates it if it is
    ''' Nothing. Only X and Y are copied.
    ''' </summary>
    Public Sub Copy_Surface(ByRef SurfaceFrom() As GraphDrawing2.DataPoint, ByRef SurfaceTo() As GraphDrawing2.DataPoint)
        Dim i, NumPoints As Integer
        NumPoints = SurfaceFrom.GetUpperBound(0)
        If NumPoints < 0 Then Exit Sub
        ReDim Preserve SurfaceTo(NumPoints)
        For i = 0 To NumPoints
            SurfaceTo(i).X = SurfaceFrom(i).X
            SurfaceTo(i).Y = SurfaceFrom(i).Y
        Next
    End Sub

    ''' <summary>
    ''' Each surcharge copies its own StageFrom data onto StageTo, in list order.
    ''' </summary>
    Public Sub CopyStage_Surcharges(ByRef SurchargeList As List(Of SurchargeCalculations.Surcharge), ByVal StageFrom As Integer, ByVal StageTo As Integer)
        For i = 0 To SurchargeList.Count - 1
            SurchargeList(i).CopyStage(StageFrom, StageTo)
        Next
    End Sub

    ''' <summary>
    ''' The input of StageTo is overwritten with that of StageFrom across walls, supports, loads,
    ''' footings, crews and activation flags. Pasting a stage onto itself returns at once.
    ''' </summary>
    Public Sub PasteStage(ByVal StageFrom As Integer, ByVal StageTo As Integer, ByRef MyFND As SummaryTableBuilder.DesignSection, ByRef myFoundation As ProjectModel)
        Dim w, i As Integer
        If StageFrom = StageTo Then Exit Sub
        Try
            ' A failure while copying a wall jumps to the outer Catch and skips every item copy
            ' inside the outer Try. The soil nails, anchors and beams below the outer Try are
            ' still processed.
            For w = 0 To MyFND.GetNumberOfWalls
                ' The fourth flag is False here, while InsertStage passes True.
                MyFND.Walls(w).Stages(StageFrom).Copy(MyFND.Walls(w).Stages(StageTo), True, True, True, False)
            Next
            Try
                Dim n As Integer = MyFND.Supports2.Count - 1
                CopyStage_Supports(MyFND.Supports2, StageFrom, StageTo)
            Catch ex As Exception
                'Skip
            End Try
            Try
                For Each CSR In MyFND.Surcharges2
                    CSR.CopyStage(StageFrom, StageTo)
                Next
            Catch ex As Exception
            End Try
            Try
                If MyFND.Surcharges.Count > 0 Then
                    CopyStage_Surcharges(MyFND.Surcharges, StageFrom, StageTo)
                    SummaryTableBuilder.AdjustSurfaceLoads(MyFND)
                End If
            Catch ex As Exception
            End Try
            Try
                If MyFND.LineLoads.Count > 0 Then LineLoads.LineLoad.CopyStage_LineLoads(MyFND.LineLoads, StageFrom, StageTo)
            Catch ex As Exception
            End Try

            Try
                For i = 0 To myFoundation.Footings.Count - 1
                    myFoundation.Footings(i).CopyStage(StageFrom, StageTo, MyFND)
                Next
            Catch ex As Exception

            End Try

            Try
                ConstructionTeamXml.Copy_StageForCrews(ConstructionTeamXml.CurrentReport, StageFrom, StageTo)
            Catch ex As Exception
            End Try

            Try
                For i = 0 To MyFND.MomentLoads.Count - 1
                    MyFND.MomentLoads(i).IsActive(StageTo) = MyFND.MomentLoads(i).IsActive(StageFrom)
                Next
            Catch ex As Exception
            End Try
            'Prescribed loads
            Try
                For w = 0 To MyFND.Anchors2.Count - 1
                    MyFND.Anchors2(w).IsActive(StageTo) = MyFND.Anchors2(w).IsActive(StageFrom)
                Next
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        If MyFND.SoilNails.Count > 0 Then
            Try
                For i = 0 To MyFND.SoilNails.Count - 1
                    MyFND.SoilNails(i).CopyStageInput(StageFrom, StageTo)
                Next

            Catch ex As Exception

            End Try

        End If
        ' An Integer used as a condition is True when it is nonzero, so these blocks run only for
        ' non-empty lists.
        If MyFND.Anchors.Count Then
            Try
                For i = 0 To MyFND.Anchors.Count - 1
                    MyFND.Anchors(i).IsActive(StageTo) = MyFND.Anchors(i).IsActive(StageFrom)
                Next

            Catch ex As Exception

            End Try
        End If

        If MyFND.Beams.Count Then
            Try
                For i = 0 To MyFND.Beams.Count - 1
                    MyFND.Beams(i).IsActive(StageTo) = MyFND.Beams(i).IsActive(StageFrom)
                Next

            Catch ex As Exception

            End Try
        End If

    End Sub


    ''' <summary>
    ''' Rechecks the stages after the surface of one wall's stage was changed. Neighbouring walls
    ''' share their surfaces, so the stages of every wall are rechecked, then the supports, loads,
    ''' footings and ground water that rest on them.
    ''' </summary>
    Public Sub Recheck_StagesAndItems(ByRef MyFND As SummaryTableBuilder.DesignSection, ByVal WallIndex As Integer, ByRef myFoundation As ProjectModel)
        ' WallIndex is not used. The section's own ProjectInfo is passed on as the job site, and
        ' the whole section is rechecked.
        Recheck_Stages(MyFND.ProjectInfo, MyFND, myFoundation)
    End Sub
    ''' <summary>
    ''' Stages are rechecked in a fixed order. Stage coordinates come first, then wall surface
    ''' points, then RT walls, supports, surcharges, line loads, footings, ground water and
    ''' prescribed-load positions. The embankment points come last, because each later step reads
    ''' surfaces that the earlier steps produced.
    ''' </summary>
    Public Sub Recheck_Stages(ByRef JobSite As ProjectInfoHelper.ProjectInfo2, ByRef MyFND As SummaryTableBuilder.DesignSection, ByRef myFoundation As ProjectModel)
        Dim i As Integer


        Dim nwalls As Integer = MyFND.GetNumberOfWalls


        MyFND.AdjustStagesForNoWalls()

        UnitConversions.Recheck_StageCoord(MyFND.Stages, JobSite, MyFND)

        ' With a toe berm, the stage surfaces are not adjusted at all. Only the support and load
        ' rechecks below run.
        If Not MyFND.HasToeBerm Then
            If nwalls > 0 Then
                i = 0
                Recheck_StageCoord(MyFND.Walls(0).Stages, MyFND.Walls, JobSite, MyFND, CountryLookup.Project3D)
                i = nwalls
                ' The last wall is processed first and has no right neighbour (Nothing). Its
                ' surfaces are then passed with those of the wall to its left to
                ' CopyStageSurfaceLeftSideToRight.
                SummaryTableBuilder.Recheck_StagePoints_OneWall(MyFND.Walls(i).Stages, MyFND.Walls(i).MyWall, MyFND.Walls(i - 1).MyWall, Nothing, myFoundation.Walls, MyFND.Walls(i).TieRods)
                CopyStageSurfaceLeftSideToRight(MyFND.Walls(i).Stages, MyFND.Walls(i - 1).Stages)
                '
                For f = 0 To MyFND.GetNumberOfStages
                    MyFND.Walls(i).Stages(f).RightSurface(MyFND.Walls(i).Stages(f).RightSurface.GetUpperBound(0)).X = JobSite.Right
                Next
                ' Interior walls are handled from right to left. Each one gets both neighbours, so
                ' its right neighbour has already been rechecked when it is processed.
                For i = nwalls - 1 To 1 Step -1
                    SummaryTableBuilder.Recheck_StagePoints_OneWall(MyFND.Walls(i).Stages, MyFND.Walls(i).MyWall, MyFND.Walls(i - 1).MyWall, MyFND.MyWall(i + 1), myFoundation.Walls, MyFND.Walls(i).TieRods)
                    CopyStageSurfaceLeftSideToRight(MyFND.Walls(i).Stages, MyFND.Walls(i - 1).Stages)
                Next
                i = 0
                ' Wall 0 comes last, with no left neighbour. Its surfaces are passed together with
                ' wall 1's to CopyStageSurfaceRightSideToLeft.
                SummaryTableBuilder.Recheck_StagePoints_OneWall(MyFND.Walls(i).Stages, MyFND.Walls(i).MyWall, Nothing, MyFND.MyWall(i + 1), myFoundation.Walls, MyFND.Walls(i).TieRods)
                CopyStageSurfaceRightSideToLeft(MyFND.Walls(i).Stages, MyFND.Walls(i + 1).Stages)
            Else
                ' Single wall: the margin trim and point recheck are done without neighbours.
                i = 0
                Recheck_StageCoord(MyFND.Walls(i).Stages, MyFND.Walls, JobSite, MyFND, CountryLookup.Project3D)
                SummaryTableBuilder.Recheck_StagePoints_OneWall(MyFND.Walls(i).Stages, MyFND.Walls(i).MyWall, Nothing, Nothing, myFoundation.Walls, MyFND.Walls(i).TieRods)

            End If
            ' An RT wall is rechecked with its tie rods. When a right wall is used, wall 0's right
            ' surface is then copied into wall 1's left surface for every stage.
            If MyFND.Walls(0).MyWall.UseRT_Wall Then
                WallStressCalculator.Recheck_StagePoints_RT_Wall(MyFND.Walls(0).Stages, MyFND.Walls(0).TieRods, MyFND.Walls(0).MyWall)
                If MyFND.UseRightWall Then
                    For j = 0 To MyFND.GetNumberOfStages()
                        Copy_Surface(MyFND.Walls(0).Stages(j).RightSurface, MyFND.Walls(1).Stages(j).LeftSurface)
                    Next
                End If
            End If

            If MyFND.GetNumberOfWalls > 0 Then
                For i = 1 To MyFND.GetNumberOfWalls()
                    ' For each later RT wall, its left surface is copied into the right surface of
                    ' the wall before it, for every stage.
                    If MyFND.Walls(i).MyWall.UseRT_Wall Then
                        WallStressCalculator.Recheck_StagePoints_RT_Wall(MyFND.Walls(i).Stages, MyFND.Walls(i).TieRods, MyFND.Walls(i).MyWall)
                        For j = 0 To MyFND.GetNumberOfStages()
                            Copy_Surface(MyFND.Walls(i).Stages(j).LeftSurface, MyFND.Walls(i - 1).Stages(j).RightSurface)
                        Next
                        If i < MyFND.GetNumberOfWalls Then


                            For j = 0 To MyFND.GetNumberOfStages()
                                Copy_Surface(MyFND.Walls(i - 1).Stages(j).RightSurface, MyFND.Walls(i).Stages(j).LeftSurface)
                            Next
                        End If
                    End If
                Next
            End If
        End If


        'Adjust Soil Anchor
        Try
            ' The supports are re-measured against wall 0's stages, after the surfaces are final.
            Recheck_SupportLengths(MyFND.Supports2, MyFND.Walls(0).Stages, MyFND.ProjectInfo, MyFND, CountryLookup.Project3D)
        Catch ex As Exception

        End Try


        'Sur-Charges
        Try
            ' Surcharge positions are rechecked against stage 0 of wall 0 only.
            Recheck_SurchargeXY(MyFND.Surcharges, JobSite, MyFND.Walls(0).Stages(0), MyFND, CountryLookup.Project3D)
        Catch ex As Exception
            'Skip
        End Try


        Try
            If MyFND.Surcharges.Count = 0 Then Exit Try
            For i = 0 To MyFND.Surcharges.Count - 1
                ' Only surface surcharges are readjusted to the new ground. The removal step that
                ' follows runs after all of them are adjusted.
                If MyFND.Surcharges(i).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceSurcharge(MyFND.Surcharges(i), MyFND.Walls, MyFND)
                End If
            Next
        Catch ex As Exception
            'skip
        End Try

        Try
            SummaryTableBuilder.Remove_BAD_SurfaceSurcharges(MyFND.Surcharges, MyFND)
        Catch ex As Exception
            'skip
        End Try

        'Line loads/External Forces
        Try
            If MyFND.LineLoads.Count = 0 Then Exit Try
            Dim n As Integer = MyFND.LineLoads.Count - 1
            Recheck_LineLoadXY(MyFND.LineLoads, JobSite, MyFND.Walls(0).Stages(0), MyFND)
        Catch ex As Exception
            'skip
        End Try
        Try
            If MyFND.LineLoads.Count = 0 Then Exit Try
            For i = 0 To MyFND.LineLoads.Count - 1
                ' Only surface line loads are readjusted, after their coordinates have been
                ' rechecked above.
                If MyFND.LineLoads(i).IsSurface Then
                    SummaryTableBuilder.AdjustSurfaceLineLoad(MyFND.LineLoads(i), MyFND, myFoundation)
                End If
            Next

        Catch ex As Exception
            'skip
        End Try
        'Footings
        If Not myFoundation.Footings Is Nothing Then
            Try
                For i = 0 To myFoundation.Footings.Count - 1
                    ' Each footing's level is readjusted to the new surfaces. One failure skips
                    ' the remaining footings.
                    myFoundation.Footings(i).AdjustFootingLevel(MyFND)
                Next
            Catch ex As Exception
                'skip
            End Try
        End If

        'Ground water

        FlowBoundaryHelpers.Set_GroundWaterEL(MyFND.Walls(0).GroundWater, 0, MyFND.GetNumberOfStages, MyFND, 0)
        ' Walls are processed left to right. Each stage without its own centre level takes the
        ' previous wall's value for that stage, and that wall has already been updated in this
        ' loop.
        If MyFND.GetNumberOfWalls() > 0 Then
            For i = 1 To MyFND.GetNumberOfWalls()
                For j = 0 To MyFND.GetNumberOfStages()
                    If Not MyFND.Walls(i).Stages(j).UseDifferentCenterWaterEL Then
                        MyFND.Water(i, j).Z = MyFND.Water(i - 1, j).PrimaryValue
                    End If
                Next
            Next
        End If

        Try
            If MyFND.Anchors2.Count = 0 Then Exit Try
            For i = 0 To MyFND.Anchors2.Count - 1
                Dim ns As Integer = MyFND.Anchors2(i).WallIndex
                ' Each prescribed load is placed at its own wall's X plus one eleventh of that
                ' wall's width. For example, X 10 and width 2.2 give 10.2.
                MyFND.Anchors2(i).XPos = MyFND.Walls(ns).MyWall.X + MyFND.Walls(ns).MyWall.WallWidth() / 11
            Next
        Catch ex As Exception
            'skip
        End Try
        ' Embankment base points are recomputed last, for every stage and every train.
        TrackConfiguration.SetEmbankmentBasePTSallStagesAllTrains(MyFND, myFoundation)
    End Sub


#End Region

End Module
