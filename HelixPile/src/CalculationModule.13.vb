Partial Module CalculationModule
    Partial Public Class CommandHandler


        ''' <summary>
        ''' Replaces the beam section of the chosen wall, or of all walls when WhatWall is negative,
        ''' using the last entry of FormData.Names as the section name. Names must therefore be
        ''' non-empty. NumDSinMainFm indexes DesignSections directly here, without resolving a
        ''' parent.
        ''' </summary>
        Sub ChangeWallBeam(ByRef NumDSinMainFm As Integer, ByRef WhatWall As Integer, ByRef SharedMainFile As CountryLookup.ProjectModel, ByRef FormData As VoiceCommands.ReasonData)
            Dim StartIndex As Integer
            Dim EndIndex As Integer

            Dim NumberOfWalls = SharedMainFile.DesignSections(NumDSinMainFm).GetNumberOfWalls


            If WhatWall < 0 Then
                StartIndex = 0
                EndIndex = NumberOfWalls
            Else
                StartIndex = WhatWall
                EndIndex = WhatWall
                If WhatWall > NumberOfWalls Then Exit Sub
            End If


            For W = StartIndex To EndIndex
                Dim CurrWallIndx = SharedMainFile.DesignSections(NumDSinMainFm).Walls(Math.Max(W, 0)).MyWall.MyWallIndex
                Dim ws = WallTypeCatalog.WallTypeClasses(SharedMainFile.Walls(CurrWallIndx).WallTypeClassIndex)

                ' Walls whose type class has no cover are left unchanged.
                If ws.HasCover Then
                    Dim flag = False
                    Dim SecName = FormData.Names(FormData.Names.Count - 1)
                    ' For the pile type that matches this resource value, the pipe-section path is
                    ' taken and always counts as success. Other types succeed only when the
                    ' database lookup finds the name.
                    If ws.PileType = BinaryResources.GetInt(3) Then
                        SteelBeamXml.PipeSectionEnter(SecName, ws.FillWithConcrete, SharedMainFile.Walls(CurrWallIndx).Beam, SharedMainFile.GeneralInfo)
                        flag = True
                    Else
                        flag = SteelBeamXml.GetSteelBeamFromDataBaseNew(SecName, SharedMainFile.Walls(CurrWallIndx).Beam, UnitConversions.IsDesignMode, SharedMainFile.GeneralInfo.UnitSystem, True)
                    End If

                    If flag Then
                        'Change Bitmaps for the Affected Design Sections
                        For Each DS In SharedMainFile.DesignSections
                            ' Design sections that share the changed project wall are rechecked so
                            ' they pick up the new beam.
                            If DS.ListOfWallSections.Contains(CurrWallIndx) Then
                                DS.RecheckSurfacesAndItems(SharedMainFile)
                            End If
                        Next
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Sets the excavation width from the absolute value of the first number in the command. A
        ''' single wall moves one model boundary; a section whose last wall index is 1 moves the
        ''' second wall instead. Sections with more walls are left unchanged. A width equal to the
        ''' resource sentinel exits early.
        ''' </summary>
        Sub ChangeExcavationWidth(ByRef NumDSinMainFm As Integer, ByRef WhatWall As Integer, ByRef SharedMainFile As CountryLookup.ProjectModel, ByRef FormData As VoiceCommands.ReasonData)

            If FormData.NumericValues Is Nothing Then Exit Sub
            If FormData.NumericValues.Count = 0 Then Exit Sub
            Dim ExWidthNew = Math.Abs(FormData.NumericValues(0))
            If ExWidthNew = BinaryResources.GetDouble(8) Then Exit Sub

            Dim MyDSParent = MOD_DesignSection.GetMyDSparent(SharedMainFile.DesignSections, NumDSinMainFm)
            Dim CurDS As SummaryTableBuilder.DesignSection = SharedMainFile.DesignSections(MyDSParent)
            Dim LastWallIndex = CurDS.GetNumberOfWalls
            Dim LastStageIndex = CurDS.GetNumberOfStages
            If LastWallIndex = 0 Then
                Dim WallStageLeftEL = CurDS.Walls(0).Stages(LastStageIndex).GetSurfaceELleft
                Dim WallStageRightEL = CurDS.Walls(0).Stages(LastStageIndex).GetSurfaceELright
                Dim ExcavationFlag = -1

                ' The excavated side is judged from the last stage: a right surface higher than
                ' the left means excavation on the right. Equal elevations fall to the left case.
                If WallStageRightEL > WallStageLeftEL Then
                    ExcavationFlag = 1
                End If
                If ExcavationFlag = -1 Then
                    ' Example: a wall at x = 0 and a width of 12 put the left boundary at -12.
                    ' Geometry is kept equal to ProjectInfo.
                    CurDS.ProjectInfo.Left = CurDS.Walls(0).MyWall.X - ExWidthNew
                    CurDS.Geometry.Left = CurDS.ProjectInfo.Left
                ElseIf ExcavationFlag = 1 Then
                    ' On the right, the width is measured from the first right-surface point of
                    ' the last stage, not from the wall.
                    CurDS.ProjectInfo.Right = CurDS.Walls(0).Stages(LastStageIndex).RightSurface(0).X + ExWidthNew
                    CurDS.Geometry.Right = CurDS.ProjectInfo.Right
                End If

                ' Stages are rechecked against the new bounds before the global coordinates are
                ' reset.
                StageArrayUtils.Recheck_Stages(CurDS.ProjectInfo, CurDS, SharedMainFile)
                CurDS.ResetGlobalXY()
                Exit Sub

            End If
            If LastWallIndex <> 1 Then Exit Sub

            Dim WLoop As Integer = 1
            Dim WLoop2 As Integer
            Dim OldWallTop = CurDS.Walls(WLoop).MyWall.X
            ' In the two-wall case, the width becomes the second wall's X. Its old X is passed on
            ' so that attached items can be shifted by the move.
            CurDS.Walls(WLoop).MyWall.X = ExWidthNew
            CurDS.ExamineWallItems(CurDS.Walls(WLoop).MyWall, WLoop, OldWallTop, False, True, SharedMainFile, NumDSinMainFm)

            If WLoop > 0 Then
                WLoop2 = WLoop - 1
                CurDS.MyWallIndex(WLoop2)
                ' The first wall is then re-examined at its unchanged position so that items
                ' shared between the walls are refreshed.
                CurDS.ExamineWallItems(CurDS.MyWall(WLoop2), WLoop2, CurDS.MyWall(WLoop2).X, False, True, SharedMainFile, NumDSinMainFm)
            End If

            'Change Excavation Length 
            StageArrayUtils.Recheck_Stages(CurDS.ProjectInfo, CurDS, SharedMainFile)
            ' The stage recheck runs before the item recheck for the moved wall.
            StageArrayUtils.Recheck_StagesAndItems(CurDS, WLoop, SharedMainFile)

        End Sub

        ''' <summary>
        ''' Sets the length of the chosen wall, or of all walls when WhatWall is negative, to the
        ''' absolute value of the first number. In a one-wall section, only wall 0 is changed, and
        ''' any positive WhatWall exits at the bound check first.
        ''' </summary>
        Sub ChangeWallLength(ByRef NumDSinMainFm As Integer, ByRef WhatWall As Integer, ByRef SharedMainFile As CountryLookup.ProjectModel, ByRef FormData As VoiceCommands.ReasonData)

            If FormData.NumericValues Is Nothing Then Exit Sub
            If FormData.NumericValues.Count = 0 Then Exit Sub
            Dim WLNew = Math.Abs(FormData.NumericValues(0))

            If WLNew = BinaryResources.GetDouble(8) Then Exit Sub

            Dim MyDSparent = MOD_DesignSection.GetMyDSparent(SharedMainFile.DesignSections, NumDSinMainFm)
            Dim CurDS As SummaryTableBuilder.DesignSection = SharedMainFile.DesignSections(MyDSparent)
            Dim NumberOfWalls = CurDS.GetNumberOfWalls


            If WhatWall > NumberOfWalls Then
                Exit Sub
            End If
            Dim NumberOfStages = CurDS.GetNumberOfStages

            If NumberOfWalls = 0 Then
                CurDS.Walls(0).MyWall.L = WLNew
                Exit Sub
            Else
                If WhatWall < 0 Then
                    For To_i = 0 To NumberOfWalls
                        CurDS.Walls(To_i).MyWall.L = WLNew
                    Next
                Else
                    CurDS.Walls(WhatWall).MyWall.L = WLNew
                End If
            End If

        End Sub
        ''' <summary>
        ''' Sets the spacing of a single project wall. A negative WhatWall is clamped to 0, so it
        ''' selects the first wall rather than all walls. At least one numeric value is required.
        ''' The entered spacing is raised to a resource minimum before being applied.
        ''' </summary>
        Sub ChangeWallSpacing(ByRef NumDSinMainFm As Integer, ByRef WhatWall As Integer, ByRef SharedMainFile As CountryLookup.ProjectModel, ByRef FormData As VoiceCommands.ReasonData)

            Dim MyDSParent = MOD_DesignSection.GetMyDSparent(SharedMainFile.DesignSections, NumDSinMainFm)
            Dim CurDS As SummaryTableBuilder.DesignSection = SharedMainFile.DesignSections(MyDSParent)
            Dim WLoop = Math.Max(WhatWall, 0)
            If WLoop <= CurDS.GetNumberOfWalls Then
                Dim CurWLocIndx = CurDS.MyWallIndex(WLoop)
                Dim CurWall = SharedMainFile.Walls(CurWLocIndx)
                CurWall.S = Math.Max(FormData.NumericValues(0), BinaryResources.GetDouble(241))

                Select Case CurWall.WallType
                    ' For type 0 the active, passive and water spacings may stay smaller than S
                    ' but are capped at it. Example: S = 2 turns Sact 2.5 into 2 and leaves Spass
                    ' 1.5.
                    Case 0
                        CurWall.Sact = Math.Min(CurWall.Sact, CurWall.S)
                        CurWall.Spass = Math.Min(CurWall.Spass, CurWall.S)
                        CurWall.Swater = Math.Min(CurWall.Swater, CurWall.S)
                    Case 1, BinaryResources.GetInt(21), BinaryResources.GetInt(21) + 1
                        ' Type 1 and the two resource-defined types ignore the entered value and
                        ' force all four spacings to a fixed resource value.
                        CurWall.S = BinaryResources.GetDouble(9)
                        CurWall.Sact = BinaryResources.GetDouble(9)
                        CurWall.Spass = BinaryResources.GetDouble(9)
                        CurWall.Swater = BinaryResources.GetDouble(9)

                    Case Else
                        CurWall.Sact = CurWall.S
                        CurWall.Spass = CurWall.S
                        CurWall.Swater = CurWall.S
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Changes rebar diameter and/or bar count on the chosen walls, or all walls when WhatWall
        ''' is negative. Walls whose type class has no reinforcement are skipped. NumDSinMainFm
        ''' indexes DesignSections directly.
        ''' </summary>
        Sub ChangeWallReinforcement(ByRef NumDSinMainFm As Integer, ByRef WhatWall As Integer, ByRef SharedMainFile As CountryLookup.ProjectModel, ByRef FormData As VoiceCommands.ReasonData)

            Dim StartIndex As Integer
            Dim EndIndex As Integer

            Dim NumberOfWalls = SharedMainFile.DesignSections(NumDSinMainFm).GetNumberOfWalls


            If WhatWall < 0 Then
                StartIndex = 0
                EndIndex = NumberOfWalls
            Else
                StartIndex = WhatWall
                EndIndex = WhatWall
                If WhatWall > NumberOfWalls Then Exit Sub
            End If


            For W = StartIndex To EndIndex
                Dim CurrWallIndx = SharedMainFile.DesignSections(NumDSinMainFm).Walls(Math.Max(W, 0)).MyWall.MyWallIndex

                'Recheck wall type
                If Not WallTypeCatalog.WallTypeClasses(SharedMainFile.Walls(CurrWallIndx).WallTypeClassIndex).UseReinforcement Then Continue For

                Dim CurrWall = SharedMainFile.Walls(CurrWallIndx)
                Dim ChangeTop = True
                Dim ChangeBottom As Boolean


                ' The type of the first diaphragm decides which face is changed. The two
                ' resource-defined types change the top only. Any other type changes the bottom
                ' unless an order number switches it; the later check wins when both order numbers
                ' are present.
                Select Case CurrWall.Diaphragm(0).Type

                    Case BinaryResources.GetInt(15), BinaryResources.GetInt(18)
                        ChangeBottom = False
                    Case Else
                        ChangeTop = False
                        ChangeBottom = True

                        If FormData.OrderNumbers.Contains(BinaryResources.GetInt(3335)) Then
                            ChangeTop = False
                            ChangeBottom = True
                        End If

                        If FormData.OrderNumbers.Contains(BinaryResources.GetInt(3344)) Then
                            ChangeTop = True
                            ChangeBottom = False
                        End If
                End Select


                ' Rebar names are read from the entries after the last empty string in Names. With
                ' no empty entry this gives -1, so reading starts at index 0. Example: Names =
                ' {"a", "", "b"} reads the diameter from "b". The index restarts for each wall, so
                ' every wall reads the same names.
                Dim ReinfIndx = FormData.Names.LastIndexOf("")
                For Each FieldIndx In FormData.OrderNumbers
                    Try
                        Select Case FieldIndx
                            Case BinaryResources.GetInt(3343) 'User selects Rebar Diameter
                                ReinfIndx = ReinfIndx + 1
                                Dim NewBarDia = SlabDesign.RebarFrom(CountryLookup.Rebars(), FormData.Names(ReinfIndx))


                                ' The new diameter is applied only above the resource threshold,
                                ' and then to every top or bottom entry of every diaphragm of the
                                ' wall.
                                If NewBarDia.Diameter > BinaryResources.GetDouble(8) Then
                                    'Change the Rebar Diameter for all rebars 

                                    If ChangeTop Then
                                        For Each di In CurrWall.Diaphragm
                                            For k1 = 0 To di.RStop.GetUpperBound(0)
                                                di.RStop(k1).Bar = NewBarDia
                                            Next
                                        Next
                                    End If

                                    If ChangeBottom Then
                                        For Each di In CurrWall.Diaphragm
                                            For k1 = 0 To di.RSbot.GetUpperBound(0)
                                                di.RSbot(k1).Bar = NewBarDia
                                            Next
                                        Next
                                    End If

                                End If
                            ' The amount case also advances the name index, even though it reads
                            ' no name.
                            Case BinaryResources.GetInt(3345) 'User selects Rebar Amount (number of rebars)
                                ReinfIndx = ReinfIndx + 1
                                ' The count always comes from the first numeric value, and CInt
                                ' rounds to even, so 4.5 becomes 4. Zero or negative counts are
                                ' ignored.
                                Dim NewBarAmount = CInt(FormData.NumericValues(0))
                                If NewBarAmount > 0 Then

                                    If ChangeTop Then
                                        For Each di In CurrWall.Diaphragm
                                            For k1 = 0 To di.RStop.GetUpperBound(0)
                                                di.RStop(k1).Position2 = NewBarAmount
                                            Next
                                        Next
                                    End If

                                    If ChangeBottom Then
                                        For Each di In CurrWall.Diaphragm
                                            For k1 = 0 To di.RSbot.GetUpperBound(0)
                                                di.RSbot(k1).Position2 = NewBarAmount
                                            Next
                                        Next
                                    End If
                                End If
                        End Select
                    Catch ex As Exception

                    End Try
                Next

            Next
        End Sub

        ''' <summary>
        ''' Moves the whole model vertically so that the top of wall 0 lands on the first numeric
        ''' value. Example: a top at 3 and a value of 5 give a shift of +2. The horizontal move is a
        ''' resource value.
        ''' </summary>
        Sub ChangeInitialModelElevation(ByRef NumDSinMainFm As Integer, ByRef SharedMainFile As CountryLookup.ProjectModel, ByRef FormData As VoiceCommands.ReasonData)
            Dim MyDSParent = MOD_DesignSection.GetMyDSparent(SharedMainFile.DesignSections, NumDSinMainFm)
            Dim CurDS As SummaryTableBuilder.DesignSection = SharedMainFile.DesignSections(MyDSParent)
            Dim WL = FormData.NumericValues(0)

            Dim TopWall = CurDS.Walls(0).MyWall.Top
            SummaryTableBuilder.Move_All(BinaryResources.GetDouble(8), WL - TopWall, CurDS, True, True, False, True, True, True, True, False)
        End Sub
        ''' <summary>
        ''' Sets support spacing from the absolute value of the last number. If there is more than
        ''' one number, the first, offset by a resource value, selects a single support row per
        ''' wall; otherwise every row is changed. A non-negative type selector limits the change to
        ''' supports of that type, and -1 changes all types.
        ''' </summary>
        Sub ChangeSupportSpacingHorizontal(ByRef NumDSinMainFm As Integer, ByRef WhatWall As Integer, ByRef SharedMainFile As CountryLookup.ProjectModel, ByRef FormData As VoiceCommands.ReasonData, Optional ByVal SupportPrestress As Integer = -2)

            If FormData.NumericValues Is Nothing Then Exit Sub
            If FormData.NumericValues.Count = 0 Then Exit Sub

            Dim STypeIndntifier As Integer = -1
            ' When several codes are present, the later checks overwrite the earlier ones. An
            ' explicit SupportPrestress above the resource threshold overrides them all.
            If FormData.SupportCodes.Contains(BinaryResources.GetInt(45)) Then STypeIndntifier = 0 'Overall spacing of all points
            If FormData.SupportCodes.Contains(BinaryResources.GetInt(874)) Then STypeIndntifier = 1 'Overall spacing of all Anchors
            If FormData.SupportCodes.Contains(BinaryResources.GetInt(310)) Then STypeIndntifier = BinaryResources.GetInt(3) 'Overall spacing of all Struts
            If SupportPrestress > BinaryResources.GetInt(176) Then STypeIndntifier = SupportPrestress


            Dim SpacNewL As Integer = FormData.NumericValues.Count - 1
            Dim SpacNew = Math.Abs(FormData.NumericValues(SpacNewL))
            Dim HoldFrom = -1

            If SpacNewL > 0 Then HoldFrom = CInt(FormData.NumericValues(0) - BinaryResources.GetDouble(9))
            ' This code forces the all-rows path even when a row number was given.
            If FormData.SupportCodes.Contains(BinaryResources.GetInt(3371)) Then HoldFrom = -1

            ' A spacing at or below the resource threshold leaves every support unchanged.
            If SpacNew <= BinaryResources.GetDouble(8) Then Exit Sub 'IF No Spacing Changed then DO NOT PROCEED

            Dim MyDSParent = MOD_DesignSection.GetMyDSparent(SharedMainFile.DesignSections, NumDSinMainFm)
            Dim CurDS As SummaryTableBuilder.DesignSection = SharedMainFile.DesignSections(MyDSParent)
            Dim NumberOfWalls = CurDS.GetNumberOfWalls



            If WhatWall > NumberOfWalls Then
                Exit Sub
            End If
            Dim NumberOfStages = CurDS.GetNumberOfStages

            ' A row number not below the total count of supports exits without changes.
            If HoldFrom >= CurDS.Supports2.Count Then Exit Sub

            If HoldFrom < 0 Then 'All rows are selected
                ' In a one-wall section, a support matches when either of its ends is on wall 0.
                If NumberOfWalls = 0 Then
                    For Each s In CurDS.Supports2
                        If s.WallIndex = 0 Or s.WallIndexEnd = 0 Then
                            If STypeIndntifier >= 0 Then
                                If s.Type = STypeIndntifier Then s.Spacing = SpacNew
                            Else
                                s.Spacing = SpacNew
                            End If
                        End If
                    Next
                Else
                    If WhatWall < 0 Then 'ALL WALLS are Selected
                        For Each s In CurDS.Supports2
                            ' With all walls selected, any support with a non-negative wall index
                            ' at either end qualifies.
                            If s.WallIndex >= 0 Or s.WallIndexEnd >= 0 Then
                                If STypeIndntifier >= 0 Then
                                    If s.Type = STypeIndntifier Then s.Spacing = SpacNew

                                Else
                                    s.Spacing = SpacNew
                                End If
                            End If
                        Next
                    Else
                        For Each s In CurDS.Supports2
                            If s.WallIndex = WhatWall Or s.WallIndexEnd = WhatWall Then

                                If STypeIndntifier >= 0 Then
                                    If s.Type = STypeIndntifier Then s.Spacing = SpacNew
                                Else
                                    s.Spacing = SpacNew
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                Dim TL As List(Of Integer)
                If NumberOfWalls = 0 Then
                    ' The list holds the support indices on a wall, including inactive ones. The
                    ' row number picks a position in that list, and walls with too few supports
                    ' are skipped.
                    TL = CurDS.ListOfSupportsAtWallDoNotCheckActive(0, True, False)
                    If TL.Count > 0 And HoldFrom <= TL.Count - 1 Then
                        CurDS.Supports2(TL(HoldFrom)).Spacing = SpacNew
                    End If
                Else
                    If WhatWall < 0 Then 'ALL WALLS are Selected
                        ' In all-walls mode, the same row position is updated on each wall that
                        ' has at least that many supports.
                        For SelWIndx = 0 To CurDS.GetNumberOfWalls
                            TL = CurDS.ListOfSupportsAtWallDoNotCheckActive(SelWIndx, True, False)
                            If TL.Count > 0 And HoldFrom <= TL.Count - 1 Then
                                CurDS.Supports2(TL(HoldFrom)).Spacing = SpacNew
                            End If
                        Next
                    Else
                        TL = CurDS.ListOfSupportsAtWallDoNotCheckActive(WhatWall, True, False)
                        If TL.Count > 0 And HoldFrom <= TL.Count - 1 Then
                            CurDS.Supports2(TL(HoldFrom)).Spacing = SpacNew
                        End If

                    End If


                End If
            End If

        End Sub

        ''' <summary>
        ''' Gets a value from the water-density helper for the given index. If it exceeds the
        ''' resource threshold, it is written to GroundWater.Height on every wall of every design
        ''' section in the project.
        ''' </summary>
        Sub ChangeWaterDensityAllDS(ByRef NumDSinMainFm As Integer, ByRef SharedMainFile As CountryLookup.ProjectModel)

            Dim neaDensity = FlowBoundaryHelpers.WaterSetDensity(NumDSinMainFm, SharedMainFile.GeneralInfo)

            If neaDensity > BinaryResources.GetDouble(8) Then
                For Each CurDS In SharedMainFile.DesignSections
                    Dim NumOfWalls = CurDS.GetNumberOfWalls
                    For q1 = 0 To NumOfWalls
                        CurDS.Walls(q1).GroundWater.Height = neaDensity
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Applies the no-wall flag to the parent section and all sections linked to it, marking
        ''' each as not calculated so its results are redone.
        ''' </summary>
        Public Shared Sub SetNoWallToDesignSection(ByRef NumDSinMainFm As Integer, ByRef FlagForNoWall As Boolean, ByRef SharedMainFile As CountryLookup.ProjectModel)
            Dim MyParentIndx = MOD_DesignSection.GetMyDSparent(SharedMainFile.DesignSections, NumDSinMainFm)
            Dim HoldValue As List(Of Integer) = SummaryTableBuilder.DesignSection.ListOfLinkedDS(SharedMainFile.DesignSections, MyParentIndx)

            For Each J In HoldValue
                SharedMainFile.DesignSections(J).IsCalculated = False

                SetNoWallModel(SharedMainFile.DesignSections(J), FlagForNoWall, SharedMainFile)
            Next
        End Sub
        ''' <summary>
        ''' Only setting the flag triggers a recheck of stages and of loads and water for wall 0;
        ''' clearing it just stores False.
        ''' </summary>
        Public Shared Sub SetNoWallModel(ByRef Di As SummaryTableBuilder.DesignSection, ByRef FlagForNoWall As Boolean, ByRef SharedMainFile As CountryLookup.ProjectModel)
            Di.HasToeBerm = FlagForNoWall
            If FlagForNoWall Then
                StageArrayUtils.Recheck_Stages(Di.ProjectInfo, Di, SharedMainFile)
                StageArrayUtils.Recheck_LoadsWaterAndOthers(Di, 0, SharedMainFile)
            End If
        End Sub
        ''' <summary>
        ''' Sets IsPrecast on every design section, or only on WhatDS when FlagForSections is False.
        ''' Errors are swallowed: an out-of-range WhatDS changes nothing, and in the all-sections
        ''' loop a failing element stops the loop, so later sections stay unchanged.
        ''' </summary>
        Sub UpdateBitmapsNow(ByRef TmpDesignSections() As SummaryTableBuilder.DesignSection, ByRef FlagForSections As Boolean, ByRef WhatDS As Integer)
            Dim TDS_lb As Integer
            Dim TDS_ub As Integer
            If FlagForSections Then
                TDS_lb = 0
                TDS_ub = TmpDesignSections.GetUpperBound(0)
            Else
                TDS_lb = WhatDS
                TDS_ub = WhatDS
            End If

            Try
                For kk = TDS_lb To TDS_ub
                    TmpDesignSections(kk).IsPrecast = True
                Next
            Catch ex As Exception

            End Try
        End Sub


        Public Structure ElevationIndexPair
            Public Elevation As Double
            Public Index As Integer
        End Structure

    End Class

End Module
