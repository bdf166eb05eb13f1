Imports Microsoft.Office.Interop
Imports Elegant.Ui
Imports DevExpress.XtraPrinting.Native.ImageHelper
Imports HelixPile.Functions_Excavation
Imports HelixPile.Functions_Loads
Imports HelixPile.Global_Variables
Imports HelixPile.Serialization
Imports HelixPile.FRM_Main
Imports System.ComponentModel
Imports dxSectionTriangulator.Master_triangulation

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles Validating of AxNumericUpDown, reading Value late-bound from sender. A value above
    ''' 22 or below -3393 raises a Retry/Cancel box, and Retry clamps the control to the bound that
    ''' was crossed. Cancel leaves the out-of-range value in place, because e.Cancel is never set to
    ''' True and focus is allowed to move on. Example: entering 30 and choosing Retry sets the value
    ''' to 22.
    ''' </summary>
    Private Sub RTXT_ax_Validating(sender As Object, e As CancelEventArgs) Handles AxNumericUpDown.Validating
        Try
            Dim value As Double = sender.Value

            If value > 22 Then

                Dim ans = MsgBox("Value entered can not be greater than 22!", MsgBoxStyle.RetryCancel, UnitConversions.AppTitle & "Validate Input")
                If ans = vbRetry Then
                    sender.Value = 22
                End If
            End If

            If value < -3393 Then

                Dim ans = MsgBox("Value entered can not be less than -3393!", MsgBoxStyle.RetryCancel, UnitConversions.AppTitle & "Validate Input")
                If ans = vbRetry Then
                    sender.Value = -3393
                End If
            End If


        Catch ex As Exception
            ' Any failure while reading or writing Value ends here, and focus still leaves the
            ' control as usual.
            e.Cancel = False
        End Try
    End Sub
    ''' <summary>
    ''' Every change of AzNumericUpDown is forwarded to RTXT_aZ_Validated with the same sender and
    ''' arguments, so that handler's work runs on each change and not only when focus leaves the
    ''' control.
    ''' </summary>
    Private Sub RTXT_EQ_Az_ValueChanged(sender As Object, e As EventArgs) Handles AzNumericUpDown.ValueChanged
        RTXT_aZ_Validated(sender, e)
    End Sub

    ''' <summary>
    ''' The pressed state is stored in the shared UnitConversions.GroupFlag, not per section or
    ''' stage, and the views are then redrawn.
    ''' </summary>
    Private Sub TOG_DeformedMesh_Click(sender As Object, e As EventArgs) Handles DeformedMeshToggle.Click
        UnitConversions.GroupFlag = DeformedMeshToggle.Pressed
        refreshViews()
    End Sub

    Private Sub BTN_CheckUpdates_Click(sender As Object, e As EventArgs) Handles CheckUpdatesButton.Click
        Dim uu As New UpdateCheckModule.UpdateChecker
        uu.CheckUpdates()
    End Sub

    Private Sub BTN_STRC_AS_2159_Click(sender As Object, e As EventArgs) Handles SteelCodeOption5.Click


    End Sub

    ''' <summary>
    ''' Writes the chosen risk method into the current stage of the parent design section, or into
    ''' every stage of it when ApplyToAllStages returns True. The stage index comes from the
    ''' selected section's CurrentStage, while ds is that section's parent from GetMyDSparent.
    ''' Example: with five stages and stage 2 current, only stage 2 changes; with apply-to-all,
    ''' stages 0 to 4 change.
    ''' </summary>
    Private Sub CBX_RiskMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RiskMethodComboBox.SelectedIndexChanged
        ' Returns at once while MyTabsAreUpdatingNow is set, so selection changes made while that
        ' flag is up are not written into the model.
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds, stage As Integer
        Try
            ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            stage = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim old_val = CountryLookup.Project3D.DesignSections(ds).Stages(stage).GeneralInfo.RiskSettings.RiskMethod
            ' SelectedIndex is -1 when nothing is selected, and Math.Max turns that into method 0.
            Dim new_val = Math.Max(RiskMethodComboBox.SelectedIndex, 0)
            ' Leaving here when the value is unchanged also skips the link check and the redraw at
            ' the end.
            If new_val = CountryLookup.Project3D.DesignSections(ds).Stages(stage).GeneralInfo.RiskSettings.RiskMethod Then Exit Sub
            Dim i As Integer = stage
            Dim j As Integer = i
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ds)) Then
                i = 0
                j = CountryLookup.Project3D.DesignSections(ds).Stages.Count - 1
            End If
            ' An error on one stage stops the loop, but the combo box is still set to the new item
            ' below.
            Try
                For s = i To j
                    CountryLookup.Project3D.DesignSections(ds).Stages(s).GeneralInfo.RiskSettings.RiskMethod = new_val
                Next
            Catch ex As Exception
            End Try

            ' Reselecting by index makes the box show new_val, which differs from SelectedIndex
            ' when that was -1.
            RiskMethodComboBox.SelectedItem = RiskMethodComboBox.Items(new_val)
        Catch ex As Exception
        End Try

        ' Runs after a caught error in the block above as well, so links are re-examined and views
        ' redrawn whenever neither early exit was taken.
        SummaryTableBuilder.ExamineAllLinks(ds, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Opens FRM_RiskSettings on the parent design section and the selected section's current
    ''' stage. Links are re-examined and the views redrawn only when GetVals returns True.
    ''' </summary>
    Private Sub BTN_RiskSettings_Click(sender As Object, e As EventArgs) Handles RiskSettingsButton.Click
        Dim ds As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim stage As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        Dim f As New FRM_RiskSettings(CountryLookup.Project3D.DesignSections(ds), stage)
        If f.GetVals Then
            SummaryTableBuilder.ExamineAllLinks(ds, CountryLookup.Project3D.DesignSections)
            refreshViews()
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The four exposure toggles share this handler, and each carries its classification number in
    ''' Tag, read late-bound as an Integer. The value is written to the current stage, or to all
    ''' stages when ApplyToAllStages is True, and UpdateEXPbutton then syncs the ribbon. Example: a
    ''' toggle whose Tag is 2 writes 2, and UpdateEXPbutton then presses ExposureNonToggle3.
    ''' </summary>
    Private Sub TOG_EXPOSURE_NON_CLICK(sender As Object, e As EventArgs) Handles ExposureNonToggle1.Click, ExposureNonToggle2.Click, ExposureNonToggle3.Click, ExposureNonToggle4.Click
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds, stage As Integer
        Try
            ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            stage = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim old_val = CountryLookup.Project3D.DesignSections(ds).Stages(stage).GeneralInfo.ExposureClassification
            Dim new_val As Integer = sender.Tag
            ' An equal value has nothing to store, so the link check and redraw below are skipped
            ' as well.
            If new_val = CountryLookup.Project3D.DesignSections(ds).Stages(stage).GeneralInfo.ExposureClassification Then Exit Sub
            Dim i As Integer = stage
            Dim j As Integer = i
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ds)) Then
                i = 0
                j = CountryLookup.Project3D.DesignSections(ds).Stages.Count - 1
            End If
            Try
                For s = i To j
                    CountryLookup.Project3D.DesignSections(ds).Stages(s).GeneralInfo.ExposureClassification = new_val
                Next
            Catch ex As Exception
            End Try
            UpdateEXPbutton(new_val)
        Catch ex As Exception
        End Try
        ' Also reached after a caught error, so the section's links are re-examined and the views
        ' redrawn even when a stage write failed.
        SummaryTableBuilder.ExamineAllLinks(ds, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Sets the split button's caption from ReturnExposureClassDescribe and presses the toggle for
    ''' class 0 to 3, in order. A class outside 0 to 3 still changes the caption but presses no
    ''' toggle. The parameter is ByRef but is only read.
    ''' </summary>
    Private Sub UpdateEXPbutton(ByRef exposureClass As Integer)
        MenuSplitButton.Text = "Exposure Classification: " & MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings.ReturnExposureClassDescribe(exposureClass)
        Select Case exposureClass
            Case 0 : ExposureNonToggle1.Pressed = True
            Case 1 : ExposureNonToggle2.Pressed = True
            Case 2 : ExposureNonToggle3.Pressed = True
            Case 3 : ExposureNonToggle4.Pressed = True
        End Select
    End Sub

    Private Sub TOG_DeformedMesh_PressedChanged(sender As Object, e As EventArgs) Handles DeformedMeshToggle.PressedChanged

    End Sub
    ''' <summary>
    ''' Seven toggles share this handler. The sender's Tag is read late-bound and stored as
    ''' DrawingSettings.DisplayUnitIndex, and all views are then redrawn.
    ''' </summary>
    Private Sub TOG_CAP_PILE_R_NotVisib_Click(sender As Object, e As EventArgs) Handles CapPileNotVisibleToggle1.Click, CapPileNotVisibleToggle2.Click, CapPileNotVisibleToggle3.Click, CapPileNotVisibleToggle4.Click, CapPileNotVisibleToggle5.Click, CapPileNotVisibleToggle6.Click, CapPileNotVisibleToggle.Click
        LateralPileDrawing.DrawingSettings.DisplayUnitIndex = sender.Tag
        refreshViews()
    End Sub

    ''' <summary>
    ''' The pressed state becomes DrawingSettings.ShowStressRatios, and, like the other drawing
    ''' toggles here, it takes effect through refreshViews.
    ''' </summary>
    Private Sub TOG_FE_ORIGINAL_MESH_Click(sender As Object, e As EventArgs) Handles FeOriginalMeshToggle.Click
        LateralPileDrawing.DrawingSettings.ShowStressRatios = FeOriginalMeshToggle.Pressed
        refreshViews()
    End Sub


    ''' <summary>
    ''' Despite its name, this handler is bound to Click, not PressedChanged. The toggle's Pressed
    ''' value is stored as ShowLeaderLines.
    ''' </summary>
    Private Sub TOG_ShowPileXDirection_PressedChanged(sender As Object, e As EventArgs) Handles ShowPileXDirectionToggle.Click
        LateralPileDrawing.DrawingSettings.ShowLeaderLines = ShowPileXDirectionToggle.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' This one is also bound to Click; Pressed is stored as UseGlobalEnvelope before the redraw.
    ''' </summary>
    Private Sub TOG_ShowGlobalAxes_PressedChanged(sender As Object, e As EventArgs) Handles ShowGlobalAxesToggle.Click
        LateralPileDrawing.DrawingSettings.UseGlobalEnvelope = ShowGlobalAxesToggle.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' Resolves the selected load case to its parent design section and edits that section's
    ''' Bridge.Model in a modal BridgeEditorForm. Views are redrawn after the dialog closes,
    ''' whatever the user chose.
    ''' </summary>
    Private Sub BTN_EditBridgeModel_Click(sender As Object, e As EventArgs) Handles BridgeEditElementsButton.Click
        Dim ds As Integer = UnitConversions.SelectedLoadCase
        ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ds)
        Dim d As New BridgeEditorForm(CountryLookup.Project3D.DesignSections(ds), CountryLookup.Project3D.DesignSections(ds).Bridge.Model)
        d.ShowDialog()
        refreshViews()
    End Sub

    ''' <summary>
    ''' Performs the same steps as the bridge-elements button, for ActionButtonD.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles ActionButtonD.Click
        Dim ds As Integer = UnitConversions.SelectedLoadCase
        ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ds)
        Dim d As New BridgeEditorForm(CountryLookup.Project3D.DesignSections(ds), CountryLookup.Project3D.DesignSections(ds).Bridge.Model)
        d.ShowDialog()
        refreshViews()
    End Sub

    ''' <summary>
    ''' Opens Form_SpanSections modally, and nothing is redrawn afterwards.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles ActionButtonC.Click
        Dim f As New Form_SpanSections
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' The pier editor is always opened for design section index 0, whichever section is selected.
    ''' </summary>
    Private Sub Bridge_EditPiers_Click(sender As Object, e As EventArgs) Handles EditPiersButton.Click
        Dim ds As Integer = 0
        Dim frmFF As New PierEditorForm(ds)
        frmFF.ShowDialog()
    End Sub


    ''' <summary>
    ''' HideSoil is a project-wide ModelProperties flag, set straight from the toggle with no
    ''' per-section or per-stage copy.
    ''' </summary>
    Private Sub TOG_FEM_SHOW_SOIL_Clicked(sender As Object, e As EventArgs) Handles RotationToggle.Click
        Dim ds As Integer = UnitConversions.SelectedLoadCase
        ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ds)
        CountryLookup.Project3D.ModelProperties.HideSoil = (RotationToggle.Pressed)
    End Sub
    ''' <summary>
    ''' When the parent section's ModelType is not already 0, its links are re-examined and the
    ''' section list is rebuilt first, with errors swallowed. ModelType is written only after
    ''' refreshViews, from the toggles' states: Winkler pressed gives 0, otherwise FEM pressed gives
    ''' 1, and neither pressed leaves it as it was.
    ''' </summary>
    Private Sub TOG_ANALYSIS_WINKLER_Click(sender As Object, e As EventArgs) Handles AnalysisWinklerToggle.Click
        Dim ds As Integer = UnitConversions.SelectedLoadCase
        ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ds)
        Try
            If CountryLookup.Project3D.DesignSections(ds).ModelType <> 0 Then
                SummaryTableBuilder.ExamineAllLinks(ds, CountryLookup.Project3D.DesignSections)
                Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
            End If
        Catch ex As Exception
        End Try
        refreshViews()
        If AnalysisWinklerToggle.Pressed = True Then
            CountryLookup.Project3D.DesignSections(ds).ModelType = 0
        Else
            If AnalysisFemToggle.Pressed = True Then
                CountryLookup.Project3D.DesignSections(ds).ModelType = 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the Winkler handler: links and the list are rebuilt only when ModelType is not
    ''' already 1. ModelType is then set from the two toggles in the same order, with Winkler
    ''' checked first.
    ''' </summary>
    Private Sub TOG_ANALYSIS_fem_Click(sender As Object, e As EventArgs) Handles AnalysisFemToggle.Click
        Dim ds As Integer = UnitConversions.SelectedLoadCase
        ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ds)
        Try
            If CountryLookup.Project3D.DesignSections(ds).ModelType = 1 Then
            Else
                SummaryTableBuilder.ExamineAllLinks(ds, CountryLookup.Project3D.DesignSections)
                Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
            End If
        Catch ex As Exception
        End Try
        refreshViews()
        If AnalysisWinklerToggle.Pressed = True Then
            CountryLookup.Project3D.DesignSections(ds).ModelType = 0
        Else
            If AnalysisFemToggle.Pressed = True Then
                CountryLookup.Project3D.DesignSections(ds).ModelType = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two settlement toggles share this handler, and their Tag holds the curve setting. It is
    ''' written to the current stage first, so that stage keeps the new value even if the prompt is
    ''' cancelled; OK copies it to stages 0 to Count-1. The prompt appears whenever the section has
    ''' at least one stage.
    ''' </summary>
    Private Sub TOG_SETTLE_DEFAULT_Click(sender As Object, e As EventArgs) Handles SettleDefaultToggle.Click, SettleDefaultAltToggle.Click
        Dim ds As Integer = UnitConversions.SelectedLoadCase
        ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ds)
        Dim message = "Warning: This will also apply to all stages for this design section.!!!"
        ' The stage index is read from the selected load case's section, while the write goes to
        ' the parent section ds.
        CountryLookup.Project3D.DesignSections(ds).Stages(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage).GeneralInfo.SettlementAnalysisCurves = sender.Tag
        If CountryLookup.Project3D.DesignSections(ds).Stages.Count > 0 Then
            Dim ans = MsgBox(message, vbOKCancel, UnitConversions.AppTitle & "Warning Before Proceeding!!!")
            If ans = vbOK Then
                For s = 0 To CountryLookup.Project3D.DesignSections(ds).Stages.Count - 1
                    CountryLookup.Project3D.DesignSections(ds).Stages(s).GeneralInfo.SettlementAnalysisCurves = sender.Tag
                Next
            End If
        End If
        ' The split button takes the clicked toggle's images, so it shows the chosen setting.
        CenterSplitButton.DefaultLargeImage = sender.LargeImage
        CenterSplitButton.DefaultSmallImage = sender.SmallImage
        refreshViews()
    End Sub


    ''' <summary>
    ''' Writes the selected limit-shaft-resistance mode into the current stage and then offers to
    ''' copy it to the section's other stages. Example: with stages 0 to 3 and stage 2 current, OK
    ''' writes stages 1, 2 and 3. Stage 0 is outside the loop and keeps its mode unless it is the
    ''' current stage.
    ''' </summary>
    Private Sub CBX_LimitShaftResistance_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LimitShaftBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow Then Exit Sub
        Try
            Dim DS As Integer
            Dim STAGE As Integer
            DS = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            STAGE = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim old_val = CountryLookup.Project3D.DesignSections(DS).Stages(STAGE).GeneralInfo.LimitShaftResistanceMode
            Dim new_val As Integer = LimitShaftBox.SelectedIndex
            ' When the index equals the stored mode nothing happens, not even a redraw.
            If old_val <> new_val Then
                CountryLookup.Project3D.DesignSections(DS).Stages(STAGE).GeneralInfo.LimitShaftResistanceMode = new_val
                Dim msg As String = LimitShaftBox.Items(new_val)
                LimitShaftBox.Text = msg

                If CountryLookup.Project3D.DesignSections(DS).Stages.Count > 0 Then
                    msg = "This action also changes the method for other stages (can be undone by user). Confirm changes?"

                    If MsgBox(msg, vbOKCancel, UnitConversions.AppTitle & "Warning!") = vbOK Then
                        For s = 1 To CountryLookup.Project3D.DesignSections(DS).Stages.Count - 1
                            CountryLookup.Project3D.DesignSections(DS).Stages(s).GeneralInfo.LimitShaftResistanceMode = new_val
                        Next
                    End If
                    ' Runs whether the prompt was confirmed or cancelled, since the current stage
                    ' has changed either way, and it resets the section's calculated state.
                    SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.Project3D.DesignSections(DS), True)
                End If
                refreshViews()
                Invalidate()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Three toggles share this handler and pass the torque method in Tag. It is copied without a
    ''' prompt to stages 1 to Count-1, so stage 0 is not written by the loop, and with a single
    ''' stage nothing is written. The section's calculated state is then reset, the views redrawn,
    ''' and RightSplitButton takes the clicked toggle's images.
    ''' </summary>
    Private Sub TOG_TORQUE_METHOD_ADVANCED_PressedChanged(sender As Object, e As EventArgs) Handles TorqueMethodAdvancedToggle.Click, AdvancedMethodToggle.Click, AdvancedMethodAltToggle.Click
        Dim ds As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        For s = 1 To CountryLookup.Project3D.DesignSections(ds).Stages.Count - 1
            CountryLookup.Project3D.DesignSections(ds).Stages(s).GeneralInfo.TorqueMethod = sender.Tag
        Next
        SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.Project3D.DesignSections(ds), True)
        refreshViews()

        RightSplitButton.DefaultLargeImage = sender.LargeImage
        RightSplitButton.DefaultSmallImage = sender.SmallImage
    End Sub


    ''' <summary>
    ''' Follows the same flow as the settlement handler, for the down-drag ANALYSIS_TYPE: the
    ''' current stage is written first, then all stages on OK. The split button is synced afterwards
    ''' from the current stage's stored value rather than from Tag, so it shows what the model
    ''' holds.
    ''' </summary>
    Private Sub TOG_DDRAG_METHOD_SELECTED(sender As Object, e As EventArgs) Handles DdragMethodToggle.Click, DdragMethodAltToggle.Click, DdragMethodThirdToggle.Click
        Dim ds As Integer = UnitConversions.SelectedLoadCase
        ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ds)
        Dim message = "Warning: This will also apply to all stages for this design section.!!!"
        CountryLookup.Project3D.DesignSections(ds).Stages(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage).GeneralInfo.DownDragSettings.ANALYSIS_TYPE = sender.Tag
        If CountryLookup.Project3D.DesignSections(ds).Stages.Count > 0 Then
            Dim ans = MsgBox(message, vbOKCancel, UnitConversions.AppTitle & "Warning Before Proceeding!!!")
            If ans = vbOK Then
                For s = 0 To CountryLookup.Project3D.DesignSections(ds).Stages.Count - 1
                    CountryLookup.Project3D.DesignSections(ds).Stages(s).GeneralInfo.DownDragSettings.ANALYSIS_TYPE = sender.Tag
                Next
            End If
        End If

        UpdateDragMethodButton(CountryLookup.Project3D.DesignSections(ds).Stages(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage).GeneralInfo.DownDragSettings.ANALYSIS_TYPE)

        refreshViews()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Maps down-drag method 0, 1 or 2 to the split button's caption and to the images of the
    ''' matching toggle. Any other value leaves the button as it was. The parameter is ByRef but is
    ''' only read.
    ''' </summary>
    Private Sub UpdateDragMethodButton(ByRef method As Integer)
        Select Case method
            Case 0
                DownDragSplitButton.Text = "Down-Drag Analysis: " & "No more hinged pile coordinate considerations"
                DownDragSplitButton.DefaultLargeImage = DdragMethodToggle.DefaultLargeImage
                DownDragSplitButton.DefaultSmallImage = DdragMethodToggle.DefaultSmallImage
            Case 1
                DownDragSplitButton.Text = "Down-Drag Analysis: " & "FHWA-SA-97-076 (Neutral Plane Method)"
                DownDragSplitButton.DefaultLargeImage = DdragMethodAltToggle.DefaultLargeImage
                DownDragSplitButton.DefaultSmallImage = DdragMethodAltToggle.DefaultSmallImage
            Case 2
                DownDragSplitButton.Text = "Down-Drag Analysis: " & "Advanced Method (Du & Kang)"
                DownDragSplitButton.DefaultLargeImage = DdragMethodThirdToggle.DefaultLargeImage
                DownDragSplitButton.DefaultSmallImage = DdragMethodThirdToggle.DefaultSmallImage
        End Select
    End Sub

    ''' <summary>
    ''' Opens FRM_DownDragSettings for the parent section and that parent's own CurrentStage. Here
    ''' the stage is read from ds rather than from the selected load case. Views are redrawn only
    ''' when GetFRM returns True.
    ''' </summary>
    Private Sub SPLT_DOWNDRAG_ButtonClick(sender As Object, e As EventArgs) Handles DownDragSplitButton.ButtonClick
        Dim ds As Integer = UnitConversions.SelectedLoadCase
        ds = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ds)
        Dim i As Integer = CountryLookup.Project3D.DesignSections(ds).CurrentStage
        Dim ff As New FRM_DownDragSettings(ds, i)
        If ff.GetFRM Then
            refreshViews()
        End If
    End Sub

    Private Sub SPLT_SEISMIC_OPTS_ButtonClick(sender As Object, e As EventArgs) Handles MenuSplitButton.ButtonClick

    End Sub

    ''' <summary>
    ''' Shows the time-history form modally, and no redraw follows.
    ''' </summary>
    Private Sub BTN_TimeHistories_Click(sender As Object, e As EventArgs) Handles TimeHistoriesButton.Click
        Dim f As New FRM_timeHistory
        f.ShowDialog()
    End Sub

    Private Sub TOG_PERFORM_CONSOLIDATION_Click(sender As Object, e As EventArgs) Handles ConsolidationToggle.Click

    End Sub

    Private Sub BTN_EDIT_CONSOLIDATATION_DATES_Click(sender As Object, e As EventArgs) Handles EditConsolidationDatesButton.Click
    End Sub

End Class
