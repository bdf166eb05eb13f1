Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form
#Region "project info"

    ''' <summary>
    ''' Commits the maximum depth to the linked parent of the selected design section. The
    ''' MyTabsAreUpdatingNow guard stops a write-back while the tabs are being filled in from code.
    ''' The value goes to stage 0 and is then copied to every stage, so all stages share one maximum
    ''' depth. For example, with three stages and an input of 12, stages 0, 1 and 2 all end at 12.
    ''' </summary>
    Private Sub TXT_MaxDepth_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles MaxDepthInput.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim zIparent As Integer
        Try
            'test if the current design section is linked
            zIparent = SelectedLoadCase
            ' Edits land on the section index that GetMyDSparent returns, which need not be
            ' SelectedLoadCase, so a linked child edits its parent's data.
            zIparent = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, zIparent)
            ' MyParent holds the current stage index of the selected section, not a section index.
            ' It is passed on to the link check and the tree update.
            Dim MyParent As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            CountryLookup.Project3D.DesignSections(zIparent).Stages(0).GeneralInfo.MaxDepth = MaxDepthInput.Value
            ' The loop starts at 0, so stage 0 copies onto itself. With one stage, only that stage
            ' is set.
            For i As Integer = 0 To CountryLookup.Project3D.DesignSections(zIparent).Stages.Count - 1
                CountryLookup.Project3D.DesignSections(zIparent).Stages(i).GeneralInfo.MaxDepth = CountryLookup.Project3D.DesignSections(zIparent).Stages(0).GeneralInfo.MaxDepth
            Next

            Dim zForcedDifferent As Boolean
            Dim zChild As Integer = SelectedLoadCase
            ' zForcedDifferent starts False and is only tested after this call, so the call is
            ' what decides whether zChild gets its own copy. The text "maximum" and the two flags
            ' are passed straight through to it.
            zChild = CheckLinkedDS_Limitations(MOD_3D_Project.Project3D.DesignSections, zIparent, MyParent, 0, zForcedDifferent, "maximum", True, False)


            ' When the link check reports that the child must differ, the child section zChild
            ' also takes the typed value and spreads it from its stage 0 across its stages.
            If zForcedDifferent Then
                CountryLookup.Project3D.DesignSections(zChild).Stages(0).GeneralInfo.MaxDepth = MaxDepthInput.Value
                For i As Integer = 0 To CountryLookup.Project3D.DesignSections(zIparent).Stages.Count - 1
                    CountryLookup.Project3D.DesignSections(zChild).Stages(i).GeneralInfo.MaxDepth = CountryLookup.Project3D.DesignSections(zChild).Stages(0).GeneralInfo.MaxDepth
                Next
            End If

            ' Refreshes the section tree's stage-assumption entries for the parent and the current
            ' stage, so the tree shows the new depth.
            SummaryTableBuilder.Update_GenTreeStageAssumptions(zIparent, MyParent, CountryLookup.Project3D.DesignSections, SectionTree)
        Catch ex As Exception

        End Try

        ' This runs outside the Try, so links are re-examined and views redrawn even when the body
        ' throws. If the throw comes before zIparent is set, zIparent keeps the Integer default of
        ' 0.
        SummaryTableBuilder.ExamineAllLinks(zIparent, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub TXT_MaxDepth_KeyPressed(ByVal a As Object, ByVal b As System.Windows.Forms.KeyEventArgs) Handles MaxDepthInput.KeyDown
        Try
            ' Compares the key value's text with vbCr and reuses the Validated handler with no
            ' event args. Any exception here is swallowed.
            If b.KeyValue.ToString = vbCr Then
                TXT_MaxDepth_Validated(a, Nothing)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Every value change commits at once through the Validated handler. Only the
    ''' MyTabsAreUpdatingNow guard keeps programmatic value changes from writing back.
    ''' </summary>
    Private Sub TXT_MaxDepth_ValueChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles MaxDepthInput.ValueChanged
        TXT_MaxDepth_Validated(a, b)
    End Sub
    ''' <summary>
    ''' Same flow as the maximum-depth handler, but for DeltaDepth. The value goes to the parent's
    ''' stage 0 and then to all its stages, and the link check is labelled "depth step".
    ''' </summary>
    Private Sub TXT_DepthStep_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles DeltaDepthInput.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim zIparent As Integer
        Try
            zIparent = SelectedLoadCase
            zIparent = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, zIparent)
            Dim MyParent As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            CountryLookup.Project3D.DesignSections(zIparent).Stages(0).GeneralInfo.DeltaDepth = DeltaDepthInput.Value
            For i As Integer = 0 To CountryLookup.Project3D.DesignSections(zIparent).Stages.Count - 1
                CountryLookup.Project3D.DesignSections(zIparent).Stages(i).GeneralInfo.DeltaDepth = CountryLookup.Project3D.DesignSections(zIparent).Stages(0).GeneralInfo.DeltaDepth
            Next
            Dim zForcedDifferent As Boolean
            Dim zChild As Integer = SelectedLoadCase
            ' As with maximum depth, the returned index is used only when zForcedDifferent comes
            ' back True.
            zChild = CheckLinkedDS_Limitations(MOD_3D_Project.Project3D.DesignSections, zIparent, MyParent, 0, zForcedDifferent, "depth step", True, False)


            If zForcedDifferent Then
                CountryLookup.Project3D.DesignSections(zChild).Stages(0).GeneralInfo.DeltaDepth = DeltaDepthInput.Value
                For i As Integer = 0 To CountryLookup.Project3D.DesignSections(zIparent).Stages.Count - 1
                    CountryLookup.Project3D.DesignSections(zChild).Stages(i).GeneralInfo.DeltaDepth = CountryLookup.Project3D.DesignSections(zChild).Stages(0).GeneralInfo.DeltaDepth
                Next

            End If

            ' Tree assumptions, link examination and redraw follow in the same order as for
            ' maximum depth. Link examination again runs even if the Try body failed.
            SummaryTableBuilder.Update_GenTreeStageAssumptions(zIparent, MyParent, CountryLookup.Project3D.DesignSections, SectionTree)
        Catch ex As Exception

        End Try

        SummaryTableBuilder.ExamineAllLinks(zIparent, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub TXT_DepthStep_KeyPressed(ByVal a As Object, ByVal b As System.Windows.Forms.KeyEventArgs) Handles DeltaDepthInput.KeyDown
        Try
            If b.KeyValue.ToString = vbCr Then
                TXT_DepthStep_Validated(a, Nothing)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Every value change in the depth-step input commits at once, as for maximum depth.
    ''' </summary>
    Private Sub TXT_DepthStep_ValueChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles DeltaDepthInput.ValueChanged
        TXT_DepthStep_Validated(a, b)
    End Sub
    Private Sub BTN_PY_SoilSprings_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles PySoilSpringsButton.Click
        Try
            ' Constructs the axial spring results form for the selected section and its current
            ' stage. Nothing else is done with the instance here, and any failure is shown in full
            ' in a message box.
            Dim frmpy As New FRM_AxialSpringResults(SelectedLoadCase, CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    Private Sub buttonAddBlankDS_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles AddBlankDsButton.Click
        ' A negative selection (none selected) is clamped to 0 before the new section is added.
        Dim nn As Integer = System.Math.Max(SelectedLoadCase, 0)

        addNewDesignSection(nn)

        Try
            ' The new section is taken to be the last entry, so nn is re-read as the upper bound
            ' instead of reusing the selection index.
            nn = CountryLookup.DesignSections().GetUpperBound(0)
            Dim i As Integer
            Dim zLast As Integer = CountryLookup.Project3D.DesignSections(nn).Stages.Count - 1
            CountryLookup.Project3D.DesignSections(nn).Surcharges.Clear()
            ' Stages are deleted from the last one down to 1, so removing one never shifts the
            ' index of a stage still to be deleted. For example, with four stages this deletes 3,
            ' 2, then 1 and keeps stage 0.
            For i = zLast To 1 Step -1
                CountryLookup.Project3D.DesignSections(nn).DeleteStage(CountryLookup.Project3D.DesignSections(nn).Stages, i)
            Next
            ' Resets the stage cursor and Nstages to 0 so the blank section starts at its single
            ' remaining stage.
            CountryLookup.Project3D.DesignSections(nn).CurrentStage = 0
            CountryLookup.Project3D.DesignSections(nn).Nstages = 0
            AddNewViewForDS(nn)
        Catch ex As Exception

        End Try
        ' ShowNews is raised and the form invalidated so the new section is picked up on repaint.
        ShowNews = True
        Me.Invalidate()
    End Sub
    Private Sub btnMoveUp_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles MoveUpButton.Click
        Dim zCap As String
        ' An upper bound of 0 means exactly one design section, so there is nothing to swap with.
        If CountryLookup.DesignSections().GetUpperBound(0) = 0 Then zCap = "Can Not Move" : MsgBox("There is Only One Design Section.", MsgBoxStyle.OkOnly, zCap) : Exit Sub
        Dim N As Integer = SelectedLoadCase
        ' Section 0 cannot move up, and a negative selection also exits here.
        If N <= 0 Then
            Exit Sub
        End If
        Dim t As Integer = N - 1

        zCap = "Confirm Switch Positions"
        ' Indices are shown zero-based. For example, selecting section 2 asks to swap it with 1.
        Dim Z As Integer = MsgBox("Switch the position of design section " & N & ": " & CountryLookup.Project3D.DesignSections(N).Name & " with " & t & "?",
                                   MsgBoxStyle.YesNo, zCap)
        If Z = vbYes Then

            ' MoveDesignSection receives the source and target indices only after the user
            ' confirms.
            SummaryTableBuilder.MoveDesignSection(CountryLookup.Project3D.DesignSections, N, t)

            ShowNews = True
            Me.Invalidate()
        End If

    End Sub
    Private Sub btnMoveDown_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles MoveDownButton.Click
        Dim nn As Integer = CountryLookup.DesignSections().GetUpperBound(0)
        If nn = 0 Then
            Dim ZZcap As String = "Can Not Move"
            MsgBox("There is only one Design Section", MsgBoxStyle.OkOnly, ZZcap)
            Exit Sub
        End If
        Dim N As Integer = SelectedLoadCase
        ' Only indices from 0 up to one below the upper bound can move down. For example, with
        ' four sections (upper bound 3), selecting 3 does nothing.
        If N >= 0 And N < nn Then
            Dim t As Integer = N + 1
            Dim zCap As String = "Confirm Switch Positions"
            Dim Z As Integer = MsgBox("Switch the position of design section " & N & ": " & CountryLookup.Project3D.DesignSections(N).Name & " with " & t & "?",
                                       MsgBoxStyle.YesNo, zCap)
            If Z = vbYes Then

                ' Swaps the selection with the next index and then redraws.
                SummaryTableBuilder.MoveDesignSection(CountryLookup.Project3D.DesignSections, N, t)

                ShowNews = True
                refreshViews()
                Me.Invalidate()
            End If

        End If
    End Sub
#End Region

#Region "Analysis Options"
    Private Sub TOG_CAP_STR_ALL_PressedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles CapStrAllToggleButton.Click
        ' Each analysis toggle writes its pressed state into MemberFlags at a slot looked up
        ' through BinaryResources.GetInt, then redraws the views so results follow the flag.
        MemberFlags(BinaryResources.GetInt(82)) = CapStrAllToggleButton.Pressed
        refreshViews()
    End Sub
    Private Sub TOG_CAP_STR_ULT_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles CapStrUltToggleButton.Click
        MemberFlags(BinaryResources.GetInt(256)) = CapStrUltToggleButton.Pressed
        refreshViews()
    End Sub
    Private Sub TOG_RES_Torque_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles TorqueResultToggleButton.Click
        MemberFlags(BinaryResources.GetInt(257)) = TorqueResultToggleButton.Pressed
        refreshViews()
    End Sub
    Private Sub TOG_RES_TorqueCap_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles TorqueCapResultToggleButton.Click
        MemberFlags(BinaryResources.GetInt(37)) = TorqueCapResultToggleButton.Pressed
        refreshViews()
    End Sub
    Private Sub TOG_SHOW_MCAP_PressedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles ShowMcapToggle.Click
        ' The pressed state of ShowMcapToggle drives ForceRecalc as it stands.
        ForceRecalc = ShowMcapToggle.Pressed
        refreshViews()
    End Sub
    Private Sub TOG_SHOW_VCAP_PressedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles ShowVcapToggle.Click
        ' The pressed state of ShowVcapToggle drives UseLiveUpdate.
        UseLiveUpdate = ShowVcapToggle.Pressed
        refreshViews()
    End Sub
#End Region

#Region "Design Length"
    Private Sub RBTN_Wizard_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles WizardButton.Click
        ' Opens the wizard with no unit-change prompt and False passed to the wizard form.
        HandleWiz(False, False)
    End Sub
    ''' <summary>
    ''' Runs an optional unit change first, then the helical wizard, then optional calculations. The
    ''' result stays False unless the wizard asks for calculations, and an exit from a cancelled
    ''' unit change also returns False.
    ''' </summary>
    Private Function HandleWiz(ByRef a As Boolean, ByRef b As Boolean) As Boolean

        If a = True Then
            Dim zUnitSystem As Integer = CountryLookup.GeneralInfo.UnitSystem
            Dim FRM_Units As New FRM_UnitsChange(zUnitSystem)
            ' Cancelling the units dialog ends the whole flow before the wizard opens.
            If FRM_Units.GetVals = False Then
                Exit Function
            End If


            ' Project info is reprocessed after a confirmed unit change, before the wizard reads
            ' the data.
            HandleProjectInfoChange(False)

        End If

        Dim frmHelicalWiz As New FRM_HelicalWizard(b)

        If frmHelicalWiz.GetVals Then


            ' Tabs are cleared before a view is added for the selected section, so stale views are
            ' dropped. The tree and GUI then rebuild from the selected section's current stage.
            clearTabs()

            AddNewViewForDS(SelectedLoadCase)

            Try
                Dim zID As Integer = SelectedLoadCase

                SummaryTableBuilder.Update_TreeALL(SectionTree, False, 0, True)

                UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(zID), CountryLookup.Project3D.DesignSections(zID).Stages(CountryLookup.Project3D.DesignSections(zID).CurrentStage))
            Catch ex As Exception

            End Try

            refreshViews()

        End If

        ' This check runs even when GetVals was False, so calculations can start without the tabs
        ' being rebuilt.
        If frmHelicalWiz.PerformCalcs Then

            HandleWiz = frmHelicalWiz.PerformCalcs
            PerformAllCalcs(False)

        End If
    End Function


#End Region

#Region "Torque Factor"

    Private Sub SplitButton1_ButtonClick(ByVal a As Object, ByVal b As System.EventArgs) Handles ProfileSplitButton.ButtonClick
        Dim frmtorque As New FRM_TorqueProfiles(SelectedLoadCase, 0)
        ' After the profile editor is confirmed, the combo box list is rebuilt and every design
        ' section is reset, because stored results may rest on the old profiles.
        If frmtorque.GetValues Then


            Update_TorqueProfileListElegant(TorqueFactorBox, TorqueFactorProfiles)
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections())
            refreshViews()

        End If
    End Sub
    Private Sub CBX_TorqueProfile_SelectedIndexChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles TorqueFactorBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow Then Exit Sub

        Try

            Dim zIparent As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            Dim mystage As Integer
            Dim oldStage As Integer = CountryLookup.Project3D.DesignSections(zIparent).TorqueFactorProfile

            ' The combo box index is offset by one from the stored profile. Item 0 maps to profile
            ' -1, and item 3 maps to profile 2.
            mystage = TorqueFactorBox.SelectedIndex - 1
            ' Nothing changes and nothing is redrawn unless the profile actually differs from the
            ' stored one.
            If oldStage <> mystage Then

                CountryLookup.Project3D.DesignSections(zIparent).TorqueFactorProfile = mystage
                TorqueFactorBox.Text = TorqueFactorBox.Items(mystage + 1)
                ' With more than one section, the user may copy the parent's profile to all
                ' sections. Each copied section is reset so its results are recalculated.
                If CountryLookup.DesignSections().GetUpperBound(0) > 0 Then
                    Dim QuestionText As String
                    QuestionText = "This update to the Torque Factor Profile is to apply to All Design Sections?"

                    If MsgBox((QuestionText), MsgBoxStyle.YesNo, AppTitle & " General Project Assumptions") = vbYes Then


                        For i As Integer = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)


                            CountryLookup.Project3D.DesignSections(i).TorqueFactorProfile = CountryLookup.Project3D.DesignSections(zIparent).TorqueFactorProfile
                            MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.Project3D.DesignSections(i), False)

                        Next
                    End If

                End If


                refreshViews()
                Me.Invalidate()
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub CHK_TorqueCalculate_Clicked(ByVal a As Object, ByVal b As System.EventArgs) Handles ProfileCheck.Click

        If MyTabsAreUpdatingNow Then Exit Sub
        Try
            Dim zIparent As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)


            ' The checkbox sets UseCpt on the parent section.
            ' CalculateTorqueCapacityWithFactorLimit on the first anchor's pile is always cleared,
            ' and the same pair of settings is copied to every section if the user agrees.
            CountryLookup.Project3D.DesignSections(zIparent).UseCpt = ProfileCheck.Checked
            CountryLookup.Project3D.DesignSections(zIparent).Anchors3(0).MyPile.CalculateTorqueCapacityWithFactorLimit = False

            If CountryLookup.DesignSections().GetUpperBound(0) > 0 Then
                Dim QuestionText As String
                QuestionText = "This Assumption is to apply to All Design Sections?"

                If MsgBox((QuestionText), MsgBoxStyle.YesNo, AppTitle & " General Project Assumptions") = vbYes Then

                    For i As Integer = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                        CountryLookup.Project3D.DesignSections(i).UseCpt = CountryLookup.Project3D.DesignSections(zIparent).UseCpt
                        CountryLookup.Project3D.DesignSections(i).Anchors3(0).MyPile.CalculateTorqueCapacityWithFactorLimit = False
                    Next
                End If
            End If

            refreshViews()
            Me.Invalidate()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Helix Geometry Button"

    Private Sub BTN_StressPoints_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles StressPointsButton.Click
        ' Opens the helical table results for the selected section at its current stage. Only the
        ' constructor is called here.
        Dim myStage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
        Dim frmLocResults As New FRM_HelicalTableResults(SelectedLoadCase, myStage)
    End Sub
    ''' <summary>
    ''' The event is wired but the handler body is empty.
    ''' </summary>
    Private Sub TOG_RES_Torque_PressedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles TorqueResultToggleButton.PressedChanged
    End Sub

    Private Sub BTN_TorqueTables_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles TorqueTablesButton.Click

        ' Constructs the torque table form for the selected section only.
        Dim frmTqResults As New FRM_TorqueTable(SelectedLoadCase)
    End Sub
#End Region

#Region "Capacity flags"
    Private Sub TOG_Distrubance_Clicked(ByVal a As Object, ByVal b As System.EventArgs) Handles DisturbanceToggle.Click

        ' The stage range starts at the selected section's current stage but is applied to the
        ' parent's stages. If ApplyToAllStages holds, it widens to every stage. For example, with
        ' current stage 2 of five stages, this sets stage 2 only, or stages 0 to 4.
        Dim zIparent As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
        Dim zMyStage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
        Dim zOKreset As Integer = zMyStage
        If ApplyToAllStages(CountryLookup.Project3D.DesignSections(zIparent)) Then
            zMyStage = 0
            zOKreset = CountryLookup.Project3D.DesignSections(zIparent).Stages.Count - 1
        End If
        For j As Integer = zMyStage To zOKreset
            CountryLookup.Project3D.DesignSections(zIparent).Stages(j).GeneralInfo.ConsiderDisturbanceEffects = DisturbanceToggle.Pressed
        Next


        ' Links are re-examined after the flag changes so linked sections pick up the new setting
        ' before redraw.
        SummaryTableBuilder.ExamineAllLinks(zIparent, CountryLookup.Project3D.DesignSections)
        refreshViews()
    End Sub
    Private Sub TOG_tipBearingFactors_Clicked(ByVal a As Object, ByVal b As System.EventArgs) Handles TipBearingFactorsToggle.Click

        ' Same stage-range rule as the disturbance toggle, applied to ConsiderCustomTipResponse.
        Dim zIparent As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
        Dim zMyStage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
        Dim zOKreset As Integer = zMyStage
        If ApplyToAllStages(CountryLookup.Project3D.DesignSections(zIparent)) Then
            zMyStage = 0
            zOKreset = CountryLookup.Project3D.DesignSections(zIparent).Stages.Count - 1
        End If
        For j As Integer = zMyStage To zOKreset
            CountryLookup.Project3D.DesignSections(zIparent).Stages(j).GeneralInfo.ConsiderCustomTipResponse = TipBearingFactorsToggle.Pressed
        Next


        SummaryTableBuilder.ExamineAllLinks(zIparent, CountryLookup.Project3D.DesignSections)
        refreshViews()
    End Sub
#End Region

#Region "Check ShaftDisturbance Here"
    Private Sub CHK_UseShaftDisturb_CheckedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles ShaftDisturbBox.CheckedChanged

        ' Only the visibility of the text box follows the checkbox. No design-section data is
        ' written here.
        ShaftDisturbCTextBox.Visible = ShaftDisturbBox.Checked

    End Sub

#End Region

End Class
