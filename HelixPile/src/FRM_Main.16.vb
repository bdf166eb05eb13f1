Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

#Region "section load views"

    ''' <summary>
    ''' Shows the summary dialog for the selected section, or for all sections when the clicked
    ''' button's Tag is 3. The dialog opens only when every section it covers is calculated.
    ''' Otherwise a message box is shown and control goes straight to Me.Focus.
    ''' </summary>
    Private Sub RBTN_ShowSummary_CLick(sender As Object, e As EventArgs) Handles ShowSummaryButton.Click, ShowSummaryAltButton.Click
        Dim hg As String
        Dim msgstr As String

        Dim byTab As Boolean = True

        ' Only the selected section is checked here. The check over all sections happens further
        ' down and only for the Tag = 3 button.
        If Not MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).IsCalculated Then
            ' A StageCount of 1 selects one pair of message entries (98 and 70). Otherwise entry
            ' 99 is the title, and the body is entry 69 followed by entry 10.
            If UnitConversions.StageCount = 1 Then
                msgstr = AppTitle & frm_MainPilePy.Messages(98)
                hg = frm_MainPilePy.Messages(70)
            Else
                msgstr = AppTitle & frm_MainPilePy.Messages(99)
                hg = frm_MainPilePy.Messages(69)
                hg = hg & frm_MainPilePy.Messages(10)
            End If
            MsgBox(hg, MsgBoxStyle.OkOnly, msgstr)
        Else
            Try
                Dim index As Integer = SelectedLoadCase
                Dim summary As FRM_SummaryPage = Nothing
                ' Both buttons route here. sender is Object, so Tag is compared late-bound, and
                ' only the button whose Tag is 3 takes the all-sections path.
                If sender.Tag = 3 Then
                    ' The default pair for a single section is (SelectedLoadCase, True). This
                    ' branch switches it to (-1, False) before the pair is passed to
                    ' FRM_SummaryPage.
                    index = -1 'all sections, not one
                    byTab = False
                    'check that all sections are calculated
                    For k As Integer = 0 To MOD_3D_Project.Project3D.DesignSections.GetUpperBound(0)
                        If Not MOD_3D_Project.Project3D.DesignSections(k).IsCalculated Then
                            hg = frm_MainPilePy.Messages(70)
                            hg = hg & frm_MainPilePy.Messages(71)
                            MsgBox(hg, MsgBoxStyle.OkOnly, AppTitle & frm_MainPilePy.Messages(99))
                            ' Exit Try leaves the outer Try, so no FRM_SummaryPage is created.
                            ' Execution continues at Me.Focus.
                            Exit Try
                        End If
                    Next
                End If

                summary = New FRM_SummaryPage(index, byTab)
                summary.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' explicitly here once the modal call returns.
                Try
                    summary.Dispose()
                Catch ex As Exception

                End Try

            Catch exu As Exception

            End Try
        End If
        ' Runs on every path, including after any of the message boxes, so focus returns to the
        ' main form.
        Me.Focus()
    End Sub

#End Region


#Region "GUI EVENTS"

    ''' <summary>
    ''' Converts the project to the unit system picked in the combo box, after the user confirms.
    ''' Nothing is converted while the wizard is showing, but the form is still repainted and the
    ''' views refreshed.
    ''' </summary>
    Private Sub listMeasurementUnits_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeasurementUnitsComboBox.SelectedValueChanged
        Dim unit As Integer
        If Not ShowWizard Then
            Dim index As Integer = SelectedLoadCase
            ' index is the parent of the selected section. The conversion reads its source unit
            ' system from this parent, while the equality test below reads the selected section's
            ' own UnitSystem.
            index = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, index)
            ' Combo positions are zero-based and unit systems start at 1. For example, picking the
            ' second entry (SelectedIndex 1) gives unit 2.
            unit = MeasurementUnitsComboBox.SelectedIndex + 1
            Try
                If MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).ProjectInfo.UnitSystem = unit Then

                Else
                    ' If the selected section already uses the picked unit, nothing is converted
                    ' and only the section list is rebuilt.
                    Dim hg As MsgBoxResult = MsgBox(frm_MainPilePy.Messages(87) & frm_MainPilePy.Messages(168), MsgBoxStyle.YesNo, frm_MainPilePy.Messages(83))
                    If Not hg = vbYes Then
                        ' Declining resets the combo to the current unit system. Setting
                        ' SelectedIndex raises this event again, but on re-entry the units match,
                        ' so no second prompt appears.
                        MeasurementUnitsComboBox.SelectedIndex = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).ProjectInfo.UnitSystem - 1
                        ' Jumps past the list rebuild; only the repaint and view refresh run.
                        GoTo RefreshOnly
                    Else
                        ' Both unit arguments are passed zero-based. For example, converting from
                        ' unit 1 to unit 2 calls ModifyUnitsNew(0, 1, ...) over MaterialTable and
                        ' every design section.
                        UnitConversions.ModifyUnitsNew(MOD_3D_Project.Project3D.DesignSections(index).ProjectInfo.UnitSystem - 1, unit - 1, MaterialTable, True, MOD_3D_Project.Project3D.DesignSections, True)
                    End If

                    ' Both rebar setups run after the conversion call and receive the parent's
                    ' UnitSystem as it reads at that point.
                    SlabDesign.SetUpUSrebars(CountryLookup.Rebars(), MOD_3D_Project.Project3D.DesignSections(index).ProjectInfo.UnitSystem)

                    SlabDesign.SetUpMETRICrebars(CountryLookup.Rebars(), MOD_3D_Project.Project3D.DesignSections(index).ProjectInfo.UnitSystem)

                End If
            Catch ex As Exception

            End Try
            Try
                Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
            Catch ex As Exception

            End Try
        End If
' Reached in three ways: by falling through after the list rebuild, by the GoTo when the change is
' declined, and directly when the wizard is showing.
RefreshOnly:
        Me.Invalidate()
        Call refreshViews()
    End Sub

#End Region

#Region "drain undrain SECTION LOAD MENU"


    ''' <summary>
    ''' Sets the current stage to drained (UndrainedAnalysis 0). The dropdown caption is the
    ''' dropdown's Tag, then message 99, then a label chosen by StageCount.
    ''' </summary>
    Private Sub RBTM_Drained_Drained_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles DrainedDrainedButton.Click
        Dim nam3 As String
        If UnitConversions.StageCount = 1 Then
            nam3 = frm_MainPilePy.Messages(125)
        Else
            nam3 = frm_MainPilePy.Messages(147)
        End If
        ' The helper already refreshes the views. The refresh below runs again once the caption
        ' text has changed.
        DRAIN_DrainedToolStripMenuItem1_Click()
        SecondaryDropDown.Text = SecondaryDropDown.Tag & frm_MainPilePy.Messages(99) & nam3
        Try
            Call refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the drained handler, but it writes UndrainedAnalysis 1 and uses message 100
    ''' plus a StageCount-dependent label for the caption.
    ''' </summary>
    Private Sub RBTM_Drained_Undrained_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles DrainedUndrainedButton.Click
        Dim nam2 As String
        If UnitConversions.StageCount = 1 Then
            nam2 = frm_MainPilePy.Messages(120)
        Else
            nam2 = frm_MainPilePy.Messages(149)
        End If
        DRAIN_UndrainedToolStripMenuItem_Click()
        SecondaryDropDown.Text = SecondaryDropDown.Tag & frm_MainPilePy.Messages(100) & nam2
        Try
            Call refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same sequence again, writing UndrainedAnalysis 3 and using message 109 for the caption.
    ''' </summary>
    Private Sub RBTM_Drained_SelectUndrained_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles DrainedSelectUndrainedButton.Click
        Dim ng As String
        If UnitConversions.StageCount = 1 Then
            ng = frm_MainPilePy.Messages(124)
        Else
            ng = frm_MainPilePy.Messages(150)
        End If
        DRAIN_SelectedUndrainedToolStripMenuItem1_Click()
        SecondaryDropDown.Text = SecondaryDropDown.Tag & frm_MainPilePy.Messages(109) & ng
        Try
            Call refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The stage number comes from the selected section's CurrentStage, but the value is written
    ''' into that stage of the parent section. Editing a linked child therefore changes its parent.
    ''' The dropdown then takes the drained button's small and large images.
    ''' </summary>
    Private Sub DRAIN_DrainedToolStripMenuItem1_Click()
        Dim index As Integer
        Try
            index = SelectedLoadCase
            index = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, index)
            Dim ind As Integer = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            MOD_3D_Project.Project3D.DesignSections(index).Stages(ind).UndrainedAnalysis = 0
            SecondaryDropDown.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, DrainedDrainedButton.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
            SecondaryDropDown.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, DrainedDrainedButton.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))

        Catch ez As Exception

        End Try
        ' Runs outside the Try, after the new UndrainedAnalysis has been written, so the links are
        ' examined against the updated parent.
        MOD_DesignSection.ExamineAllLinks(index, MOD_3D_Project.Project3D.DesignSections)
        Call refreshViews()
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Mirrors the drained helper: writes 1 into the parent's stage and copies the undrained
    ''' button's images onto the dropdown.
    ''' </summary>
    Private Sub DRAIN_UndrainedToolStripMenuItem_Click()
        Dim index As Integer
        Try
            index = SelectedLoadCase
            index = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, index)
            Dim ind As Integer = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            MOD_3D_Project.Project3D.DesignSections(index).Stages(ind).UndrainedAnalysis = 1
            SecondaryDropDown.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, DrainedUndrainedButton.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
            SecondaryDropDown.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, DrainedUndrainedButton.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        Catch ez As Exception

        End Try
        MOD_DesignSection.ExamineAllLinks(index, MOD_3D_Project.Project3D.DesignSections)

        Call refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Mirrors the drained helper: writes 3 into the parent's stage and copies the select-undrained
    ''' button's images onto the dropdown.
    ''' </summary>
    Private Sub DRAIN_SelectedUndrainedToolStripMenuItem1_Click()
        Dim index As Integer
        Try
            index = SelectedLoadCase
            index = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, index)
            Dim ind As Integer = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            MOD_3D_Project.Project3D.DesignSections(index).Stages(ind).UndrainedAnalysis = 3
            SecondaryDropDown.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, DrainedSelectUndrainedButton.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
            SecondaryDropDown.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, DrainedSelectUndrainedButton.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        Catch ez As Exception

        End Try
        MOD_DesignSection.ExamineAllLinks(index, MOD_3D_Project.Project3D.DesignSections)

        Call refreshViews()
        Me.Invalidate()
    End Sub

#End Region


#Region "Edit section Name"

    ''' <summary>
    ''' Both the ribbon button and the menu item rename the selected section through
    ''' editSectionName.
    ''' </summary>
    Private Sub MNU_Sections_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSectionsButton.Click, EditSectionsMenuItem.Click
        Dim name As String = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).Name

        Me.editSectionName(SelectedLoadCase)
    End Sub

    ''' <summary>
    ''' Renames section a from a FRM_GenericInput prefilled with its current name. The section, the
    ''' section list, the open tabs and the tree are updated only when the dialog returns OK with a
    ''' non-empty value. Every exception is swallowed.
    ''' </summary>
    Private Sub editSectionName(a As Integer)
        Try
            Dim id As Integer = a
            Dim name As String = MOD_3D_Project.Project3D.DesignSections(id).Name
            Dim msg, hg As String
            If UnitConversions.StageCount = 1 Then
                hg = frm_MainPilePy.Messages(185)
                msg = frm_MainPilePy.Messages(184)
            Else
                hg = frm_MainPilePy.Messages(119)
                msg = frm_MainPilePy.Messages(125)
            End If
            Dim ed As FRM_GenericInput = New FRM_GenericInput(hg, msg, MOD_3D_Project.Project3D.DesignSections(id).Name)
            If ed.ShowDialog = Windows.Forms.DialogResult.OK And ed.getValue <> "" Then
                MOD_3D_Project.Project3D.DesignSections(id).Name = ed.getValue()
                Try
                    Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
                Catch ex As Exception

                End Try
                ' The name from before the edit is needed because tabs are tied to sections only
                ' by their Text. Every tab that still shows the old name is renamed, so two tabs
                ' sharing that name would both change.
                Dim txt As String = name
                Try
                    For ik As Integer = 0 To DesignSectionTabs.TabCount - 1
                        If DesignSectionTabs.TabPages(ik).Text = txt Then
                            DesignSectionTabs.TabPages(ik).Text = MOD_3D_Project.Project3D.DesignSections(id).Name
                        End If
                    Next
                Catch ex As Exception

                End Try
                Try
                    SummaryTableBuilder.Update_TreeALL(SectionTree, False, 0, True)
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try
        ' Runs whether or not the rename happened.
        updateSectionListImages()
    End Sub

#End Region

#Region "Add new section"
    ''' <summary>
    ''' Appends a default section through addNewDesignSection(-1), then opens a view for the new
    ''' last index. The plate positions, tree and section panel are then rebuilt for that last
    ''' section.
    ''' </summary>
    Private Sub btnDesignSectionAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddDesignSectionMenuItem.Click, AddSectionButton.Click
        Me.addNewDesignSection(-1)
        Me.AddNewViewForDS(MOD_3D_Project.Project3D.DesignSections.GetUpperBound(0))

        Dim ik As Integer = CountryLookup.DesignSections().GetUpperBound(0)
        Try
            MOD_3D_Project.Project3D.DesignSections(ik).Anchors3(0).MyPile.GeneratePlatePositions(True, MOD_3D_Project.Project3D.ExtraSettings)
        Catch ex As Exception

        End Try
        Try

            SummaryTableBuilder.Update_TreeALL(SectionTree, False, 0, True)


            UpdateNewGUIdesignSection(MOD_3D_Project.Project3D.DesignSections(ik), MOD_3D_Project.Project3D.DesignSections(ik).Stages(MOD_3D_Project.Project3D.DesignSections(ik).CurrentStage))

        Catch ex As Exception

        End Try
        Call refreshViews()
    End Sub

    ''' <summary>
    ''' Appends a section and, when the array has actually grown, gives it a tab, list entry and
    ''' selection. A negative a adds a section through the two-argument ADD_DesignSection call. Any
    ''' other a is passed to ADD_DesignSection with True, which is how MNU_Section_AddAsNew_Click
    ''' uses the selected index.
    ''' </summary>
    Private Sub addNewDesignSection(a As Integer)
        Dim d1 As Integer
        Dim d2 As Integer

        Try
            ' Comparing the upper bounds before (d1) and after (d2) the add tells whether a
            ' section was appended. For example, three sections give d1 = 2; a successful add
            ' gives d2 = 3, and index 3 then gets the new tab and the selection.
            d1 = CountryLookup.DesignSections().GetUpperBound(0)
            If a < 0 Then
                Call MOD_DesignSection.ADD_DesignSection(MOD_3D_Project.Project3D.DesignSections, False) 'add a DesignSection
            Else
                Call MOD_DesignSection.ADD_DesignSection(MOD_3D_Project.Project3D.DesignSections, a, True) 'add a DesignSection
            End If
        Catch exx As Exception

        End Try
        Try
            ' Plate positions are generated on the first anchor's pile of whatever section is now
            ' last.
            MOD_3D_Project.Project3D.DesignSections(MOD_3D_Project.Project3D.DesignSections.GetUpperBound(0)).Anchors3(0).MyPile.GeneratePlatePositions(True, MOD_3D_Project.Project3D.ExtraSettings)
        Catch ex As Exception

        End Try

        Try
            d2 = CountryLookup.DesignSections().GetUpperBound(0)
            If d2 > d1 Then
                ' The FormMainNew for index d2 fills a new tab titled with the section name. Other
                ' handlers find a section's tab by matching this title.
                Dim fm As New FormMainNew(d2)
                Dim newTabPage As System.Windows.Forms.TabPage = New System.Windows.Forms.TabPage(MOD_3D_Project.Project3D.DesignSections(d2).Name)
                newTabPage.Controls.Add(fm)
                fm.Dock = System.Windows.Forms.DockStyle.Fill

                DesignSectionTabs.TabPages.Add(newTabPage)
                DesignSectionTabs.SelectTab(newTabPage)
                ' The page is kept on the section as ResultsTab. tabFormHash maps the page to its
                ' FormMainNew, and deleteDesignSection later uses that map to renumber each form's
                ' nSectionCur.
                MOD_3D_Project.Project3D.DesignSections(d2).ResultsTab = newTabPage

                tabFormHash.Add(newTabPage, fm)
            End If
        Catch ex As Exception

        End Try
        Try
            'add GUI item in Section LIST
            If d2 > d1 Then
                Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
                DesignSectionList.SelectedIndices.Clear()
                DesignSectionList.SelectedIndices.Add(d2)
                ' Subsequent handlers act on the new section because SelectedLoadCase now points
                ' at it.
                SelectedLoadCase = d2
            End If
        Catch
        End Try

        Try

            Call SummaryTableBuilder.Update_TreeALL(SectionTree, False, 0, True)

            UpdateNewGUIdesignSection(MOD_3D_Project.Project3D.DesignSections(d2), MOD_3D_Project.Project3D.DesignSections(d2).Stages(MOD_3D_Project.Project3D.DesignSections(d2).CurrentStage))

        Catch ex As Exception

        End Try

        Call refreshViews()

    End Sub

#End Region

    ''' <summary>
    ''' Math.Max turns -1 (no selection) into 0, so the first section is used. A non-negative
    ''' argument always takes the ADD_DesignSection(..., a, True) branch of addNewDesignSection.
    ''' </summary>
    Private Sub MNU_Section_AddAsNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddAsNewSectionMenuItem.Click
        Dim ik As Integer = Math.Max(SelectedLoadCase, 0)
        addNewDesignSection(ik)
        Me.AddNewViewForDS(MOD_3D_Project.Project3D.DesignSections.GetUpperBound(0))
        updateSectionListImages()
    End Sub

End Class
