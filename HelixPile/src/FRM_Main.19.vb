Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the shaft-disturbance check state into the GeneralInfo of the chosen stages, then
    ''' rebuilds links and views. It also shows the factor text box only while the option is
    ''' checked, so the factor can only be typed when it applies.
    ''' </summary>
    Private Sub CHK_UseShaftDisturb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShaftDisturbBox.Click
        ' The selected load case may be a child section. GetMyDSparent resolves the section whose
        ' Stages list is edited, while the next line reads the current stage index from the
        ' selected section and uses it against the parent's stages.
        Dim ParentDSIndex As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim StartStageIndex As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        ' n starts equal to the current stage, so by default the loop touches that one stage;
        ' current stage 2 gives For si = 2 To 2.
        Dim n As Integer = StartStageIndex
        ' When the user confirms, the range widens to every stage of the parent: with 4 stages the
        ' loop runs 0 To 3.
        If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
            StartStageIndex = 0
            n = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
        End If
        For si = StartStageIndex To n
            CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(si).GeneralInfo.UseShaftDisturbanceFactor = ShaftDisturbBox.Checked
        Next
        ' ExamineAllLinks runs only after every stage write, so sections linked to the parent pick
        ' up the new values before refreshViews redraws.
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
        ShaftDisturbCTextBox.Visible = ShaftDisturbBox.Checked
        Invalidate()
    End Sub

    ''' <summary>
    ''' Asks whether an edit should go to every stage of the section. The If converts Stages.Count -
    ''' 1 to Boolean, so any nonzero result prompts and a single-stage section (1 - 1 = 0) never
    ''' does. Leaving without a Return yields the Boolean default False, as does a No answer, and
    ''' callers then edit only the current stage.
    ''' </summary>
    Private Function ApplyToAllStages(ByRef mydesignsection As SummaryTableBuilder.DesignSection) As Boolean
        If (mydesignsection.Stages.Count - 1) Then
            If (MsgBox("Apply to all stages?", MsgBoxStyle.YesNo, UnitConversions.AppTitle & " - Stages") = MsgBoxResult.Yes) Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Follows the same stage-range pattern as the shaft-disturbance handler and stores
    ''' IncludeShaftFriction. No control visibility changes here.
    ''' </summary>
    Private Sub CHK_IncludeShaftResistance_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncludeShaftFrictionBox.Click
        Dim ParentDSIndex As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim StartStageIndex As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        Dim n As Integer = StartStageIndex
        If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
            StartStageIndex = 0
            n = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
        End If
        For si = StartStageIndex To n
            CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(si).GeneralInfo.IncludeShaftFriction = IncludeShaftFrictionBox.Checked
        Next
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
    End Sub

    ''' <summary>
    ''' Stores the check state as IgnoreStemResistance on the chosen stages, then rebuilds links and
    ''' views.
    ''' </summary>
    Private Sub CHK_IgnoreCylinderMode_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles DepthOptionCheck.Click
        Dim ParentDSIndex As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim StartStageIndex As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        Dim n As Integer = StartStageIndex
        If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
            StartStageIndex = 0
            n = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
        End If
        For si = StartStageIndex To n
            CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(si).GeneralInfo.IgnoreStemResistance = DepthOptionCheck.Checked
        Next
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
    End Sub

    ''' <summary>
    ''' Handles both the split button's main part and the plain button. The dialog's GetVals result
    ''' decides whether anything is reset. Only True resets the design sections, which here come
    ''' from CountryLookup.DesignSections() rather than Project3D.
    ''' </summary>
    Private Sub BTN_DistrurbFactors2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DistrurbFactors2SplitButton.ButtonClick, DisturbanceFactorsButton.Click
        Dim P As New FRM_PlateDistrurbanceEffectsvb
        If P.GetVals Then SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections())
    End Sub

    ''' <summary>
    ''' Reads the DFRC box when it loses focus, clamps the value, stores it on the chosen stages and
    ''' echoes the clamped number back. Any failure, such as text CDbl cannot parse, goes to the
    ''' outer catch, which restores the box from the current stage's stored value. ExamineAllLinks
    ''' and refreshViews run after both paths.
    ''' </summary>
    Private Sub TXT_DFRC_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DfrcBox.LostFocus
        Dim ParentDSIndex As Integer
        Dim n As Integer
        Try
            ' ParentDSIndex holds the selected index first. If GetMyDSparent throws, the restore
            ' path and the final ExamineAllLinks use that index rather than zero.
            ParentDSIndex = UnitConversions.SelectedLoadCase
            ParentDSIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ParentDSIndex)
            n = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim DFRC As Double = CDbl(sender.Text)

            ' Clamps into the range 8 to 88: 100 becomes 88, 3 becomes 8, and 40 stays 40.
            DFRC = Math.Max(DFRC, 8)
            DFRC = Math.Min(DFRC, 88)
            ' An unchanged value exits early, before the stage prompt, ExamineAllLinks and the
            ' refresh. Leaving the box without changing the value therefore never asks about
            ' stages.
            If DFRC = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.DFRC Then
                Exit Sub
            End If
            Dim StartStageIndex As Integer = n
            Dim n2 As Integer = StartStageIndex
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
                StartStageIndex = 0
                n2 = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
            End If
            ' A failure partway through the loop leaves earlier stages updated and later ones
            ' unchanged, and the box still shows the new value.
            Try
                For i = StartStageIndex To n2
                    CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(i).GeneralInfo.DFRC = DFRC
                Next
            Catch ex As Exception

            End Try
            ' Writing the clamped number back replaces an out-of-range entry on screen.
            DfrcBox.Text = DFRC
        Catch ex As Exception
            Try
                ' Restores the last stored value for the current stage. If even that lookup
                ' throws, a fixed literal is shown instead.
                DfrcBox.Text = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.DFRC
            Catch ex2 As Exception
                DfrcBox.Text = 321 'would be an error!
            End Try
        End Try
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' KeyDown companion that calls the validator directly with Nothing as the event args, which
    ''' the validator never reads. Exceptions raised here are discarded.
    ''' </summary>
    Private Sub RTXT_DFRC_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DfrcBox.KeyDown
        Try
            If e.KeyValue.ToString = ChrW(Keys.Enter) Then TXT_DFRC_Validated(sender, Nothing)
        Catch ex As Exception : End Try
    End Sub


    ''' <summary>
    ''' Runs the same read, clamp, compare, spread and echo sequence as the DFRC handler, applied to
    ''' GeneralInfo.DFRP. The last-resort text is 54.
    ''' </summary>
    Private Sub TXT_DFRP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DfrpBox.LostFocus
        Dim ParentDSIndex As Integer
        Dim n As Integer
        Try
            ParentDSIndex = UnitConversions.SelectedLoadCase
            ParentDSIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ParentDSIndex)
            n = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim DFRP As Double = CDbl(sender.Text)

            ' Also clamps into 8 to 88: -5 becomes 8 and 90 becomes 88.
            DFRP = Math.Max(DFRP, 8)
            DFRP = Math.Min(DFRP, 88)
            ' Only the current stage is compared, so when it already matches, other stages holding
            ' different values are left as they are.
            If DFRP = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.DFRP Then Exit Sub
            Dim StartStageIndex As Integer = n
            Dim n2 As Integer = StartStageIndex
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
                StartStageIndex = 0
                n2 = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
            End If
            Try
                For i = StartStageIndex To n2
                    CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(i).GeneralInfo.DFRP = DFRP
                Next
            Catch ex As Exception

            End Try
            DfrpBox.Text = DFRP
        Catch ex As Exception
            Try
                DfrpBox.Text = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.DFRP
            Catch ex2 As Exception
                DfrpBox.Text = 54
            End Try
        End Try
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    Private Sub RTXT_DFRP_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DfrpBox.KeyDown
        Try
            If e.KeyValue.ToString = ChrW(Keys.Enter) Then TXT_DFRP_Validated(sender, Nothing)
        Catch ex As Exception : End Try
    End Sub
    ''' <summary>
    ''' Stores Use_AdditionalMultipliersOnShaft on the chosen stages and shows
    ''' AdditionalMultipliersPanel only while the box is checked, before links and views are
    ''' rebuilt.
    ''' </summary>
    Private Sub CHK_Use_Additional_Mult_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdditionalMultCheckBox.Click
        Dim ParentDSIndex As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim StartStageIndex As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        Dim n As Integer = StartStageIndex
        If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
            StartStageIndex = 0
            n = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
        End If
        For si = StartStageIndex To n
            CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(si).GeneralInfo.Use_AdditionalMultipliersOnShaft = AdditionalMultCheckBox.Checked
        Next
        AdditionalMultipliersPanel.Visible = AdditionalMultCheckBox.Checked
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
    End Sub

    ''' <summary>
    ''' Validates the shaft cohesion multiplier. Unlike DFRC and DFRP, the upper bound here is 97,
    ''' so 120 becomes 97 and 5 becomes 8. The last-resort text is 1.
    ''' </summary>
    Private Sub TXT_MULT_C_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultCTextBox.LostFocus
        Dim ParentDSIndex As Integer
        Dim n As Integer
        Try
            ParentDSIndex = UnitConversions.SelectedLoadCase
            ParentDSIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ParentDSIndex)
            n = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim MULT_Shaft_Cohesion As Double = CDbl(sender.Text)

            MULT_Shaft_Cohesion = Math.Max(MULT_Shaft_Cohesion, 8)
            MULT_Shaft_Cohesion = Math.Min(MULT_Shaft_Cohesion, 97)
            ' When the current stage already holds the clamped value, the handler exits, with no
            ' stage prompt and no refresh.
            If MULT_Shaft_Cohesion = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.MULT_Shaft_Cohesion Then Exit Sub
            Dim StartStageIndex As Integer = n
            Dim n2 As Integer = StartStageIndex
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
                StartStageIndex = 0
                n2 = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
            End If
            Try
                For i = StartStageIndex To n2
                    CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(i).GeneralInfo.MULT_Shaft_Cohesion = MULT_Shaft_Cohesion
                Next
            Catch ex As Exception

            End Try
            MultCTextBox.Text = MULT_Shaft_Cohesion
        Catch ex As Exception
            Try
                MultCTextBox.Text = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.MULT_Shaft_Cohesion
            Catch ex2 As Exception
                MultCTextBox.Text = 1
            End Try
        End Try
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    Private Sub TXT_MULT_C_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MultCTextBox.KeyDown
        Try
            If e.KeyValue.ToString = ChrW(Keys.Enter) Then TXT_MULT_C_Validated(sender, Nothing)
        Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' Friction counterpart of the cohesion handler, with the same 8 to 97 clamp and fallback 1. It
    ''' stores into MULT_Shaft_Friction.
    ''' </summary>
    Private Sub TXT_MULT_FR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultFrTextBox.LostFocus
        Dim ParentDSIndex As Integer
        Dim n As Integer
        Try
            ParentDSIndex = UnitConversions.SelectedLoadCase
            ParentDSIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ParentDSIndex)
            n = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim MULT_SHAFT_FR As Double = CDbl(sender.Text)

            MULT_SHAFT_FR = Math.Max(MULT_SHAFT_FR, 8)
            MULT_SHAFT_FR = Math.Min(MULT_SHAFT_FR, 97)
            ' The typed value is compared with MULT_Shaft_Friction of the current stage in the
            ' parent section.
            If MULT_SHAFT_FR = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.MULT_Shaft_Friction Then Exit Sub
            Dim StartStageIndex As Integer = n
            Dim n2 As Integer = StartStageIndex
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
                StartStageIndex = 0
                n2 = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
            End If
            Try
                For i = StartStageIndex To n2
                    CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(i).GeneralInfo.MULT_Shaft_Friction = MULT_SHAFT_FR
                Next
            Catch ex As Exception

            End Try
            MultFrTextBox.Text = MULT_SHAFT_FR
        Catch ex As Exception
            Try
                MultFrTextBox.Text = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.MULT_Shaft_Friction
            Catch ex2 As Exception
                MultFrTextBox.Text = 1
            End Try
        End Try
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    Private Sub TXT_MULT_FR_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MultFrTextBox.KeyDown
        Try
            If e.KeyValue.ToString = ChrW(Keys.Enter) Then TXT_MULT_FR_Validated(sender, Nothing)
        Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' Stores into the nested MyTB.Cmult rather than a direct GeneralInfo field, clamped 8 to 88,
    ''' with 54 as the last-resort text.
    ''' </summary>
    Private Sub TXT_Cdens_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CdensTextBox.LostFocus
        Dim ParentDSIndex As Integer
        Dim n As Integer
        Try
            ParentDSIndex = UnitConversions.SelectedLoadCase
            ParentDSIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ParentDSIndex)
            n = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim Cmult As Double = CDbl(sender.Text)

            Cmult = Math.Max(Cmult, 8)
            Cmult = Math.Min(Cmult, 88)
            If Cmult = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.MyTB.Cmult Then Exit Sub
            Dim StartStageIndex As Integer = n
            Dim n2 As Integer = StartStageIndex
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
                StartStageIndex = 0
                n2 = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
            End If
            Try
                For i = StartStageIndex To n2
                    CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(i).GeneralInfo.MyTB.Cmult = Cmult
                Next
            Catch ex As Exception

            End Try
            CdensTextBox.Text = Cmult
        Catch ex As Exception
            Try
                CdensTextBox.Text = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.MyTB.Cmult
            Catch ex2 As Exception
                CdensTextBox.Text = 54
            End Try
        End Try
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    Private Sub TXT_Cdens_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CdensTextBox.KeyDown
        Try
            If e.KeyValue.ToString = ChrW(Keys.Enter) Then TXT_Cdens_Validated(sender, Nothing)
        Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' Validates the shaft disturbance factor the check box above reveals, using the same compare,
    ''' stage prompt and echo sequence. The stored field is spelled ShaftDistrurbanceFactor.
    ''' </summary>
    Private Sub TXT_ShaftDisturbC_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShaftDisturbCTextBox.LostFocus
        Dim ParentDSIndex As Integer
        Dim n As Integer
        Try
            ParentDSIndex = UnitConversions.SelectedLoadCase
            ParentDSIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, ParentDSIndex)
            n = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim ShaftDisturbFactor As Double = CDbl(sender.Text)

            ' The clamp band is only 8 to 9: 8.5 stays, 12 becomes 9 and 0 becomes 8.
            ShaftDisturbFactor = Math.Max(ShaftDisturbFactor, 8)
            ShaftDisturbFactor = Math.Min(ShaftDisturbFactor, 9)
            If ShaftDisturbFactor = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.ShaftDistrurbanceFactor Then Exit Sub
            Dim StartStageIndex As Integer = n
            Dim n2 As Integer = StartStageIndex
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ParentDSIndex)) Then
                StartStageIndex = 0
                n2 = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages.Count - 1
            End If
            Try
                For i = StartStageIndex To n2
                    CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(i).GeneralInfo.ShaftDistrurbanceFactor = ShaftDisturbFactor
                Next
            Catch ex As Exception

            End Try
            ShaftDisturbCTextBox.Text = ShaftDisturbFactor
        Catch ex As Exception
            Try
                ShaftDisturbCTextBox.Text = CountryLookup.Project3D.DesignSections(ParentDSIndex).Stages(n).GeneralInfo.ShaftDistrurbanceFactor
            Catch ex2 As Exception
                ShaftDisturbCTextBox.Text = 54
            End Try
        End Try
        SummaryTableBuilder.ExamineAllLinks(ParentDSIndex, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Same KeyDown routing as the other boxes, calling the disturbance validator with Nothing as
    ''' the event args.
    ''' </summary>
    Private Sub TXT_ShaftDisturbC_KeyPressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ShaftDisturbCTextBox.KeyDown
        Try
            If e.KeyValue.ToString = ChrW(Keys.Enter) Then TXT_ShaftDisturbC_Validated(sender, Nothing)
        Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' Stores the combo's selected position as the BearingCapEquation code of the chosen stages.
    ''' The order of BearingMethodBox items therefore defines the stored codes.
    ''' </summary>
    Private Sub CBX_BearingMethod_ChangedIndex(ByVal sender As Object, ByVal e As System.EventArgs) Handles BearingMethodBox.SelectedIndexChanged
        ' MyTabsAreUpdatingNow guards against selection changes raised while it is set. Returning
        ' keeps those changes from being written to the stages or prompting about them.
        If MyTabsAreUpdatingNow Then Exit Sub
        Try
            Dim index As Integer
            Dim n As Integer
            Dim DSIndex As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            Dim StartStageIndex As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            ' Reads the current stage's stored equation. If the selection already equals it,
            ' nothing is written, prompted or refreshed.
            n = CountryLookup.Project3D.DesignSections(DSIndex).Stages(StartStageIndex).GeneralInfo.BearingCapEquation
            index = BearingMethodBox.SelectedIndex
            If n = index Then Exit Sub

            Dim n2 As Integer = StartStageIndex
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(DSIndex)) Then
                StartStageIndex = 0
                n2 = CountryLookup.Project3D.DesignSections(DSIndex).Stages.Count - 1
            End If
            For i = StartStageIndex To n2
                CountryLookup.Project3D.DesignSections(DSIndex).Stages(i).GeneralInfo.BearingCapEquation = index
            Next
            ' Selecting index 22 offers extra settings. Yes writes formulation 22 plus fixed
            ' shaft-friction and adhesion codes over the same stage range as the equation. No
            ' keeps only the equation change.
            If index = 22 Then
                If MsgBox("Bearing Equation #22 Is best used with Frictional Resistance in Static Calculations.", MsgBoxStyle.YesNo, UnitConversions.AppTitle & " - Bearing Method") = MsgBoxResult.Yes Then
                    For i = StartStageIndex To n2
                        CountryLookup.Project3D.DesignSections(DSIndex).Stages(i).GeneralInfo.BearingCapacityFormulation = 22
                        CountryLookup.Project3D.DesignSections(DSIndex).Stages(i).GeneralInfo.Shaft_Friction_Method = 20
                        CountryLookup.Project3D.DesignSections(DSIndex).Stages(i).GeneralInfo.MyTB.Adhesion_Mode = 25
                    Next
                End If
            End If


            ' Sets the box text from the item at the selected index. Any exception in the handler
            ' is swallowed, and the refresh below is then skipped.
            Dim s As String = BearingMethodBox.Items(index)
            BearingMethodBox.Text = s
            SummaryTableBuilder.ExamineAllLinks(DSIndex, CountryLookup.Project3D.DesignSections)
            refreshViews()
            Invalidate()
        Catch ex As Exception
        End Try
    End Sub

End Class
