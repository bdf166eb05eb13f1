Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form




#Region "Ribbon Control and Design Sections"
    ''' <summary>
    ''' Deletes the selected section after a Yes/No prompt. With only one section (upper bound 0),
    ''' nothing is deleted. If any other section links to this one, deletion is refused and those
    ''' sections are listed. Otherwise the section's tabs are closed, later sections move down one
    ''' slot, and links and tab forms are renumbered. The list and tree are rebuilt afterwards
    ''' except on the refusal path, which leaves through Exit Sub.
    ''' </summary>
    Private Sub deleteDesignSection()
        Try
            Dim MsgBack As Integer
            Dim Msg As String = ""
            Dim MsgTitle As String = ""
            Dim Msg4 As String = ""
            If UnitConversions.StageCount = 1 Then
                MsgTitle = UnitConversions.AppTitle & " Design Section"
                Msg = "Are you sure that you would like to delete this design section?"
                Msg += "(A design section will not be deleted if other linked design sections exist.)"
            Else
                MsgTitle = UnitConversions.AppTitle & " Pile Design Section"
                Msg = "Are you sure that you would like to delete this pile design section?"
                Msg += "Any linked section will be deleted as well."
            End If
            ' MsgBack first holds the MsgBoxResult and is then reused to hold the upper bound of
            ' the sections array.
            MsgBack = MsgBox(Msg, MsgBoxStyle.YesNo, MsgTitle)
            Dim ThisDS As Integer
            ThisDS = UnitConversions.SelectedLoadCase
            Dim nLinked As Integer
            ' nLinked starts at -1, so after the scan it equals the number of linking sections
            ' minus one. A value of 0 or more means at least one link exists.
            nLinked = -1
            Dim LinkedSections() As Integer = Nothing
            If MsgBack = MsgBoxResult.Yes Then 'Yes, delete
                MsgBack = CountryLookup.DesignSections.GetUpperBound(0)
                ' Requires at least two sections, so the last remaining section is never removed.
                If MsgBack > 0 Then
                    Dim i As Integer
                    Try
                        For i = 0 To MsgBack
                            If i <> ThisDS Then
                                If CountryLookup.Project3D.DesignSections(i).LinkToDesignSection = True And
                                    CountryLookup.Project3D.DesignSections(i).LinkIndex = ThisDS Then
                                    nLinked += 1
                                    ' The array grows one slot per linking section so that it
                                    ' always holds exactly nLinked + 1 entries.
                                    ReDim Preserve LinkedSections(0 To nLinked)
                                    LinkedSections(nLinked) = i
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                    If nLinked >= 0 Then
                        For i = 0 To nLinked
                            ' Each entry is written as index, dash, name, comma. For example,
                            ' sections 2 "A" and 4 "B" give "2 - A, 4 - B, ".
                            Msg4 += LinkedSections(i) & " - " & CountryLookup.Project3D.DesignSections(LinkedSections(i)).Name & ", "
                        Next

                        If UnitConversions.StageCount = 1 Then
                            MsgTitle = "You Can Not Delete This Design Section"
                            Msg = "This design section can not be deleted."
                            Msg += "The following design sections are linked to this section:"
                            Msg += Msg4
                        Else
                            MsgTitle = "You Can Not Delete This Piling Section"
                            Msg = "This piling section can not be deleted."
                            Msg += "The following piling sections are linked to this section:"
                            Msg += Msg4
                        End If


                        MsgBox(Msg, MsgBoxStyle.OkOnly, MsgTitle)
                        Exit Sub
                    Else
                        Try
                            ' Tabs are matched to the section by name. Each match is dropped from
                            ' tabFormHash as well as from the tab control, so the map keeps no
                            ' stale page.
                            For Each tt As TabPage In Me.DesignSectionTabs.TabPages
                                If tt.Text = CountryLookup.Project3D.DesignSections(ThisDS).Name Then
                                    tabFormHash.Remove(tt)
                                    Me.DesignSectionTabs.TabPages.Remove(tt)
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        ' Deleting the last index needs no shifting. The array is cut by one and
                        ' the list selection returns to the first entry.
                        If ThisDS = MsgBack Then 'if we are deleting the last section, then reduce the number 
                            ReDim Preserve CountryLookup.Project3D.DesignSections(0 To MsgBack - 1)
                            Me.DesignSectionList.SelectedIndices.Clear()
                            Me.DesignSectionList.SelectedIndices.Add(0)
                        Else
                            ' Each later section is copied one slot down through
                            ' Copy_DesignSection, starting at the deleted index. The link flag and
                            ' index are read from the source before the copy and written back
                            ' afterwards, so the moved section ends up with exactly those values.
                            For i = UnitConversions.SelectedLoadCase To MsgBack - 1
                                Dim LinkToDesignSection As Boolean
                                Dim LinkIndex As Integer
                                LinkToDesignSection = CountryLookup.Project3D.DesignSections(i + 1).LinkToDesignSection
                                LinkIndex = CountryLookup.Project3D.DesignSections(i + 1).LinkIndex
                                SummaryTableBuilder.Copy_DesignSection(CountryLookup.Project3D.DesignSections(i + 1), CountryLookup.Project3D.DesignSections(i), True, True, True, True, True, True, True, True, True, True)
                                CountryLookup.Project3D.DesignSections(i).LinkToDesignSection = LinkToDesignSection
                                CountryLookup.Project3D.DesignSections(i).LinkIndex = LinkIndex
                                ' A link pointing above the deleted slot moves down with its
                                ' target. For example, deleting index 1 moves a section that
                                ' linked to 3 so that it links to 2.
                                If CountryLookup.Project3D.DesignSections(i).LinkIndex > ThisDS Then
                                    CountryLookup.Project3D.DesignSections(i).LinkIndex -= 1
                                End If
                                ' A link that would now point to the section itself, or below
                                ' zero, is cleared and reset to index 0.
                                If CountryLookup.Project3D.DesignSections(i).LinkIndex < 0 Or CountryLookup.Project3D.DesignSections(i).LinkIndex = i Then
                                    CountryLookup.Project3D.DesignSections(i).LinkToDesignSection = False
                                    CountryLookup.Project3D.DesignSections(i).LinkIndex = 0
                                End If
                            Next
                            ' After the shift, the last slot duplicates the one before it and is
                            ' cut off.
                            ReDim Preserve CountryLookup.Project3D.DesignSections(0 To MsgBack - 1)
                            Me.DesignSectionList.SelectedIndices.Clear()
                            ' Math.Min keeps the selection inside the shortened array. For
                            ' example, selecting 3 out of a new upper bound of 2 selects 2.
                            Me.DesignSectionList.SelectedIndices.Add(Math.Min(MsgBack - 1, UnitConversions.SelectedLoadCase))
                        End If
                        'Update the selected section var.
                        Try
                            ' Each open tab's FormMainNew is looked up through tabFormHash. A form
                            ' whose nSectionCur is above the deleted index is moved down by one so
                            ' that it follows the shifted array.
                            For i = 0 To Me.DesignSectionTabs.TabPages.Count - 1
                                Dim xj As Integer
                                Dim ss As FormMainNew
                                ss = tabFormHash.Item(Me.DesignSectionTabs.TabPages(i))
                                xj = ss.nSectionCur
                                If xj > ThisDS Then
                                    ss.nSectionCur = Math.Max(0, xj - 1)
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        ' Reached after a No answer, after a successful delete, and when only one section exists.
        ' The refusal path exits earlier.
        Try
            Update_DesignSectionElegant(Me.DesignSectionList, CountryLookup.Project3D.DesignSections)
        Catch ex As Exception

        End Try
        Try
            SummaryTableBuilder.Update_TreeALL(Me.SectionTree, False, 0, True)
        Catch ex As Exception

        End Try
    End Sub
#End Region


#Region "Delete Design Secions From the menus"
    Private Sub MNU_Section_DEL_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles DeleteSectionMenuItem.Click
        deleteDesignSection()
        updateSectionListImages()
    End Sub

#End Region
#Region "Section Views from the Menu Item"

    ''' <summary>
    ''' Selects the existing tab whose title equals the selected section's name. A new view is
    ''' created only when no such tab exists. kk counts tab positions because For Each gives no
    ''' index.
    ''' </summary>
    Private Sub MNU_Section_VIEW_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ViewSectionMenuItem.Click, DesignSectionList.DoubleClick, ViewSectionButton.Click
        'Check if this section is already open
        If UnitConversions.SelectedLoadCase < 0 Then Exit Sub
        Try
            Dim xx As String
            xx = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Name
            Dim kk As Integer
            kk = -1
            For Each t As TabPage In Me.DesignSectionTabs.TabPages
                kk += 1
                If t.Text = xx Then
                    t.Focus()
                    DesignSectionTabs.SelectTab(kk)
                    Exit Sub
                End If
            Next
            newDesignSectionView()
        Catch ex As Exception

        End Try
    End Sub

#End Region
#Region "Buttons for View, ADD, DEL open Form"


    ''' <summary>
    ''' Opens FRM_SPT for the selected section with a second argument of 0. All sections are reset
    ''' only when GetValues returns True. The SPT combo and the views are refreshed either way.
    ''' </summary>
    Private Sub BTN_SPT_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles SptSplitButton.ButtonClick
        If (New FRM_SPT(UnitConversions.SelectedLoadCase, 0).GetValues) Then
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections)
        End If
        Update_SPTListElegant(Me.DcpComboBox, CountryLookup.Project3D.SptRecords)
        refreshViews()
    End Sub

    ''' <summary>
    ''' Gives the parent of the selected section one clone per SPT record. The parent keeps record
    ''' 0. Each further record i gets a section appended by ADD_DesignSection from the parent, with
    ''' SPTindex i and a name built from the parent's name, " - " and the record name. Nothing
    ''' happens when there are no records.
    ''' </summary>
    Private Sub BTN_SPT_Clone_DS_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles CloneDsSptButton.Click
        Dim ubound As Integer = CountryLookup.DesignSections.GetUpperBound(0)
        Dim NSPT As Integer = -1
        If CountryLookup.Project3D.SptRecords Is Nothing Then Exit Sub
        NSPT = CountryLookup.Project3D.SptRecords.Count - 1
        If NSPT < 0 Then Exit Sub
        Dim MySectionIndex As Integer = UnitConversions.SelectedLoadCase
        MySectionIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, MySectionIndex)
        CountryLookup.Project3D.DesignSections(MySectionIndex).SPTindex = 0
        ' SPTindex 0 is written to the parent before any clone is made, and its links are examined
        ' straight away.
        SummaryTableBuilder.ExamineAllLinks(MySectionIndex, CountryLookup.Project3D.DesignSections)


        If NSPT > 0 Then
            Dim i As Integer
            For i = 1 To NSPT
                SummaryTableBuilder.ADD_DesignSection(CountryLookup.Project3D.DesignSections, MySectionIndex, False)
                ubound = CountryLookup.DesignSections.GetUpperBound(0)
                CountryLookup.Project3D.DesignSections(ubound).SPTindex = i
                ' Clones are named before the parent is renamed, so they carry the parent's name
                ' from before this handler ran. For example, parent "P" with records R0, R1 and R2
                ' gives "P - R1" and "P - R2".
                CountryLookup.Project3D.DesignSections(ubound).Name = CountryLookup.Project3D.DesignSections(MySectionIndex).Name & " - " & CountryLookup.Project3D.SptRecords(i).Name
            Next
            ' The parent's new name is built from section 0's name and record 0's name.
            CountryLookup.Project3D.DesignSections(MySectionIndex).Name = CountryLookup.Project3D.DesignSections(0).Name & " - " & CountryLookup.Project3D.SptRecords(0).Name
            Update_DesignSectionElegant(Me.DesignSectionList, CountryLookup.Project3D.DesignSections)
            Me.DesignSectionList.SelectedIndices.Clear()
            Me.DesignSectionList.SelectedIndices.Add(ubound)
            ' The list selection and SelectedLoadCase move to the last clone appended.
            UnitConversions.SelectedLoadCase = ubound
            Try
                SummaryTableBuilder.Update_TreeALL(Me.SectionTree, False, 0, True)
            Catch ex As Exception

            End Try
        End If
        ' Runs whether NSPT is 0 or greater.
        CountryLookup.Project3D.DesignSections(MySectionIndex).Name = CountryLookup.Project3D.DesignSections(0).Name & " - " & CountryLookup.Project3D.SptRecords(0).Name
        refreshViews()
    End Sub

#End Region
#Region "Ribbon Button Click Events"


    ''' <summary>
    ''' The toggle's Pressed state is copied into the MemberFlags slot whose index comes from
    ''' BinaryResources.GetInt(74). The views then redraw to match.
    ''' </summary>
    Private Sub RBTN_Results_Axial_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles AxialResultsToggle.Click
        Dim i As Integer
        i = UnitConversions.SelectedLoadCase
        Select Case AxialResultsToggle.Pressed
            Case False
                UnitConversions.MemberFlags(BinaryResources.GetInt(74)) = False
            Case True
                UnitConversions.MemberFlags(BinaryResources.GetInt(74)) = True
        End Select
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same pattern in one line: the Pressed state goes straight into the flag slot from
    ''' GetInt(39).
    ''' </summary>
    Private Sub RBTN_Results_Axial_Ult_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles AxialUltResultsToggle.Click
        UnitConversions.MemberFlags(BinaryResources.GetInt(39)) = AxialUltResultsToggle.Pressed
        refreshViews()
    End Sub
    ''' <summary>
    ''' Copies the settlement toggle's Pressed state into the flag slot from GetInt(70) and redraws.
    ''' </summary>
    Private Sub RBTN_Results_Settlement2_PressedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsSettlement2ToggleButton.Click
        Dim i As Integer
        i = UnitConversions.SelectedLoadCase
        Select Case ResultsSettlement2ToggleButton.Pressed
            Case False
                UnitConversions.MemberFlags(BinaryResources.GetInt(70)) = False
            Case True
                UnitConversions.MemberFlags(BinaryResources.GetInt(70)) = True
        End Select
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the load-test toggle's Pressed state into the flag slot from GetInt(81) and redraws.
    ''' </summary>
    Private Sub RBTN_LoadTestData_PressedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles LoadTestDataToggle.Click
        Dim i As Integer
        i = UnitConversions.SelectedLoadCase
        Select Case LoadTestDataToggle.Pressed
            Case False
                UnitConversions.MemberFlags(BinaryResources.GetInt(81)) = False
            Case True
                UnitConversions.MemberFlags(BinaryResources.GetInt(81)) = True
        End Select
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub


#End Region
#Region "Ribbon Analysis Button Click Events"
    ''' <summary>
    ''' Opens the bearing analysis options form. The views are refreshed only when GetValues returns
    ''' True.
    ''' </summary>
    Private Sub Button1_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles DefaultActionButton.Click
        Dim frmBearingTestResultFrom As FRM_SPT_BearingAnalysisOptions
        frmBearingTestResultFrom = New FRM_SPT_BearingAnalysisOptions
        If frmBearingTestResultFrom.GetValues Then
            refreshViews()
        End If
    End Sub
#End Region
#Region "Load Test Data Form and View Selector"
    Private Sub BTN_LoadTests_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles LoadTestsButton.Click
        'Buttons for Load Tests Form
        Dim MyFrm As FRM_LoadTest
        ' The combo's first entry is not a load test, so positions are shifted down by one. Entry
        ' 0 gives -1, and entry 2 gives load test 1.
        Dim MyLoadTestIndex As Integer = LoadTestComboBox.SelectedIndex - 1
        MyFrm = New FRM_LoadTest(UnitConversions.SelectedLoadCase, MyLoadTestIndex)

        ' All design sections are reset only when GetValues returns True. The load test list and
        ' the views are refreshed either way.
        If MyFrm.GetValues Then
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections)
        End If
        Update_LoadTestListElegant(Me.LoadTestComboBox, CountryLookup.LoadTestRecords)
        refreshViews()
    End Sub
    ''' <summary>
    ''' Stores the chosen load test on the current stage of the selected section's parent, using the
    ''' parent's own CurrentStage. The write and the refresh happen only when the value actually
    ''' changes.
    ''' </summary>
    Private Sub CBX_LoadTest_UserChangeIndex(ByVal a As Object, ByVal b As System.EventArgs) Handles LoadTestComboBox.SelectedIndexChanged
        ' Skips changes raised while the tabs are being repopulated by code rather than by the
        ' user.
        If MyTabsAreUpdatingNow = True Then Exit Sub
        'Code to handle user changing the selected load test in the list of aviable load tests
        Try
            Dim DSindex As Integer
            Dim loadtestindex As Integer
            DSindex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            Dim selectedloadtestindex As Integer = CountryLookup.Project3D.DesignSections(DSindex).Stages(CountryLookup.Project3D.DesignSections(DSindex).CurrentStage).LoadTestIndex
            loadtestindex = LoadTestComboBox.SelectedIndex - 1

            If selectedloadtestindex <> loadtestindex Then
                CountryLookup.Project3D.DesignSections(DSindex).Stages(CountryLookup.Project3D.DesignSections(DSindex).CurrentStage).LoadTestIndex = loadtestindex

                Dim loadTestName As String
                ' Adding 1 undoes the offset and gives back the combo entry that was picked.
                loadTestName = LoadTestComboBox.Items(loadtestindex + 1)
                LoadTestComboBox.Text = loadTestName
                refreshViews()
                Me.Invalidate()
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Tab Control Mouse Events"

    ''' <summary>
    ''' Compares the released button with two values from BinaryResources. One match opens the
    ''' context menu at the click point, converted to screen coordinates. The other refreshes the
    ''' section panel and list selection for the selected section.
    ''' </summary>
    Private Sub TabControlDesignSection_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DesignSectionTabs.MouseUp
        If e.Button = BinaryResources.GetInt(903) Then
            Me.SecondaryContextMenuStrip.Show(Me.DesignSectionTabs.PointToScreen(New Point(e.X, e.Y)))
            Exit Sub
        End If

        If e.Button = BinaryResources.GetInt(2238) Then
            ' While the wizard is showing, the second branch does nothing.
            If UnitConversions.ShowWizard Then Exit Sub
            Try
                Dim ThisDsIndex As Integer
                ThisDsIndex = UnitConversions.SelectedLoadCase
                Dim ThisStageIndex As Integer
                ThisStageIndex = CountryLookup.Project3D.DesignSections(ThisDsIndex).CurrentStage
                UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(ThisDsIndex), CountryLookup.Project3D.DesignSections(ThisDsIndex).Stages(ThisStageIndex))
                Me.DesignSectionList.SelectedIndices.Clear()
                Me.DesignSectionList.SelectedIndices.Add(ThisDsIndex)
            Catch ex As Exception

            End Try
        End If

    End Sub
#End Region


#Region "Tab Control for Design Section Changed"
    ''' <summary>
    ''' Finds the section whose name equals the new tab's title and makes it the selected load case.
    ''' The first match wins. If none matches, SelectedLoadCase keeps its old value and the panel,
    ''' list and views are refreshed for that section.
    ''' </summary>
    Private Sub TabControlDesignSection_SelectedIndexChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles DesignSectionTabs.SelectedIndexChanged
        If UnitConversions.ShowWizard Then Exit Sub
        Try
            Dim xx As Integer
            xx = DesignSectionTabs.SelectedIndex
            Dim kk As Integer
            For kk = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                If DesignSectionTabs.TabPages(xx).Text = CountryLookup.Project3D.DesignSections(kk).Name Then
                    UnitConversions.SelectedLoadCase = kk
                    Exit For
                End If
            Next
            Dim ThisDsIndex As Integer
            ThisDsIndex = UnitConversions.SelectedLoadCase
            Dim ThisStageIndex As Integer
            ThisStageIndex = CountryLookup.Project3D.DesignSections(ThisDsIndex).CurrentStage
            UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(ThisDsIndex), CountryLookup.Project3D.DesignSections(ThisDsIndex).Stages(ThisStageIndex))
            Me.DesignSectionList.SelectedIndices.Clear()
            Me.DesignSectionList.SelectedIndices.Add(ThisDsIndex)
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

#End Region
#Region "Tab Control Change to CLOSED"

    ''' <summary>
    ''' Closes the selected tab, but only while more than one tab is open, so at least one section
    ''' view always remains.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click_1(ByVal a As Object, ByVal b As System.EventArgs) Handles ActionMenuItem.Click
        Try
            If DesignSectionTabs.TabPages.Count > 1 Then
                Dim tt As TabPage = DesignSectionTabs.SelectedTab
                Dim ind As Integer = DesignSectionTabs.SelectedIndex
                tabFormHash.Remove(tt)
                ' The selection moves to the previous tab, or stays at 0, before the page is
                ' removed, so the removed page is no longer selected when it goes.
                DesignSectionTabs.SelectedIndex = Math.Max(ind - 1, 0)
                DesignSectionTabs.TabPages.Remove(tt)
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region
#Region "Checkbox for Optimize Depth"
    ''' <summary>
    ''' The depth step and maximum depth inputs are enabled only while depth optimisation is
    ''' checked.
    ''' </summary>
    Private Sub CHK_OptimizeDepth_CheckedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles OptimizeDepthCheckBox.CheckedChanged
        DeltaDepthInput.Enabled = OptimizeDepthCheckBox.Checked
        MaxDepthInput.Enabled = OptimizeDepthCheckBox.Checked
    End Sub

#End Region


#Region "Code to set stage assumptions Analysis selection"

    ''' <summary>
    ''' Writes the checkbox state into PerformDepthAnalysis on the stages of the selected section's
    ''' parent, then refreshes that stage's assumptions in the tree. Links are re-examined and the
    ''' views refreshed even if the earlier steps failed.
    ''' </summary>
    Private Sub CHK_OptimizeDepth_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles OptimizeDepthCheckBox.Click
        Dim DSindex As Integer
        Try
            DSindex = UnitConversions.SelectedLoadCase
            DSindex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, DSindex)
            Dim MyStage As Integer
            ' MyStage is the selected section's current stage. It is used only to pick which
            ' stage's assumptions the tree shows.
            MyStage = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim nvalue As Boolean = OptimizeDepthCheckBox.Checked
            Dim nAllStages As Integer = 1
            Dim nstart As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim nfinal As Integer = nstart
            ' With nAllStages at 1, the range becomes 0 to the parent's last stage, so every stage
            ' of the parent receives the new value.
            If nAllStages <> 0 Then
                nstart = 0
                nfinal = CountryLookup.Project3D.DesignSections(DSindex).Stages.Count - 1
            End If
            Try
                For ss = nstart To nfinal
                    CountryLookup.Project3D.DesignSections(DSindex).Stages(ss).GeneralInfo.PerformDepthAnalysis = nvalue
                Next
            Catch ex As Exception

            End Try

            Try
                SummaryTableBuilder.Update_GenTreeStageAssumptions(DSindex, MyStage, CountryLookup.Project3D.DesignSections, Me.SectionTree)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ' Runs outside the Try blocks. If the parent lookup failed, DSindex holds whatever was
        ' assigned last.
        SummaryTableBuilder.ExamineAllLinks(DSindex, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

#End Region

End Class
