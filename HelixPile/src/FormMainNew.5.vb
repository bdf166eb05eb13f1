Partial Public Class FormMainNew
    Inherits UserControl

    ''' <summary>
    ''' Dispatches a press on the drawing according to the active command. Every handled path jumps
    ''' to extrabjump18, which copies ClickCount to UnitConversions.ActiveTab. The tail after
    ''' skipcode reassigns IsDeleteMode, recomputes anchor loads and links when refreshNeeded is
    ''' set, invalidates the parent when needed, and always redraws. Hit tests read activeSection,
    ''' while edits are written to the parent section.
    ''' </summary>
    Public Sub Me_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        Dim answer As Integer
        Dim justFirstPoint, justSecondPoint, found As Boolean
        Dim coordA, coordB, coordC, coordD As Double
        ' One hit array per item kind, filled by DetectMultipleItems. The code allows for an array
        ' staying Nothing: some tests are wrapped in Try and others check IsNot Nothing.
        Dim nodeHits(), helixHits(), groupHits(), surchargeHits(), anchorHits(), beamHits(), footingHits(), extraHits() As Integer
        Dim diameterIsComplex, windowIsOpening As Boolean
        Dim maxStages As Integer
        SummaryTableBuilder.PrimaryLabel = TextDecoder.Decode("", 60196)
        Dim closenessNode, foundIndex, i, firstIndex, lastIndex, k, lineLoadIndex, surchargeIndex, groupIndex As Integer
        Dim prompt, warning, messageText As String
        ' Flags start from resource values rather than literals. Every later boolean assignment
        ' here uses the same "GetInt(n) <> 0" pattern, so each flag's value comes from
        ' BinaryResources.
        Dim itemDetected As Boolean = BinaryResources.GetInt(1) <> 0
        HelicalPending = BinaryResources.GetInt(1) <> 0
        Dim sectionIndex As Integer = nSectionCur
        Dim refreshNeeded As Boolean = BinaryResources.GetInt(1) <> 0
        ' The stage index is read from the current section before sectionIndex is swapped for its
        ' parent, so the parent's data is edited at the child's current stage.
        Dim stageIndex As Integer = CountryLookup.Project3D.DesignSections(sectionIndex).CurrentStage
        sectionIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, sectionIndex)
        ' Hit tests read activeSection: the selected load case when that case is calculated, and
        ' the parent otherwise. Edits are written to sectionIndex, so the two differ whenever a
        ' calculated load case is selected.
        Dim activeSection As Integer = sectionIndex
        If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).IsCalculated Then
            activeSection = UnitConversions.SelectedLoadCase
        End If
        ' Message titles and texts throughout vary with UnitConversions.StageCount compared
        ' against a resource value.
        Dim messageTitle As String = TextDecoder.Decode("", 59686)
        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            messageTitle = TextDecoder.Decode("", 61071)
        End If
        UnitConversions.ShowNews = BinaryResources.GetInt(1) <> 0
        ' Nstages is refreshed from the parent's stage list here because the line-load retry below
        ' sizes the list with it.
        CountryLookup.Project3D.DesignSections(sectionIndex).Nstages = CountryLookup.Project3D.DesignSections(sectionIndex).Stages().Count - BinaryResources.GetInt(0)
        For i = BinaryResources.GetInt(1) To CountryLookup.Project3D.DesignSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            maxStages = Math.Max(maxStages, CountryLookup.Project3D.DesignSections(i).Stages().Count - BinaryResources.GetInt(0))
        Next i
        ' Button handling sits in its own Try, so a failure here does not stop the command
        ' dispatch below.
        Try
            CommandInput.Focus()
            ' For the button matching resource value 2239, only the drag origin is recorded and
            ' all command handling is skipped. The tail at skipcode still runs and redraws.
            If CInt(e.Button) = BinaryResources.GetInt(2239) Then
                _dragStartX = MouseX
                _dragStartY = MouseY
            End If
            If CInt(e.Button) = BinaryResources.GetInt(2239) Then GoTo skipcode
            HelicalEnabled = BinaryResources.GetInt(1) <> 0
            ShowContextMenu = BinaryResources.GetInt(1) <> 0
            ' HelicalEnabled and ShowContextMenu are set per button. HelicalEnabled gates the
            ' stage-line split and the node edit and delete paths below.
            If CInt(e.Button) = BinaryResources.GetInt(2238) Then
                HelicalEnabled = BinaryResources.GetInt(0) <> 0
                ShowContextMenu = BinaryResources.GetInt(1) <> 0
            ElseIf CInt(e.Button) = BinaryResources.GetInt(903) Then
                HelicalEnabled = BinaryResources.GetInt(1) <> 0
                ShowContextMenu = BinaryResources.GetInt(0) <> 0
            End If
        Catch ex As Exception
        End Try
        Try
            ' HelicalPending depends on the click count and the button together. It gates opening
            ' the multiple-selection form, the node and load editors, and the helical support
            ' form.
            If e.Clicks = BinaryResources.GetInt(3) And CInt(e.Button) = BinaryResources.GetInt(2238) Then
                HelicalPending = BinaryResources.GetInt(0) <> 0
            Else
                HelicalPending = BinaryResources.GetInt(1) <> 0
            End If
        Catch ex As Exception
        End Try
        Try
            ' Delete mode overrides both flags from resource values, so the delete branches are
            ' reached whatever button was used.
            If IsDeleteMode Then
                HelicalPending = BinaryResources.GetInt(1) <> 0
                HelicalEnabled = BinaryResources.GetInt(0) <> 0
            End If
        Catch ex As Exception
        End Try
        Try
            ' Outside drawing commands, ClickCount is reset on every press, so stray clicks never
            ' build up toward a multi-point command.
            If Not UnitConversions.DrawButtonsArePushed() Then
                ClickCount = BinaryResources.GetInt(1)
            End If
            ' Selection: ActionCode -1 means nothing is selected. Kinds are tried in a fixed
            ' priority: nodes, helices, anchors, beams, groups, surcharges, footings, extras,
            ' water line, boring. The first hit sets ActionCode, ItemIndex and, where needed, the
            ' drag origin, then jumps to extrabjump18.
            If DeepCommandManager.IsActive(TextDecoder.Decode("", 62182)) Then
                ActionCode = -1
                itemDetected = DetectMultipleItems(nodeHits, helixHits, groupHits, surchargeHits, anchorHits, beamHits, footingHits, extraHits)
                Try
                    ' Each kind sits in its own Try. GetUpperBound on an array left Nothing
                    ' throws, and the empty Catch lets the test fall through to the next kind.
                    If nodeHits.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                        ActionCode = BinaryResources.GetInt(3)
                        ItemIndex = nodeHits(BinaryResources.GetInt(1))
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        GoTo extrabjump18
                    End If
                Catch ex As Exception
                End Try
                Try
                    If helixHits.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                        ActionCode = BinaryResources.GetInt(2)
                        ItemIndex = helixHits(BinaryResources.GetInt(1))
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        GoTo extrabjump18
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' An anchor hit is refined to the end that was picked. The first test point
                    ' lies one free length back from the head along the anchor's scaled angle; the
                    ' second lies at free plus fixed length. Example: head X 10, Z 3, free length
                    ' 4 and a scaled angle of 0 give cos 1 and sin 0, so the first test point is
                    ' (6, 3).
                    If anchorHits.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                        ActionCode = BinaryResources.GetInt(15)
                        ItemIndex = anchorHits(BinaryResources.GetInt(1))
                        ' SubItemIndex starts at a resource value, which stays in place when
                        ' neither end point is within reach.
                        SubItemIndex = BinaryResources.GetInt(1)
                        coordA = CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).X() - CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Lfree() * Math.Cos(CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Angle() * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        coordB = CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Z() - CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Lfree() * Math.Sin(CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Angle() * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        itemDetected = BinaryResources.GetInt(1) <> 0
                        itemDetected = ProfileHitDetector.DetectPoint(MouseX, MouseY, coordA, coordB, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GroundProfile)
                        ' A hit on the free-length end gives -1, or resource value 176 when the
                        ' pile's Type matches a resource value. A hit on the fixed-length end
                        ' gives resource value 176.
                        If itemDetected Then
                            SubItemIndex = -1
                            If CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).MyPile.Type = BinaryResources.GetInt(3) Then
                                SubItemIndex = BinaryResources.GetInt(176)
                            End If
                        Else
                            coordA = CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).X() - (CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Lfree() + CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Lfix()) * Math.Cos(CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Angle() * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                            coordB = CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Z() - (CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Lfree() + CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Lfix()) * Math.Sin(CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(ItemIndex).Angle() * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                            itemDetected = ProfileHitDetector.DetectPoint(MouseX, MouseY, coordA, coordB, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GroundProfile)
                            If itemDetected Then
                                SubItemIndex = BinaryResources.GetInt(176)
                            End If
                        End If
                        ' For anchors the drag origin is the cursor position, not the anchor end.
                        _dragStartX = MouseX
                        StartY = MouseY
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        GoTo extrabjump18
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Beams and groups only record their index; no end refinement follows.
                    If beamHits.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                        ActionCode = BinaryResources.GetInt(0)
                        ItemIndex = beamHits(BinaryResources.GetInt(1))
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        GoTo extrabjump18
                    End If
                Catch ex As Exception
                End Try
                Try
                    If groupHits.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                        ActionCode = BinaryResources.GetInt(16)
                        ItemIndex = groupHits(BinaryResources.GetInt(1))
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        GoTo extrabjump18
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' ActionCode is first set to -1, so a surcharge in the hit list whose two ends
                    ' are both out of reach is not selected, and the footing test below still
                    ' runs.
                    If surchargeHits.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                        ItemIndex = surchargeHits(BinaryResources.GetInt(1))
                        ActionCode = -1
                        ' End 1 (X1 with the current stage's Z1) is tested before end 2, so end 1
                        ' wins when both are in reach. SubItemIndex records which end, and the
                        ' drag origin is that end point read from sectionIndex.
                        itemDetected = ProfileHitDetector.DetectPoint(MouseX, MouseY, CountryLookup.Project3D.DesignSections(activeSection).Surcharges(ItemIndex).X1, CountryLookup.Project3D.DesignSections(activeSection).Surcharges(ItemIndex).Stages(stageIndex).Z1, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GroundProfile)
                        If itemDetected Then
                            ActionCode = BinaryResources.GetInt(17)
                            SubItemIndex = BinaryResources.GetInt(1)
                            _dragStartX = CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges(ItemIndex).X1
                            StartY = CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges(ItemIndex).Stages(stageIndex).Z1
                            UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                            GoTo extrabjump18
                        End If
                        itemDetected = ProfileHitDetector.DetectPoint(MouseX, MouseY, CountryLookup.Project3D.DesignSections(activeSection).Surcharges(ItemIndex).X2, CountryLookup.Project3D.DesignSections(activeSection).Surcharges(ItemIndex).Stages(stageIndex).Z2, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GroundProfile)
                        If itemDetected Then
                            ActionCode = BinaryResources.GetInt(17)
                            SubItemIndex = BinaryResources.GetInt(0)
                            _dragStartX = CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges(ItemIndex).X2
                            StartY = CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges(ItemIndex).Stages(stageIndex).Z2
                            UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                            GoTo extrabjump18
                        End If
                    End If
                Catch ex As Exception
                End Try
                ' Footings and extras are tested with IsNot Nothing instead of an upper bound and
                ' have no Try of their own. An exception here reaches the outer Catch and skips to
                ' skipcode.
                If footingHits IsNot Nothing Then
                    ActionCode = BinaryResources.GetInt(20)
                    ' The footing index is the element at a resource index of its array.
                    ItemIndex = footingHits(BinaryResources.GetInt(1))
                    UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                    GoTo extrabjump18
                End If
                If extraHits IsNot Nothing Then
                    ActionCode = BinaryResources.GetInt(21)
                    ItemIndex = extraHits(BinaryResources.GetInt(1))
                    UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                    GoTo extrabjump18
                End If
                Try
                    foundIndex = -1
                    ' The water line is selectable only when the parent section does not use its
                    ' right wall.
                    foundIndex = PathDetection.DetectWaterPixel(CountryLookup.Project3D.DesignSections(activeSection), AnchorPoint.X, AnchorPoint.Y, diameterIsComplex, stageIndex)
                    If foundIndex >= BinaryResources.GetInt(1) AndAlso Not CountryLookup.Project3D.DesignSections(sectionIndex).UseRightWall Then
                        ActionCode = BinaryResources.GetInt(18)
                        ItemIndex = foundIndex
                        SubItemIndex = -1
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        GoTo extrabjump18
                    End If
                Catch ex As Exception
                End Try
                Try
                    foundIndex = -1
                    ' The boring is chosen through the parent's BoringIndex and accepted only when
                    ' the result is strictly greater than the resource value. No jump is needed
                    ' because this is the branch's last test.
                    foundIndex = PathDetection.DetectBoringPixel(CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(sectionIndex).BoringIndex), CountryLookup.Project3D.DesignSections(sectionIndex).BoringIndex, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                    If foundIndex > BinaryResources.GetInt(1) Then
                        ActionCode = BinaryResources.GetInt(19)
                        ItemIndex = foundIndex
                    End If
                Catch ex As Exception
                End Try
            ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 60792)) Then
                coordA = CountryLookup.Project3D.DesignSections(sectionIndex).Geometry.Left
                coordB = CountryLookup.Project3D.DesignSections(sectionIndex).Geometry.Right
                coordC = (coordA + coordB) / BinaryResources.GetDouble(11)
                coordD = MouseX
                coordD = coordD - coordC
                CountryLookup.Project3D.DesignSections(sectionIndex).Geometry.Left += coordD
                CountryLookup.Project3D.DesignSections(sectionIndex).Geometry.Right += coordD
                coordA = CountryLookup.Project3D.DesignSections(sectionIndex).Geometry.Top
                coordB = CountryLookup.Project3D.DesignSections(sectionIndex).Geometry.Bottom
                coordC = (coordA + coordB) / BinaryResources.GetDouble(11)
                coordD = MouseY
                coordD = coordD - coordC
                CountryLookup.Project3D.DesignSections(sectionIndex).Geometry.Top += coordD
                CountryLookup.Project3D.DesignSections(sectionIndex).Geometry.Bottom += coordD
                ' No load recalculation is requested for a recentre; the view is redrawn here and
                ' again in the tail.
                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 57660)) AndAlso HelicalEnabled Then
                foundIndex = Detect_StageLine(CountryLookup.Project3D.DesignSections(activeSection).Stages(stageIndex), found)
                If foundIndex >= BinaryResources.GetInt(1) Then
                    Split_StageLine(stageIndex, MouseX, CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex), foundIndex, found)
                    ' FirstDigit is set alongside ShowNews and refreshNeeded whenever an edit is
                    ' accepted; the same trio recurs on each edit path below.
                    UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                    UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                    refreshNeeded = BinaryResources.GetInt(0) <> 0
                End If
            Else
                ' Default branch. When items are under the cursor and HelicalPending is set, the
                ' multiple-selection form is built with all hit arrays and the cursor position,
                ' and the press ends there.
                found = DetectMultipleItems(nodeHits, helixHits, groupHits, surchargeHits, anchorHits, beamHits, footingHits, extraHits)
                If found And HelicalPending Then
                    Try
                        Dim multiSelect As New FRM_MultipleSelect(nodeHits, helixHits, groupHits, surchargeHits, anchorHits, beamHits, MouseX, MouseY, nSectionCur)
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                        UnitConversions.FlagFe = BinaryResources.GetInt(0) <> 0
                        refreshNeeded = BinaryResources.GetInt(0) <> 0
                        GoTo extrabjump18
                    Catch ex As Exception
                    End Try
                End If
                ' closenessNode is the nearest node of the stage's left surface within reach.
                ' foundIndex becomes that surface's last index and marks the right end in the node
                ' editing below.
                closenessNode = PathDetection.DetectStagePointLpixel(CountryLookup.Project3D.DesignSections(activeSection).Stages(stageIndex), AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                If closenessNode >= BinaryResources.GetInt(1) Then
                    foundIndex = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    ' Line load on a surface node: the click snaps to the node, a surface line
                    ' load is added there at once, and its editor is built for the last entry of
                    ' the list before the command is reset.
                    If DeepCommandManager.IsActive(TextDecoder.Decode("", 58893)) Then
                        ' ClickCount is advanced by the resource step, and the add happens only
                        ' when the result equals that step. Any other count is reset and the press
                        ' ends.
                        ClickCount += BinaryResources.GetInt(0)
                        If ClickCount = BinaryResources.GetInt(0) Then
                            If closenessNode >= BinaryResources.GetInt(1) Then
                                ' The node's coordinates come from the parent's stage, although
                                ' the node was found on activeSection's stage.
                                _clickXs(BinaryResources.GetInt(0)) = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).X
                                _clickYs(BinaryResources.GetInt(0)) = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).Y
                                MouseX = _clickXs(BinaryResources.GetInt(0))
                                MouseY = _clickYs(BinaryResources.GetInt(0))
                                Try
                                    SummaryTableBuilder.AddNewSurfaceLineLoad(CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads, BinaryResources.GetInt(1) <> 0, _clickXs(BinaryResources.GetInt(0)), _clickYs(BinaryResources.GetInt(0)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), nSectionCur)
                                Catch ex As Exception
                                    ' If the add throws, ClickCount is reset, the parent's
                                    ' LineLoads list is resized to Nstages, and the add is retried
                                    ' with the other flag value.
                                    ClickCount = BinaryResources.GetInt(1)
                                    SummaryTableBuilder.RedimMyLineLoads(CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads, CountryLookup.Project3D.DesignSections(sectionIndex).Nstages)
                                    SummaryTableBuilder.AddNewSurfaceLineLoad(CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads, BinaryResources.GetInt(0) <> 0, _clickXs(BinaryResources.GetInt(0)), _clickYs(BinaryResources.GetInt(0)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), nSectionCur)
                                End Try
                                Dim lineLoadForm As New FRM_EditLineLoad(CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads.Count - BinaryResources.GetInt(0), stageIndex, sectionIndex)
                                ' The parent's links are examined once the load exists, before the
                                ' command is reset.
                                SummaryTableBuilder.ExamineAllLinks(sectionIndex, CountryLookup.Project3D.DesignSections)
                                UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                                UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                                refreshNeeded = BinaryResources.GetInt(0) <> 0
                                DeepCommandManager.ResetAllCommand()
                                GoTo extrabjump18
                            End If
                            ClickCount = BinaryResources.GetInt(1)
                            GoTo extrabjump18
                        End If
                    End If
                    ' Surcharge between two surface nodes. The first qualifying click stores the
                    ' start node and hands it to TempSurcharge_PassFirstPoint. Later clicks end
                    ' early until ClickCount reaches the resource threshold; then the end node is
                    ' stored, the surcharge is added, links are checked, and the editor is built
                    ' for the last surcharge.
                    If DeepCommandManager.IsActive(TextDecoder.Decode("", 60090)) Then
                        ClickCount += BinaryResources.GetInt(0)
                        If ClickCount = BinaryResources.GetInt(0) Then
                            If closenessNode >= BinaryResources.GetInt(1) Then
                                _clickXs(BinaryResources.GetInt(0)) = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).X
                                _clickYs(BinaryResources.GetInt(0)) = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).Y
                                TempSurcharge_PassFirstPoint(CountryLookup.Project3D.DesignSections(sectionIndex), stageIndex, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                                GoTo extrabjump18
                            End If
                            ClickCount = BinaryResources.GetInt(1)
                            GoTo extrabjump18
                        End If
                        ' Clicks between the first and the threshold only count.
                        If ClickCount < BinaryResources.GetInt(3) Then GoTo extrabjump18
                        _clickXs(BinaryResources.GetInt(3)) = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).X
                        _clickYs(BinaryResources.GetInt(3)) = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).Y
                        MouseX = _clickXs(BinaryResources.GetInt(3))
                        ' An exception from the add is swallowed. The ClickCount reset, link check
                        ' and editor still go ahead, so the editor targets whatever surcharge is
                        ' last in the list.
                        Try
                            SummaryTableBuilder.AddNewSurfaceSurcharge(CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges, _clickXs(BinaryResources.GetInt(0)), _clickYs(BinaryResources.GetInt(0)), _clickXs(BinaryResources.GetInt(3)), _clickYs(BinaryResources.GetInt(3)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), nSectionCur)
                        Catch ex As Exception
                        End Try
                        ClickCount = BinaryResources.GetInt(1)
                        SummaryTableBuilder.ExamineAllLinks(sectionIndex, CountryLookup.Project3D.DesignSections)
                        Dim surfaceLoadForm As New FRM_EditSurfaceLoad(CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges.Count - BinaryResources.GetInt(0), stageIndex, sectionIndex)
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                        refreshNeeded = BinaryResources.GetInt(0) <> 0
                        DeepCommandManager.ResetAllCommand()
                        GoTo extrabjump18
                    End If
                    ' VB's And binds tighter than Or, so this reads ((HelicalEnabled And
                    ' HelicalPending-as-number equals the resource value) Or IsDeleteMode) AndAlso
                    ' a node was hit. Delete mode therefore reaches this block whatever the
                    ' helical flags are.
                    If (HelicalEnabled And If(HelicalPending, 1, 0) = BinaryResources.GetInt(1) Or IsDeleteMode) AndAlso closenessNode >= BinaryResources.GetInt(1) Then
                        ' For the five point-collecting commands, a click near a node snaps MouseX
                        ' and MouseY to it. It then jumps into the matching addStagePoint label
                        ' below, so the collected point lies exactly on the surface.
                        If DeepCommandManager.IsActive(TextDecoder.Decode("", 58833)) Then
                            MouseX = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).X
                            MouseY = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).Y
                            GoTo addStagePoint1
                        End If
                        If DeepCommandManager.IsActive(TextDecoder.Decode("", 59803)) Then
                            MouseX = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).X
                            MouseY = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).Y
                            GoTo addStagePoint2
                        End If
                        If DeepCommandManager.IsActive(TextDecoder.Decode("", 60383)) Then
                            MouseX = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).X
                            MouseY = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).Y
                            GoTo addStagePoint3
                        End If
                        If DeepCommandManager.IsActive(TextDecoder.Decode("", 61237)) Then
                            MouseX = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).X
                            MouseY = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).Y
                            GoTo addStagePoint4
                        End If
                        If DeepCommandManager.IsActive(TextDecoder.Decode("", 58702)) Then
                            MouseX = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).X
                            MouseY = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).Y
                            GoTo addStagePoint5
                        End If
                        ' Node deletion first checks for a line load or surcharge under the
                        ' cursor. If one is there, the user is asked about the load instead. A
                        ' confirmed answer jumps into the deleteLineLoad or deleteSurcharge code
                        ' further down, with closenessNode replaced by the load's index.
                        If DeepCommandManager.IsActive(TextDecoder.Decode("", 60712)) Or IsDeleteMode Then
                            firstIndex = BinaryResources.GetInt(1)
                            lastIndex = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                            lineLoadIndex = PathDetection.DetectLineLoadPixel(CountryLookup.Project3D.DesignSections(activeSection).LineLoads, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                            surchargeIndex = PathDetection.DetectSurchargePixel(CountryLookup.Project3D.DesignSections(activeSection).Surcharges, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                            ' The outer test passes when at least one of the two detections
                            ' returned an index at or above the resource threshold. The three
                            ' inner tests then pick a line-load prompt, a surcharge prompt, or the
                            ' chooser for both.
                            If Not (lineLoadIndex < BinaryResources.GetInt(1) And surchargeIndex < BinaryResources.GetInt(1)) Then
                                If If(lineLoadIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And surchargeIndex < BinaryResources.GetInt(1) Then
                                    messageText = TextDecoder.Decode("", 61044) & lineLoadIndex & TextDecoder.Decode("", 60681)
                                    messageText = messageText & TextDecoder.Decode("", 61016)
                                    answer = MsgBox(messageText, BinaryResources.GetInt(2), TextDecoder.Decode("", 63433))
                                    If answer = BinaryResources.GetInt(17) Then
                                        closenessNode = lineLoadIndex
                                        GoTo deleteLineLoad
                                    End If
                                End If
                                If If(surchargeIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And lineLoadIndex < BinaryResources.GetInt(1) Then
                                    messageText = TextDecoder.Decode("", 57987) & surchargeIndex & TextDecoder.Decode("", 60681)
                                    messageText = messageText & TextDecoder.Decode("", 60107)
                                    answer = MsgBox(messageText, BinaryResources.GetInt(2), TextDecoder.Decode("", 63433))
                                    If answer = BinaryResources.GetInt(17) Then
                                        closenessNode = surchargeIndex
                                        GoTo deleteSurcharge
                                    End If
                                End If
                                If If(lineLoadIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(surchargeIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                                    ' Message pieces go into a fixed-size array and are joined
                                    ' with String.Concat, which treats unset (Nothing) slots as
                                    ' empty strings.
                                    Dim deleteParts(BinaryResources.GetInt(16) - 1) As String
                                    deleteParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62617)
                                    deleteParts(BinaryResources.GetInt(0)) = CStr(lineLoadIndex)
                                    deleteParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59689)
                                    deleteParts(BinaryResources.GetInt(2)) = CStr(surchargeIndex)
                                    deleteParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60681)
                                    messageText = String.Concat(deleteParts)
                                    messageText = messageText & TextDecoder.Decode("", 62072)
                                    ' The chooser receives answer as an argument, and the choice
                                    ' is read back from it afterwards. An answer matching neither
                                    ' value falls through to node deletion.
                                    Dim deleteChooser As New FRM_EDIT_3(stageIndex, messageText, lineLoadIndex, surchargeIndex, answer, BinaryResources.GetInt(0) <> 0, nSectionCur)
                                    If answer = BinaryResources.GetInt(0) Then
                                        closenessNode = lineLoadIndex
                                        GoTo deleteLineLoad
                                    ElseIf answer = BinaryResources.GetInt(3) Then
                                        closenessNode = surchargeIndex
                                        GoTo deleteSurcharge
                                    End If
                                End If
                            End If
                            ' The first and last surface nodes cannot be deleted; they only
                            ' produce a warning. When the surface has a single node, firstIndex
                            ' equals lastIndex and the first-node warning is shown. An interior
                            ' node is erased after confirmation.
                            Select Case closenessNode
                                Case firstIndex
                                    warning = TextDecoder.Decode("", 62661)
                                    warning = warning & TextDecoder.Decode("", 58945)
                                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                                        warning = TextDecoder.Decode("", 60327)
                                    End If
                                    ' The warning uses the title chosen at the top from
                                    ' StageCount.
                                    MsgBox(warning, BinaryResources.GetInt(1), messageTitle)
                                    GoTo extrabjump18
                                Case lastIndex
                                    warning = TextDecoder.Decode("", 62026)
                                    warning = warning & TextDecoder.Decode("", 58945)
                                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                                        warning = TextDecoder.Decode("", 61398)
                                    End If
                                    MsgBox(warning, BinaryResources.GetInt(1), messageTitle)
                                    GoTo extrabjump18
                                Case Else
                                    Beep()
                                    warning = TextDecoder.Decode("", 58931)
                                    warning = warning & TextDecoder.Decode("", 60534)
                                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                                        warning = TextDecoder.Decode("", 59058)
                                    End If
                                    ' Only the answer equal to resource value 17 continues to the
                                    ' erase; any other answer ends the press.
                                    If MsgBox(warning, BinaryResources.GetInt(15), messageTitle) <> BinaryResources.GetInt(17) Then GoTo extrabjump18
                                    ' After erasing, the parent's surface surcharges and surface
                                    ' line loads are refitted to the changed surface. Each is in
                                    ' its own Try, so one failure does not block the other.
                                    SummaryTableBuilder.Erase_SurfacePoint(CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex), closenessNode, BinaryResources.GetInt(0) <> 0)
                                    Try
                                        SummaryTableBuilder.AdjustSurfaceLoads(CountryLookup.Project3D.DesignSections(sectionIndex))
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ' Line loads are visited from the resource start to Count
                                        ' minus the step, and only those flagged IsSurface are
                                        ' refitted.
                                        For k = BinaryResources.GetInt(1) To CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                                            If CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads(k).IsSurface Then
                                                SummaryTableBuilder.AdjustSurfaceLineLoad(CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads(k), CountryLookup.Project3D.DesignSections(sectionIndex).Stages(), CountryLookup.Project3D.DesignSections(sectionIndex))
                                            End If
                                        Next k
                                    Catch ex As Exception
                                    End Try
                                    UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                                    UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                                    refreshNeeded = BinaryResources.GetInt(0) <> 0
                                    GoTo extrabjump18
                            End Select
                        End If
                    End If
                    ' Editing a surface node opens a coordinates form bounded by its neighbours,
                    ' and the two flags tell the form which case applies. For node 0 or the last
                    ' index, coordA and coordB come from a single surface node and the vertical
                    ' bounds are the profile's Ymin and Ymax. For an interior node, X comes from
                    ' the previous node and Y from the next.
                    If HelicalEnabled And HelicalPending Then
                        Select Case closenessNode
                            Case 0
                                coordA = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(BinaryResources.GetInt(1)).X
                                coordB = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(BinaryResources.GetInt(1)).Y
                                coordC = CountryLookup.Project3D.DesignSections(sectionIndex).GroundProfile.Ymin
                                coordD = CountryLookup.Project3D.DesignSections(sectionIndex).GroundProfile.Ymax
                                justFirstPoint = BinaryResources.GetInt(1) <> 0
                                justSecondPoint = BinaryResources.GetInt(0) <> 0
                            Case foundIndex
                                coordA = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(foundIndex).X
                                coordB = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(foundIndex).Y
                                coordC = CountryLookup.Project3D.DesignSections(sectionIndex).GroundProfile.Ymin
                                coordD = CountryLookup.Project3D.DesignSections(sectionIndex).GroundProfile.Ymax
                                justFirstPoint = BinaryResources.GetInt(1) <> 0
                                justSecondPoint = BinaryResources.GetInt(0) <> 0
                            Case Is < foundIndex
                                coordA = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode - BinaryResources.GetInt(0)).X
                                coordB = CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode + BinaryResources.GetInt(0)).Y
                                coordC = CountryLookup.Project3D.DesignSections(sectionIndex).GroundProfile.Ymin
                                coordD = CountryLookup.Project3D.DesignSections(sectionIndex).GroundProfile.Ymax
                                justFirstPoint = BinaryResources.GetInt(0) <> 0
                                justSecondPoint = BinaryResources.GetInt(0) <> 0
                        End Select
                        ' Before node editing, the anchors' load groups are hit-tested, then the
                        ' trapezoidal stage segments of the anchor at a resource index. A hit
                        ' opens the matching form instead and ends the press with a refresh.
                        groupIndex = PathDetection.DetectLoadGroupPixel(CountryLookup.Project3D.DesignSections(activeSection).Anchors3, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                        If groupIndex >= BinaryResources.GetInt(1) Then
                            ' FRM_LoadGroup gets the hit anchor's MyLoads, read from
                            ' activeSection, together with the stage index.
                            Dim loadGroupForm As New FRM_LoadGroup(CountryLookup.Project3D.DesignSections(activeSection).Anchors3(groupIndex).MyLoads, stageIndex)
                            refreshNeeded = BinaryResources.GetInt(0) <> 0
                            HelicalEnabled = BinaryResources.GetInt(1) <> 0
                            ShowContextMenu = BinaryResources.GetInt(1) <> 0
                            GoTo extrabjump18
                        End If
                        ' The loop runs from the resource step to the segment count and reads
                        ' segment i minus that step, shifting the loop bounds onto the list index.
                        For i = BinaryResources.GetInt(0) To CountryLookup.Project3D.DesignSections(activeSection).Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments.Count Step BinaryResources.GetInt(0)
                            groupIndex = PathDetection.DetectLoadGroupTrapPixel(CountryLookup.Project3D.DesignSections(activeSection).Anchors3(BinaryResources.GetInt(1)).myLoadsTrap.StageSegments(i - BinaryResources.GetInt(0)), AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                            If groupIndex >= BinaryResources.GetInt(1) Then
                                ' The trapezoid form is built from the selected load case's anchor
                                ' and stage count, and it is shown modally before a refresh is
                                ' requested.
                                Dim trapForm As New TrapSetupForm(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Anchors3(BinaryResources.GetInt(1)).myLoadsTrap, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Nstages)
                                trapForm.ShowDialog()
                                refreshNeeded = BinaryResources.GetInt(0) <> 0
                                HelicalEnabled = BinaryResources.GetInt(1) <> 0
                                ShowContextMenu = BinaryResources.GetInt(1) <> 0
                                GoTo extrabjump18
                            End If
                        Next i
                        ' The same load-under-cursor check as for deletion, but a confirmed answer
                        ' builds the load's editor and jumps to adjustloads6, skipping the
                        ' coordinates form.
                        lineLoadIndex = PathDetection.DetectLineLoadPixel(CountryLookup.Project3D.DesignSections(activeSection).LineLoads, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                        surchargeIndex = PathDetection.DetectSurchargePixel(CountryLookup.Project3D.DesignSections(activeSection).Surcharges, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                        If Not (lineLoadIndex < BinaryResources.GetInt(1) And surchargeIndex < BinaryResources.GetInt(1)) Then
                            If If(lineLoadIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And surchargeIndex < BinaryResources.GetInt(1) Then
                                messageText = TextDecoder.Decode("", 61044) & lineLoadIndex & TextDecoder.Decode("", 60681)
                                messageText = messageText & TextDecoder.Decode("", 57899)
                                answer = MsgBox(messageText, BinaryResources.GetInt(2), TextDecoder.Decode("", 63433))
                                If answer = BinaryResources.GetInt(17) Then
                                    Try
                                        Dim lineLoadEditor As New FRM_EditLineLoad(lineLoadIndex, stageIndex, nSectionCur)
                                        HelicalEnabled = BinaryResources.GetInt(1) <> 0
                                        ShowContextMenu = BinaryResources.GetInt(1) <> 0
                                        GoTo adjustloads6
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                            If If(surchargeIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And lineLoadIndex < BinaryResources.GetInt(1) Then
                                messageText = TextDecoder.Decode("", 57987) & surchargeIndex & TextDecoder.Decode("", 60681)
                                messageText = messageText & TextDecoder.Decode("", 59371)
                                answer = MsgBox(messageText, BinaryResources.GetInt(2), TextDecoder.Decode("", 63433))
                                If answer = BinaryResources.GetInt(17) Then
                                    Try
                                        Dim surfaceLoadEditor As New FRM_EditSurfaceLoad(surchargeIndex, stageIndex, nSectionCur)
                                        refreshNeeded = BinaryResources.GetInt(0) <> 0
                                        UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                                        HelicalEnabled = BinaryResources.GetInt(1) <> 0
                                        ShowContextMenu = BinaryResources.GetInt(1) <> 0
                                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                                        GoTo adjustloads6
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                            If If(lineLoadIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(surchargeIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                                Dim editParts(BinaryResources.GetInt(16) - 1) As String
                                editParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62617)
                                editParts(BinaryResources.GetInt(0)) = CStr(lineLoadIndex)
                                editParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59689)
                                editParts(BinaryResources.GetInt(2)) = CStr(surchargeIndex)
                                editParts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60681)
                                messageText = String.Concat(editParts)
                                messageText = messageText & TextDecoder.Decode("", 62687)
                                ' No jump follows the chooser for both loads, so the node's
                                ' coordinates form still opens afterwards.
                                Dim editChooser As New FRM_EDIT_3(stageIndex, messageText, lineLoadIndex, surchargeIndex, answer, BinaryResources.GetInt(1) <> 0, nSectionCur)
                            End If
                        End If
                        ' The form gets the node's current coordinates plus the bounds chosen
                        ' above. If GetValues returns False, the press ends without any refresh.
                        Dim coordinatesForm As New FRM_Coordinates(CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).X, CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).LeftSurface(closenessNode).Y, justFirstPoint, justSecondPoint, coordA, coordB, coordC, coordD, nSectionCur)
                        If Not coordinatesForm.GetValues Then GoTo extrabjump18
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                        refreshNeeded = BinaryResources.GetInt(0) <> 0
' Reached after a node edit or a load edit. Every surface surcharge and surface line load of the
' parent is refitted to all stages so the loads follow the edited surface; each list is handled in
' its own Try.
adjustloads6:
                        Try
                            foundIndex = CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges.Count - BinaryResources.GetInt(0)
                            For i = BinaryResources.GetInt(1) To foundIndex Step BinaryResources.GetInt(0)
                                If CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges(i).IsSurface Then
                                    SummaryTableBuilder.AdjustSurfaceSurcharge(CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges(i), CountryLookup.Project3D.DesignSections(sectionIndex).Stages(), CountryLookup.Project3D.DesignSections(sectionIndex))
                                End If
                            Next i
                        Catch ex As Exception
                        End Try
                        Try
                            foundIndex = CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads.Count - BinaryResources.GetInt(0)
                            For i = BinaryResources.GetInt(1) To foundIndex Step BinaryResources.GetInt(0)
                                If CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads(i).IsSurface Then
                                    SummaryTableBuilder.AdjustSurfaceLineLoad(CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads(i), CountryLookup.Project3D.DesignSections(sectionIndex).Stages(), CountryLookup.Project3D.DesignSections(sectionIndex))
                                End If
                            Next i
                        Catch ex As Exception
                        End Try
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                        refreshNeeded = BinaryResources.GetInt(0) <> 0
                        GoTo extrabjump18
                    End If
                End If
                ' This command only counts here. ClickCount is advanced, the press ends while the
                ' count is still below the step, and otherwise the count is reset.
                If DeepCommandManager.IsActive(TextDecoder.Decode("", 58589)) Then
                    ClickCount += BinaryResources.GetInt(0)
                    If ClickCount < BinaryResources.GetInt(0) Then GoTo extrabjump18
                    ClickCount = BinaryResources.GetInt(1)
                    GoTo extrabjump18
                End If
                ' Deletion away from surface nodes tries a helical support, then a surcharge, then
                ' a line load under the cursor. Each asks for confirmation with wording chosen by
                ' StageCount, and declining moves on to the next kind.
                If DeepCommandManager.IsActive(TextDecoder.Decode("", 60712)) Or IsDeleteMode Then
                    closenessNode = PathDetection.DetectHelicalSupportPixel(CountryLookup.Project3D.DesignSections(activeSection).Anchors3, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                    If closenessNode >= BinaryResources.GetInt(1) Then
                        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                            ' The MsgBox result is kept in foundIndex and compared with resource
                            ' value 17 as the confirming answer.
                            foundIndex = MsgBox(TextDecoder.Decode("", 58107), BinaryResources.GetInt(15), TextDecoder.Decode("", 57464))
                        Else
                            foundIndex = MsgBox(TextDecoder.Decode("", 57598), BinaryResources.GetInt(15), TextDecoder.Decode("", 61180))
                        End If
                        If foundIndex = BinaryResources.GetInt(17) Then
                            ' A support is erased through a new Helical_Pile instance acting on
                            ' the parent's anchor list and section.
                            Dim helicalModel As New MOD_Helical.Helical_Pile()
                            helicalModel.Erase_HelicalSupport(closenessNode, CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3, CountryLookup.Project3D.DesignSections(sectionIndex), BinaryResources.GetInt(0) <> 0)
                            UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                            UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                            refreshNeeded = BinaryResources.GetInt(0) <> 0
                            GoTo extrabjump18
                        End If
                    End If
                    closenessNode = PathDetection.DetectSurchargePixel(CountryLookup.Project3D.DesignSections(activeSection).Surcharges, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                    If closenessNode >= BinaryResources.GetInt(1) Then
                        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                            foundIndex = MsgBox(TextDecoder.Decode("", 57644), BinaryResources.GetInt(15), TextDecoder.Decode("", 62171))
                        Else
                            foundIndex = MsgBox(TextDecoder.Decode("", 58130), BinaryResources.GetInt(15), TextDecoder.Decode("", 62048))
                        End If
                        If foundIndex = BinaryResources.GetInt(17) Then
' Also entered from the node-deletion prompts, with closenessNode holding the surcharge index. The
' index was detected in activeSection's list, but removal is from the parent's list.
deleteSurcharge:
                            CountryLookup.Project3D.DesignSections(sectionIndex).Surcharges.RemoveAt(closenessNode)
                            UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                            UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                            refreshNeeded = BinaryResources.GetInt(0) <> 0
                            GoTo extrabjump18
                        End If
                    End If
                    closenessNode = PathDetection.DetectLineLoadPixel(CountryLookup.Project3D.DesignSections(activeSection).LineLoads, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                    If closenessNode >= BinaryResources.GetInt(1) Then
                        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                            foundIndex = MsgBox(TextDecoder.Decode("", 58514), BinaryResources.GetInt(15), TextDecoder.Decode("", 60259))
                        Else
                            foundIndex = MsgBox(TextDecoder.Decode("", 63385), BinaryResources.GetInt(15), TextDecoder.Decode("", 59174))
                        End If
                        If foundIndex = BinaryResources.GetInt(17) Then
' Also entered from the node-deletion prompts, with closenessNode holding the line-load index;
' removal is from the parent's list.
deleteLineLoad:
                            CountryLookup.Project3D.DesignSections(sectionIndex).LineLoads.RemoveAt(closenessNode)
                            UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                            UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                            refreshNeeded = BinaryResources.GetInt(0) <> 0
                            GoTo extrabjump18
                        End If
                    End If
                End If
                ' Point collection for drawn commands. The first point (ClickCount 0) resets
                ' IsSymmetric. ReDim Preserve grows both shared arrays so index ClickCount exists
                ' while earlier points are kept; the point's X and Y are stored there and
                ' ClickCount advances. Node-snapped clicks arrive here by GoTo.
                If DeepCommandManager.IsActive(TextDecoder.Decode("", 58833)) Then
addStagePoint1:
                    If ClickCount = 0 Then
                        UnitConversions.IsSymmetric = BinaryResources.GetInt(0) <> 0
                    End If
                    ReDim Preserve UnitConversions.NodalLoads(ClickCount + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve UnitConversions.NodalDisplacements(ClickCount + BinaryResources.GetInt(0) - 1)
                    UnitConversions.NodalLoads(ClickCount) = MouseX
                    UnitConversions.NodalDisplacements(ClickCount) = MouseY
                    ClickCount += BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(sectionIndex).IsPrecast = BinaryResources.GetInt(0) <> 0
                ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 59803)) Then
' Same collection for another command; this label and the next two are also GoTo targets for
' node-snapped clicks.
addStagePoint2:
                    If ClickCount = 0 Then
                        UnitConversions.IsSymmetric = BinaryResources.GetInt(0) <> 0
                    End If
                    ReDim Preserve UnitConversions.NodalLoads(ClickCount + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve UnitConversions.NodalDisplacements(ClickCount + BinaryResources.GetInt(0) - 1)
                    UnitConversions.NodalLoads(ClickCount) = MouseX
                    UnitConversions.NodalDisplacements(ClickCount) = MouseY
                    ClickCount += BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(sectionIndex).IsPrecast = BinaryResources.GetInt(0) <> 0
                ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 60383)) Then
addStagePoint3:
                    If ClickCount = 0 Then
                        UnitConversions.IsSymmetric = BinaryResources.GetInt(0) <> 0
                    End If
                    ReDim Preserve UnitConversions.NodalLoads(ClickCount + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve UnitConversions.NodalDisplacements(ClickCount + BinaryResources.GetInt(0) - 1)
                    UnitConversions.NodalLoads(ClickCount) = MouseX
                    UnitConversions.NodalDisplacements(ClickCount) = MouseY
                    ClickCount += BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(sectionIndex).IsPrecast = BinaryResources.GetInt(0) <> 0
                ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 61237)) Then
addStagePoint4:
                    If ClickCount = 0 Then
                        UnitConversions.IsSymmetric = BinaryResources.GetInt(0) <> 0
                    End If
                    ReDim Preserve UnitConversions.NodalLoads(ClickCount + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve UnitConversions.NodalDisplacements(ClickCount + BinaryResources.GetInt(0) - 1)
                    UnitConversions.NodalLoads(ClickCount) = MouseX
                    UnitConversions.NodalDisplacements(ClickCount) = MouseY
                    ClickCount += BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(sectionIndex).IsPrecast = BinaryResources.GetInt(0) <> 0
                ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 58702)) Then
addStagePoint5:
                    If ClickCount = 0 Then
                        UnitConversions.IsSymmetric = BinaryResources.GetInt(0) <> 0
                    End If
                    ReDim Preserve UnitConversions.NodalLoads(ClickCount + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve UnitConversions.NodalDisplacements(ClickCount + BinaryResources.GetInt(0) - 1)
                    UnitConversions.NodalLoads(ClickCount) = MouseX
                    UnitConversions.NodalDisplacements(ClickCount) = MouseY
                    ClickCount += BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(sectionIndex).IsPrecast = BinaryResources.GetInt(0) <> 0
                ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 62611)) Then
                    If ClickCount = 0 Then
                        UnitConversions.IsSymmetric = BinaryResources.GetInt(0) <> 0
                    End If
                    ReDim Preserve UnitConversions.NodalLoads(ClickCount + BinaryResources.GetInt(0) - 1)
                    ReDim Preserve UnitConversions.NodalDisplacements(ClickCount + BinaryResources.GetInt(0) - 1)
                    UnitConversions.NodalLoads(ClickCount) = MouseX
                    UnitConversions.NodalDisplacements(ClickCount) = MouseY
                    ClickCount += BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(sectionIndex).IsPrecast = BinaryResources.GetInt(0) <> 0
                ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 60090)) Then
                    ClickCount += BinaryResources.GetInt(0)
                    If ClickCount = BinaryResources.GetInt(0) Then
                        _clickXs(BinaryResources.GetInt(0)) = MouseX
                        _clickYs(BinaryResources.GetInt(0)) = MouseY
                        TempSurcharge_PassFirstPoint(CountryLookup.Project3D.DesignSections(sectionIndex), stageIndex, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                    ElseIf ClickCount >= BinaryResources.GetInt(3) Then
                        _clickXs(BinaryResources.GetInt(3)) = MouseX
                        ' Copying the start Y gives the end point the start's elevation, wherever
                        ' the cursor is vertically.
                        _clickYs(BinaryResources.GetInt(3)) = _clickYs(BinaryResources.GetInt(0))
                        Try
                            CalculationModule.DefaultHandler.AddNewSurfaceSurchargeWithForm(CountryLookup.Project3D.DesignSections, sectionIndex, _clickXs(BinaryResources.GetInt(0)), _clickYs(BinaryResources.GetInt(0)), _clickXs(BinaryResources.GetInt(3)), _clickYs(BinaryResources.GetInt(3)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), stageIndex, BinaryResources.GetInt(0) <> 0)
                        Catch ex As Exception
                        End Try
                        ClickCount = BinaryResources.GetInt(1)
                        SummaryTableBuilder.ExamineAllLinks(sectionIndex, CountryLookup.Project3D.DesignSections)
                        UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                        UnitConversions.FirstDigit = BinaryResources.GetInt(1)
                        refreshNeeded = BinaryResources.GetInt(0) <> 0
                        DeepCommandManager.ResetAllCommand()
                    Else
                        ClickCount = BinaryResources.GetInt(1)
                    End If
                Else
                    ' When activeSection's analysis mode is at most the resource value, a helical
                    ' support under the cursor opens its form if HelicalPending is set. Accepted
                    ' values request a refresh, and the form is then shown and disposed inside its
                    ' own Try.
                    Try
                        foundIndex = -1
                        If CountryLookup.Project3D.DesignSections(activeSection).DeepFNDanalysisMode <= BinaryResources.GetInt(1) Then
                            foundIndex = PathDetection.DetectHelicalSupportPixel(CountryLookup.Project3D.DesignSections(activeSection).Anchors3, AnchorPoint.X, AnchorPoint.Y, diameterIsComplex)
                            If foundIndex >= BinaryResources.GetInt(1) AndAlso HelicalPending Then
                                Dim helicalForm As New FRM_HelicalPileSupport(foundIndex, stageIndex, nSectionCur, windowIsOpening)
                                HelicalEnabled = BinaryResources.GetInt(1) <> 0
                                ShowContextMenu = BinaryResources.GetInt(1) <> 0
                                If helicalForm.GetValues Then
                                    UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
                                    UnitConversions.FlagFe = BinaryResources.GetInt(0) <> 0
                                    refreshNeeded = BinaryResources.GetInt(0) <> 0
                                End If
                                Try
                                    helicalForm.Show()
                                    helicalForm.Dispose()
                                Catch ex As Exception
                                End Try
                                GoTo extrabjump18
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ' In delete mode a water line under the cursor can be removed after
                    ' confirmation. Only the current stage's water data changes: its UseWaterLine
                    ' flag is reassigned and its custom surface is cleared.
                    If CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).WaterData.UseWaterLine Then
                        closenessNode = PathDetection.DetectWaterPixel(CountryLookup.Project3D.DesignSections(activeSection), AnchorPoint.X, AnchorPoint.Y, diameterIsComplex, stageIndex)
                        If closenessNode >= BinaryResources.GetInt(1) AndAlso IsDeleteMode Then
                            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                                prompt = TextDecoder.Decode("", 62514)
                                messageText = UnitConversions.AppTitle & TextDecoder.Decode("", 62863)
                            Else
                                prompt = TextDecoder.Decode("", 57424)
                                messageText = TextDecoder.Decode("", 58459)
                            End If
                            If MsgBox(prompt, BinaryResources.GetInt(15), messageText) = BinaryResources.GetInt(17) Then
                                CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).WaterData.UseWaterLine = BinaryResources.GetInt(1) <> 0
                                CountryLookup.Project3D.DesignSections(sectionIndex).Stages(stageIndex).WaterData.CustomSurface = Nothing
                            End If
                        End If
                    End If
                    ' A click that reaches the end of the default branch without a hit resets
                    ' ClickCount.
                    ClickCount = BinaryResources.GetInt(1)
                End If
            End If
' Every handled path joins here, and the click count is published to UnitConversions.ActiveTab. An
' exception anywhere above skips this and goes straight to skipcode.
extrabjump18:
            UnitConversions.ActiveTab = ClickCount
        Catch ex As Exception
        End Try
' Reached from the skipped button, from the normal end and after an exception, so IsDeleteMode is
' reassigned after every press.
skipcode:
        IsDeleteMode = BinaryResources.GetInt(1) <> 0
        ' A refresh recomputes both load sets of every anchor in the parent: MyLoads with -1 and
        ' myLoadsTrap with the anchor index i. Links are then re-examined against the edited data.
        If refreshNeeded Then
            If CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3.Count <> 0 Then
                For i = BinaryResources.GetInt(1) To CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(i).MyLoads.CalculateAllLoadsAllStages(CountryLookup.Project3D.DesignSections(sectionIndex), -1)
                    CountryLookup.Project3D.DesignSections(sectionIndex).Anchors3(i).myLoadsTrap.CalculateAllLoadsAllStages(CountryLookup.Project3D.DesignSections(sectionIndex), i)
                Next i
            End If
            SummaryTableBuilder.ExamineAllLinks(sectionIndex, CountryLookup.Project3D.DesignSections)
        End If
        ' The parent is invalidated only when something changed, while DrawRoutines123 runs on
        ' every press.
        If UnitConversions.ShowNews Or refreshNeeded Then
            UnitConversions.ShowNews = BinaryResources.GetInt(0) <> 0
            Parent.Invalidate()
        End If
        DrawRoutines123()
    End Sub

End Class
