Imports System.IO

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the enabled state of the two ribbon groups and the section add and delete items from a
    ''' selection flag and a code-mode index. Each flag starts from a BinaryResources value. When a
    ''' matches the compared value, the section add items follow the Depth of
    ''' SoilCodeDefaults.CodeModes at index b. Otherwise both ribbon flags take the other value. Any
    ''' exception inside the Try is swallowed, such as b not converting or falling outside
    ''' CodeModes, and the flags keep whatever they held at that point.
    ''' </summary>
    Private Sub EnableSetCodeModeItems(a As Object, b As Object)
        Dim conditionIsMet As Boolean = BinaryResources.GetInt(1)
        Dim addCodeIsMet As Boolean = BinaryResources.GetInt(1)
        Dim enableFt As Boolean = BinaryResources.GetInt(0)
        Try
            ' a is an Object, so this comparison is resolved late at run time; a value that cannot
            ' be compared throws into the empty Catch and leaves the starting flags.
            If a = CBool(BinaryResources.GetInt(0)) Then
                conditionIsMet = BinaryResources.GetInt(1)
                addCodeIsMet = BinaryResources.GetInt(1)
                ' Only this branch changes enableFt; on the Else path it keeps its starting value.
                enableFt = SoilCodeDefaults.CodeModes(CInt(b)).Depth
            Else
                conditionIsMet = BinaryResources.GetInt(0)
                addCodeIsMet = BinaryResources.GetInt(0)
            End If
        Catch ex As Exception
        End Try
        ' The controls are assigned after the Try, so they receive a value even when the branch
        ' above failed part-way.
        SecondRibbonGroup.Enabled = conditionIsMet
        FifthRibbonGroup.Enabled = addCodeIsMet
        AddDesignSectionMenuItem.Enabled = enableFt
        AddAsNewSectionMenuItem.Enabled = enableFt
        AddSectionButton.Enabled = enableFt
        ' The delete item does not depend on a or b; it always receives the same BinaryResources
        ' value.
        DeleteSectionMenuItem.Enabled = BinaryResources.GetInt(0)
    End Sub
    ''' <summary>
    ''' Applies the current language first to the form, then to every item of the six popup menus,
    ''' and last to each design section tab that hosts a FormMainNew. Menu items are not reached by
    ''' the form-level call here, so each is passed on its own with the form's Name. This is called
    ''' again after every language change, so all localized text is rebuilt from the active
    ''' language.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
        ' One variable is reused for each popup menu in turn.
        Dim pnList As Elegant.Ui.PopupMenu = Me.SectionPopupMenu
        For Each ct As Control In pnList.Items
            FormLocalizer.RecursiveInitFormLocale(ct, Me.Name)
        Next
        pnList = Me.TreeContextMenu
        For Each ct As Control In pnList.Items
            FormLocalizer.RecursiveInitFormLocale(ct, Me.Name)
        Next
        pnList = Me.ListContextMenu
        For Each ct As Control In pnList.Items
            FormLocalizer.RecursiveInitFormLocale(ct, Me.Name)
        Next
        pnList = Me.ToolbarContextMenu
        For Each ct As Control In pnList.Items
            FormLocalizer.RecursiveInitFormLocale(ct, Me.Name)
        Next
        pnList = Me.RibbonContextMenu
        For Each ct As Control In pnList.Items
            FormLocalizer.RecursiveInitFormLocale(ct, Me.Name)
        Next
        pnList = Me.GridContextMenu
        For Each ct As Control In pnList.Items
            FormLocalizer.RecursiveInitFormLocale(ct, Me.Name)
        Next
        For Each tp As TabPage In DesignSectionTabs.TabPages
            ' Only the control at this BinaryResources index in each tab page is examined; pages
            ' whose control there is not a FormMainNew are left unchanged.
            Dim uc As UserControl = tp.Controls(BinaryResources.GetInt(1))
            If TypeOf uc Is FormMainNew Then
                Dim mainTab As FormMainNew = uc
                mainTab.InitFormLocale()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Switches the application language. It stores the chosen LanguageInfo's id in
    ''' UnitConversions.StageCount and the LanguageInfo in ActiveModel, then shows a notice for some
    ''' ids. It reloads localized text, rebuilds the window title and resets stage tab captions.
    ''' Last, it regenerates tree, views and report strings. The notice title and text are picked
    ''' before StageCount is overwritten, so they come from the previously active language.
    ''' </summary>
    Private Sub listLanguages_SelectedIndexChanged(a As Object, b As EventArgs) Handles LanguagesComboBox.SelectedIndexChanged
        Dim l As FormLocalizer.LanguageRegistry.LanguageInfo = LanguagesComboBox.SelectedItem
        Dim warningTitle As String = UnitConversions.AppTitle + TextDecoder.Decode("", 58253)
        Dim warningMsg As String = TextDecoder.Decode("", 58216)
        ' This compares the old StageCount, because the assignment to the new id follows.
        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            warningTitle = UnitConversions.AppTitle + TextDecoder.Decode("", 61988)
            warningMsg = TextDecoder.Decode("", 61139)
        End If
        UnitConversions.StageCount = l.id
        UnitConversions.ActiveModel = l
        ' Ids 0 and 1 show nothing; ids 2, 3, 4, 5 and 7 show the notice; any other id, 6
        ' included, shows nothing.
        Select Case UnitConversions.StageCount
            Case 0

            Case 1

            Case 2
                MsgBox(warningMsg, , warningTitle)
            Case 3
                MsgBox(warningMsg, , warningTitle)
            Case 4
                MsgBox(warningMsg, , warningTitle)
            Case 5
                MsgBox(warningMsg, , warningTitle)
            Case 7
                MsgBox(warningMsg, , warningTitle)
        End Select
        ' The language has to be set before InitFormLocale so the controls read the new strings.
        FormLocalizer.SetCurrentLanguage(UnitConversions.StageCount)
        InitFormLocale()
        ' Tag holds the title prefix that WrapUpOpenFile later joins with the file name. It is
        ' written again after the version is appended, so that prefix includes the version.
        Me.Tag = MyBase.Text
        MyBase.Text = MyBase.Text & TextDecoder.Decode("", 60420) & My.Application.Info.Version.ToString & TextDecoder.Decode("", 61099)
        Me.Tag = MyBase.Text
        ' With an empty project path a fixed decoded suffix is appended instead of the path.
        If SummaryTableBuilder.ProjectFilePath <> "" Then
            MyBase.Text = MyBase.Text & SummaryTableBuilder.ProjectFilePath
        Else
            MyBase.Text = MyBase.Text & TextDecoder.Decode("", 58025)
        End If
        Try
            ' Each design section tab is mapped through tabFormHash to its form, whose nSectionCur
            ' selects the design section. That section's stage names are copied onto its stage tab
            ' captions. Any failure, such as a missing hash entry or fewer tabs than stages, stops
            ' the renaming silently.
            For Each obj As TabPage In DesignSectionTabs.TabPages
                Dim nsect As Integer =
                    tabFormHash(obj).nSectionCur
                For i As Integer = BinaryResources.GetInt(1) To CountryLookup.Project3D.DesignSections(nsect).Stages.Count - BinaryResources.GetInt(0)
                    tabFormHash(obj).SectionTabs.TabPages(i).Text =
                        CountryLookup.Project3D.DesignSections(nsect).Stages(i).Name
                Next
            Next
        Catch ex As Exception
        End Try
        ' Data series settings, the section tree, the views and the report strings are regenerated
        ' so their text matches the new StageCount.
        SummaryTableBuilder.ResetResultDataSeriesSettingsLanguage(UnitConversions.GroundLayers, UnitConversions.StageCount)
        SummaryTableBuilder.Update_TreeALL(SectionTree, BinaryResources.GetInt(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        refreshViews()
        ReportModule.initializeStrings()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Runs only while UnitConversions.AllowEmptyInput is set. The timer's Enabled is set before
    ''' and after SaveProject. The interval is then recomputed as the larger of a fixed
    ''' BinaryResources value and ActiveProjectIndex times two BinaryResources factors. An
    ''' ActiveProjectIndex of zero makes the product zero, so the fixed value decides.
    ''' Timer.Interval rejects values below one, so this expression must stay positive.
    ''' </summary>
    Private Sub autosaveTimer_Tick(a As Object, b As EventArgs) Handles autosaveTimer.Tick
        If UnitConversions.AllowEmptyInput Then
            autosaveTimer.Enabled = BinaryResources.GetInt(1)
            SaveProject()
            autosaveTimer.Enabled = BinaryResources.GetInt(0)
            autosaveTimer.Interval = Math.Max(BinaryResources.GetInt(5189), UnitConversions.ActiveProjectIndex * BinaryResources.GetInt(290) * BinaryResources.GetInt(1381))
        End If
    End Sub

    ''' <summary>
    ''' Disposes this form and its child controls.
    ''' </summary>
    Private Sub BTN_CloseProgram_Click(a As Object, b As EventArgs) Handles CloseProgramButton.Click
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Loads the recent-file list from a text file in the startup folder, one path per line. It
    ''' appends a RecentFile for each line to _recentFileList, then rebuilds both recent-file views
    ''' through RearrangeRecentFiles. Read errors are swallowed, and the Finally closes the reader
    ''' whenever it was opened.
    ''' </summary>
    Private Sub ReadRecentFileList()
        RecentDocuments.Items.Clear()
        If File.Exists(Application.StartupPath & TextDecoder.Decode("", 61288)) Then

            Dim sr As StreamReader
            Try
                sr = New StreamReader(Application.StartupPath & TextDecoder.Decode("", 61288))
                Dim thin As String
                ' ReadLine returns Nothing only at end of file, which ends the loop; an empty line
                ' is an empty string and is still added as an entry.
                Do
                    thin = sr.ReadLine()
                    If (thin IsNot Nothing) Then
                        Dim rf As RecentFile = New RecentFile(thin)
                        _recentFileList.Add(rf)
                    End If
                Loop While Not (thin Is Nothing)
                ' Reached only when the whole file was read without an exception.
                RearrangeRecentFiles()
            Catch e As Exception

            Finally

                If sr IsNot Nothing Then
                    sr.Close()
                End If

            End Try

        End If


    End Sub
    ''' <summary>
    ''' Writes each entry's full path on its own line, in list order, to a file under the startup
    ''' folder. Errors while opening or writing are swallowed. The writer is closed after the Try,
    ''' so lines already written are flushed.
    ''' </summary>
    Private Sub SaveRecentFileList()


        Dim sw As StreamWriter
        Try
            sw = New StreamWriter(Application.StartupPath & TextDecoder.Decode("", 59312))
            For Each v In _recentFileList
                sw.WriteLine(v.GetFullPath())
            Next

        Catch e As Exception

        End Try
        If sw IsNot Nothing Then
            sw.Close()
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the right-pane menu and the RecentDocuments control from _recentFileList, in list
    ''' order. Each entry becomes a button whose Tag holds the RecentFile, so RecentFiles_Click can
    ''' recover it. The button's vertical position is the counter i times a fixed row step, and i
    ''' advances by a BinaryResources value per entry.
    ''' </summary>
    Private Sub RearrangeRecentFiles()
        Dim i As Integer = BinaryResources.GetInt(1)
        MainRightPaneMenu.Items.Clear()
        RecentDocuments.Items.Clear()
        For Each f In _recentFileList
            Dim b As New Elegant.Ui.Button
            b.Text = f.FileName
            b.ScreenTip.Text = f.GetFullPath()
            b.Width = BinaryResources.GetInt(887)
            b.Height = BinaryResources.GetInt(69)
            b.Tag = f
            b.Location = New Point(b.Location.Y, i * BinaryResources.GetInt(70))
            AddHandler b.Click, AddressOf RecentFiles_Click
            MainRightPaneMenu.Items.Add(b)
            RecentDocuments.Items.Add(f)
            i += BinaryResources.GetInt(0)
        Next

    End Sub
    ''' <summary>
    ''' Opens the file behind a clicked recent-file button. The sender must be an Elegant.Ui.Button
    ''' whose Tag is a RecentFile, as built by RearrangeRecentFiles. An existing file is opened and
    ''' moved to the newest position through AddRecentFile. A missing file gets a message and is
    ''' removed from the list. The views are rebuilt either way.
    ''' </summary>
    Private Sub RecentFiles_Click(a As Object, b As EventArgs)
        Dim ct As Elegant.Ui.Button = a
        Dim rf As RecentFile = ct.Tag
        If File.Exists(rf.GetFullPath()) Then
            OpenAFile(rf.GetFullPath())
            AddRecentFile(rf.GetFullPath())
        Else
            MessageBox.Show(TextDecoder.Decode("", 62555))
            _recentFileList.Remove(rf)
        End If
        ' Needed for the missing-file branch, where nothing else rebuilds the views after the
        ' removal.
        RearrangeRecentFiles()
    End Sub
    ''' <summary>
    ''' Puts a path at the end of _recentFileList, the newest position. Contains and Remove use
    ''' RecentFile's equality, so an entry equal to the new one is taken out first rather than
    ''' duplicated. When the list already holds the BinaryResources cap, the entry at a
    ''' BinaryResources index is evicted before the add. Both views are then rebuilt.
    ''' </summary>
    Private Sub AddRecentFile(a As String)

        Dim newFile As New RecentFile(a)
        If Not _recentFileList.Contains(newFile) Then
            If _recentFileList.Count = BinaryResources.GetInt(21) Then
                _recentFileList.RemoveAt(BinaryResources.GetInt(1))
            End If
        Else

            _recentFileList.Remove(newFile)

        End If

        _recentFileList.Add(newFile)

        RearrangeRecentFiles()

    End Sub

    ''' <summary>
    ''' Opens the clicked item when its file still exists. Otherwise it only removes the item from
    ''' the control; _recentFileList keeps it, so it returns on the next RearrangeRecentFiles.
    ''' Unlike RecentFiles_Click, this does not call AddRecentFile.
    ''' </summary>
    Private Sub recentDocumentControl_ItemClick(a As Object, b As Elegant.Ui.RecentDocumentsControlItemClickEventArgs) Handles RecentDocuments.ItemClick
        If b.Item IsNot Nothing Then
            Dim s As String = CType(b.Item, RecentFile).GetFullPath()
            If File.Exists(s) Then
                OpenAFile(s)
            Else
                RecentDocuments.Items.Remove(b.Item)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a path inside UnitConversions.ProjectFolder, wraps it in the same decoded text on
    ''' both sides and passes it as the argument of an external process. If the process fails to
    ''' start, a message built from myFile is shown. myFile starts as Nothing so the Catch can use
    ''' it even when reading ProjectFolder threw.
    ''' </summary>
    Private Sub BTN_WhatIsNew_Click(a As Object, b As EventArgs) Handles WhatIsNewButton.Click
        Dim pth As String
        Dim myFile As String = Nothing
        Try
            myFile = UnitConversions.ProjectFolder
            myFile = myFile & TextDecoder.Decode("", 60475)
            pth = TextDecoder.Decode("", 60243) & myFile & TextDecoder.Decode("", 60243)
            Dim P As New Process()
            P.StartInfo = New ProcessStartInfo(TextDecoder.Decode("", 63625), pth)
            P.Start()
        Catch ex As Exception
            pth = TextDecoder.Decode("", 59743)
            pth = pth & myFile & TextDecoder.Decode("", 62085)
            MsgBox(pth, , TextDecoder.Decode("", 62132))
        End Try

    End Sub

    ''' <summary>
    ''' Picks one of two help file names by comparing StageCount, the language id set when the
    ''' language changes, with a BinaryResources value. It then opens the file with Help.ShowHelp; a
    ''' failure reports the attempted path.
    ''' </summary>
    Private Sub BTN_OpenHelpManual_Click(a As Object, b As EventArgs) Handles OpenHelpManualButton.Click
        Dim pth As String = UnitConversions.ProjectFolder + TextDecoder.Decode("", 63466)
        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            pth = pth + TextDecoder.Decode("", 63102)
        Else
            pth = pth + TextDecoder.Decode("", 58255)
        End If
        Try
            System.Windows.Forms.Help.ShowHelp(Me, pth, "")
        Catch ex As Exception
            MsgBox(TextDecoder.Decode("", 59292) & pth, , TextDecoder.Decode("", 59563))
        End Try

    End Sub

    ''' <summary>
    ''' Starts a fixed target, with UseShellExecute taken from a BinaryResources value. With shell
    ''' execute on, a document opens in its associated program; with it off, the target must be an
    ''' executable. A failure shows the exception message.
    ''' </summary>
    Private Sub BTN_OpenTheoryMan_Click(a As Object, b As EventArgs) Handles OpenTheoryManButton.Click
        Dim si As ProcessStartInfo = New ProcessStartInfo
        si.FileName = TextDecoder.Decode("", 58274)
        si.UseShellExecute = BinaryResources.GetInt(0)
        Try
            Process.Start(si)
        Catch ex As Exception
            MessageBox.Show(TextDecoder.Decode("", 58434) & ex.Message, TextDecoder.Decode("", 58739))
        End Try

    End Sub

    ''' <summary>
    ''' Sets FileIsSaveAs, then writes the project XML to SummaryTableBuilder.ProjectFilePath. Any
    ''' exception is shown in full in an error box and not rethrown, so callers such as the autosave
    ''' timer carry on.
    ''' </summary>
    Public Sub SaveProject()
        FileIsSaveAs = BinaryResources.GetInt(1)
        Try
            SummaryTableBuilder.SaveXMLFileProject(SummaryTableBuilder.ProjectFilePath)
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), UnitConversions.AppTitle + TextDecoder.Decode("", 63280), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Loads a project. ShowWizard is switched off and EarthPressure takes the current label and
    ''' unit flag before the XML is read. The path is recorded and WrapUpOpenFile rebuilds the
    ''' views. ProjectFilePath is set only after GetFromXML returns, so an exception from the read
    ''' leaves the old path in place and skips the rebuild.
    ''' </summary>
    Public Sub OpenAFile(Fname As String)


        UnitConversions.ShowWizard = BinaryResources.GetInt(0)
        EarthPressure.DefaultText = UnitConversions.CurrentLabel
        EarthPressure.IsMetric = UnitConversions.AnalysisCheckEnabled
        SummaryTableBuilder.GetFromXML(Fname)
        SummaryTableBuilder.ProjectFilePath = Fname
        WrapUpOpenFile(Fname)
        MyTabsAreUpdatingNow = BinaryResources.GetInt(1)
        MyTabsAreUpdatingNow = BinaryResources.GetInt(1)

    End Sub

    ''' <summary>
    ''' Rebuilds every project view after a load. It clears the tabs, fills the design section list,
    ''' resets the first section's CurrentStage and opens its view. It then regenerates the tree,
    ''' the boring list and the section list, applies default concrete codes and refreshes the pile
    ''' analysis profile list. The title becomes Tag plus fname, so Tag must already hold the prefix
    ''' set on a language change; a Nothing Tag throws here.
    ''' </summary>
    Public Sub WrapUpOpenFile(ByRef fname As String)

        DesignSectionTabs.TabPages.Clear()
        Me.Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
        clearTabs()
        ' DesignSections is indexed with a BinaryResources index, so the loaded project must
        ' contain a section at that index.
        CountryLookup.Project3D.DesignSections(BinaryResources.GetInt(1)).CurrentStage = BinaryResources.GetInt(1)
        newDesignSectionView(BinaryResources.GetInt(1))
        SummaryTableBuilder.Update_GenTree(SectionTree, CountryLookup.Project3D.DesignSections, CountryLookup.Project3D.Sleeves, CountryLookup.Project3D.Borings,
                                      BinaryResources.GetInt(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        Me.Update_BoringListElegant(BoringBox,
                                    CountryLookup.Project3D.Borings)
        ' The section list is filled again now that the section view and tree have been rebuilt.
        Me.Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
        ConcreteCodeDefaults.SetDefaultConcreteCodes()
        UpdatePileAnalysisProfileList()
        UnitConversions.ShowWizard = BinaryResources.GetInt(1)
        ' fname is passed ByRef but only read here.
        MyBase.Text = Tag.ToString() & fname
        MainRibbon.Text = MyBase.Text
        Me.Invalidate()
        refreshViews()
        MyTabsAreUpdatingNow = BinaryResources.GetInt(1)

    End Sub
    ''' <summary>
    ''' Enables the custom factor text box exactly when the check box is ticked.
    ''' </summary>
    Private Sub CHK_Use_Custom_FS_TBSTR_CheckedChanged(a As Object, b As EventArgs) Handles TiebackUserCheck.CheckedChanged
        FsStrTextBox.Enabled = TiebackUserCheck.Checked
    End Sub

    ''' <summary>
    ''' Copies the check box state into Use_UserTiebackSTRFS on stages of the parent design section.
    ''' The user is asked whether to apply it to all stages. Yes spans from a BinaryResources start
    ''' index to the parent's stage Count minus a BinaryResources value. Any other answer touches
    ''' only the selected section's CurrentStage.
    ''' </summary>
    Private Sub CHK_Use_Custom_FS_TBSTR_Click(a As Object, b As EventArgs) Handles TiebackUserCheck.Click
        Dim thisSection As Integer
        Try
            thisSection = UnitConversions.SelectedLoadCase
            ' Stage flags are stored on the parent found by GetMyDSparent, while CurrentStage is
            ' read from the selected section.
            thisSection = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, thisSection)
            Dim CS As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim TF As Boolean = TiebackUserCheck.Checked
            Dim myTitle As String = UnitConversions.AppTitle + TextDecoder.Decode("", 59413)
            Dim myMessage As String = TextDecoder.Decode("", 63288)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                myTitle = UnitConversions.AppTitle + TextDecoder.Decode("", 63627)
                myMessage = TextDecoder.Decode("", 57744)
            End If
            Dim resp As Boolean
            ' Any answer other than Yes leaves resp False.
            If MsgBox(myMessage, MsgBoxStyle.Question + MsgBoxStyle.YesNo, myTitle) = MsgBoxResult.Yes Then
                resp = True
            End If
            Dim stageStart As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim stageFinis As Integer = stageStart
            If resp Then
                stageStart = BinaryResources.GetInt(1)
                stageFinis = CountryLookup.Project3D.DesignSections(thisSection).Stages.Count -
                             BinaryResources.GetInt(0)
            End If
            Try
                ' A stage index outside the parent's Stages throws into the empty Catch and ends
                ' the loop, keeping the stages already set.
                For i As Integer = stageStart To stageFinis
                    CountryLookup.Project3D.DesignSections(thisSection).Stages(i).Use_UserTiebackSTRFS =
                                                                        TF
                Next
            Catch exTB As Exception

            End Try
            Try
                SummaryTableBuilder.Update_GenTreeStageAssumptions(thisSection, CS,
                                               CountryLookup.Project3D.DesignSections, SectionTree)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ' Runs outside the Try, so links are re-examined and views refreshed even after a failure.
        ' thisSection keeps the last value assigned, or zero if the first read threw.
        SummaryTableBuilder.ExamineAllLinks(thisSection, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

End Class
