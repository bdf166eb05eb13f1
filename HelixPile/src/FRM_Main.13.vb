Imports System.Math
Imports DeepEx
Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a click on UseWallFsCheck by copying its Checked state into UseWallFS on the current
    ''' stage or on every stage of a design section, depending on the user's answer. i0 starts as
    ''' the selected load case and is then replaced by the index GetMyDSparent returns. The stages
    ''' written therefore belong to that parent section, while the current stage number is read from
    ''' the selected entry.
    ''' </summary>
    Private Sub CHK_Use_WallFS_Validated(a As Object, b As EventArgs) Handles UseWallFsCheck.Click
        Dim i0 As Integer
        Try
            i0 = UnitConversions.SelectedLoadCase
            i0 = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, i0)

            Dim ID As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

            Dim i, si1, si2 As Integer
            Dim s, s1 As String
            If UnitConversions.StageCount = 1 Then
                s1 = UnitConversions.AppTitle + eng0096
                s = eng0095
                s += eng0091
            Else
                s1 = UnitConversions.AppTitle + eng0096
                s = eng0095
                s += eng0091
            End If
            ' The title and prompt come from the eng strings in both StageCount branches, so the
            ' question text is the same whatever the stage count.
            Dim res = MsgBox(s, MsgBoxStyle.YesNo, s1)

            ' si1 and si2 mark the stage range to write. With a No answer both stay at the current
            ' stage, so the loop writes exactly one stage.
            si1 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            si2 = si1

            ' A Yes answer widens the range to every stage of the parent section. For example,
            ' with 4 stages and current stage 2, Yes writes stages 0 to 3 and No writes stage 2
            ' only.
            If res = MsgBoxResult.Yes Then
                si1 = 0
                si2 = CountryLookup.Project3D.DesignSections(i0).Stages.Count - 1
            End If

            ' The inner Try stops the loop at the first index that fails but still lets the method
            ' re-examine links and redraw.
            Try

                For i = si1 To si2
                    CountryLookup.Project3D.DesignSections(i0).Stages(i).UseWallFS = UseWallFsCheck.Checked
                Next

            Catch ex As Exception

            End Try

        Catch ex As Exception
        End Try
        ' This runs after both Try blocks, so links are re-examined and views refreshed even when
        ' reading the model failed. In that case i0 keeps the last value it reached, which is 0 if
        ' the very first lookup threw.
        SummaryTableBuilder.ExamineAllLinks(i0, CountryLookup.Project3D.DesignSections)

        refreshViews()

        Invalidate()
    End Sub

    ''' <summary>
    ''' Commits the wall factor of safety typed into WallFsInput when the box validates or loses
    ''' focus, and also when the key handler below forwards to it. It uses the same one-stage or
    ''' all-stages question as the checkbox handler above.
    ''' </summary>
    Private Sub RTXT_WallFS_Validated(a As Object, b As EventArgs) Handles WallFsInput.Validated, WallFsInput.LostFocus
        Dim i0, si3 As Integer
        Try
            i0 = UnitConversions.SelectedLoadCase
            i0 = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, i0)
            si3 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

            Dim s1 As String
            Dim NewVAL#
            ' CDbl throws on text that is not a number. The outer Catch then puts back the
            ' FS_STR_Wall already stored for the current stage, or writes 1 if that lookup fails
            ' too.
            NewVAL = CDbl(WallFsInput.Text)
            ' A typed value below the bound from BinaryResources.GetDouble(9) is replaced by that
            ' bound, so nothing smaller ever reaches the stages.
            NewVAL = Max(NewVAL, BinaryResources.GetDouble(9))
            ' An unchanged value returns early, so leaving the box without editing asks no
            ' question and skips the link check and refresh at the end.
            If NewVAL = CountryLookup.Project3D.DesignSections(i0).Stages(si3).FS_STR_Wall Then
                Exit Sub
            End If
            Dim i, si1, si2 As Integer
            Dim s As String
            ' StageCount 1 picks the eng title and prompt strings; any other count picks the ara
            ' strings.
            If UnitConversions.StageCount = 1 Then
                s1 = UnitConversions.AppTitle + eng0099
                s = eng0098
                s += eng0100
            Else
                s1 = UnitConversions.AppTitle + ara0099
                s = ara0098
                s += ara0100
            End If
            Dim res = MsgBox(s, MsgBoxStyle.YesNo, s1)
            si1 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            si2 = si1

            If res = MsgBoxResult.Yes Then
                si1 = 0
                si2 = CountryLookup.Project3D.DesignSections(i0).Stages.Count - 1
            End If

            Try

                For i = si1 To si2
                    CountryLookup.Project3D.DesignSections(i0).Stages(i).FS_STR_Wall = NewVAL
                Next

            Catch ex As Exception

            End Try
            ' Writes the stored value back so the box shows what the model holds. For example, a
            ' typed value below the bound is shown as the bound.
            WallFsInput.Text = NewVAL

        Catch ex As Exception
            Try
                WallFsInput.Text = (CountryLookup.Project3D.DesignSections(i0).Stages(si3).FS_STR_Wall)
            Catch ex2 As Exception
                WallFsInput.Text = 1
            End Try
        End Try
        SummaryTableBuilder.ExamineAllLinks(i0, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Forwards a key press in the same box to the validation handler when the key test matches. t
    ''' is never assigned, so the handler receives Nothing as its EventArgs, which it does not read.
    ''' </summary>
    Private Sub RTXT_WallFS_KeyPressed(a As Object, b As KeyEventArgs) Handles WallFsInput.KeyDown
        Dim t As EventArgs
        Try
            If b.KeyValue.ToString = vbCr Then
                RTXT_WallFS_Validated(a, t)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This and the toggle handlers that follow copy a toolbar button's Pressed state into a shared
    ''' flag on UnitConversions and redraw. The drawing code reads those flags on the next refresh.
    ''' </summary>
    Private Sub ToolBarButton45NN_Click(a As Object, b As EventArgs) Handles ToolBarButton45Toggle.Click
        UnitConversions.HasUnsavedChanges = ToolBarButton45Toggle.Pressed
        refreshViews()
    End Sub
    ''' <summary>
    ''' Sets the data labels and caption of the first soil layer of the selected section on or off
    ''' together, following the toggle.
    ''' </summary>
    Private Sub ToolBarButton46NN_Click(a As Object, b As EventArgs) Handles ToolBarButton46Toggle.Click
        Dim s As Integer
        s = UnitConversions.SelectedLoadCase
        UnitConversions.AllowRotation = ToolBarButton46Toggle.Pressed
        If UnitConversions.AllowRotation = True Then
            CountryLookup.Project3D.DesignSections(s).SoilLayers(0).ShowDataLabels = True
            CountryLookup.Project3D.DesignSections(s).SoilLayers(0).ShowCaption = True
        Else
            CountryLookup.Project3D.DesignSections(s).SoilLayers(0).ShowDataLabels = False
            CountryLookup.Project3D.DesignSections(s).SoilLayers(0).ShowCaption = False
        End If
        refreshViews()
    End Sub

    Private Sub ToolBarButton47NN_Click(a As Object, b As EventArgs) Handles ToolBarButton47ToggleAlt.Click
        UnitConversions.IsCalibrated = ToolBarButton47ToggleAlt.Pressed
        refreshViews()
    End Sub

    Private Sub TLB_ShowAssumptions_Click(a As Object, b As EventArgs) Handles ShowAssumptionsToggle.Click
        UnitConversions.ShowHingeSymbols = ShowAssumptionsToggle.Pressed
        refreshViews()
    End Sub
    ''' <summary>
    ''' Sets the same ShowHingeSymbols flag as TLB_ShowAssumptions_Click, so whichever of the two
    ''' toggles was clicked last decides it.
    ''' </summary>
    Private Sub TOG_ShowAllFactors_Click(a As Object, b As EventArgs) Handles ShowAllFactorsToggle.Click
        UnitConversions.ShowHingeSymbols = ShowAllFactorsToggle.Pressed
        refreshViews()
    End Sub
    Private Sub ToolBarButton45N_Click(a As Object, b As EventArgs) Handles ToolBarButton45.Click
        'Z+
        Dim m1 As Double = BinaryResources.GetDouble(102)
        ' The zoom-in button passes the factor GetDouble(9)/m1 to Zoom_InOut, while the zoom-out
        ' button below passes m1 itself. Both act on the Geometry of the selected section.
        SummaryTableBuilder.Zoom_InOut(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry, BinaryResources.GetDouble(9) / m1, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase))
        refreshViews()
    End Sub
    Private Sub ToolBarButton46N_Click(a As Object, b As EventArgs) Handles ToolBarButton46.Click
        'Z-
        Dim m1 As Double = BinaryResources.GetDouble(102)
        SummaryTableBuilder.Zoom_InOut(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry, m1, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase))
        refreshViews()
    End Sub
    Private Sub ToolBarButton47N_Click(a As Object, b As EventArgs) Handles ToolBarButton47Toggle.Click
        ' Hands the pressed state to DeepCommandManager under the command name held in eng0220.
        DeepCommandManager.PushButton(eng0220, ToolBarButton47Toggle.Pressed)
    End Sub

    ''' <summary>
    ''' Redraws only when the ground profile label flag actually changed. An exception, for example
    ''' from a load case index out of range, is swallowed without a redraw.
    ''' </summary>
    Private Sub RibbonButton7_Click(a As Object, b As EventArgs) Handles RibbonButton7Toggle.Click
        Try
            Dim oldSHSL As Boolean = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GroundProfile.ShowLabels
            CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GroundProfile.ShowLabels = RibbonButton7Toggle.Pressed
            If oldSHSL <> CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GroundProfile.ShowLabels Then
                refreshViews()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resets the view window of the selected section to the four extents stored in its
    ''' ProjectInfo, undoing any zoom.
    ''' </summary>
    Private Sub ToolBarButton48N_Click(a As Object, b As EventArgs) Handles ToolBarButton48.Click
        CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.Left = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Left
        CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.Right = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Right
        CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.Top = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Top
        CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.Bottom = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Bottom
        refreshViews()
    End Sub

    Private Sub btnAxesOnOff_Click(a As Object, b As EventArgs) Handles AxesOnOffToggle.Click
        Try
            UnitConversions.HasChanges = AxesOnOffToggle.Pressed
        Catch ex As Exception
        End Try
        ' The redraw has its own Try, so a drawing failure does not escape the click even though
        ' the flag was already set.
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the analysis settings dialog on the GeneralInfo of the current stage. Only when
    ''' GetValues returns True does it rebuild the section's GUI, set ShowNews and reset FirstDigit
    ''' to 0. The views are refreshed either way.
    ''' </summary>
    Private Sub BTN_AnalysisSettings_Click(a As Object, b As EventArgs) Handles AnalysisSettingsButton.Click

        Dim sti As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        Dim frm As New FRM_HelicalAnalysisSettings(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(sti).GeneralInfo, UnitConversions.SelectedLoadCase, sti)
        If frm.GetValues Then
            UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase), CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(sti))
            UnitConversions.ShowNews = True
            UnitConversions.FirstDigit = 0

        End If
        refreshViews()
        Invalidate()

    End Sub
    ''' <summary>
    ''' Runs when the user confirms the open dialog. It loads the chosen file, then sets the window
    ''' title to the form's Tag text followed by the path and mirrors that title on the ribbon.
    ''' </summary>
    Private Sub openOk(a As Object, b As System.ComponentModel.CancelEventArgs) Handles OpenProjectDialog.FileOk
        Dim AL As String
        AL = OpenProjectDialog.FileName()
        OpenAFile(AL)
        Text = Tag.ToString + AL
        Try
            Me.MainRibbon.Text = Text
        Catch ex As Exception
        End Try
        OpenProjectDialog.Dispose()
    End Sub
    ''' <summary>
    ''' Writes the project to the chosen path and remembers that path, so a later Save writes there
    ''' without asking.
    ''' </summary>
    Private Sub saveOk(a As Object, b As System.ComponentModel.CancelEventArgs) Handles SaveProjectDialog.FileOk
        Dim AL As String
        AL = SaveProjectDialog.FileName()
        SummaryTableBuilder.SaveXMLFileProject(AL)
        SummaryTableBuilder.ProjectFilePath = AL
        Text = Tag.ToString + AL
        SaveProjectDialog.Dispose()
    End Sub
    Private Sub BTN_Save_Click(a As Object, b As EventArgs) Handles SaveButton.Click
        ' An empty ProjectFilePath, as NewProject leaves it, means there is no file yet, so the
        ' user is asked for one. Otherwise the project is saved to the remembered path.
        If SummaryTableBuilder.ProjectFilePath = "" Then
            SaveProjectDialog.AddExtension = True
            SaveProjectDialog.Filter = "HelixPile (*.xml)|*.xml"
            ' ShowWarnings only changes the file-type label in the filter; the extension stays
            ' *.xml.
            If UnitConversions.ShowWarnings Then
                SaveProjectDialog.Filter = "IBOIL (*.xml)|*.xml"
            End If
            SaveProjectDialog.ShowDialog()
        Else
            SummaryTableBuilder.SaveXMLFileProject(SummaryTableBuilder.ProjectFilePath)
        End If
    End Sub

    Private Sub BTN_SaveAs_Click(a As Object, b As EventArgs) Handles SaveAsButton.Click
        SaveProjectDialog.AddExtension = True
        SaveProjectDialog.Filter = "HelixPile (*.xml)|*.xml"
        If UnitConversions.ShowWarnings Then
            SaveProjectDialog.Filter = "IBOIL (*.xml)|*.xml"
        End If
        SaveProjectDialog.ShowDialog()
    End Sub

    Private Sub BTN_Open_Click(a As Object, b As EventArgs) Handles OpenButton.Click
        OpenProjectDialog.Filter = "HelixPile (*.xml)|*.xml"
        If UnitConversions.ShowWarnings Then
            OpenProjectDialog.Filter = "IBOIL (*.xml)|*.xml"
        End If
        OpenProjectDialog.ShowDialog()

    End Sub
    ''' <summary>
    ''' Removes every tab except the one whose caption equals eng0022, then empties the three
    ''' tab-to-form hash tables so they hold no entries for removed tabs.
    ''' </summary>
    Sub clearTabs()
        For Each tb As TabPage In DesignSectionTabs.TabPages
            If tb.Text <> eng0022 Then
                DesignSectionTabs.TabPages.Remove(tb)
            End If
        Next
        tabFormHash.Clear()
        tabFormHashPlan.Clear()
        tabFormHash3D.Clear()
    End Sub
    Private Sub ButtonNew_Click(a As Object, b As EventArgs) Handles NewButton.Click
        'give a warning!
        NewProject()
    End Sub


    ''' <summary>
    ''' The first OK clears the surcharges, line loads and Anchors3 of the selected section. A
    ''' second Yes then clears the tabs and loads the empty template file. No rebuilds the project
    ''' through CreateNewProject instead. Both paths end with load case 0 selected.
    ''' </summary>
    Private Sub NewProject()
        Dim s1 As String, s2 As String
        If UnitConversions.StageCount <> 1 Then
            s1 = UnitConversions.AppTitle + eng0183
            s2 = eng0182
            s2 += eng0180
        Else
            s1 = UnitConversions.AppTitle + eng0490
            s2 = eng0489
            s2 += eng0645
        End If
        If MessageBox.Show(s2, s1, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
            CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Surcharges.Clear()
            CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).LineLoads.Clear()
            CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Anchors3.Clear()
            'also delete all tabs if the user confirms here:
            Try
                If UnitConversions.StageCount <> 1 Then
                    s1 = UnitConversions.AppTitle + eng0187
                    s2 = eng0185
                    s2 += eng0186
                Else
                    s1 = UnitConversions.AppTitle + eng0492
                    s2 = "Nail and Rock tabs will be erased except for the current section"
                End If
                If MsgBox(s2, MsgBoxStyle.YesNo, s1) = MsgBoxResult.Yes Then
                    clearTabs()
                    ' The template is read from ProjectFolder, and ProjectFilePath is cleared so
                    ' that the next Save asks for a file name.
                    s2 = UnitConversions.ProjectFolder + "emptyProject.xml"
                    OpenAFile(s2)
                    SummaryTableBuilder.ProjectFilePath = ""
                    ' Jumps past the CreateNewProject block so the template just loaded is not
                    ' rebuilt over.
                    GoTo 1
                End If
            Catch ex As Exception
            End Try
            Try
                CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage = 0
                CreateNewProject(CountryLookup.Project3D.DesignSections, False, True, CountryLookup.Project3D)
                SummaryTableBuilder.ProjectFilePath = ""
                Me.Text = Tag & eng0120
            Catch ex As Exception
                ' Any failure while rebuilding is shown with the full exception text.
                MessageBox.Show(ex.ToString, UnitConversions.AppTitle + eng0380, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
1:
            UnitConversions.SelectedLoadCase = 0
        End If
        ' These last steps run even when the user cancels the first question, so the tabs are
        ' cleared and the list and first section view are rebuilt in every case.
        clearTabs()

        Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)

        newDesignSectionView(0)
    End Sub

End Class
