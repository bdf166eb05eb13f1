Partial Public Class FRM_WaveOptions
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only the first Hdesign option shows HdesignPanel; any other index, including -1 when nothing
    ''' is selected, hides it.
    ''' </summary>
    Private Sub CBX_Hdesign_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HdesignCombo.SelectedIndexChanged
        If HdesignCombo.SelectedIndex = 0 Then HdesignPanel.Visible = True Else HdesignPanel.Visible = False

    End Sub
    ''' <summary>
    ''' Panel02 follows the same rule for the wavelength method: it is visible at index 0 and hidden
    ''' otherwise.
    ''' </summary>
    Private Sub CBX_WaveLengthMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles WaveLengthMethodCombo.SelectedIndexChanged
        If WaveLengthMethodCombo.SelectedIndex = 0 Then Panel02.Visible = True Else Panel02.Visible = False
    End Sub

    ''' <summary>
    ''' Panel04 and OppositeSidePanel are kept mutually exclusive: side index 2 shows Panel04, and
    ''' every other index shows the opposite-side panel.
    ''' </summary>
    Private Sub CBX_SIDE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SideCombo.SelectedIndexChanged
        If SideCombo.SelectedIndex = 2 Then
            Panel04.Visible = True
            OppositeSidePanel.Visible = False
        Else
            Panel04.Visible = False
            OppositeSidePanel.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Each block below tests the method index on its own, so one index can trigger several of
    ''' them: index 20 both shows DesignMethodGroup and enables DesignDetailPanel, index 19 only
    ''' enables the panel, and index 0 also hides the low-wave panel and disables OptionsPanel.
    ''' </summary>
    Private Sub CBX_DesignMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DesignMethodCombo.SelectedIndexChanged
        If DesignMethodCombo.SelectedIndex = 17 Or DesignMethodCombo.SelectedIndex = 18 Or DesignMethodCombo.SelectedIndex = 20 Then
            DesignMethodGroup.Visible = True
        Else
            DesignMethodGroup.Visible = False
        End If

        If DesignMethodCombo.SelectedIndex = 19 Or DesignMethodCombo.SelectedIndex = 20 Then
            DesignDetailPanel.Enabled = True
        Else
            DesignDetailPanel.Enabled = False
        End If

        If DesignMethodCombo.SelectedIndex > 0 Then
            LowWaveAdjustPanel.Visible = True
            OptionsPanel.Enabled = True
        Else
            LowWaveAdjustPanel.Visible = False
            OptionsPanel.Enabled = False
        End If

        If DesignMethodCombo.SelectedIndex = 22 Then
            AwPanel.Visible = True
        Else
            AwPanel.Visible = False
        End If
        If DesignMethodCombo.SelectedIndex = 23 Then
            AwPanel.Visible = True
        Else
            AwPanel.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Hide rather than close so the modal ShowDialog in the constructor returns with the controls
    ''' still readable; the constructor then checks GetVals to decide whether to copy the form back
    ''' into the settings.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Cancel only hides the form and leaves GetVals as it was, so the constructor skips
        ' copying values back when it is still false.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The single-stage picker is usable only while its radio button is checked.
    ''' </summary>
    Private Sub RB_Apply_ToStage_CheckedChanged(sender As Object, e As EventArgs) Handles ApplyToStageRadio.CheckedChanged
        ComboBox04.Enabled = ApplyToStageRadio.Checked

    End Sub

    Private Sub RB_Apply_FromStageToStage_CheckedChanged(sender As Object, e As EventArgs) Handles ApplyFromStageToStageRadio.CheckedChanged
        FromStageToStagePanel.Enabled = ApplyFromStageToStageRadio.Checked
    End Sub

    ''' <summary>
    ''' Applies the form to the first wall of the design section.
    ''' </summary>
    Private Sub GetForm(ByRef airy As SummaryTableBuilder.DesignSection, ByRef stage As Integer)
        GetForm(airy.Walls(0))
    End Sub
    ''' <summary>
    ''' The range defaults to every stage from 0 to Count - 1, and the stage radios narrow it; with
    ''' four stages and ApplyToStage at index 2, only stage 2 is written. If the start index exceeds
    ''' the end, the loop runs zero times and nothing changes.
    ''' </summary>
    Private Sub GetForm(ByRef airy As StageHelpers.WallModel)
        Dim fromstage = 0
        Dim tostage = airy.Stages.Count - 1
        If ApplyToStageRadio.Checked Then
            fromstage = ComboBox04.SelectedIndex
            tostage = fromstage

        End If
        If ApplyFromStageToStageRadio.Checked Then
            ' ComboBox06 supplies the first stage and ComboBox05 the last.
            fromstage = ComboBox06.SelectedIndex
            tostage = ComboBox05.SelectedIndex
        End If

        For i = fromstage To tostage
            GetFRM(airy.Stages(i).WaveSettings)
        Next
    End Sub

    ''' <summary>
    ''' Snapshots the current form into a fresh settings object and hands it to FRM_WaveSelection.
    ''' If that form reports GetVals, the chosen Hs is copied into Hsi and every control is reloaded
    ''' from it.
    ''' </summary>
    Private Sub BTN_SELECT_CEM_Click(sender As Object, e As EventArgs) Handles SelectCemButton.Click
        Dim cemshorevariable As New WaveAnalysisModule.WaveAnalysisSettings
        GetFRM(cemshorevariable)
        Dim cemshoreform As New FRM_WaveSelection(cemshorevariable)
        If cemshoreform.GetVals Then
            cemshorevariable.Hsi = cemshorevariable.Hs
            UpdateFRM(cemshorevariable)

        End If

    End Sub


    Private Sub CHK_UseLowWaveFactor_CheckedChanged(sender As Object, e As EventArgs) Handles UseLowWaveAdjustmentCheckBox.CheckedChanged
        CemPanel.Visible = UseLowWaveAdjustmentCheckBox.Checked
    End Sub

    ''' <summary>
    ''' One handler serves three menu items; each item's Tag carries the Cr value written into the
    ''' text box.
    ''' </summary>
    Private Sub Cr07To09ForLittleBreakingAndLowMoundsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Cr07To09MenuItem.Click, LowMoundMenuItem.Click, LittleBreakingMenuItem.Click
        CrTextBox.Text = sender.Tag
    End Sub

    Private Sub BTN_Cr_EST_Click(sender As Object, e As EventArgs) Handles CemEstimateButton.Click
        ' Opens the estimate menu at fixed offsets from the button's position.
        EstimateMenu.Show(CemEstimateButton.Location.X + 76, CemEstimateButton.Location.Y + 290)
    End Sub

    Private Sub CBX_Overtopping_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EuroTopEquationComboBox.SelectedIndexChanged
        ' Index 0 hides the overtopping inputs; any later equation shows them.
        If EuroTopEquationComboBox.SelectedIndex > 0 Then
            OvertoppingPanel.Visible = True
        Else
            OvertoppingPanel.Visible = False
        End If
    End Sub

    Private Sub CBX_ASCE_7_RISKCATEGORY_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AsceRiskCategoryComboBox.SelectedIndexChanged
        ' Only risk category index 15 reveals RiskCategoryPanel.
        If AsceRiskCategoryComboBox.SelectedIndex = 15 Then RiskCategoryPanel.Visible = True Else RiskCategoryPanel.Visible = False


    End Sub
End Class
