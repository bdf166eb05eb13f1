Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Works out the license run mode before anything depends on it. It reads the first line of a
    ''' run-mode file under the documents folder. When GetValsOverride is True, or when the file is
    ''' missing, it shows FRM_LicenseMethod and saves the user's choice. Whichever path sets
    ''' RunMode, a DeepFND mode ends by clearing NetworkAvailable.
    ''' </summary>
    Private Sub GetCheckLicMode(ByVal GetValsOverride As Boolean)
        'this sub checks to see if the license mode file has been created in user system
        'when GetValsOverride is true then I will always trigger the GUI to show the user the license interface
        Dim DFolder As String = FileUtilities.GetDeepEXDocumentsFolder() & "\DeepFND\System\" & UnitConversions.FileNameZ
        ' One file number from FreeFile is shared by the read and write paths below, so each
        ' FileOpen is paired with a FileClose before the number is used again.
        Dim F As Integer = FreeFile()
        ' Fast path: the stored mode is taken as-is, with no dialog, only when no override was
        ' asked for and the file already exists.
        If Not GetValsOverride And My.Computer.FileSystem.FileExists(DFolder) Then
            FileClose(F)
            FileOpen(F, DFolder, OpenMode.Input)
            ' Only the first line of the file is read, and anything after it is ignored; the
            ' String from LineInput is converted implicitly to RunMode's type.
            LicenseModule.LicenseSettings.RunMode = LineInput(F)
            FileClose(F)
        Else
            'DeepEX file does not exist so let's create it
            If My.Computer.FileSystem.FileExists(DFolder) Then
                FileClose(F)
                FileOpen(F, DFolder, OpenMode.Input)
                LicenseModule.LicenseSettings.RunMode = LineInput(F)
                FileClose(F)
            End If

            Dim frm As New FRM_LicenseMethod(LicenseModule.LicenseSettings.RunMode)
            ' If GetVals returns False the user cancelled, so RunMode and the file keep their
            ' previous state; with a missing file and a cancel, RunMode keeps its in-memory value
            ' and nothing is written.
            If frm.GetVals Then
                'the user chose an option so we can't assume anything and must explicitly set the run mode
                LicenseModule.LicenseSettings.RunMode = frm.VAL

                ' OpenMode.Output creates or truncates the file, so afterwards it holds just the
                ' chosen value on a single line; the folder in the path has to exist for this open
                ' to succeed.
                FileOpen(F, DFolder, OpenMode.Output)
                PrintLine(F, frm.VAL)
                FileClose(F)
            End If
        End If


        ' This check runs after both branches, so it applies whether RunMode came from the file,
        ' from the dialog or from memory.
        If LicenseModule.LicenseSettings.RunMode = DeepEX_Run_Mode.DeepFND Then
            NetworkCheck.NetworkAvailable = False
        End If
    End Sub

    Private Sub BTN_MeshOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeshOptionsButton.Click
        ' The mesh options dialog gets the design section at the selected load case index; its
        ' result isn't checked and no redraw is requested here.
        Dim newFRM As New FRM_meshoptions(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase))
        newFRM.ShowDialog()
    End Sub
    Private Sub BTN_ConeUplift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConeUpliftButton.Click
        ' Any exception from the lookups or the dialog is swallowed, so a bad selection silently
        ' leaves the views unchanged.
        Try
            Dim sectOBJ As Integer = UnitConversions.SelectedLoadCase
            ' The stage index comes from the selected section, while the dialog receives the
            ' parent section found by GetMyDSparent together with that parent's index.
            Dim li As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            sectOBJ = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, sectOBJ)
            Dim newFRM As New FRM_UpliftConeMethods(CountryLookup.Project3D.DesignSections(sectOBJ), li, sectOBJ)
            ' Views redraw only when the dialog reports that values were accepted.
            If newFRM.GetVals Then
                refreshViews()
            End If
        Catch ex As Exception


        End Try

    End Sub

    Private Sub TOG_ShowSlabStrips_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowSlabStripsToggle.Click
        ' The toggle's Pressed state drives DrawingSettings.ShowEnvelope, and the redraw below
        ' makes the flag take effect.
        LateralPileDrawing.DrawingSettings.ShowEnvelope = ShowSlabStripsToggle.Pressed

        refreshViews()
    End Sub

    ''' <summary>
    ''' Three toggles share this handler, and each one's Tag holds the number it stores.
    ''' </summary>
    Private Sub TOG_STRIPS_Mxx_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StripsMxxToggle.Click, StripsMxxAltToggle.Click, StripsMxxThirdToggle.Click

        ' sender is typed Object, so .pressed and .tag are late-bound. Pressing the toggle tagged
        ' 2 sets NoSelection to 2. Releasing any of the three sets it to -1, even if a different
        ' toggle set the current value.
        If sender.pressed Then
            LateralPileDrawing.DrawingSettings.NoSelection = sender.tag
        Else
            LateralPileDrawing.DrawingSettings.NoSelection = -1
        End If


        refreshViews()
    End Sub

    Private Sub TOG_FOOT_VIEW_TOP_REBARS_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FootViewTopRebarsToggle.Click
        ' The top-rebar toggle writes ShowMainRebar on the shared FootingModule.Footing object
        ' before the redraw.
        FootingModule.Footing.ShowMainRebar = FootViewTopRebarsToggle.Pressed


        refreshViews()
    End Sub

    ''' <summary>
    ''' Unlike the neighbouring toggles, this one is wired to PressedChanged rather than Click.
    ''' </summary>
    Private Sub TOG_FOOT_VIEW_BOT_REBARS_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomRebarsToggle.PressedChanged
        FootingModule.Footing.ShowSecondaryRebar = BottomRebarsToggle.Pressed


        refreshViews()
    End Sub

    Private Sub TOG_ShowReinforcementNames_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowReinforcementNamesToggle.Click
        ' The reinforcement-names toggle writes ShowBotRebarNames on the shared footing.
        FootingModule.Footing.ShowBotRebarNames = ShowReinforcementNamesToggle.Pressed


        refreshViews()
    End Sub

    Private Sub TOG_DRAW_SHOW_LOADS_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawShowLoadsToggle.Click
        ' The show-loads toggle writes SummaryTableBuilder.AutoLinkEnabled, not a drawing setting.
        SummaryTableBuilder.AutoLinkEnabled = DrawShowLoadsToggle.Pressed


        refreshViews()
    End Sub

    Private Sub BTN_CAP_OptimizeReinforcement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptimizeReinforcementButton.Click
        Dim FootOrder As Integer = 0

        ' Optimization runs only when the selected section is calculated, is in DeepFND analysis
        ' mode and has at least one footing; otherwise the click does nothing.
        If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).IsCalculated Then
            If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).DeepFNDanalysisMode Then
                ' Count is used as a Boolean here: zero is False and any nonzero count is True.
                If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Footings.Count Then
                    ' FootOrder is passed as 0, along with the whole section list, the selected
                    ' index and the project.
                    FootingModule.FootingOptimizeReinforcement(CountryLookup.Project3D.DesignSections, FootOrder, UnitConversions.SelectedLoadCase, CountryLookup.Project3D)

                    refreshViews()
                End If
            End If
        End If


    End Sub

    Private Sub TOG_SHOW_PUNCHING_SURFACES_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPunchingSurfacesToggle.Click
        ' The punching-surfaces toggle writes FootingModule.Footing.ShowDimensions.
        FootingModule.Footing.ShowDimensions = ShowPunchingSurfacesToggle.Pressed


        refreshViews()
    End Sub

    Private Sub TOG_PunchingShowTensionOnly_CLICK(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PunchingTensionOnlyToggle.Click
        ' The tension-only toggle writes FootingModule.Footing.AutoScaleLoads.
        FootingModule.Footing.AutoScaleLoads = PunchingTensionOnlyToggle.Pressed


        refreshViews()
    End Sub

    ''' <summary>
    ''' This pattern is shared by the next four handlers. They resolve the parent section S and the
    ''' selected section's CurrentStage li. Then they compare the toggle with stage li of S and, on
    ''' a difference, write that stage or every stage of S when ApplyToAllStages returns True.
    ''' </summary>
    Private Sub TOG_useTexasConeFriction_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TexasConeFrictionToggle.Click

        ' Any failure, including a stage index out of range for the parent, is swallowed without a
        ' message.
        Try
            Dim S As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            Dim li As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            ' The current value is read from the parent's stage li, so the selected section's
            ' stage index must also be valid within the parent's Stages.
            Dim thisValue As Boolean = CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.UseTexasDOTcone
            Dim myV As Boolean = TexasConeFrictionToggle.Pressed


            ' When the value is unchanged no stage is written, but ExamineAllLinks and the redraw
            ' still run.
            If myV <> thisValue Then

                Dim sI As Integer = li
                Dim sf As Integer = li
                ' Example: with 4 stages and li=2, the range is 2..2, or 0..3 when
                ' ApplyToAllStages returns True.
                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(S)) Then
                    sI = 0
                    sf = CountryLookup.Project3D.DesignSections(S).Stages.Count - 1
                End If
                ' li is reused as the loop variable, so after the loop it no longer holds the
                ' current stage.
                For li = sI To sf
                    CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.UseTexasDOTcone = myV
                Next
            End If

            'so now we need to reset the calculated design section 
            SummaryTableBuilder.ExamineAllLinks(S, CountryLookup.Project3D.DesignSections)
            ' The redraw comes after ExamineAllLinks so the views show the section as it stands
            ' after that call.
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This uses the same stage-range pattern as the cone friction toggle, but stores an Integer
    ''' TXdotMethod. Its value comes from whichever of the three toggles was clicked.
    ''' </summary>
    Private Sub TOG_TEXAS_CONE_TXDOT_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TexasConeTxdotToggle.Click, TexasConeTxdotAltToggle.Click, TexasConeTxdotThirdToggle.Click

        Try
            Dim S As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            Dim li As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim thisValue As Integer = CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.TXdotMethod
            Dim myV As Integer = CInt(CallByName(sender, "", CallType.Get))


            ' Comparing the Integer values means that re-clicking the toggle for the method
            ' already stored writes nothing.
            If myV <> thisValue Then

                Dim sI As Integer = li
                Dim sf As Integer = li
                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(S)) Then
                    sI = 0
                    sf = CountryLookup.Project3D.DesignSections(S).Stages.Count - 1
                End If
                For li = sI To sf
                    CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.TXdotMethod = myV
                Next
            End If

            'so now we need to reset the calculated design section 
            SummaryTableBuilder.ExamineAllLinks(S, CountryLookup.Project3D.DesignSections)
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This follows the same pattern, applied to GeneralInfo.ForceHardShale from
    ''' ForceHardShaleToggle.
    ''' </summary>
    Private Sub TOG_SalmanForceHardShale_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForceHardShaleToggle.Click

        Try
            Dim S As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            Dim li As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim thisValue As Boolean = CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.ForceHardShale
            Dim myV As Boolean = ForceHardShaleToggle.Pressed


            If myV <> thisValue Then

                Dim sI As Integer = li
                Dim sf As Integer = li
                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(S)) Then
                    sI = 0
                    sf = CountryLookup.Project3D.DesignSections(S).Stages.Count - 1
                End If
                For li = sI To sf
                    CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.ForceHardShale = myV
                Next
            End If

            'so now we need to reset the calculated design section 
            SummaryTableBuilder.ExamineAllLinks(S, CountryLookup.Project3D.DesignSections)
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This follows the same pattern, applied to GeneralInfo.SalmanUseRockQU from RockQuToggle.
    ''' </summary>
    Private Sub TOG_SalmanUseRockQU_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RockQuToggle.Click


        Try
            Dim S As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            Dim li As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim thisValue As Boolean = CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.SalmanUseRockQU
            Dim myV As Boolean = RockQuToggle.Pressed


            If myV <> thisValue Then

                Dim sI As Integer = li
                Dim sf As Integer = li
                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(S)) Then
                    sI = 0
                    sf = CountryLookup.Project3D.DesignSections(S).Stages.Count - 1
                End If
                For li = sI To sf
                    CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.SalmanUseRockQU = myV
                Next
            End If

            'so now we need to reset the calculated design section 
            SummaryTableBuilder.ExamineAllLinks(S, CountryLookup.Project3D.DesignSections)
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' This follows the same pattern, applied to GeneralInfo.SalmanDontLimitTCPto2INCH from
    ''' NoTcpLimitToggle.
    ''' </summary>
    Private Sub TOG_Salman24_NoTCPlimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoTcpLimitToggle.Click

        Try
            Dim S As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
            Dim li As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim thisValue As Boolean = CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.SalmanDontLimitTCPto2INCH
            Dim myV As Boolean = NoTcpLimitToggle.Pressed


            If myV <> thisValue Then

                Dim sI As Integer = li
                Dim sf As Integer = li
                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(S)) Then
                    sI = 0
                    sf = CountryLookup.Project3D.DesignSections(S).Stages.Count - 1
                End If
                For li = sI To sf
                    CountryLookup.Project3D.DesignSections(S).Stages(li).GeneralInfo.SalmanDontLimitTCPto2INCH = myV
                Next
            End If

            'so now we need to reset the calculated design section 
            SummaryTableBuilder.ExamineAllLinks(S, CountryLookup.Project3D.DesignSections)
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub TOG_WAVE_ISFLOODING_CLICK(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WaveFloodingToggle.Click
        Dim lS As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim lI As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        ' Choosing stages is left to ApplyWaveFloodingConditions, which gets the parent index, the
        ' pressed state and the current stage; no ExamineAllLinks call is made here before the
        ' redraw.
        CalculationModule.DefaultHandler.ApplyWaveFloodingConditions(CountryLookup.Project3D.DesignSections, lS, WaveFloodingToggle.Pressed, lI, False)

        refreshViews()
    End Sub

    Private Sub TOG_FLOW_ISFLOODING_CLICK(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlowFloodingToggle.Click
        Dim lS As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim lI As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        ' Flow flooding mirrors the wave handler through ApplyFlowFloodingConditions, with the
        ' same arguments in the same order.
        CalculationModule.DefaultHandler.ApplyFlowFloodingConditions(CountryLookup.Project3D.DesignSections, lS, FlowFloodingToggle.Pressed, lI, False)


        refreshViews()
    End Sub

    Private Sub BTN_WaveOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WaveOptionsButton.Click
        Dim lS As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim li As Integer = 0

        ' li is fixed at 0 and passed together with the parent section's own CurrentStage, not the
        ' selected section's.
        Dim newFRM As New FRM_WaveOptions(lS, li, CountryLookup.Project3D.DesignSections(lS).CurrentStage)
        ' Links are re-examined on the parent and views redrawn only when the dialog returns
        ' accepted values.
        If newFRM.GetVals Then
            SummaryTableBuilder.ExamineAllLinks(lS, CountryLookup.Project3D.DesignSections)
            refreshViews()
        End If

    End Sub

    Private Sub BTN_FloodAnalysisSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FloodAnalysisSettingsButton.Click
        Dim lS As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim li As Integer = 0

        ' This works like the wave options dialog, except that the dialog receives the parent
        ' section object rather than its index.
        Dim newFRM As New FRM_FloodAnalysisSettings(CountryLookup.Project3D.DesignSections(lS), li, CountryLookup.Project3D.DesignSections(lS).CurrentStage)
        If newFRM.GetVals Then
            SummaryTableBuilder.ExamineAllLinks(lS, CountryLookup.Project3D.DesignSections)
            refreshViews()
        End If

    End Sub

    Private Sub TOG_Timber_WetFactor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimberCmiToggle.Click
        Dim lS As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)

        ' The toggle state is written to stage indices 0 through the value GetNumberOfStages
        ' returns. No link check or redraw follows, so the change shows up only at the next
        ' refresh.
        For li = 0 To CountryLookup.Project3D.DesignSections(lS).GetNumberOfStages
            CountryLookup.Project3D.DesignSections(lS).Stages(li).GeneralInfo.TimberPilesUseCMI = TimberCmiToggle.Pressed
        Next

    End Sub

    Private Sub BTN_LEM_EQ_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LemEqToggle.Click
        Dim lS As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        ' The stage comes from the selected section, while the dialog and the GUI update use the
        ' parent index lS.
        Dim li As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

        Dim frm As New FRM_SeismicNew(li, True, True, lS)
        ' On accept, the GUI is updated from the parent's stage li with errors ignored. Links are
        ' then re-examined for the selected load case index, not the parent index the other
        ' handlers use.
        If frm.GetValues Then
            Try
                UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(lS), CountryLookup.Project3D.DesignSections(lS).Stages(li))
            Catch ex As Exception

            End Try

            SummaryTableBuilder.ExamineAllLinks(UnitConversions.SelectedLoadCase, CountryLookup.Project3D.DesignSections)
        End If

    End Sub
    Private Sub RBTN_Results_q_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultsQButton.Click

        Dim g As Integer = UnitConversions.SelectedLoadCase
        ' sender.pressed is late-bound, and the If/ElseIf below amounts to MemberFlags(18) = c.
        Dim c As Boolean = sender.pressed
        Dim i As Integer
        i = 18
        If c = True Then

            UnitConversions.MemberFlags(i) = True
        ElseIf c = False Then

            UnitConversions.MemberFlags(i) = False
        End If

        ' A failing redraw is swallowed, so the flag change stays in place even if drawing throws.
        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub RBTN_Results_EQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultsEqButton.Click

        Dim g As Integer = UnitConversions.SelectedLoadCase
        ' This is the same as the q result button, using MemberFlags slot 69.
        Dim c As Boolean = sender.pressed
        Dim i As Integer
        i = 69
        If c = True Then

            UnitConversions.MemberFlags(i) = True
        ElseIf c = False Then

            UnitConversions.MemberFlags(i) = False
        End If

        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub RBTN_Results_Uwall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultsUwallButton.Click

        Dim g As Integer = UnitConversions.SelectedLoadCase
        ' This is the same as the q result button, using MemberFlags slot 17.
        Dim c As Boolean = sender.pressed
        Dim i As Integer
        i = 17
        If c = True Then

            UnitConversions.MemberFlags(i) = True
        ElseIf c = False Then

            UnitConversions.MemberFlags(i) = False
        End If

        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnToolSurcharge2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurchargeToggle.Click
        ' The surcharge toggle is forwarded to DeepCommandManager under a command name with its
        ' pressed state, instead of being handled here.
        DeepCommandManager.PushButton("TOG_LOADS_SURCHARGE_DEEPEX", SurchargeToggle.Pressed)
    End Sub

    Private Sub TOG_TORQUE_KT_USEMAXCAP_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TorqueKtMaxCapToggle.Click

        Dim lS As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        ' Capacity mode is 0 when the toggle is pressed and 1 when it is released.
        Dim li As Integer = 1
        If TorqueKtMaxCapToggle.Pressed Then
            li = 0
        End If
        ' The mode is written to stage indices 1 through Count-1 of the parent section.
        For ii = 1 To CountryLookup.Project3D.DesignSections(lS).Stages.Count - 1
            CountryLookup.Project3D.DesignSections(lS).Stages(ii).GeneralInfo.TorqueMethodKt_CapacityMode = li
        Next

        ' The parent section is reset through ResetCalculatedDesignSection before the redraw,
        ' rather than through ExamineAllLinks.
        SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.Project3D.DesignSections(lS), False)
        refreshViews()
    End Sub

    Private Sub TOG_PILERES_LOCAL_REACT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PileResLocalReactToggle.Click
        ' The local-reaction toggle writes DrawingSettings.UseMetricUnits.
        LateralPileDrawing.DrawingSettings.UseMetricUnits = PileResLocalReactToggle.Pressed


        refreshViews()
    End Sub

    Public Sub Stability502Critical()
        ' This calls the base Form's Dispose, which releases the form and its controls; the form
        ' is not usable after this call.
        MyBase.Dispose()
    End Sub

    Public Sub SPLT_DCP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcpSplitButton.ButtonClick
        'this launches the FRM_DCP form which is used to calculate or add/del DCPs


        Dim frm As New FRM_DCP(UnitConversions.SelectedLoadCase, 0)
        ' On accept, ResetALLDesignSections receives CountryLookup.DesignSections(), which reaches
        ' the sections through CountryLookup directly rather than through Project3D as the rest of
        ' this handler does.
        If frm.GetValues Then
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections())
        End If

        ' The DCP combo is rebuilt from Project3D.DCP_Records and views are redrawn whether or not
        ' the dialog was accepted.
        Update_DCPListElegant(DcpComboBox, CountryLookup.Project3D.DCP_Records)


        refreshViews()
    End Sub
    Private Sub CBX_DCP_UserChangeIndex(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcpCombo.SelectedIndexChanged
        'this code causes an infinite loop if triggered
        If Not MyTabsAreUpdatingNow Then
            Try
                Dim v As Integer

                Dim ls As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
                Dim tI As Integer = CountryLookup.Project3D.DesignSections(ls).DCP_Index
                ' Combo positions sit one ahead of DCP_Index: item 0 maps to -1 and item 3 maps to
                ' 2.
                v = DcpCombo.SelectedIndex - 1
                If tI <> v Then
                    CountryLookup.Project3D.DesignSections(ls).DCP_Index = v

                    ' The text is set from the item at the same combo position, v + 1.
                    Dim mystr As String = CStr(DcpCombo.Items.Item(v + 1))
                    DcpCombo.Text = mystr

                    ' Links are examined on the parent section before the views redraw and the
                    ' form is invalidated.
                    SummaryTableBuilder.ExamineAllLinks(ls, CountryLookup.Project3D.DesignSections)

                    refreshViews()
                    Me.Invalidate()


                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Two toggles share this handler, and the clicked one's Tag gives the new DCP_Method.
    ''' </summary>
    Private Sub TOG_DCP_IGNORE_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcpIgnoreToggle.Click, DcpIgnoreSecondToggle.Click


        Dim ls As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
        Dim li As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
        Try
            'beFORE WE CHANGE WE NEED TO FIGURE OUT WETHER IT CHANGED OR NOT


            Dim v As Integer = CInt(sender.tag)
            ' Nothing happens if the parent's current stage already uses that method.
            If CountryLookup.Project3D.DesignSections(ls).Stages(li).GeneralInfo.DCP_Method <> v Then
                'this adds a level of complexity and will check wether we needed to condier all stages
                Dim si As Integer = li 'start index
                Dim fi As Integer = si 'final index
                ' At stage 0 only stage 0 is written; ApplyToAllStages is asked only for later
                ' stages.
                If li > 0 Then
                    'first stage can't do this since it has its own section

                    If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ls)) Then

                        si = 0 'start index
                        fi = CountryLookup.Project3D.DesignSections(ls).Stages.Count - 1 'final index
                    End If
                End If

                For li = si To fi 'since changing the DCP_method affects settlment which affects tip/torque we must update all stages
                    CountryLookup.Project3D.DesignSections(ls).Stages(li).GeneralInfo.DCP_Method = v
                    ' Each stage in the range is written on both the parent and the selected
                    ' section, so the selected section needs at least as many stages, or the Catch
                    ' below ends the update partway.
                    CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(li).GeneralInfo.DCP_Method = v
                Next

                ' UpdateDCPopts receives the new method before links are re-examined and views
                ' redrawn.
                UpdateDCPopts(v)


                SummaryTableBuilder.ExamineAllLinks(ls, CountryLookup.Project3D.DesignSections)

                refreshViews()
                Me.Invalidate()

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BTN_IMPORT_LOADS_SAP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportLoadsSapButton.Click
        ' The SAP load import passes the literal 1, while the other import buttons pass values
        ' read from BinaryResources.GetInt.
        LaunchExternalLoadImports(1)
    End Sub

    Private Sub BTN_ImportSAP2000_TAB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportSap2000TabButton.Click
        ' The SAP2000 table import passes BinaryResources.GetInt(3) to the same launcher.
        LaunchExternalLoadImports(BinaryResources.GetInt(3))
    End Sub

    Private Sub BTN_IMPORT_LOADS_ETABS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportLoadsEtabsButton.Click
        ' The ETABS load import passes BinaryResources.GetInt(2).
        LaunchExternalLoadImports(BinaryResources.GetInt(2))
    End Sub

    Private Sub BTN_ImportETABS_TAB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportEtabsTabButton.Click
        ' The ETABS table import passes BinaryResources.GetInt(15).
        LaunchExternalLoadImports(BinaryResources.GetInt(15))
    End Sub

    Private Sub BTN_IMPORT_LOADS_ROBOT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportLoadsRobotButton.Click
        ' The Robot load import passes BinaryResources.GetInt(16).
        LaunchExternalLoadImports(BinaryResources.GetInt(16))
    End Sub

End Class
