Partial Module WarningChecks

    ''' <summary>
    ''' Compares each tieback's geotechnical ultimate load with its structural ultimate load, stage
    ''' by stage, and logs a warning for every active stage where the geotechnical value is higher.
    ''' A single Try wraps the whole loop, so an exception on one support silently ends the check
    ''' for all later supports; warnings added before it remain.
    ''' </summary>
    Public Sub Warnings_TiebackSupportsLGEO_vs_STR(ByRef DeepExCase As SummaryTableBuilder.DesignSection, ByRef WarningsCounter As Integer, ByRef WarningsList As List(Of WarningItem), ByRef WarningsContext As List(Of WarningItem), ByRef DeepExSet As ProjectInfoHelper.ProjectInfo2)

        Try


            For j = 0 To DeepExCase.Supports2.Count - 1

                ' Only Type 0 supports with a negative WallIndexEnd are checked; supports with a
                ' WallIndexEnd of 0 or more are skipped.
                If DeepExCase.Supports2(j).Type = 0 And DeepExCase.Supports2(j).WallIndexEnd < 0 Then

                    ' The stage count comes from IsActive's upper bound, so PultGEO and PultSTR
                    ' need at least as many entries; a shorter array throws and ends the check.
                    For i = 0 To DeepExCase.Supports2(j).IsActive.GetUpperBound(0)
                        If DeepExCase.Supports2(j).IsActive(i) = True Then

                            ' Example: PultGEO 420 and PultSTR 380 at stage 2 give a warning with
                            ' value 420. Equal values give none, since the test is strict.
                            If DeepExCase.Supports2(j).PultGEO(i) > DeepExCase.Supports2(j).PultSTR(i) Then

                                ' WarningsContext entry 1088 is the template this warning is built
                                ' from, so the list must hold at least 1089 entries.
                                Dim ContextIndex = 1088
                                Dim warningValue As Double = Math.Round(DeepExCase.Supports2(j).PultGEO(i), 3)
                                ' The elevation is rounded to 3 decimals (3.14159 becomes 3.142).
                                ' The stage index i is appended straight after the closing bracket
                                ' with no separator.
                                Dim Title As String = "Tieback was designed for geotechncal allowable load (" & Math.Round(DeepExCase.Supports2(j).Elevation, 3) & ") less than structural (" & DeepExSet.Panel & ")" & i

                                WarningsContext(ContextIndex).AddFromStandardWarning(WarningsList, WarningsContext(ContextIndex), WarningsCounter, DeepExCase.Supports2(j).WallIndex, -1, j, Title, warningValue, Title)

                                ' The last item of WarningsList is taken as the warning just
                                ' added. Its ValueRec is overwritten with the unrounded PultGEO,
                                ' whereas the warning value above carries it rounded to 3
                                ' decimals.
                                WarningsList(WarningsList.Count - 1).ValueRec = DeepExCase.Supports2(j).PultGEO(i)

                            End If
                        End If

                    Next

                End If

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs extra checks for sections with ShapeType 3 only. First comes a top or bottom check on
    ''' wall 1's RES values, chosen by its wall section, then a toe elevation check for every active
    ''' stage. Nothing here catches exceptions; the caller's Try does.
    ''' </summary>
    Sub Warnings_Axisymmetric(ByRef DeepExCase As SummaryTableBuilder.DesignSection, ByRef WarningsCounter As Integer, ByRef WarningsList As List(Of WarningItem), ByRef WarningsContext As List(Of WarningItem), ByRef Project As CountryLookup.ProjectModel)

        If DeepExCase.ShapeType = 3 Then

            Dim Resultv As Double

            ' A wall section of zero or below selects the top check, and any positive section
            ' selects the bottom check instead; the two never both run.
            If DeepExCase.GetWallSection(1, Project) <= 0 Then

                Resultv = DeepExCase.Walls(1).Settings.RES.Top

                ' Example: RES.Top 0.003 is below the 0.005 limit and gives a warning with value
                ' 0.003, which shows as 0 after rounding to 2 decimals. A value of exactly 0.005
                ' gives none.
                If Resultv < 0.005 Then

                    Dim ContextIndex = 1087
                    Dim warningValue As Double = Math.Round(Resultv, 2)
                    Dim Title As String = "S.K. at top"
                    WarningsContext(ContextIndex).AddFromStandardWarning(WarningsList, WarningsContext(ContextIndex), WarningsCounter, 1, -1, -1, Title, warningValue, Title)

                    ' ValueRec of the warning just added, the last item of WarningsList, is
                    ' replaced by a text recommendation.
                    WarningsList(WarningsList.Count - 1).ValueRec = "Possibility of seismic instability"

                End If

            Else

                ' The bottom value is passed unrounded, unlike the top value, and must exceed
                ' 0.005 strictly to warn.
                Resultv = DeepExCase.Walls(1).Settings.RES.Bot
                Dim ContextIndex = 843

                If Resultv > 0.005 Then

                    Dim Title As String = "S.K. at bottom"
                    WarningsContext(ContextIndex).AddFromStandardWarning(WarningsList, WarningsContext(ContextIndex), WarningsCounter, 1, -1, -1, Title, Resultv, Title)

                    WarningsList(WarningsList.Count - 1).ValueRec = "Possibility of heaving instability"

                End If


            End If


            ' Stages are read from 1 to GetNumberOfStages inclusive, so Stages must hold index
            ' GetNumberOfStages. Inactive stages and stages without ToeCheck are skipped.
            For i = 1 To DeepExCase.GetNumberOfStages
                If DeepExCase.Walls(1).Stages(i).StageActive Then
                    If DeepExCase.Walls(1).Stages(i).ToeCheck Then

                        Resultv = DeepExCase.Walls(1).Stages(i).ToeElevation
                        Dim ContextIndex = 374


                        ' The threshold is the ValueRec of template 374 itself, and a toe
                        ' elevation below it warns. Example: ValueRec 2.0 and a toe elevation of
                        ' 1.5 give a warning with value 1.5 for stage i.
                        If WarningsContext(ContextIndex).ValueRec > Resultv Then

                            Dim Title As String = "Toe excavation at stage " & i & " ?"

                            ' Stage i is passed both as the stage and as the element index, with
                            ' wall 1 as the wall.
                            WarningsContext(ContextIndex).AddFromStandardWarning(WarningsList, WarningsContext(ContextIndex), WarningsCounter, 1, i, i, Title, Math.Round(Resultv, 2), Title)

                            WarningsList(WarningsList.Count - 1).ValueRec = "Potential instability"

                        End If

                    End If
                End If

            Next


        End If

    End Sub

    ''' <summary>
    ''' Fills TreeView2 with one root per design section and one child per item in its ExtraLayers,
    ''' each child's icon showing its state. Roots are read back by position i, so the tree is
    ''' expected to be empty on entry; existing nodes would shift every index. An exception leaves
    ''' the tree partly filled.
    ''' </summary>
    Public Sub WarningsToTreeView(ByRef WarningsList() As SummaryTableBuilder.DesignSection, ByRef TreeView2 As TreeView)

        Try

            For i = 0 To WarningsList.GetUpperBound(0)

                TreeView2.Nodes.Add("Wall's: " & WarningsList(i).Name)
                TreeView2.Nodes.Item(i).ImageIndex = 0
                TreeView2.Nodes.Item(i).SelectedImageIndex = 0
                For j = 0 To WarningsList(i).ExtraLayers.Count - 1
                    ' Children are numbered from 0 by their position in ExtraLayers. A StageNo of
                    ' 0 or more adds the stage to the label, while a negative StageNo leaves it
                    ' out.
                    Dim Title = j & ") Context: " & WarningsList(i).ExtraLayers(j).Subject

                    If WarningsList(i).ExtraLayers(j).StageNo >= 0 Then
                        Title = j & ") Context: " & WarningsList(i).ExtraLayers(j).Subject & " stage: " & WarningsList(i).ExtraLayers(j).StageNo
                    End If

                    TreeView2.Nodes(i).Nodes.Add(Title)

                    ' Icon choice: unresolved and vital gets image 1, unresolved and not vital
                    ' gets image 3, and resolved gets image 2 whatever Vital is. Roots use image
                    ' 0.
                    If WarningsList(i).ExtraLayers(j).IsResolved = False Then
                        If WarningsList(i).ExtraLayers(j).Vital = True Then
                            TreeView2.Nodes(i).Nodes(j).ImageIndex = 1
                            TreeView2.Nodes(i).Nodes(j).SelectedImageIndex = 1
                        Else
                            TreeView2.Nodes(i).Nodes(j).ImageIndex = 3
                            TreeView2.Nodes(i).Nodes(j).SelectedImageIndex = 3
                        End If

                    Else
                        TreeView2.Nodes(i).Nodes(j).ImageIndex = 2
                        TreeView2.Nodes(i).Nodes(j).SelectedImageIndex = 2
                    End If

                Next

            Next


        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Runs every post-analysis check on one design section in a fixed order, ending with the
    ''' ShapeType 3 checks. Each group sits in its own Try, so one failing check does not stop the
    ''' next, but a failure inside a group's loop skips the rest of that loop. Walls are counted
    ''' from 1; anchors and supports are counted from 0.
    ''' </summary>
    Public Sub PerformPostAnalysisWarningChecks(ByRef DeepExCase As SummaryTableBuilder.DesignSection, ByRef WarningsList As List(Of WarningItem), ByRef WarningsContext As List(Of WarningItem), ByRef WarningsCounter As Integer, ByRef Project As CountryLookup.ProjectModel)

        Dim Geotechesitve As Boolean

        ' Each wall's capacity check has its own Try, so one bad wall still leaves the other walls
        ' checked.
        For i = 1 To DeepExCase.GetNumberOfWalls
            Try
                Warnings_WallCapacity(DeepExCase.Walls(i).Settings, WarningsCounter, i, WarningsList, WarningsContext, DeepExCase.Walls(i).Stages)


            Catch ex As Exception

            End Try
        Next

        Try
            ' One Try covers all anchors, so an exception on anchor i skips its remaining checks
            ' and all later anchors.
            If DeepExCase.Anchors.Count <> 0 Then

                For i = 0 To DeepExCase.Anchors.Count - 1
                    Warnings_WallElementCapacity(DeepExCase.Anchors(i), WarningsCounter, DeepExCase.Anchors(i).WallIndex, WarningsList, WarningsContext, i)

                    Warnings_WallElementReinforcement(DeepExCase.Anchors(i), WarningsList, WarningsContext, WarningsCounter, DeepExCase.Anchors(i).WallIndex, Project.Walls, i)
                Next
            End If


        Catch ex As Exception

        End Try

        If DeepExCase.UseConventional = True Then

            For i = 1 To DeepExCase.GetNumberOfWalls

                Dim isRT As Boolean = False
                ' The classical toe checks run only when UseConventional is set and the wall both
                ' uses RT and has tie rods of GeneralType 3.
                If DeepExCase.UseRT_Wall(i) And DeepExCase.Walls(i).TieRods.GeneralType = 3 Then
                    isRT = True
                End If

                Try
                    If isRT = True Then
                        Warnings_WallToeFS_Classical(DeepExCase.Walls(i).Stages, WarningsList, WarningsContext, WarningsCounter, i)
                    End If

                Catch ex As Exception

                End Try

            Next

        End If

        Try
            Warnings_SupportResults(DeepExCase, WarningsCounter, WarningsList, WarningsContext, Project)
        Catch ex As Exception

        End Try

        Try
            ' Tieback warnings are written to DeepExCase.ExtraLayers, the per-section list
            ' WarningsToTreeView shows, not to WarningsList, and they use the section's own
            ' ProjectInfo.
            Warnings_TiebackSupportsLGEO_vs_STR(DeepExCase, WarningsCounter, DeepExCase.ExtraLayers, WarningsContext, DeepExCase.ProjectInfo)
        Catch ex As Exception

        End Try

        Try
            Warnings_GroundWaterFlow(DeepExCase, WarningsCounter, WarningsList, WarningsContext)
        Catch ex As Exception

        End Try

        Try
            ' Geotechesitve is true when the project has more than one foundation element or more
            ' than one footing, and also when reading either count throws. It picks the
            ' displacement template used further on: 70 when true, 69 when false.
            Geotechesitve = False
            Try
                If Project.FoundationElements.Count > 1 Then
                    Geotechesitve = True
                End If
                If Project.Footings.Count > 1 Then
                    Geotechesitve = True
                End If
            Catch ex As Exception
                Geotechesitve = True
            End Try


            ' One Try covers the whole loop, so a failure on one wall skips the displacement check
            ' of all later walls. The same holds for the reinforcement loop below.
            For i = 1 To DeepExCase.GetNumberOfWalls
                Warnings_WallDisplacement(DeepExCase.Walls(i).Settings, WarningsList, WarningsContext, WarningsCounter, i, Geotechesitve)
            Next

        Catch ex As Exception

        End Try


        Try

            Warnings_BasalStability(DeepExCase, WarningsCounter, WarningsList, WarningsContext)

        Catch ex As Exception

        End Try

        Try
            For i = 1 To DeepExCase.GetNumberOfWalls
                Warnings_WallReinforcement(DeepExCase.Walls(i).Settings, WarningsList, WarningsContext, WarningsCounter, i, DeepExCase.GetWallSection(i, Project))
            Next
        Catch ex As Exception

        End Try

        Try
            ' Slope stability is checked with wall 1 only.
            Warnings_SlopeStability(DeepExCase, WarningsCounter, 1, WarningsList, WarningsContext)
        Catch ex As Exception

        End Try

        Try
            Warnings_WaleBeams(DeepExCase, WarningsCounter, WarningsList, WarningsContext)
        Catch ex As Exception

        End Try

        Try
            Warnings_Axisymmetric(DeepExCase, WarningsCounter, WarningsList, WarningsContext, Project)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' For each active stage of one wall, finds the worst ratio of moment and shear to the section
    ''' values over the nodes inside an elevation range, and warns when a ratio exceeds 1. The four
    ''' tallies feed templates 0 to 3 of WarningsContext. The reported value is the force at the
    ''' worst ratio, not the largest force.
    ''' </summary>
    Public Sub Warnings_WallCapacity(ByRef BasicData As WallAnalysis.WallSolver, ByRef WarningsCounter As Integer, ByRef ii As Integer, ByRef WarningsList As List(Of WarningItem), ByRef WarningsContext As List(Of WarningItem), ByRef Stage As List(Of StageListHelpers.StageSettings))

        Dim Res1 As Double
        Dim AllowMc As Double
        Dim AllowTc As Double
        Dim AllowVc As Double
        Dim AllowVf As Double
        Dim AllowTc_Res As Double
        Dim AllowVc_Res As Double
        Dim AllowVf_Res As Double
        Dim AllowMc_Res As Double

        Try


            ' Lower bound of the checked elevations is Top minus Left. Example: Top 10 and Left 4
            ' give 6, so only an EL(j) from 6 to 10 inclusive is checked.
            Dim Cumul = BasicData.RES.Top - BasicData.RES.Left 'excav
            ' Columns of the Moment array are stages. Stage must hold at least as many items, or
            ' the outer Try ends the check for this wall.
            For j = 0 To BasicData.RES.Moment.GetUpperBound(1)

                ' Each stage restarts the ratio tallies at 1e-10, so any positive ratio replaces
                ' them and a stage without ratios stays below the threshold of 1.
                AllowMc = 0.0000000001
                AllowVf_Res = 0.0000000001
                AllowTc = 0.0000000001
                AllowVc_Res = 0.0000000001
                AllowTc_Res = 0.0000000001
                AllowMc_Res = 0.0000000001

                If Stage(j).StageActive = True Then

                    For i = 0 To BasicData.RES.Moment.GetUpperBound(0)
                        Res1 = 0.0000000001
                        If (BasicData.RES.EL(j) > BasicData.RES.Top OrElse Cumul > BasicData.RES.EL(j)) = False Then


                            Try
                                ' Moments below 1e-10, including zero, are measured against the
                                ' negative capacity and tallied as Tc; positive moments are
                                ' measured against the positive capacity and tallied as Mc. A
                                ' capacity of 1e-10 or less gives an infinite ratio, which always
                                ' exceeds 1.
                                If BasicData.RES.Moment(i, j) < 0.0000000001 Then

                                    If BasicData.RES.CapacityNegative(i, j) > 0.0000000001 Then
                                        Res1 = Math.Abs(BasicData.RES.Moment(i, j) / BasicData.RES.CapacityNegative(i, j))
                                    Else
                                        Res1 = Double.PositiveInfinity
                                    End If
                                    ' Only a larger ratio replaces the tally, and the moment
                                    ' recorded changes with it. Example: -50 against capacity 40
                                    ' gives ratio 1.25, then -60 against 80 gives 0.75. AllowTc
                                    ' stays 50, and a warning follows.
                                    If AllowTc_Res < Res1 Then
                                        AllowTc_Res = Math.Max(AllowTc_Res, Res1)
                                        AllowTc = Math.Abs(BasicData.RES.Moment(i, j))
                                    End If
                                ElseIf BasicData.RES.Moment(i, j) > 0.0000000001 Then
                                    If BasicData.RES.CapacityPositive(i, j) > 0.0000000001 Then
                                        Res1 = Math.Abs(BasicData.RES.Moment(i, j) / BasicData.RES.CapacityPositive(i, j))
                                    Else
                                        Res1 = Double.PositiveInfinity
                                    End If
                                    If AllowMc_Res < Res1 Then
                                        AllowMc_Res = Math.Max(AllowMc_Res, Res1)
                                        AllowMc = Math.Abs(BasicData.RES.Moment(i, j))
                                    End If
                                End If
                            Catch ex As Exception

                            End Try


                            Try
                                ' A positive ShearI is measured against ReserveRatioNegative and
                                ' tallied as Vc, in the same way as the moments.
                                If BasicData.RES.ShearI(i, j) > 0.0000000001 Then
                                    If BasicData.RES.ReserveRatioNegative(i, j) > 0.0000000001 Then

                                        Res1 = Math.Abs(BasicData.RES.ShearI(i, j) / BasicData.RES.ReserveRatioNegative(i, j))
                                    Else
                                        Res1 = Double.PositiveInfinity
                                    End If
                                    If AllowVc_Res < Res1 Then
                                        AllowVc_Res = Math.Max(AllowVc_Res, Res1)
                                        AllowVc = Math.Abs(BasicData.RES.ShearI(i, j))
                                    End If
                                ElseIf BasicData.RES.ShearI(i, j) > 0.0000000001 Then
                                    If BasicData.RES.ReserveRatioPositive(i, j) > 0.0000000001 Then
                                        Res1 = Math.Abs(BasicData.RES.ShearI(i, j) / BasicData.RES.ReserveRatioNegative(i, j))
                                    Else
                                        Res1 = Double.PositiveInfinity

                                    End If


                                    If AllowVf_Res < Res1 Then
                                        AllowVf_Res = Math.Max(AllowVf_Res, Res1)
                                        AllowVf = Math.Abs(BasicData.RES.ShearI(i, j))
                                    End If
                                End If

                            Catch ex As Exception

                            End Try

                            ' Res1 is reset so the ShearJ pass does not start from the ShearI
                            ' ratio.
                            Res1 = 0.0000000001
                            Try
                                If BasicData.RES.ShearJ(i, j) > 0.0000000001 Then
                                    If BasicData.RES.ReserveRatioNegative(i, j) > 0.0000000001 Then

                                        Res1 = Math.Abs(BasicData.RES.ShearJ(i, j) / BasicData.RES.ReserveRatioNegative(i, j))
                                    Else
                                        Res1 = Double.PositiveInfinity
                                    End If

                                    If AllowVc_Res < Res1 Then
                                        AllowVc_Res = Math.Max(AllowVc_Res, Res1)
                                        AllowVc = Math.Abs(BasicData.RES.ShearJ(i, j))
                                    End If

                                ElseIf BasicData.RES.ShearJ(i, j) > 0.0000000001 Then
                                    If BasicData.RES.ReserveRatioPositive(i, j) > 0.0000000001 Then

                                        Res1 = Math.Abs(BasicData.RES.ShearJ(i, j) / BasicData.RES.ReserveRatioNegative(i, j))
                                    Else
                                        Res1 = Double.PositiveInfinity

                                    End If

                                    If AllowVf_Res < Res1 Then
                                        AllowVf_Res = Math.Max(AllowVf_Res, Res1)
                                        AllowVf = Math.Abs(BasicData.RES.ShearJ(i, j))
                                    End If
                                End If


                            Catch ex As Exception

                            End Try

                        End If

                    Next


                    ' Each kind gives at most one warning per stage, from templates 0 (Mc), 1
                    ' (Tc), 2 (Vf) and 3 (Vc). Each carries the wall index ii, stage j and the
                    ' force rounded to 3 decimals.
                    If AllowMc_Res > 1 Then

                        Dim t As Integer = 0
                        WarningsContext(t).AddFromStandardWarning(WarningsList, WarningsContext(t), WarningsCounter, ii, j, j, "", Math.Round(AllowMc, 3), "")

                    End If

                    If AllowTc_Res > 1 Then

                        Dim t As Integer = 1
                        WarningsContext(t).AddFromStandardWarning(WarningsList, WarningsContext(t), WarningsCounter, ii, j, j, "", Math.Round(AllowTc, 3), "")

                    End If

                    If AllowVf_Res > 1 Then
                        Dim t As Integer = 2
                        WarningsContext(t).AddFromStandardWarning(WarningsList, WarningsContext(t), WarningsCounter, ii, j, j, "", Math.Round(AllowVf, 3), "")

                    End If

                    If AllowVc_Res > 1 Then
                        Dim t As Integer = 3

                        WarningsContext(t).AddFromStandardWarning(WarningsList, WarningsContext(t), WarningsCounter, ii, j, j, "", Math.Round(AllowVc, 3), "")
                    End If

                End If
            Next


        Catch ex As Exception

        End Try


    End Sub


End Module
