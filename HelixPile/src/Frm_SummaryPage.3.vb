Partial Public Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

#Region "Page Pile Loading results"

#Region "Events and functions for the tab Summary"

    ''' <summary>
    ''' Serves all seven section toggles. PressedChanged also fires when a toggle is released, so
    ''' only the toggle that became pressed acts. Its Tag is read as an integer index into
    ''' _tabPages, and the tab control is emptied so that it shows just that one page. For example,
    ''' a toggle with Tag 2 leaves _tabPages(2) as the only page. Any failure, such as a non-numeric
    ''' Tag or an index past the array, is swallowed.
    ''' </summary>
    Private Sub TOG_SUMMARY_PressedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SummaryToggle.PressedChanged, SecondSummaryToggle.PressedChanged, DetailToggle.PressedChanged, StagesToggle.PressedChanged, CapsToggle.PressedChanged, PlatesToggle.PressedChanged, FootingsToggle.PressedChanged
        Try
            If sender.Pressed = True Then
                Dim tabIndex As Integer = sender.Tag
                Me.PagesTabs.TabPages.Clear()
                Me.PagesTabs.TabPages.Add(Me._tabPages(tabIndex))
                ' The collection was just cleared, so index 0 is the page added above. Its Tag
                ' holds a Boolean that decides whether the section label and selector are shown
                ' for that page.
                Dim showSelector As Boolean = Me.PagesTabs.TabPages(0).Tag
                Me.SectionLabel.Visible = showSelector
                Me.SectionSelector.Visible = showSelector
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Events and functions for the tab Graph C-id"

    ''' <summary>
    ''' Applies the same Tag rule as the toggle handler to whichever page becomes selected.
    ''' SelectedIndex is -1 when no page is selected, and that case is skipped so TabPages(-1) is
    ''' never read.
    ''' </summary>
    Private Sub TAB_PAGES_SelectedTabChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PagesTabs.SelectedIndexChanged
        Try
            Dim pageIndex As Integer = Me.PagesTabs.SelectedIndex

            If pageIndex >= 0 Then
                Me.SectionLabel.Visible = Me.PagesTabs.TabPages(pageIndex).Tag
                Me.SectionSelector.Visible = Me.PagesTabs.TabPages(pageIndex).Tag
                Dim showSelector As Boolean = Me.PagesTabs.TabPages(pageIndex).Tag
            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user picks a section, not when SelectedIndex is
    ''' set in code. The chosen index is stored in _designSectionIndex, which the element, stage,
    ''' checkbox and wall-report handlers later use to look up the same section.
    ''' </summary>
    Private Sub listDS_ItemChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SectionSelector.SelectionChangeCommitted
        Try
            Me._designSectionIndex = Me.SectionSelector.SelectedIndex
            Dim section As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(Me._designSectionIndex)
            Try
                ' Caps are listed as "1  name", "2  name" and so on. In non-zero
                ' DeepFNDanalysisMode, UpdateCBXforFootingsAndPiles clears and refills this list
                ' again with a single space.
                Me.CapsSelector.Items.Clear()
                For i As Integer = 0 To section.Footings.Count - 1 Step 1
                    Me.CapsSelector.Items.Add((i + 1).ToString + "  " + section.Footings.Item(i).Name)
                Next

            Catch ex As Exception

            End Try
            ' Fills WallSelector and sets panel visibility before the grids are filled for this
            ' section.
            Me.UpdateCBXforFootingsAndPiles(section)
            Me.DetailGrid.Rows.Clear()
            ' _isLoaded follows the ShowAllOption checkbox. When it is checked, the detail grid
            ' shows every pile; otherwise it shows element 0.
            If Me._isLoaded = True Then
                PassResultsToGridAllDesignSectionsExtendedViewOneDSallPiles(Me.DetailGrid, CountryLookup.DesignSections(Me._designSectionIndex))
            Else
                PassResultsToGridAllDesignSectionsExtendedViewOneDS(Me.DetailGrid, section, 0)
            End If
            Me.PageGrid.Rows.Clear()
            ' The P-Y criteria grid always starts at element 0 after a section change.
            PassResultsToGridPYcriteriaOneDS(Me.PageGrid, section, 0)

            ' Each pile-cap fill sits in its own Try, so one failing grid does not stop the grids
            ' after it from being filled.
            Try
                Me.CapsGrid.Rows.Clear()
                PassResultsToGridPileCapStageSummary(Me.CapsGrid, section, 0)
            Catch ex As Exception

            End Try

            Try
                ' The caps list was just refilled without setting a selection, so the index passed
                ' here is -1.
                PassResultsToPileCapReinforcementSummary(Me.PlatesGrid, section, Me.CapsSelector.SelectedIndex)
            Catch ex As Exception

            End Try
            Try
                PassResultsToPileCapPunchingSummary(Me.FootingsGrid, section, Me.CapsSelector.SelectedIndex)
            Catch ex As Exception

            End Try
            Try
                ' Stage names go into StagesPlatesSelector in the order of section.Stages, so a
                ' list position equals a stage index.
                Me.StagesPlatesSelector.Items.Clear()

                For i As Integer = 0 To section.Stages.Count - 1 Step 1
                    Me.StagesPlatesSelector.Items.Add(section.Stages(i).Name)
                Next
            Catch ex As Exception

            End Try
            ' The plate results grid starts at element 0, stage 0.
            PassResultsToGridPlateResultsStage(Me.LowerGrid, section, 0, 0)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Sets up the element list in one of two modes. In mode 0, there is one "Element n" entry per
    ''' Anchors3 item, the caps panel is hidden, and ReportPanel is shown only when there are
    ''' elements. In any other mode, both panels are shown, the caps list is rebuilt from the
    ''' footings, and the element list holds the piles of the first footing.
    ''' </summary>
    Private Sub UpdateCBXforFootingsAndPiles(ByRef section As SummaryTableBuilder.DesignSection)
        Try
            Me.WallSelector.Items.Clear()
            If section.DeepFNDanalysisMode = 0 Then
                For i As Integer = 0 To section.Anchors3.Count - 1 Step 1
                    Me.WallSelector.Items.Add("Element " + (i + 1).ToString)
                Next
                If section.Anchors3.Count > 0 Then
                    Me.ReportPanel.Visible = True
                Else
                    Me.ReportPanel.Visible = False
                End If
                Me.CapsPanel.Visible = False
                ' Max is applied before Min to clamp _pageCount to the element range. With 3
                ' elements, 5 becomes 2 and -4 becomes 0. With no elements, Min(0, -1) makes it
                ' -1.
                Me._pageCount = Math.Max(Me._pageCount, 0)
                Me._pageCount = Math.Min(Me._pageCount, section.Anchors3.Count - 1)
            Else
                Me.ReportPanel.Visible = True
                Me.CapsPanel.Visible = True
                Me.CapsSelector.Items.Clear()
                Dim k As Integer = 0
                For Each foot As FootingModule.Footing In section.Footings
                    k = k + 1
                    Me.CapsSelector.Items.Add(k.ToString + " " + foot.Name)
                Next
                ' Footings.Item(0) throws when the section has no footings. The catch below then
                ' leaves the caps list filled but the element list empty.
                For Each Pile As FootingModule.FootingPile In section.Footings.Item(0).Piles
                    Me.WallSelector.Items.Add("Element " + Pile.Element.MyPile.Name)
                Next
            End If
        Catch e As Exception

        End Try


    End Sub

    Private Sub TOG_LaunchDiagrams_PressedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Runs when the user picks an element. A SelectedIndex of -1 is raised to 0, and the detail,
    ''' P-Y and plate grids are then refilled for that element.
    ''' </summary>
    Private Sub listWall_ItemChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WallSelector.SelectionChangeCommitted
        Try
            Me._pageCount = Me.WallSelector.SelectedIndex
            Me._pageCount = Math.Max(Me._pageCount, 0)

            Me.DetailGrid.Rows.Clear()
            If Me._isLoaded = True Then
                PassResultsToGridAllDesignSectionsExtendedViewOneDSallPiles(Me.DetailGrid, CountryLookup.DesignSections(Me._designSectionIndex))

            Else
                PassResultsToGridAllDesignSectionsExtendedViewOneDS(Me.DetailGrid, CountryLookup.DesignSections(Me._designSectionIndex), Me._pageCount)

            End If
            Me.PageGrid.Rows.Clear()
            PassResultsToGridPYcriteriaOneDS(Me.PageGrid, CountryLookup.DesignSections(Me._designSectionIndex), Me._pageCount)
            ' When this actually changes the index, it raises SelectedIndexChanged.
            ' CBX_StagesPlates_SelectedIndexChanged then fills LowerGrid for element 0. The call
            ' below runs afterwards and refills it for the chosen element, so it must stay last.
            Me.StagesPlatesSelector.SelectedIndex = 0
            ' The stage index here is 0, matching the stage selector reset above.
            Dim i As Integer = 0
            i = Math.Max(i, 0)
            PassResultsToGridPlateResultsStage(Me.LowerGrid, CountryLookup.DesignSections(Me._designSectionIndex), Me._pageCount, i)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_CopyTable_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CopyTableButton.Click
        Try
            ' PagesTabs normally holds a single page, so its own index does not say which page is
            ' shown. The position in _tabPages is therefore found by matching the tab text, and
            ' the first match wins if titles repeat.
            Dim IdxActivePage As Integer = Me.PagesTabs.SelectedIndex
            Dim ActiveTabName As String = Me.PagesTabs.SelectedTab.Text
            For i As Integer = 0 To Me._tabPages.GetUpperBound(0) Step 1
                ' compare the names of the selected tab with the original(mytabpages) name
                If ActiveTabName = Me._tabPages(i).Text Then
                    IdxActivePage = i
                    Exit For
                End If
            Next
            ' go to tabs with grids
            If IdxActivePage = 0 Then
                GeometryHelpers.CopyDataGridToClipBoard(Me.ResultsGrid)
            ElseIf IdxActivePage = 1 Then
                GeometryHelpers.CopyDataGridToClipBoard(Me.DetailGrid)
            End If

            MessageBox.Show("Προγραμματίστηκε να λειτουργήσει 21/7/2022!", "ΠΛΗΡΟΦΟΡΙΑ", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MsgBox("Error: " + ex.ToString, MsgBoxStyle.OkOnly, "ΛΑΘΟΣ")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the whole grid with its header row. SelectAll is needed because GetClipboardContent
    ''' returns only the selected cells, and the copy mode must be set before that call for the
    ''' headers to be included.
    ''' </summary>
    Private Sub CopyDataGridToClipBoard1(ByRef grid As DataGridView)
        Try
            '== On clipboard
            Clipboard.Clear()
            grid.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            grid.SelectAll()
            Clipboard.SetDataObject(grid.GetClipboardContent)
        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Hands the form to FormLocalizer to set its localized texts.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

#End Region
#Region "Page Figures Part 5"

    Private Sub TOG_ShowWarnings_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Rebuilds the summaries for the current section with piles shown one by one (allPiles False).
    ''' </summary>
    Private Sub CHK_ReportWallElements_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        PassInitialSummaryResults(Me._designSectionIndex, False)

    End Sub


#End Region

#Region "Events and function for the page HP only"

    ''' <summary>
    ''' Bound to both Click and PressedChanged, so one click may run this twice; each run sets the
    ''' same states. It unpresses CurrentToggle and shows the second toggle group in place of
    ''' SummaryToggle. If the section selector is hidden, it presses SecondSummaryToggle so that a
    ''' page is shown.
    ''' </summary>
    Private Sub ToggleButton4_PressedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleFour.Click, ToggleFour.PressedChanged
        If Me.ToggleFour.Pressed = True Then
            Me.CurrentToggle.Pressed = False

            If Me.SectionSelector.Visible = False Then
                Me.SecondSummaryToggle.Pressed = True
            End If


            Me.SecondSummaryToggle.Visible = True
            Me.StagesToggle.Visible = True
            Me.DetailToggle.Visible = True
            Me.CapsToggle.Visible = True
            Me.PlatesToggle.Visible = True
            Me.FootingsToggle.Visible = True

            ' Each BringToFront puts its control on top. After this sequence, the stacking from
            ' top down is CurrentToggle, ToggleFour, SecondSummaryToggle, StagesToggle,
            ' DetailToggle, CapsToggle, PlatesToggle, FootingsToggle, then Divider.
            Me.Divider.BringToFront()
            Me.ToggleFour.BringToFront()
            Me.FootingsToggle.BringToFront()
            Me.PlatesToggle.BringToFront()
            Me.CapsToggle.BringToFront()
            Me.DetailToggle.BringToFront()
            Me.StagesToggle.BringToFront()
            Me.SecondSummaryToggle.BringToFront()
            Me.ToggleFour.BringToFront()
            Me.CurrentToggle.BringToFront()

            Me.CurrentToggle.TextAlign = ContentAlignment.MiddleCenter
            Me.ToggleFour.TextAlign = ContentAlignment.MiddleCenter
            Me.SummaryToggle.Visible = False

            ' Repaints the side navigation so the changed visibility and stacking are drawn.
            Me.SideNavigation.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Mirror of the ToggleFour handler. It unpresses ToggleFour, shows only SummaryToggle from the
    ''' first group, and hides the second group. SummaryToggle is pressed only while the section
    ''' selector is visible.
    ''' </summary>
    Private Sub ToggleButton3_PressedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurrentToggle.Click, CurrentToggle.PressedChanged

        If Me.CurrentToggle.Pressed = True Then

            If Me.SectionSelector.Visible = True Then
                Me.SummaryToggle.Pressed = True
            End If

            Me.ToggleFour.Pressed = False

            Me.SummaryToggle.Visible = True


            Me.Divider.BringToFront()
            Me.SummaryToggle.BringToFront()

            Me.CurrentToggle.BringToFront()

            Me.CurrentToggle.TextAlign = ContentAlignment.MiddleCenter
            Me.ToggleFour.TextAlign = ContentAlignment.MiddleCenter

            Me.SecondSummaryToggle.Visible = False
            Me.StagesToggle.Visible = False
            Me.DetailToggle.Visible = False
            Me.CapsToggle.Visible = False
            Me.PlatesToggle.Visible = False
            Me.FootingsToggle.Visible = False
            Me.SideNavigation.Invalidate()

        End If

    End Sub
#End Region

    ''' <summary>
    ''' This event also fires for changes made in code, such as the reset in listWall_ItemChanged.
    ''' An index of -1 is raised to 0, and the element passed is always 0.
    ''' </summary>
    Private Sub CBX_StagesPlates_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StagesPlatesSelector.SelectedIndexChanged
        Dim stageIndex As Integer = Me.StagesPlatesSelector.SelectedIndex
        stageIndex = Math.Max(stageIndex, 0)
        PassResultsToGridPlateResultsStage(Me.LowerGrid, CountryLookup.DesignSections(Me._designSectionIndex), 0, stageIndex)
    End Sub

    ''' <summary>
    ''' Shows the reports form modally, disposes it once it closes, and then returns focus to this
    ''' form.
    ''' </summary>
    Private Sub BTN_GenReports_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReportsButton.Click
        Dim Test As New FRM_Reports
        Try
            Test.ShowDialog()
            Test.Dispose()
        Catch ex As Exception

        End Try
        Me.Focus()
    End Sub

    ''' <summary>
    ''' For a chosen cap, lists its piles as "1  Pile name" and selects the first one. Setting
    ''' SelectedIndex in code does not raise SelectionChangeCommitted, so the element grids are not
    ''' refreshed here. CapIdx is -1 while the list has no selection, and then nothing is rebuilt.
    ''' </summary>
    Private Sub CBX_Caps_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CapsSelector.SelectedIndexChanged


        Dim DSidx As Integer = Me.SectionSelector.SelectedIndex
        Dim CapIdx As Integer = Me.CapsSelector.SelectedIndex
        Me.ReportPanel.Visible = False


        If CapIdx >= 0 Then
            Me.WallSelector.Items.Clear()
            Dim idx As Integer = 0
            For Each PILE As FootingModule.FootingPile In CountryLookup.DesignSections(DSidx).Footings.Item(CapIdx).Piles
                idx = idx + 1
                Me.WallSelector.Items.Add(idx.ToString + "  Pile " + PILE.Element.MyPile.Name)
            Next
            If idx > 0 Then
                Me.WallSelector.SelectedIndex = 0
            End If
        End If

    End Sub


    Private Sub listDesignSections_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SectionSelector.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' On a cap picked by the user, the stage summary is refilled for cap index 0, while the
    ''' reinforcement and punching grids use the chosen cap. The section is read from
    ''' SectionSelector, not from _designSectionIndex.
    ''' </summary>
    Private Sub CBX_Caps_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles CapsSelector.SelectionChangeCommitted
        Dim DSidx As Integer = Me.SectionSelector.SelectedIndex
        Me.CapsGrid.Rows.Clear()

        If DSidx >= 0 Then
            Try
                PassResultsToGridPileCapStageSummary(Me.CapsGrid, CountryLookup.DesignSections(DSidx), 0)
            Catch ex As Exception

            End Try
            Try

                PassResultsToPileCapReinforcementSummary(Me.PlatesGrid, CountryLookup.DesignSections(DSidx), Me.CapsSelector.SelectedIndex)
            Catch ex As Exception

            End Try
            Try
                PassResultsToPileCapPunchingSummary(Me.FootingsGrid, CountryLookup.DesignSections(DSidx), Me.CapsSelector.SelectedIndex)
            Catch ex As Exception

            End Try


        End If

    End Sub

    Private Sub TOG_ALLpiles_PressedChanged(ByVal sender As Object, ByVal e As EventArgs)


    End Sub


    ''' <summary>
    ''' Stores the checkbox state in _isLoaded so that the section and element handlers follow the
    ''' same all-piles or single-element choice. ReportPanel is shown only in single-element mode.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles ShowAllOption.CheckedChanged
        Me._isLoaded = Me.ShowAllOption.Checked
        If Me._isLoaded = True Then
            Me.DetailGrid.Rows.Clear()
            PassResultsToGridAllDesignSectionsExtendedViewOneDSallPiles(Me.DetailGrid, CountryLookup.DesignSections(Me._designSectionIndex))
            Me.ReportPanel.Visible = False
        Else
            Me._pageCount = Me.WallSelector.SelectedIndex
            Me._pageCount = Math.Max(Me._pageCount, 0)
            Me.DetailGrid.Rows.Clear()
            PassResultsToGridAllDesignSectionsExtendedViewOneDS(Me.DetailGrid, CountryLookup.DesignSections(Me._designSectionIndex), Me._pageCount)
            Me.ReportPanel.Visible = True

        End If


    End Sub

    ''' <summary>
    ''' Opens the help address with the shell's default handler.
    ''' </summary>
    Private Sub LinkLabel1_502_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked
        Process.Start("https://www.youtube.com/watch?v=u5unx_GH5Gw&list=PLgBs9Q2pBwUfk9v3VstIdWU5O6HScLKk5&index=20")
    End Sub



    ''' <summary>
    ''' Fills the summary of all design sections and the tables of design section dsIndex (its
    ''' piles one by one, or all of them when allPiles is set), as choosing a section does.
    ''' </summary>
    Private Sub PassInitialSummaryResults(ByVal dsIndex As Integer, ByVal allPiles As Boolean)
        ' The all-sections grid is filled before the section grids. Each grid is cleared just
        ' before its own fill, so a failure stops the later grids without clearing them.
        Try
            Me.ResultsGrid.Rows.Clear()
            PassResultsToGridAllDesignSectionsExtended(Me.ResultsGrid, CountryLookup.DesignSections())
            Dim section As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(dsIndex)
            Me.DetailGrid.Rows.Clear()
            If allPiles Then
                PassResultsToGridAllDesignSectionsExtendedViewOneDSallPiles(Me.DetailGrid, section)
            Else
                PassResultsToGridAllDesignSectionsExtendedViewOneDS(Me.DetailGrid, section, 0)
            End If
            Me.PageGrid.Rows.Clear()
            PassResultsToGridPYcriteriaOneDS(Me.PageGrid, section, 0)
            Me.CapsGrid.Rows.Clear()
            PassResultsToGridPileCapStageSummary(Me.CapsGrid, section, 0)
        Catch ex As Exception
        End Try
    End Sub
End Class
