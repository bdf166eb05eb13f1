Imports Elegant.Ui

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

#Region "   Methods to control DDBs on CPT input tab"

    ''' <summary>
    ''' Follows the side method handler: the combo position is stored directly as the tip method, on
    ''' the parent's current stage or on all its stages when ApplyToAllStages returns True.
    ''' </summary>
    Private Sub CBX_CPT_TipMETHOD_UserChangeIndex(a As Object, b As EventArgs) Handles TipMethodComboBox.SelectedIndexChanged

        If MyTabsAreUpdatingNow Then Exit Sub
        Try

            ' ZI is the parent section that receives the edit, while the stage number X comes from
            ' the section that is actually selected.
            Dim ZI As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)

            Dim X As Integer
            Dim Y As Integer

            'Validate the text before assigning any values.
            Dim ValueBefore As Integer

            X = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage

            Y = X

            ValueBefore = MOD_3D_Project.Project3D.DesignSections(ZI).Stages(X).GeneralInfo.CPT_TipMethod


            Dim ValueAs_Integer As Integer = TipMethodComboBox.SelectedIndex

            'always returns an integer since we are using the index.

            If ValueAs_Integer <> ValueBefore Then

                ' Widening to 0 through Stages.Count - 1 writes the value into every stage of the
                ' parent.
                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ZI)) Then
                    X = 0
                    Y = MOD_3D_Project.Project3D.DesignSections(ZI).Stages.Count - 1
                End If

                Dim ZSval As String


                For i As Integer = X To Y Step 1

                    MOD_3D_Project.Project3D.DesignSections(ZI).Stages(i).GeneralInfo.CPT_TipMethod = ValueAs_Integer
                Next
                ' The combo text is reset to the chosen item after the stages are written.
                ZSval = TipMethodComboBox.Items(ValueAs_Integer)
                TipMethodComboBox.Text = ZSval
            End If

            ' Runs whether or not the value changed, followed by a view refresh.
            MOD_DesignSection.ExamineAllLinks(ZI, MOD_3D_Project.Project3D.DesignSections)
            refreshViews()


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Commits the percentage typed in PercentBox to the current stage of the parent section, or to
    ''' every stage when ApplyToAllStages returns True.
    ''' </summary>
    Private Sub TXT_CPT_fs_PercentToUpper_LostFocus(a As Object, b As EventArgs) Handles PercentBox.LostFocus

        Try

            Dim ZI As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)


            Dim X As Integer
            Dim Y As Integer

            'Validate the text before assigning any values.
            Dim ValueBefore As Double

            X = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Y = X
            ValueBefore = MOD_3D_Project.Project3D.DesignSections(ZI).Stages(X).GeneralInfo.CPT_fs_PercentToUpper

            ' CType throws on text that is not a number, including an empty box. The empty Catch
            ' then leaves the stages unchanged and skips the link check and redraw. Parsing
            ' follows the current culture's decimal separator.
            Dim ValueAs_Double As Double = CType(PercentBox.Text, Double)

            ' An unchanged value is not written again, but links are still re-examined below.
            If ValueAs_Double <> ValueBefore Then

                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ZI)) Then
                    X = 0
                    Y = MOD_3D_Project.Project3D.DesignSections(ZI).Stages.Count - 1
                End If

                For i As Integer = X To Y Step 1
                    MOD_3D_Project.Project3D.DesignSections(ZI).Stages(i).GeneralInfo.CPT_fs_PercentToUpper = ValueAs_Double
                Next

            End If

            MOD_DesignSection.ExamineAllLinks(ZI, MOD_3D_Project.Project3D.DesignSections)
            refreshViews()

        Catch ex As Exception



        End Try
    End Sub
    ''' <summary>
    ''' When the key test matches, calls the LostFocus handler with a new EventArgs, so both paths
    ''' share the same parsing and stage update.
    ''' </summary>
    Private Sub TXT_CPT_fs_PercenToUpper_KeyPressed(a As Object, b As System.Windows.Forms.KeyEventArgs) Handles PercentBox.KeyDown

        Try
            If b.KeyValue.ToString() = Chr(13) Then
                Call TXT_CPT_fs_PercentToUpper_LostFocus(a, New System.EventArgs)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Switches tip property estimation on or off for the current stage or all stages of the parent
    ''' section, and asks for confirmation only when it is being switched on.
    ''' </summary>
    Private Sub CHK_CPT_EstTipProp_Click(a As Object, b As EventArgs) Handles EstTipPropToggle.Click

        Try

            Dim ZI As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)


            Dim X As Integer
            Dim Y As Integer

            'Validate the text before assigning any values.
            Dim ValueBefore As Boolean

            X = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage

            Y = X

            ValueBefore = MOD_3D_Project.Project3D.DesignSections(ZI).Stages(X).GeneralInfo.CPT_EstTipProperties
            Dim ValueAs_Boolean As Boolean = EstTipPropToggle.Pressed

            If ValueAs_Boolean <> ValueBefore Then

                'Customised msgbox
                If ValueAs_Boolean = True Then
                    'Just show this message when the user turns this input to true.
                    Dim MSG As String = "By checking this box the program will estimate soil properties at the pile tip." &
                                                                  "This assumes horizontal and vertial radial stress equal to active pressure at the base of the excavation. The effect of overburden pressure from the toe to CPT elevation is also considered."
                    ' Only a Cancel answer stops the change; any other answer carries on.
                    Dim ResultM As Integer = MsgBox(MSG, vbExclamation + vbOKCancel, "Estimate Soil Properties at Tip.")

                    If ResultM = vbCancel Then
                        'Revert back to the box being unchecked
                        EstTipPropToggle.Pressed = False
                        ' After the toggle is released, throwing jumps to the empty Catch. This
                        ' skips the stage update, the link check and the redraw.
                        Throw New Exception
                    End If
                End If

                ' The stage range is widened and written only after the confirmation step.
                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ZI)) Then
                    X = 0
                    Y = MOD_3D_Project.Project3D.DesignSections(ZI).Stages.Count - 1
                End If

                For i As Integer = X To Y Step 1
                    MOD_3D_Project.Project3D.DesignSections(ZI).Stages(i).GeneralInfo.CPT_EstTipProperties = ValueAs_Boolean
                Next

            End If

            MOD_DesignSection.ExamineAllLinks(ZI, MOD_3D_Project.Project3D.DesignSections)
            refreshViews()

        Catch ex As Exception



        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for ignoring CPT soil strengths: the toggle state goes to the current stage or
    ''' to every stage of the parent section.
    ''' </summary>
    Private Sub TOG_CPT_IgnoreSamplePoints_PressedChanged(a As Object, b As EventArgs) Handles IgnoreSamplePointsToggle.Click

        Try

            Dim ZI As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)


            Dim X As Integer
            Dim Y As Integer

            'Validate the text before assigning any values.
            Dim ValueBefore As Boolean

            X = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage

            Y = X

            ' Nothing is written when the toggle already matches the value stored at the current
            ' stage.
            ValueBefore = MOD_3D_Project.Project3D.DesignSections(ZI).Stages(X).GeneralInfo.IgnoreCPTsoilStrengths

            Dim ValueAs_Boolean As Boolean = IgnoreSamplePointsToggle.Pressed

            If ValueAs_Boolean <> ValueBefore Then

                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ZI)) Then
                    X = 0
                    Y = MOD_3D_Project.Project3D.DesignSections(ZI).Stages.Count - 1
                End If

                For i As Integer = X To Y Step 1
                    MOD_3D_Project.Project3D.DesignSections(ZI).Stages(i).GeneralInfo.IgnoreCPTsoilStrengths = ValueAs_Boolean
                Next

            End If

            MOD_DesignSection.ExamineAllLinks(ZI, MOD_3D_Project.Project3D.DesignSections)
            refreshViews()

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "   Ribbon buttons"

    ''' <summary>
    ''' Opens the helical pile dialog. When it returns values, every section's calculation is reset
    ''' so old results are no longer shown.
    ''' </summary>
    Private Sub BTN_Helical_Click(a As Object, b As EventArgs) Handles HelicalButton.Click

        If New FRM_Helical(0, SelectedLoadCase).GetValues Then
            Call MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.Project3D.DesignSections)
        End If

        ' FirstDigit and ShowNews ask the next Me_Invalidate to rebuild the project tree once for
        ' the helical part (3).
        FirstDigit = eForm.FRM_Helical
        ShowNews = True
        Invalidate()
        refreshViews()

    End Sub

    ''' <summary>
    ''' Shows the soil dialog modally for the selected section, then requests a tree rebuild for the
    ''' soils part (2).
    ''' </summary>
    Private Sub btnSoilTypes_Click(sender As Object, e As EventArgs) Handles SoilTypesSplitButton.ButtonClick

        Dim FRM As New SoilData(SelectedLoadCase, 1, False)

        FRM.ShowDialog()

        Try
            ' Any error from disposing the closed dialog is ignored.
            FRM.Dispose()
        Catch
        End Try


        FirstDigit = eForm.Soils
        ShowNews = True
        Invalidate()
        refreshViews()

    End Sub

    ''' <summary>
    ''' Constructs the structural materials form with 1 as its second argument and requests a tree
    ''' rebuild. FirstDigit is not set, so the rebuild uses whatever it holds, which is 0 once
    ''' Me_Invalidate has cleared it.
    ''' </summary>
    Private Sub btnMaterials_Click(sender As Object, e As EventArgs) Handles MaterialsSplitButton.ButtonClick, MaterialsButton.Click

        Dim FRM As New FRM_StructuralMaterials(0, 1, False)

        ShowNews = True
        Invalidate()

    End Sub
    ''' <summary>
    ''' Same as the materials handler, with 0 as the second argument.
    ''' </summary>
    Private Sub btnSteel_Click(sender As Object, e As EventArgs) Handles SteelButton.Click

        Dim FRM As New FRM_StructuralMaterials(0, 0, False)

        ShowNews = True
        Invalidate()

    End Sub

    ''' <summary>
    ''' Returns True when the consistency checks on the project's sleeves report any message, after
    ''' listing them in FRM_SelectFromList. An empty result returns False and lets calculation
    ''' proceed.
    ''' </summary>
    Public Function SkipAnalysisDueToConsistencyChecks() As Boolean
        Dim conStr As New List(Of String)
        conStr = PileAnalysisModule4.PileAnalyzer.ConsistencyChecks(MOD_3D_Project.Project3D.Sleeves)

        If conStr.Count > 0 Then
            Dim Button As Integer = 0
            Dim FRM As New FRM_SelectFromList(conStr, Button, AppTitle & "Project consistency errors and warnings must be resolved before performing calculations.")
        End If

        If conStr.Count > 0 Then Return True Else Return False

    End Function

    ''' <summary>
    ''' Calculates every design section of the project with the project's soils. Silent leaves the
    ''' screen as it is (the export commands calculate before they write); otherwise the views are
    ''' redrawn with the results.
    ''' </summary>
    Private Sub PerformAllCalcs(ByVal Silent As Boolean)
        Dim P3 As CountryLookup.ProjectModel = MOD_3D_Project.Project3D
        If P3.DesignSections Is Nothing Then Exit Sub
        ' The Finally block restores the cursor even if a section throws. That exception is not
        ' caught here, so later sections stay uncalculated and the views are not redrawn.
        Dim oldCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        Try
            For i As Integer = 0 To P3.DesignSections.GetUpperBound(0)
                ' Each section is calculated with the project's sleeves, its own array index and
                ' the whole project.
                P3.DesignSections(i).CalculateDesignSection(P3.Sleeves, i, P3)
            Next
        Finally
            Me.Cursor = oldCursor
        End Try
        If Not Silent Then refreshViews()
    End Sub

    Private Sub btnCalcAll_Click(sender As Object, e As EventArgs) Handles CalcAllButton.Click
        ' Calculation is skipped whenever the consistency checks reported anything.
        If SkipAnalysisDueToConsistencyChecks Then Exit Sub
        PerformAllCalcs(False)
        ' If the run leaves more than 15 analysis warnings, Stability502Critical is called.
        If AnalysisWarningCount > 15 Then
            Stability502Critical()
        End If
    End Sub

#End Region

    ' The tree part a closing form asks to redraw (FirstDigit, as the project tree numbers its
    ' parts: 2 the soils, 3 the helical piles).
    Private Enum eForm As Integer
        Soils = 2
        FRM_Helical = 3
    End Enum
End Class
