Partial Module CountryLookup

    Partial Public Class ProjectModel 'Project_3D

        ''' <summary>
        ''' Searches a lookup array for the slab's stored index and returns False when the index is
        ''' found, True when it is not. The array is chosen by Slab.Type: P_index and PER_Index for
        ''' type 0, S_index and SUR_Index for any other type. Example: with P_index = {4,7,9} and
        ''' PER_Index 7 the result is False; with PER_Index 5 it is True.
        ''' </summary>
        Public Shared Function Examine_Slab3D(ByRef Nodes As List(Of NodeTools.Node), ByRef NodeLayers As List(Of GeometryHelpers.NodeWithLayers), ByRef Slab As SlabHelpers.Slab, ByRef B_index() As Integer, ByRef O_index() As Integer, ByRef P_index() As Integer, ByRef S_index() As Integer) As Boolean
            Dim iValue As Boolean = True
            Dim dh_limit As Integer
            Dim ol_limit As Integer

            Try
                dh_limit = Nodes.Count - 1
            Catch ex As Exception
            End Try

            Try
                ol_limit = NodeLayers.Count - 1
            Catch ex As Exception
            End Try

            If Slab.Type = 0 Then
                Try
                    ' An empty array has upper bound -1, so the loop body never runs and the
                    ' result falls through to True. A Nothing array throws here and also ends as
                    ' True through the Catch.
                    For i = 0 To P_index.GetUpperBound(0)
                        If Slab.PER_Index = P_index(i) Then
                            Slab.PER_Index = P_index(i)
                            iValue = False
                            ' Exit Try jumps past the reset to True below, so a hit is the only
                            ' way the function returns False.
                            Exit Try
                        End If
                    Next
                    iValue = True
                Catch ex As Exception
                    iValue = True
                End Try
            Else
                Try
                    For i = 0 To S_index.GetUpperBound(0)
                        If Slab.SUR_Index = S_index(i) Then
                            Slab.SUR_Index = S_index(i)
                            iValue = False
                            Exit Try
                        End If
                    Next
                    iValue = True
                Catch ex As Exception
                    iValue = True
                End Try
            End If

            Return iValue
        End Function

        ''' <summary>
        ''' Converts a wall perimeter's stored ids into positions within the lookup arrays.
        ''' UsePerimeterOnly = True takes the first path. It finds PER_Index in P_index, stores the
        ''' position and rebuilds the segments from PER_List at that position. The result is True,
        ''' or False when there is no match. Otherwise each segment's start and end node ids are
        ''' looked up in B_index, or in O_index when IsVar1 or IsVar2 is set, and replaced by their
        ''' positions. Segments with an endpoint that is not found are removed afterwards.
        ''' </summary>
        Public Function Examine_WallPerimeter3D(ByRef Nodes As List(Of NodeTools.Node), ByRef NodeLayers As List(Of GeometryHelpers.NodeWithLayers), ByRef WP As WallModel.WallPerimeter, ByRef PER_List As List(Of Perimeters2.Perimeter), ByRef B_index() As Integer, ByRef O_index() As Integer, ByRef P_index() As Integer, ByRef setting As ProjectModel) As Boolean
            Dim iValue As Boolean = False
            Dim id As Integer
            Dim count As Integer = 0
            ' Recorded segment indices occupy slots 1..count. The first ReDim Preserve creates
            ' slot 0, which keeps the value 0 and is never read by the removal loop.
            Dim DeletedWaleIndeces() As Integer = Nothing

            Dim dh_limit As Integer
            Dim ol_limit As Integer

            Try
                dh_limit = Nodes.Count - 1
            Catch ex As Exception
            End Try

            Try
                ol_limit = NodeLayers.Count - 1
            Catch ex As Exception
            End Try

            If WP.UsePerimeterOnly = True Then
                id = WP.PER_Index
                For i = 0 To P_index.GetUpperBound(0)
                    If id = P_index(i) Then
                        ' PER_Index changes meaning here, from a stored id to a position in
                        ' P_index, so PER_List must be ordered like P_index. Example: with P_index
                        ' = {3,8} and PER_Index 8, it becomes 1 and PER_List(1) is used.
                        WP.PER_Index = i
                        ' This must follow the assignment above, because
                        ' WallPerimeterFromPerimeter3D reads WP.PER_Index to index
                        ' Setting.Perimeters when deciding whether to add a closing segment.
                        WallPerimeterFromPerimeter3D(WP, PER_List(i), Nodes, NodeLayers, WP.DS_Index, WP.W_Index, setting)
                        iValue = True
                        Examine_WallPerimeter3D = iValue
                        Exit Function
                    End If
                Next
                iValue = False
            Else
                ' An exception outside the inner handlers skips the remaining steps and leaves
                ' iValue at its initial False.
                Try
                    For i = 0 To WP.SEGS.Count - 1
                        If WP.SEGS(i).IsVar1 = False Then
                            Try
                                For j = 0 To B_index.GetUpperBound(0)
                                    If B_index(j) = WP.SEGS(i).StartPT.NodeIndex Then
                                        WP.SEGS(i).StartPT.NodeIndex = j
                                        ' A match jumps over the recording lines. The label sits
                                        ' inside the same Try, so only unmatched start points get
                                        ' recorded.
                                        GoTo trySecondCase
                                    End If
                                Next
                                count += 1
                                ReDim Preserve DeletedWaleIndeces(count)
                                DeletedWaleIndeces(count) = i
trySecondCase:
                            Catch ex As Exception
                            End Try
                        Else
                            Try
                                For j = 0 To O_index.GetUpperBound(0)
                                    ' Points flagged with IsVar1 are resolved against O_index
                                    ' instead of B_index, but are recorded in the same way when no
                                    ' entry matches.
                                    If O_index(j) = WP.SEGS(i).StartPT.NodeIndex Then
                                        WP.SEGS(i).StartPT.NodeIndex = j
                                        GoTo trySecond
                                    End If
                                Next
                                count += 1
                                ReDim Preserve DeletedWaleIndeces(count)
                                DeletedWaleIndeces(count) = i
trySecond:
                            Catch ex As Exception
                            End Try
                        End If

                        ' End points are checked independently of start points, with IsVar2
                        ' selecting O_index over B_index.
                        If WP.SEGS(i).IsVar2 = False Then
                            Try
                                For j = 0 To B_index.GetUpperBound(0)
                                    If B_index(j) = WP.SEGS(i).EndPT.NodeIndex Then
                                        WP.SEGS(i).EndPT.NodeIndex = j
                                        GoTo trySecondCaseB
                                    End If
                                Next


                                count += 1
                                ReDim Preserve DeletedWaleIndeces(count)
                                DeletedWaleIndeces(count) = i
trySecondCaseB:
                            Catch ex As Exception

                            End Try
                        Else
                            Try
                                For j = 0 To O_index.GetUpperBound(0)
                                    If O_index(j) = WP.SEGS(i).EndPT.NodeIndex Then
                                        WP.SEGS(i).EndPT.NodeIndex = j
                                        ' This jump leaves the Try and lands just before Next,
                                        ' skipping the recording lines for a matched end point.
                                        GoTo tryNext
                                    End If
                                Next


                                count += 1
                                ReDim Preserve DeletedWaleIndeces(count)
                                DeletedWaleIndeces(count) = i
                            Catch ex As Exception

                            End Try
                        End If
tryNext:
                    Next
                    Try
                        If count >= 1 Then
                            ' Sorting ascending keeps the placeholder 0 in slot 0, because every
                            ' recorded segment index is at least 0. Walking from the top down
                            ' means removing a higher index never shifts a lower index that is
                            ' still pending.
                            Array.Sort(DeletedWaleIndeces)
                            For i = DeletedWaleIndeces.GetUpperBound(0) To 1 Step -1
                                WP.RemoveSegment3D(DeletedWaleIndeces(i), WP.PER_Index, setting)
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    ' The result is True only if at least two segments remain. For example, one
                    ' remaining segment gives 0 < 1 and returns False.
                    If (WP.SEGS.Count - 1) < 1 Then
                        iValue = False
                    Else
                        iValue = True
                    End If
                Catch ex As Exception

                End Try
            End If

            Examine_WallPerimeter3D = iValue
        End Function

        ''' <summary>
        ''' Replaces WP's segments with one segment per consecutive pair of points in PER, each
        ''' taking cloned endpoints, toe type 1 and the name "s" plus its index. If the perimeter at
        ''' WP.PER_Index in Setting.Perimeters is closed, a last segment joins its final point back
        ''' to its first. Example: four points give s0 to s2 along the chain plus s3 closing the
        ''' loop. Any exception is swallowed, which can leave SEGS partly rebuilt.
        ''' </summary>
        Public Sub WallPerimeterFromPerimeter3D(ByRef WP As WallModel.WallPerimeter, ByRef PER As Perimeters2.Perimeter, ByRef Nodes As List(Of NodeTools.Node), ByRef NodeLayers As List(Of GeometryHelpers.NodeWithLayers), ByRef DS_Index As Integer, ByRef W_Index As Integer, ByRef Setting As ProjectModel)
            Dim index_PER, count, ii As Integer
            Dim ol_limit As Integer

            Try
                index_PER = WP.PER_Index

                ol_limit = PER.Points.Count - 1
                ' Clearing first makes list positions equal the loop counter, so SEGS(count)
                ' addresses the segment just added.
                WP.SEGS.Clear()
                WP.UsePerimeterOnly = False
                WP.DS_Index = DS_Index
                WP.W_Index = W_Index
                For count = 0 To ol_limit - 1
                    WP.AddNewSegment()
                    WP.SEGS(count).Name = "s" & count

                    WP.SEGS(count).StartPT = PER.Points(count).clone
                    WP.SEGS(count).EndPT = PER.Points(count + 1).clone

                    WP.SEGS(count).ToeType = 1
                Next


                ' The open or closed test and the closing segment's points come from
                ' Setting.Perimeters at WP.PER_Index, not from the PER argument.
                If Setting.Perimeters(index_PER).IsOpen = False Then
                    ' ol_limit equals the number of segments already added, so it is the index the
                    ' closing segment receives.
                    ii = ol_limit
                    WP.AddNewSegment()
                    WP.SEGS(ii).Name = "s" & ii

                    WP.SEGS(ii).StartPT = Setting.Perimeters(index_PER).Points(ol_limit).clone
                    WP.SEGS(ii).EndPT = Setting.Perimeters(index_PER).Points(0).clone

                    WP.SEGS(ii).ToeType = 1
                End If

            Catch ex As Exception

            End Try
        End Sub

        Public Sub Delete_WallPerimeter3D(ByRef WP As List(Of WallModel.WallPerimeter), ByRef index As Integer)
            ' An out-of-range index raises an exception that is caught, leaving the list unchanged
            ' without notice.
            Try
                WP.RemoveAt(index)

            Catch ex As Exception

            End Try

        End Sub


        '-----------------------------------------------------------------------------------
        'NEW 3D Rubrouting
        '-----------------------------------------------------------------------------------

        Public Sub RESET_3D_LEVELS()
            ' Levels are rebuilt into EdgeLengths first, then the per-stage lowest elevations are
            ' regenerated into ElevationList.
            Call RESET_3D_LEVELS(Me.EdgeLengths, Me.Struts, Me.Anchors, Me.DesignSectionLinks, Me.Walers)
            Call RegenLowestStageLevels()
        End Sub

        ''' <summary>
        ''' Collects each distinct elevation from three sources: waler elevations, the Z of each
        ''' anchor's start point, and ElevationOne of struts whose GENERALTYPE differs from a
        ''' resource value. The levels are then sorted, stripped of duplicates and copied into
        ''' I_level. I_level is written only when at least two distinct levels exist. With zero or
        ''' one level, SortList stays Nothing and I_level keeps its previous contents.
        ''' </summary>
        Public Shared Sub RESET_3D_LEVELS(ByRef I_level() As Double, ByRef WALE_H As List(Of StrutHelpers.Strut), ByRef WALE_V As List(Of AnchorModule2.Anchor), ByRef WALE_PRELOAD As List(Of SlabHelpers.Slab), ByRef WP_Level As List(Of WalerAnalysis.Waler))
            Dim SortList() As Double = Nothing
            Dim Count As Integer = -1
            Dim vLevels As New List(Of Double)

            ''''''def 3D Levels
            If Not WP_Level Is Nothing AndAlso WP_Level.Count > 0 Then
                For i = 0 To WP_Level.Count - 1
                    If Not vLevels.Contains(WP_Level(i).Elevation) Then
                        vLevels.Add(WP_Level(i).Elevation)
                    End If
                Next
            End If

            If Not WALE_V Is Nothing AndAlso WALE_V.Count > 0 Then
                For i = 0 To WALE_V.Count - 1
                    If Not vLevels.Contains(WALE_V(i).X_START.Z) Then
                        vLevels.Add(WALE_V(i).X_START.Z)
                    End If
                Next
            End If

            ' Unlike the two blocks above, this loop has no Nothing or empty check before
            ' iterating.
            For Each wale As StrutHelpers.Strut In WALE_H
                If wale.GENERALTYPE <> BinaryResources.GetInt(16) AndAlso Not vLevels.Contains(wale.ElevationOne) Then
                    vLevels.Add(wale.ElevationOne)
                End If
            Next

            Count = vLevels.Count - 1
            ' Count > 0 requires two or more levels. For example, a single level gives Count = 0
            ' and nothing is copied.
            If Count > 0 Then
                ReDim SortList(Count)
                ' The fill order does not matter, because the array is sorted right after.
                For i = Count To 0 Step -1
                    SortList(i) = vLevels(i)

                Next i
            End If

            If Not SortList Is Nothing Then
                GeometryHelpers.Array_Sort(SortList, True)
                GeometryHelpers.Array_removeDuplicate(SortList)
                GeometryHelpers.Array_Copy(SortList, I_level, BinaryResources.GetDouble(3))

            Else
                SortList = Nothing
            End If


        End Sub

        ''' <summary>
        ''' Returns the smallest elevation among walers and anchors that are active at the given
        ''' stage. It starts from a value read from BinaryResources, which is returned unchanged
        ''' when nothing is active or both lists are Nothing.
        ''' </summary>
        Public Shared Function Return_3D_LowestLevel(ByRef stage As Integer, ByRef WP_Level As List(Of WalerAnalysis.Waler), ByRef WALE_V As List(Of AnchorModule2.Anchor)) As Double
            Dim j As Integer
            Dim iValue As Integer = BinaryResources.GetInt(2579)

            If Not WP_Level Is Nothing Then
                For i = 0 To WP_Level.Count - 1
                    ' The stage is clamped to the last IsActive entry, so later stages reuse the
                    ' final flag. Example: an upper bound of 3 and stage 6 give j = 3.
                    j = Math.Min(stage, WP_Level(i).IsActive.GetUpperBound(0))
                    If WP_Level(i).IsActive(j) Then
                        iValue = Math.Min(iValue, WP_Level(i).Elevation)
                    End If
                Next
            End If

            If Not WALE_V Is Nothing Then
                For i = 0 To WALE_V.Count - 1
                    j = Math.Min(stage, WALE_V(i).IsActive.GetUpperBound(0))
                    If WALE_V(i).IsActive(j) Then
                        iValue = Math.Min(iValue, WALE_V(i).X_START.Z)
                    End If
                Next
            End If

            Return iValue

        End Function

        ''' <summary>
        ''' When iPER is below 0, the cached ElevationList(stage) is returned if that stage exists,
        ''' otherwise the value is recomputed from the setting's walers and anchors. Example: a
        ''' three-entry list returns the cache for stage 2 and recomputes for stage 5. When iPER is
        ''' 0 or more, EdgeLengths(iPER) is returned directly.
        ''' </summary>
        Public Shared Function Return_3D_LowestLevel(ByRef stage As Integer, ByRef WP_Level As List(Of WalerAnalysis.Waler), ByRef iPER As Integer, ByRef setting As ProjectModel) As Double
            Dim iValue As Double

            If iPER < 0 Then
                If setting.ElevationList.Count > 0 Then
                    If stage <= setting.ElevationList.Count - 1 Then
                        iValue = setting.ElevationList(stage)
                    Else
                        iValue = Return_3D_LowestLevel(stage, setting.Walers, setting.Anchors)
                    End If
                Else
                    iValue = Return_3D_LowestLevel(stage, setting.Walers, setting.Anchors)
                End If
            Else
                iValue = setting.EdgeLengths(iPER)
            End If

            Return iValue
        End Function


        ''' <summary>
        ''' Works like the waler part of the first overload, but only walers whose WP_Index equals
        ''' iPER are considered. Anchors are ignored.
        ''' </summary>
        Public Shared Function Return_3D_LowestLevel_iPER(ByRef stage As Integer, ByRef WP_Level As List(Of WalerAnalysis.Waler), ByRef iPER As Integer) As Double
            Dim j As Integer
            Dim iValue As Integer = BinaryResources.GetInt(2579)

            If Not WP_Level Is Nothing Then
                For i = 0 To WP_Level.Count - 1
                    j = Math.Min(stage, WP_Level(i).IsActive.GetUpperBound(0))
                    If WP_Level(i).IsActive(j) AndAlso WP_Level(i).WP_Index = iPER Then
                        iValue = Math.Min(iValue, WP_Level(i).Elevation)
                    End If
                Next
            End If

            Return iValue
        End Function

        ''' <summary>
        ''' Because ElevationList is cleared first, it holds exactly i entries when stage i is
        ''' requested. The cached branch of Return_3D_LowestLevel is therefore never taken here, and
        ''' every entry is recomputed from walers and anchors. The list ends with one entry per
        ''' stage from 0 to MaxNumberOfStages().
        ''' </summary>
        Public Sub RegenLowestStageLevels()
            ElevationList.Clear()
            For i = 0 To MaxNumberOfStages()
                ElevationList.Add(Return_3D_LowestLevel(i, Walers, -1, Me))
            Next

        End Sub


        ''' <summary>
        ''' Handles removal of support SP_index from design section iDS and from every section
        ''' linked to its parent. It collects the walers tied to that support and asks the user for
        ''' confirmation. On Yes, it shifts higher support and pattern indices down by one, then
        ''' deletes the collected walers. iValue is never assigned, so the function returns False on
        ''' every path.
        ''' </summary>
        Public Shared Function HandleDeleting2DSupportFor3DwaleSegments(ByRef setting As ProjectModel, ByRef iDS As Integer, ByRef SP_index As Integer) As Boolean
            Dim iValue As Boolean

            'Find Neighbooring Ds... then Find Rubratouting that links to neighbooring Ds.
            'For Each Rubrarouting insert those that link to ds with WP_index being in the SAL Perimeter
            Dim NBRDS As New List(Of Integer)
            Dim ParentDS As Integer

            ParentDS = MOD_DesignSection.GetMyDSparent(setting.DesignSections, iDS)

            Dim count As Integer = -1

            NBRDS.Add(iDS)
            For Each section As SummaryTableBuilder.DesignSection In setting.DesignSections
                count += 1
                ' Sections are identified by their position in DesignSections, which count tracks
                ' because For Each gives no index.
                If section.LinkToDesignSection = True And section.LinkIndex = ParentDS Then
                    NBRDS.Add(count)
                End If
            Next

            Dim WaleSegs As New List(Of Integer)

            For Each i As Integer In NBRDS
                Dim t As List(Of Integer) = ListOfWaleSegmentsAffectedBySupportIndexAndDesignSection(setting, i, SP_index)
                If t IsNot Nothing Then WaleSegs.AddRange(t)
            Next

            If WaleSegs.Count = 0 Then
                Return False
            ElseIf MsgBox(WaleSegs.Count & " Wale Segments are going to be deleted and will effect the results. Do you wish to Continue?", vbYesNo + vbCritical, UnitConversions.AppTitle & "Continue Deleting Soldier Pile") = vbYes Then
                Dim WaleSegsUP As New List(Of Integer)

                For Each i As Integer In NBRDS
                    Dim t As List(Of Integer) = ListOfWaleSegmentsAffectedBySupportIndexAndDesignSectionAboveSelected(setting, i, SP_index)
                    If WaleSegsUP IsNot Nothing Then WaleSegsUP.AddRange(t)
                Next

                Dim limit As Integer
                limit = setting.WallPerimeters.Count - 1
                If WaleSegsUP.Count > 0 Then
                    ' Renumbering runs before deletion, so remaining walers keep pointing at the
                    ' same physical support. Example: with SP_index 1, a waler at support 3 moves
                    ' to 2, and one at support 0 is unchanged.
                    For Each iW As Integer In WaleSegsUP
                        'Update Support Indeces.
                        Dim MyWaleSeg As WalerAnalysis.Waler
                        MyWaleSeg = setting.Walers(iW)

                        If MyWaleSeg.UseLoadingPatters = True Then
                            For Each lp As WalerAnalysis.LoadingPattern In MyWaleSeg.LoadingPatterns
                                If NBRDS.Contains(lp.DSindex) Then
                                    ' Only loading patterns that belong to one of the affected
                                    ' sections are shifted. Patterns in other sections keep their
                                    ' indices.
                                    If lp.PatternIndex > SP_index Then
                                        lp.PatternIndex -= 1
                                    End If
                                End If
                            Next
                        End If

                        Dim iP As Integer
                        Dim iW2 As Integer
                        Dim DS As Integer

                        iP = MyWaleSeg.WP_Index
                        If iP >= 0 And iP <= limit Then
                            iW2 = MyWaleSeg.WS_Index
                            ' A waler's design section is the segment's own DSindex when
                            ' UseCustomDS is set, otherwise the wall perimeter's DS_Index. The two
                            ' list functions below use the same rule.
                            If setting.WallPerimeters(iP).SEGS(iW2).UseCustomDS = True Then
                                DS = setting.WallPerimeters(iP).SEGS(iW2).DSindex
                            Else
                                DS = setting.WallPerimeters(iP).DS_Index
                            End If

                            If NBRDS.Contains(DS) AndAlso MyWaleSeg.SP_Index > SP_index Then
                                MyWaleSeg.SP_Index -= 1
                            End If
                        End If

                    Next
                End If


                WaleSegs.Sort()
                WaleSegs.Reverse()

                Dim TagList As New List(Of String)

                ' Tags are captured before any deletion because positions change as items are
                ' removed. Each tag is resolved again before its delete, so every lookup sees the
                ' list as it stands at that moment.
                For Each iW As Integer In WaleSegs
                    TagList.Add(setting.Walers(iW).Tag)
                Next

                For Each tag As String In TagList
                    Dim iW As Integer
                    iW = WalerAnalysis.Waler.ReturnIndexFromTag(setting.Walers, tag)
                    ' A tag that no longer resolves gives -1, and that deletion is skipped.
                    If iW >= 0 Then setting.ItemDelete(BuildingCodeTables.ab, iW)

                Next

            End If
            Return iValue

        End Function

        ''' <summary>
        ''' Returns the positions in setting.Walers of walers tied to support SID in section DSid,
        ''' or Nothing when there are no walers. For walers without loading patterns, the section
        ''' comes from the perimeter or segment and SP_Index must equal SID. For walers with loading
        ''' patterns, a match is any pattern in DSid whose PatternIndex equals the waler's own
        ''' SP_Index, and SID is not consulted.
        ''' </summary>
        Public Shared Function ListOfWaleSegmentsAffectedBySupportIndexAndDesignSection(ByRef setting As ProjectModel, ByRef DSid As Integer, ByRef SID As Integer) As List(Of Integer)
            Dim iValue As List(Of Integer) = Nothing

            If setting.Walers.Count Then
                iValue = New List(Of Integer)

                Dim WP_UL As Integer
                Dim DSbyWP_UL As Integer
                Dim count As Integer
                Dim DS As Integer
                Dim RB_UL As Integer

                WP_UL = setting.WallPerimeters.Count - 1

                count = -1    'Index Loop
                For Each Rub As WalerAnalysis.Waler In setting.Walers

                    count += 1

                    RB_UL = Rub.WP_Index

                    If Rub.UseLoadingPatters = False Then

                        Try
                            ' Relational operators share one precedence level and evaluate left to
                            ' right, so this is a plain range test on the perimeter index. A bad
                            ' WS_Index throws, and the Catch skips that waler.
                            If RB_UL >= 0 And RB_UL <= WP_UL = True Then

                                DSbyWP_UL = Rub.WS_Index
                                If setting.WallPerimeters(RB_UL).SEGS(DSbyWP_UL).UseCustomDS Then
                                    DS = setting.WallPerimeters(RB_UL).SEGS(DSbyWP_UL).DSindex
                                Else
                                    DS = setting.WallPerimeters(RB_UL).DS_Index
                                End If

                                If DS = DSid AndAlso Rub.SP_Index = SID Then
                                    iValue.Add(count)
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        For Each LoadingPatternWale As WalerAnalysis.LoadingPattern In Rub.LoadingPatterns
                            If LoadingPatternWale.DSindex = DSid And LoadingPatternWale.PatternIndex = Rub.SP_Index Then
                                iValue.Add(count)
                                Exit For
                            End If
                        Next

                    End If
                Next

            End If

            Return iValue


        End Function

        ''' <summary>
        ''' Same scan as the previous function, but it selects walers whose support lies above the
        ''' given one. Without patterns, the test is SP_Index &gt; SupportIndex within DSid.
        ''' Example: with SupportIndex 1, walers at supports 2 and 3 are returned. With patterns,
        ''' the test is that the waler's SP_Index exceeds the PatternIndex of some pattern in DSid,
        ''' independent of SupportIndex.
        ''' </summary>
        Public Shared Function ListOfWaleSegmentsAffectedBySupportIndexAndDesignSectionAboveSelected(ByRef setting As ProjectModel, ByRef DSid As Integer, ByRef SupportIndex As Integer) As List(Of Integer)
            Dim iValue As List(Of Integer) = Nothing

            If setting.Walers.Count Then
                iValue = New List(Of Integer)

                Dim WP_UL As Integer
                Dim DSbyWP_UL As Integer
                Dim count As Integer
                Dim DS As Integer
                Dim RB_UL As Integer

                WP_UL = setting.WallPerimeters.Count - 1

                count = -1    'Index Loop
                For Each Rub As WalerAnalysis.Waler In setting.Walers


                    count += 1

                    RB_UL = Rub.WP_Index

                    If Rub.UseLoadingPatters = False Then

                        Try
                            If RB_UL >= 0 And RB_UL <= WP_UL = True Then

                                DSbyWP_UL = Rub.WS_Index
                                If setting.WallPerimeters(RB_UL).SEGS(DSbyWP_UL).UseCustomDS Then
                                    DS = setting.WallPerimeters(RB_UL).SEGS(DSbyWP_UL).DSindex
                                Else
                                    DS = setting.WallPerimeters(RB_UL).DS_Index
                                End If

                                If DS = DSid AndAlso Rub.SP_Index > SupportIndex Then
                                    iValue.Add(count)
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        For Each LoadingPatternWale As WalerAnalysis.LoadingPattern In Rub.LoadingPatterns
                            If LoadingPatternWale.DSindex = DSid And Rub.SP_Index > LoadingPatternWale.PatternIndex Then
                                iValue.Add(count)
                                Exit For
                            End If
                        Next

                    End If
                Next

            End If

            Return iValue


        End Function
    End Class
End Module
