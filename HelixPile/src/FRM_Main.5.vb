Imports Elegant.Ui
Imports System.Math

Partial Public Class FRM_Main
    Inherits Form

    ''' <summary>
    ''' Selecting a row makes that design section current (SelectedLoadCase) and loads its current
    ''' stage into the input panels through UpdateNewGUIdesignSection.
    ''' </summary>
    Private Sub LST_Sections_SelectedIndexChanged(a As Object, b As EventArgs) Handles DesignSectionList.SelectedIndexChanged
        Dim DS_i As Integer
        Try
            ' SelectedIndices(0) throws when no row is selected; the exception is swallowed,
            ' SelectedLoadCase keeps its previous value and DS_i keeps its default of 0. Math.Max
            ' keeps a real selection from going negative.
            SelectedLoadCase = Math.Max(DesignSectionList.SelectedIndices(0), 0)
            DS_i = SelectedLoadCase
        Catch ex As Exception
        End Try

        If DS_i >= 0 Then
            Try
                ' The stage shown is the one stored in the section's CurrentStage, so switching
                ' sections returns to the stage last viewed there. A bad index on either array is
                ' swallowed and the panels stay as they were.
                UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(DS_i), CountryLookup.Project3D.DesignSections(DS_i).Stages(CountryLookup.Project3D.DesignSections(DS_i).CurrentStage))
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills a plain list with one line per design section, numbered by array position, for example
    ''' "0 North wall".
    ''' </summary>
    Private Sub Update_DesignSectionList(ByRef ListBox As ListBox, ByRef DesignSections() As SummaryTableBuilder.DesignSection)

        ' Clearing first makes repeated calls replace the list instead of appending to it. An
        ' empty array has an upper bound of -1, so the loop does not run and the list ends up
        ' empty.
        ListBox.Items.Clear()

        Dim i As Integer, UPBND As Integer
        Dim ItemSTR As String

        UPBND = DesignSections.GetUpperBound(0)

        For i = 0 To UPBND

            ItemSTR = i & " " & DesignSections(i).Name

            ListBox.Items.Add(ItemSTR)
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the section list view with one 17-cell row per design section. Cell 0 holds the
    ''' numbered label and cells 1, 2, 3, 15 and 16 hold the results.
    ''' Update_DesignSectionElegantResults later rewrites only those result cells and depends on
    ''' this layout.
    ''' </summary>
    Private Sub Update_DesignSectionElegant(ByRef ListView As System.Windows.Forms.ListView, ByRef DesignSections() As SummaryTableBuilder.DesignSection)

        ListView.Items.Clear()

        Dim i As Integer

        Try
            ' Each header is the column's Tag followed by the project material, so the Tag must
            ' hold the base caption. If the view has fewer than 16 columns, the failure is
            ' swallowed and the rows are still built.
            ListView.Columns(1).Text = ListView.Columns(1).Tag & " " & CountryLookup.GeneralInfo().Material & "  "
            ListView.Columns(3).Text = ListView.Columns(3).Tag & " " & CountryLookup.GeneralInfo().Material & "  "
            ListView.Columns(2).Text = ListView.Columns(2).Tag & " " & CountryLookup.GeneralInfo().Material & "  "
            ListView.Columns(15).Text = ListView.Columns(15).Tag & " " & CountryLookup.GeneralInfo().Material & "  "

        Catch ex As Exception

        End Try

        ' Indexes 0 to 16 give one string per column; entries 4 to 14 are never assigned here.
        Dim values(16) As String
        Dim TMPstr As String
        For i = 0 To DesignSections.GetUpperBound(0)

            ' A blank name is replaced in the section itself, not only in the displayed text, so
            ' the section keeps "New section" afterwards.
            If DesignSections(i).Name = "" Then DesignSections(i).Name = "New section"
            TMPstr = i & ">  " & DesignSections(i).Name

            ' A section linked to another section with a LinkIndex of 0 or more is marked with
            ' "#", for example "4> # Pier B" instead of "4>  Pier B".
            If DesignSections(i).LinkToDesignSection And DesignSections(i).LinkIndex > -1 Then
                TMPstr = i & "> # " & DesignSections(i).Name
            End If
            values(0) = TMPstr

            ' The array is reused for every row, so the result cells are reset to "---" each time.
            ' Otherwise an uncalculated section would show the previous section's numbers.
            values(1) = "---"
            values(3) = "---"
            values(2) = "---"
            values(15) = "---"
            values(16) = "---"

            ' Only calculated sections show numbers. Levels and loads are rounded to one decimal
            ' (12.345 gives 12.3) and the demand to two (0.8765 gives 0.88).
            If DesignSections(i).IsCalculated Then
                values(1) = Round(DesignSections(i).BaseLevel, 1)
                values(3) = Round(DesignSections(i).CriticalPullGeo, 1)
                values(2) = Round(DesignSections(i).CriticalOverhang, 1)
                values(15) = Round(DesignSections(i).CriticalUplift, 1)

                values(16) = Round(DesignSections(i).MaxDemand, 2)
            End If

            Dim LVitem As New ListViewItem(values)

            ListView.Items.Add(LVitem)

        Next

        ' Runs after all rows exist, so the images are set on the finished list. The video ribbon
        ' group is disabled every time the list is rebuilt.
        Call updateSectionListImages()
        VideoRibbonGroup.Enabled = False

    End Sub

    Private Sub Update_DesignSectionElegantResults(ByRef ListView As System.Windows.Forms.ListView, ByRef DesignSections() As SummaryTableBuilder.DesignSection)
        'the result columns of the rows Update_DesignSectionElegant wrote, refreshed in place
        For i As Integer = 0 To Math.Min(DesignSections.GetUpperBound(0), ListView.Items.Count - 1)
            Dim LVitem As ListViewItem = ListView.Items(i)
            ' Rows with fewer than 17 cells have no result columns to write and are left
            ' unchanged.
            If LVitem.SubItems.Count < 17 Then Continue For
            If DesignSections(i).IsCalculated Then
                LVitem.SubItems(1).Text = Round(DesignSections(i).BaseLevel, 1)
                LVitem.SubItems(3).Text = Round(DesignSections(i).CriticalPullGeo, 1)
                LVitem.SubItems(2).Text = Round(DesignSections(i).CriticalOverhang, 1)
                LVitem.SubItems(15).Text = Round(DesignSections(i).CriticalUplift, 1)
                LVitem.SubItems(16).Text = Round(DesignSections(i).MaxDemand, 2)
            Else
                LVitem.SubItems(1).Text = "---"
                LVitem.SubItems(3).Text = "---"
                LVitem.SubItems(2).Text = "---"
                LVitem.SubItems(15).Text = "---"
                LVitem.SubItems(16).Text = "---"
            End If
        Next
    End Sub


    ''' <summary>
    ''' Redraws the elevation, plan and 3D views bound to the selected tab. Each lookup is keyed by
    ''' the tab page and sits in its own Try, so a tab missing from one table still lets the other
    ''' two update.
    ''' </summary>
    Private Sub refreshViews()
        ' Forces any pending paint of the tab control before the drawings are refreshed.
        DesignSectionTabs.Update()
        Try
            If DesignSectionTabs.TabPages.Count > 0 Then
                tabFormHash(DesignSectionTabs.SelectedTab).UpdateDrawing()
            End If
        Catch ex As Exception
        End Try

        Try
            If DesignSectionTabs.TabPages.Count > 0 Then
                tabFormHashPlan(DesignSectionTabs.SelectedTab).UpdateDrawing()
            End If
        Catch ex As Exception

        End Try

        Try
            If DesignSectionTabs.TabPages.Count > 0 Then
                tabFormHash3D(DesignSectionTabs.SelectedTab).update3DGraphics()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the boring combo from position 1 of the borings list, so the boring at index 0 is
    ''' never offered. Combo position p stands for boring p + 1, which is why Me_Invalidate selects
    ''' BoringIndex - 1 and ListBoringDS_UserChangeIndex stores SelectedIndex + 1.
    ''' </summary>
    Private Sub Update_BoringListElegant(ByRef ComboBox As ComboBox, ByRef Borings As List(Of BoringHelpers.Boring))

        ComboBox.Items.Clear()

        Dim i As Integer, UPBND As Integer
        Dim ItemSTR As String

        UPBND = Borings.Count - 1

        ' With fewer than two borings the upper bound is below 1, and the combo is left empty.
        For i = 1 To UPBND

            ItemSTR = i & " " & Borings(i).Name

            ComboBox.Items.Add(ItemSTR)
        Next

    End Sub

    ''' <summary>
    ''' Position 0 is always "Idealized", so SPT record k appears at position k + 1 and a stored
    ''' SPTindex of -1 selects "Idealized". A Nothing list leaves only that entry.
    ''' </summary>
    Private Sub Update_SPTListElegant(ByRef ComboBox As ComboBox, ByRef SPTprofiles As List(Of SptAnalysis.BoringRecord))

        ComboBox.Items.Clear()

        ComboBox.Items.Add("Idealized")

        If SPTprofiles Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer, UPBND As Integer
        Dim ItemSTR As String

        UPBND = SPTprofiles.Count - 1

        For i = 0 To UPBND

            ItemSTR = SPTprofiles(i).Name

            ComboBox.Items.Add(ItemSTR)
        Next

    End Sub

    ''' <summary>
    ''' Same layout as the SPT list: "User input" at position 0 and CPT sounding k at position k +
    ''' 1, matching the - 1 applied in CBX_CPTS_UserChangeIndex.
    ''' </summary>
    Private Sub Update_CPTListElegant(ByRef ComboBox As ComboBox, ByRef SPTprofiles As List(Of CptSounding))

        ComboBox.Items.Clear()

        ComboBox.Items.Add("User input")

        If SPTprofiles Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer, UPBND As Integer
        Dim ItemSTR As String

        UPBND = SPTprofiles.Count - 1

        For i = 0 To UPBND

            ItemSTR = SPTprofiles(i).Name

            ComboBox.Items.Add(ItemSTR)
        Next

    End Sub


    ''' <summary>
    ''' Same layout for DCP records: "User input" first, then record k at position k + 1.
    ''' </summary>
    Private Sub Update_DCPListElegant(ByRef ComboBox As ComboBox, ByRef DCPprofiles As List(Of MOD_DCP.DCP_Record))

        ComboBox.Items.Clear()

        ComboBox.Items.Add("User input")

        If DCPprofiles Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer, UPBND As Integer
        Dim ItemSTR As String

        UPBND = DCPprofiles.Count - 1

        For i = 0 To UPBND

            ItemSTR = DCPprofiles(i).Name

            ComboBox.Items.Add(ItemSTR)
        Next

    End Sub


    ''' <summary>
    ''' Serves both the axial and the lateral load test arrays, with "User input" at position 0 and
    ''' test k at position k + 1. A zero-length array has an upper bound of -1 and adds nothing
    ''' after the placeholder.
    ''' </summary>
    Private Sub Update_LoadTestListElegant(ByRef ComboBox As ComboBox, ByRef TestsList() As LoadTestData)

        ComboBox.Items.Clear()

        ComboBox.Items.Add("User input")

        If TestsList Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer, UPBND As Integer
        Dim ItemSTR As String

        UPBND = TestsList.GetUpperBound(0)

        For i = 0 To UPBND

            ItemSTR = TestsList(i).Name

            ComboBox.Items.Add(ItemSTR)
        Next

    End Sub


    ''' <summary>
    ''' "Default" at position 0 stands for a stored profile index of -1; profile k sits at position
    ''' k + 1.
    ''' </summary>
    Private Sub Update_TorqueProfileListElegant(ByRef ComboBox As ComboBox, ByRef TorqueProfiles() As CodeTables.TorqueFactorProfile)

        ComboBox.Items.Clear()

        ComboBox.Items.Add("Default")

        If TorqueProfiles Is Nothing Then
            Exit Sub
        End If

        Dim i As Integer, UPBND As Integer
        Dim ItemSTR As String

        UPBND = TorqueProfiles.GetUpperBound(0)

        For i = 0 To UPBND

            ItemSTR = TorqueProfiles(i).Name

            ComboBox.Items.Add(ItemSTR)
        Next

    End Sub


    ''' <summary>
    ''' Runs on every invalidation of the form and brings the lists and combos back in line with the
    ''' selected section. Each step has its own Try, so a failure in one step, such as a missing
    ''' record list, skips only that step.
    ''' </summary>
    Private Sub Me_Invalidate(a As Object, b As EventArgs) Handles Me.Invalidated

        Dim NewLevel As Integer
        Dim BO_i As Integer


        'update items list:

        Try
            ' Only the result cells are refreshed here, not the full rows.
            Update_DesignSectionElegantResults(DesignSectionList, CountryLookup.Project3D.DesignSections)
        Catch ex As Exception

        End Try

        Try
            ' ShowNews is a one-shot request. The project tree is rebuilt once with FlagFe and
            ' FirstDigit passed through, then both flags and FirstDigit are cleared so later
            ' invalidations skip the rebuild.
            If ShowNews Then
                Call SummaryTableBuilder.Update_TreeALL(SectionTree, FlagFe, FirstDigit, True)
                FirstDigit = 0
                ShowNews = False
                FlagFe = False
                Call updateSectionListImages()
            End If
        Catch ex As Exception

        End Try

        Try
            ' Loads the selected section's current stage into the panels; an out-of-range section
            ' or stage is swallowed.
            NewLevel = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(SelectedLoadCase), CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages(NewLevel))
        Catch ex As Exception

        End Try

        Try
            ' Combo positions are offset from the stored indices as in the list builders (boring -
            ' 1, the others + 1), the inverse of the change handlers' offsets. Values below -1
            ' make SelectedIndex throw, which is swallowed. A BoringIndex of 0 gives -1, which
            ' clears the boring selection.
            BO_i = CountryLookup.Project3D.DesignSections(SelectedLoadCase).BoringIndex - 1
            Update_BoringListElegant(BoringBox, CountryLookup.Project3D.Borings)
            BoringBox.SelectedIndex = BO_i
        Catch ex As Exception
        End Try

        Try
            BO_i = CountryLookup.Project3D.DesignSections(SelectedLoadCase).SPTindex
            Update_SPTListElegant(DcpComboBox, CountryLookup.Project3D.SptRecords)
            ' An SPTindex of -1 gives position 0, the "Idealized" entry.
            DcpComboBox.SelectedIndex = BO_i + 1
        Catch ex As Exception
        End Try

        Try
            BO_i = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CPTindex
            Update_CPTListElegant(CptComboBox, CountryLookup.Project3D.CptRecords)
            CptComboBox.SelectedIndex = BO_i + 1
        Catch ex As Exception
        End Try

        Try
            BO_i = CountryLookup.Project3D.DesignSections(SelectedLoadCase).DCP_Index
            Update_DCPListElegant(DcpCombo, CountryLookup.Project3D.DCP_Records)
            DcpCombo.SelectedIndex = BO_i + 1

        Catch ex As Exception
        End Try

        Try
            ' Unlike the indices above, the load test index is stored per stage, so it follows
            ' whichever stage is current.
            BO_i = CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages(CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage).LoadTestIndex

            Update_LoadTestListElegant(LoadTestComboBox, CountryLookup.LoadTestRecords)

            LoadTestComboBox.SelectedIndex = BO_i + 1

        Catch ex As Exception
        End Try


        Try
            ' The lateral combo takes its stored index from the stage's fz field and its entries
            ' from the lateral load test records.
            BO_i = CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages(CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage).fz
            Update_LoadTestListElegant(FilterBox, CountryLookup.LoadTestRecordsLat)
            FilterBox.SelectedIndex = BO_i + 1
        Catch ex As Exception
        End Try

        Try
            BO_i = CountryLookup.Project3D.DesignSections(SelectedLoadCase).TorqueFactorProfile
            Update_TorqueProfileListElegant(TorqueFactorBox, TorqueFactorProfiles)
            TorqueFactorBox.SelectedIndex = BO_i + 1
        Catch ex As Exception
        End Try


        ' Cleared at the end so the combo handlers, which return early while the flag is True,
        ' react to user changes again.
        MyTabsAreUpdatingNow = False
        Me.Focus()

    End Sub

    Private Sub btnProjectInfo_Click(a As Object, b As EventArgs) Handles ProjectInfoButton.Click
        ' Passing True makes HandleProjectInfoChange open the project data dialog.
        HandleProjectInfoChange(True)
    End Sub

    ''' <summary>
    ''' Copies project-wide location data into the selected section and optionally lets the user
    ''' edit it. The result is then copied back to the project and all sections, with a unit
    ''' conversion if the unit system changed.
    ''' </summary>
    Private Sub HandleProjectInfoChange(ByRef Supress_DesignSectionName As Boolean)
        Dim oldUnitSystem As Integer

        ' The unit system before editing is read from section 0 and compared below with the
        ' selected section's value after editing.
        oldUnitSystem = CountryLookup.Project3D.DesignSections(0).Geometry.UnitSystem

        ' Copying from the general info first gives the dialog the project-wide values as its
        ' starting point.
        Call CopyProjectInfoLocationData(CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry)
        Call CopyProjectInfoLocationData(CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D.DesignSections(SelectedLoadCase).ProjectInfo)

        If Supress_DesignSectionName = True Then
            ' The dialog is opened on the selected section's geometry only when the flag is True.
            Dim FRM_ProjectInfo As New ProjectData(CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry, SelectedLoadCase)
        End If

        If CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry.Description = "" Then CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry.Description = "New section"


        ' From here the section's geometry is the source: its description and location data go
        ' back to the general info and to the section's ProjectInfo.
        CountryLookup.Project3D.GeneralInfo.Description = CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry.Description
        CopyProjectInfoLocationData(CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry, CountryLookup.Project3D.GeneralInfo)
        CopyProjectInfoLocationData(CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry, CountryLookup.Project3D.DesignSections(SelectedLoadCase).ProjectInfo)


        Dim i As Integer
        ' Every section gets the same description, so one name is carried across the project.
        For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
            CountryLookup.Project3D.DesignSections(i).Geometry.Description = CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry.Description
            CountryLookup.Project3D.DesignSections(SelectedLoadCase).ProjectInfo.Description = CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry.Description
        Next i


        Try
            If CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry.UnitSystem <> oldUnitSystem Then

                ' Unit systems are stored 1-based and passed 0-based, so a change from system 1 to
                ' system 2 calls ModifyUnitsNew(0, 1, ...) on all sections. The default rebars are
                ' then set up again in the new units.
                Call UnitConversions.ModifyUnitsNew(oldUnitSystem - 1, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Geometry.UnitSystem - 1, MaterialTable, True, CountryLookup.Project3D.DesignSections, True)

                Call SlabDesign.SetUpAllDefaultRebars(CountryLookup.Rebars, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
            End If
        Catch ex As Exception

        End Try

        Try

        Catch ex As Exception

        End Try
        ' Triggers Me_Invalidate, which refreshes the lists and panels with the edited data.
        Me.Invalidate()

    End Sub

    Private Sub FRM_Main_FormClosed(a As Object, b As FormClosedEventArgs) Handles Me.FormClosed

        'DELETE TEMP REPORT FILES:
        Try
            ' Only the files directly inside BasePath are deleted before the folder itself. A
            ' non-recursive Directory.Delete fails if a subfolder remains, and a locked file stops
            ' the loop. Either failure is swallowed and the rest stays on disk.
            If System.IO.Directory.Exists(BasePath) Then
                Dim FilesArray() As String = System.IO.Directory.GetFiles(BasePath)
                Dim i As Integer
                For i = 0 To FilesArray.Length - 1
                    System.IO.File.Delete(FilesArray(i))
                Next i
                System.IO.Directory.Delete(BasePath)
            End If
        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Opens the level dialog for the parent of the selected section at the selected section's
    ''' current stage, then shows that stage's water level.
    ''' </summary>
    Private Sub BTN_MoveModel_Click(a As Object, b As EventArgs) Handles MoveModelButton.Click

        Dim DSi As Integer = SelectedLoadCase
        ' Edits go to the parent section returned by GetMyDSparent, while the stage number comes
        ' from the section that is actually selected.
        DSi = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, DSi)

        Try

            Dim cl = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim NewLevel As Integer = cl

            Dim LevelForm As New FRM_LEVEL(NewLevel, 3, 0, DSi)
            Try
                ' Any error from disposing the dialog is ignored.
                LevelForm.Dispose()
            Catch ex As Exception

            End Try


            Try
                ' Shows the water Z of the parent's stage in WallLevelInput; if it can't be read,
                ' the box is left as it was.
                WallLevelInput.Text = MOD_3D_Project.Project3D.DesignSections(DSi).Stages(cl).WaterData.Z
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        ' The views and lists are refreshed even when the dialog steps failed.
        refreshViews()
        Me.Invalidate()
    End Sub


    ''' <summary>
    ''' Stores the chosen boring on the parent section; the early exit ignores selection changes
    ''' made while the updating flag is set.
    ''' </summary>
    Private Sub ListBoringDS_UserChangeIndex(a As Object, b As EventArgs) Handles BoringBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Try
            Dim DS_i As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, SelectedLoadCase)
            Dim oldIND As Integer = CountryLookup.Project3D.DesignSections(DS_i).BoringIndex
            ' Adding 1 undoes the offset of Update_BoringListElegant, so position 0 stores boring
            ' 1.
            Dim newIND As Integer = BoringBox.SelectedIndex + 1
            ' Only a real change touches the model, so reselecting the stored boring from
            ' Me_Invalidate does nothing.
            If oldIND <> newIND Then
                CountryLookup.Project3D.DesignSections(DS_i).BoringIndex = newIND
                ' The changed parent index and the whole section array go to ExamineAllLinks
                ' before the views redraw.
                Call SummaryTableBuilder.ExamineAllLinks(DS_i, CountryLookup.Project3D.DesignSections)
                refreshViews()
                Me.Invalidate()
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub CBX_SPTS_UserChangeIndex(a As Object, b As EventArgs) Handles DcpComboBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Try
            Dim DS_i As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, SelectedLoadCase)
            Dim oldIND As Integer = CountryLookup.Project3D.DesignSections(DS_i).SPTindex
            ' Position 0 is "Idealized" and stores -1; position 3 stores record 2.
            Dim newIND As Integer = DcpComboBox.SelectedIndex - 1
            If oldIND <> newIND Then
                CountryLookup.Project3D.DesignSections(DS_i).SPTindex = newIND
                ' Sets the combo text to the item at the chosen position.
                Dim newTXT As String = DcpComboBox.Items(newIND + 1)
                DcpComboBox.Text = newTXT
                Call SummaryTableBuilder.ExamineAllLinks(DS_i, CountryLookup.Project3D.DesignSections)
                refreshViews()
                Me.Invalidate()
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub CBX_CPTS_UserChangeIndex(a As Object, b As EventArgs) Handles CptComboBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Try
            Dim DS_i As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, SelectedLoadCase)
            Dim oldIND As Integer = CountryLookup.Project3D.DesignSections(DS_i).CPTindex
            Dim newIND As Integer = CptComboBox.SelectedIndex - 1
            If oldIND <> newIND Then
                CountryLookup.Project3D.DesignSections(DS_i).CPTindex = newIND
                Dim newTXT As String = CptComboBox.Items(newIND + 1)
                CptComboBox.Text = newTXT

                If newIND >= 0 Then
                    ' This is the elevation reached by the sounding: the boring's EL(1) minus the
                    ' CPT test depth, so 100 minus 30 gives 70.
                    Dim NewBotELEV As Double = CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(DS_i).BoringIndex).EL(1) - CountryLookup.Project3D.CptRecords(newIND).Test_Depth
                    ' The section is only ever deepened here: a sounding that ends at or above the
                    ' current bottom changes nothing.
                    If NewBotELEV < CountryLookup.Project3D.DesignSections(DS_i).ProjectInfo.Bottom Then
                        ' The buffer is ToMétric(8) for unit system 1 or lower and ToMétric(2)
                        ' above that. The bottom moves to the sounding end minus the buffer,
                        ' rounded half-to-even (67.5 gives 68, 66.5 gives 66). The top rises by
                        ' the same buffer.
                        Dim AutoBuffer As Double = ToMétric(8)
                        If CountryLookup.GeneralInfo().UnitSystem > 1 Then
                            AutoBuffer = ToMétric(2)
                        End If
                        CountryLookup.Project3D.DesignSections(DS_i).ProjectInfo.Bottom = Round(NewBotELEV - AutoBuffer, 0)
                        CountryLookup.Project3D.DesignSections(DS_i).ProjectInfo.Top += AutoBuffer

                        ' Geometry mirrors ProjectInfo so both copies of the section limits agree.
                        CountryLookup.Project3D.DesignSections(DS_i).Geometry.Bottom = CountryLookup.Project3D.DesignSections(DS_i).ProjectInfo.Bottom
                        CountryLookup.Project3D.DesignSections(DS_i).Geometry.Top = CountryLookup.Project3D.DesignSections(DS_i).ProjectInfo.Top

                    End If
                End If

                Call SummaryTableBuilder.ExamineAllLinks(DS_i, CountryLookup.Project3D.DesignSections)
                refreshViews()
                Me.Invalidate()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the CPT side friction method on the parent section, for the current stage only or for
    ''' every stage when ApplyToAllStages returns True.
    ''' </summary>
    Private Sub CBX_CPT_SideMETHOD_UserChangeIndex(a As Object, b As EventArgs) Handles CptSideMethodComboBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Try
            Dim DS_i As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, SelectedLoadCase)

            Dim OldMethod As Integer
            Dim NewMethod As Integer
            ' The range starts at the selected section's current stage and widens to 0 through
            ' Stages.Count - 1 when all stages apply.
            Dim StageStart As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim StageLastX As Integer = StageStart
            OldMethod = CountryLookup.Project3D.DesignSections(DS_i).Stages(StageStart).GeneralInfo.CPT_fsSideMethod
            ' The combo position is stored as the method number with no offset.
            NewMethod = CptSideMethodComboBox.SelectedIndex

            If OldMethod <> NewMethod Then

                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(DS_i)) Then
                    StageStart = 0
                    StageLastX = CountryLookup.Project3D.DesignSections(DS_i).Stages.Count - 1
                End If

                For StageIND As Integer = StageStart To StageLastX
                    CountryLookup.Project3D.DesignSections(DS_i).Stages(StageIND).GeneralInfo.CPT_fsSideMethod = NewMethod
                Next

                'This is dumb, Im sure there is a prettier way but it works.
                Dim newTXT As String = CptSideMethodComboBox.Items(NewMethod)
                CptSideMethodComboBox.Text = newTXT

            End If


            ' Links are re-examined and the views redrawn even when the method did not change. No
            ' Invalidate follows, so the lists are not refreshed by this handler.
            Call SummaryTableBuilder.ExamineAllLinks(DS_i, CountryLookup.Project3D.DesignSections)
            refreshViews()

        Catch ex As Exception

        End Try
    End Sub


End Class
