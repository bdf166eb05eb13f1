Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

#Region "Helix Pile - Toolbar/Ribbon Creation"

#End Region

#Region "Edit section properites in table"

    ''' <summary>
    ''' Enter-key shortcut for the Rm box. When b.KeyValue.ToString equals vbCr, it calls
    ''' TXT_Rm_Validated directly. c is never assigned, so Nothing goes in as the event arguments,
    ''' and any exception from that call is swallowed here.
    ''' </summary>
    Private Sub TXT_Rm_KeyPressed(ByVal a As Object, ByVal b As KeyEventArgs) Handles RmTextBox.KeyDown
        Dim c As EventArgs
        Try
            If b.KeyValue.ToString = vbCr Then
                TXT_Rm_Validated(a, c)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the Ymax box loses focus, and from TXT_Ymax_KeyPressed. It reads the new value
    ''' from the sender, writes it to Settlement_Ymax on the stages of the section GetMyDSparent
    ''' returns, then relinks and redraws. An unchanged value returns before any relink or redraw.
    ''' </summary>
    Private Sub TXT_Ymax_Validated(ByVal a As Object, ByVal b As EventArgs) Handles YmaxTextBox.LostFocus

        Dim x, i01, i02, i03 As Integer
        Dim ccurvetype As Integer
        Dim Ymax As Double
        Try
            ' Two steps: start from the selected load case, then replace it with the index
            ' GetMyDSparent returns for it. All writes below go to that returned section.
            x = UnitConversions.SelectedLoadCase
            x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, x)
            ' The stage index comes from the selected load case's own CurrentStage, not from
            ' section x, yet it indexes x's Stages. If x has fewer stages, this throws and the
            ' outer Catch restores the box.
            ccurvetype = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            ' Late-bound read: the sender is typed Object, so Value is resolved at run time. A
            ' sender without a numeric Value throws into the outer Catch, which puts the stored
            ' value back in the box.
            Ymax = a.Value
            ' Exit Sub here also skips ExamineAllLinks and refreshViews at the end, so re-entering
            ' the stored value causes no relink or redraw.
            If Ymax = CountryLookup.Project3D.DesignSections(x).Stages(ccurvetype).GeneralInfo.Settlement_Ymax Then Exit Sub

            i01 = 0
            ' Unlike the Aeff handler, Ymax ignores ApplyToAllStages and spans stages 0 to Count -
            ' 1 every time; with 3 stages that is stages 0, 1 and 2.
            i02 = CountryLookup.Project3D.DesignSections(x).Stages.Count - 1
            ' A failure inside the loop is swallowed. Stages before the failing one stay updated,
            ' and the box below still shows the new Ymax.
            Try

                For i03 = i01 To i02
                    CountryLookup.Project3D.DesignSections(x).Stages(i03).GeneralInfo.Settlement_Ymax = Ymax
                Next
            Catch ex As Exception
            End Try
            ' Echoes the accepted value back into the box, converted implicitly from Double to
            ' text.
            Me.YmaxTextBox.Text = Ymax
        Catch ex As Exception

            ' Fallback: show the stored Ymax of the current stage. If even that lookup throws,
            ' show an integer from BinaryResources instead.
            Try
                Me.YmaxTextBox.Text = CountryLookup.Project3D.DesignSections(x).Stages(ccurvetype).GeneralInfo.Settlement_Ymax
            Catch
                Me.YmaxTextBox.Text = BinaryResources.GetInt(3)
            End Try
        End Try

        ' Reached on every path that does not Exit Sub, including after a caught failure. x then
        ' holds whatever it was last set to, which is 0 if the first assignment never completed.
        SummaryTableBuilder.ExamineAllLinks(x, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Same Enter-key shortcut as the Rm box, routed to TXT_Ymax_Validated with Nothing as event
    ''' arguments, which that handler never reads.
    ''' </summary>
    Private Sub TXT_Ymax_KeyPressed(ByVal a As Object, ByVal b As KeyEventArgs) Handles YmaxTextBox.KeyDown
        Dim c As EventArgs
        Try
            If b.KeyValue.ToString = vbCr Then
                TXT_Ymax_Validated(a, c)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as TXT_Ymax_Validated, but for Settlement_Aeffect, with two differences. The entry
    ''' is clamped from below, and only the current stage is written unless ApplyToAllStages returns
    ''' True.
    ''' </summary>
    Private Sub TXT_Aeff_Validated(ByVal a As Object, ByVal b As EventArgs) Handles AeffTextBox.LostFocus

        Dim x, i01, i02, i03 As Integer
        Dim ccurvetype As Integer
        Dim Settlement_Aeffect As Double
        Try
            x = UnitConversions.SelectedLoadCase
            x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, x)
            ccurvetype = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Settlement_Aeffect = a.Value
            ' Math.Max raises the entry to at least the value BinaryResources.GetDouble(9)
            ' supplies. An entry at or above it passes unchanged; one below it is replaced, and
            ' the box then shows the raised value.
            Settlement_Aeffect = Math.Max(Settlement_Aeffect, BinaryResources.GetDouble(9))
            ' The comparison happens after clamping. If the clamped value is already stored, any
            ' entry below the bound counts as unchanged and exits without a refresh.
            If Settlement_Aeffect = CountryLookup.Project3D.DesignSections(x).Stages(ccurvetype).GeneralInfo.Settlement_Aeffect Then Exit Sub


            ' Stage range defaults to just the current stage (i01 = i02); ApplyToAllStages widens
            ' it to every stage. With current stage 2 of 4, the loop writes stage 2 only, or
            ' stages 0 to 3 when the check returns True.
            i01 = ccurvetype
            i02 = i01
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(x)) Then
                i01 = 0
                i02 = CountryLookup.Project3D.DesignSections(x).Stages.Count - 1
            End If

            Try

                For i03 = i01 To i02
                    CountryLookup.Project3D.DesignSections(x).Stages(i03).GeneralInfo.Settlement_Aeffect = Settlement_Aeffect
                Next
            Catch ex As Exception
            End Try
            Me.AeffTextBox.Text = Settlement_Aeffect
        Catch ex As Exception

            Try
                Me.AeffTextBox.Text = CountryLookup.Project3D.DesignSections(x).Stages(ccurvetype).GeneralInfo.Settlement_Aeffect
            Catch
                ' Last-resort text from BinaryResources, used when the stored value itself cannot
                ' be read.
                Me.AeffTextBox.Text = BinaryResources.GetInt(45)
            End Try
        End Try

        SummaryTableBuilder.ExamineAllLinks(x, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Enter-key shortcut for the Aeff box, passing Nothing as event arguments to
    ''' TXT_Aeff_Validated and swallowing any exception it raises.
    ''' </summary>
    Private Sub TXT_Settlement_Aeff_KeyPressed(ByVal a As Object, ByVal b As KeyEventArgs) Handles AeffTextBox.KeyDown
        Dim c As EventArgs
        Try
            If b.KeyValue.ToString = vbCr Then
                TXT_Aeff_Validated(a, c)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Edit Design Section's axial load properites in table"

    ''' <summary>
    ''' Stores the toggle's Pressed state in the MemberFlags slot whose index
    ''' BinaryResources.GetInt(72) supplies, then calls refreshViews. No design section is changed.
    ''' </summary>
    Private Sub TOG_AxialLoad_Click(ByVal a As Object, ByVal b As EventArgs) Handles AxialLoadToggle.Click
        UnitConversions.MemberFlags(BinaryResources.GetInt(72)) = Me.AxialLoadToggle.Pressed
        refreshViews()
    End Sub

#End Region

#Region "Edit section view Properties"

    ''' <summary>
    ''' Shared by five toggles. Each sender's late-bound Index becomes the section's
    ''' CustomSoilLineTablePosition, so the toggle that was clicked decides the stored position.
    ''' </summary>
    Private Sub TOG_CF_TAB_0_PressedChanged(ByVal a As Object, ByVal b As EventArgs) Handles CfTab0ToggleOne.Click, CfTab0ToggleTwo.Click, CfTab0ToggleThree.Click, CfTab0ToggleFour.Click, CfTabToggleFive.Click
        Dim x As Integer
        x = UnitConversions.SelectedLoadCase
        x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, x)
        Try
            ' A sender without an Index member, or an out-of-range x, throws here and is
            ' swallowed; the refresh below still runs.
            CountryLookup.Project3D.DesignSections(x).CustomSoilLineTablePosition = a.Index
        Catch ex As Exception

        End Try
        refreshViews()
        Me.Invalidate()
    End Sub

    ' The knowledge base: the maker's site the program's other links name
    Private Const helixinternetwiki As String = "https://www.foundationsoft.example/"

    ''' <summary>
    ''' Hands the helixinternetwiki constant to Process.Start, which lets the shell open it with its
    ''' default handler.
    ''' </summary>
    Private Sub BTN_KnowledgeBase_Click(ByVal a As Object, ByVal b As EventArgs) Handles KnowledgeBaseButton.Click
        Process.Start(helixinternetwiki)
    End Sub

    ''' <summary>
    ''' Runs a one-stage lateral analysis on the selected load case's own section rather than its
    ''' GetMyDSparent section. It uses that section's current stage and the analysis type stored in
    ''' its LateralAssume settings.
    ''' </summary>
    Private Sub BTN_Calc_Lateral_Click(ByVal a As Object, ByVal b As EventArgs) Handles CalcLateralButton.Click


        Dim cct As Integer
        cct = UnitConversions.SelectedLoadCase
        Dim curvetype As Integer = CountryLookup.Project3D.DesignSections(cct).CurrentStage


        Dim BATCH As New PileAnalysisModule4.PileAnalyzer

        ' The default log is started before the analysis and closed after it, so the
        ' PerformLateralAnalysisOneStageBasic call runs between StartFile and CloseFile.
        FileUtilities.DefaultLog.StartFile()
        ' Besides the stage, analysis type and section, this passes the same
        ' BinaryResources.GetDouble(9) value that TXT_Aeff_Validated uses as its lower bound. It
        ' also passes the literals -1 and False, the whole project, and True.
        BATCH.PerformLateralAnalysisOneStageBasic(curvetype, _
                                                    CountryLookup.Project3D.DesignSections(cct).Stages(curvetype).GeneralInfo.LateralAssume.AnalysisType, _
                                                    CountryLookup.Project3D.DesignSections(cct), _
                                                    BinaryResources.GetDouble(9), _
                                                    -1, _
                                                    False, _
                                                    CountryLookup.Project3D, _
                                                    True)
        FileUtilities.DefaultLog.CloseFile()


    End Sub

    ''' <summary>
    ''' Opens FRM_LateralPileAnalysis for the selected load case and its current stage.
    ''' UpdateNewGUIdesignSection is called with that section and stage only when GetValues returns
    ''' True.
    ''' </summary>
    Private Sub BTN_LATERAL_ASSUME_Click(ByVal a As Object, ByVal b As EventArgs) Handles LateralAssumeButton.Click

        Dim curvetype As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

        Dim mydialog As New FRM_LateralPileAnalysis(UnitConversions.SelectedLoadCase, curvetype)

        If mydialog.GetValues Then
            UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase), CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(curvetype))
        End If

    End Sub

    Private Sub CBX_LAT_FIXITY_SelectedIndexChanged(ByVal a As Object, ByVal b As EventArgs) Handles FixityComboBox.SelectedIndexChanged

        ' While MyTabsAreUpdatingNow is set, index changes are ignored. Selections raised during
        ' that period write nothing into the model.
        If Not MyTabsAreUpdatingNow Then
            Try
                Dim cc4, x, i01, i02, i03, value_selected As Integer
                Dim myvaluetext As String
                Dim myvalue As Boolean
                x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
                cc4 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

                ' The stored value is read from section x, at the stage index taken from the
                ' selected load case.
                Dim currentvalue As Boolean = CountryLookup.Project3D.DesignSections(x).Stages(cc4).GeneralInfo.LateralAssume.HeadIsFixedForRotation

                value_selected = Me.FixityComboBox.SelectedIndex
                ' Index 1 maps to True; index 0, no selection (-1) or any other index leaves
                ' myvalue False.
                If value_selected = 1 Then myvalue = True
                If Not currentvalue = myvalue Then

                    i01 = cc4
                    i02 = i01
                    ' Same stage-range rule as the Aeff handler: current stage only, or every
                    ' stage when ApplyToAllStages returns True.
                    If ApplyToAllStages(CountryLookup.Project3D.DesignSections(x)) Then
                        i01 = 0
                        i02 = CountryLookup.Project3D.DesignSections(x).Stages.Count - 1
                    End If

                    For i03 = i01 To i02
                        CountryLookup.Project3D.DesignSections(x).Stages(i03).GeneralInfo.LateralAssume.HeadIsFixedForRotation = myvalue
                    Next
                    ' Writes the chosen entry's text back as the combo's Text. With no selection,
                    ' Items(-1) throws after the stages are already written, and the catch then
                    ' skips the relink and redraw.
                    myvaluetext = Me.FixityComboBox.Items(value_selected)
                    ' The cycles box is shown only when the new value is True and hidden when it
                    ' is False.
                    Me.LateralNoCyclesTextBox.Visible = myvalue
                    Me.FixityComboBox.Text = myvaluetext


                    SummaryTableBuilder.ExamineAllLinks(x, CountryLookup.Project3D.DesignSections)
                    refreshViews()
                    Me.Invalidate()

                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Same pattern as the fixity handler, but the stored value is an Integer direction derived
    ''' from the list position.
    ''' </summary>
    Private Sub CBX_MomentXX_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MomentXXComboBox.SelectedIndexChanged

        If Not MyTabsAreUpdatingNow Then
            Try
                Dim cc4, x, i01, i02, i03, value_selected, myvalue As Integer
                Dim myvaluetext As String
                x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
                cc4 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

                Dim currentvalue As Integer = CountryLookup.Project3D.DesignSections(x).Stages(cc4).GeneralInfo.LateralAssume.MomentDirectionXX

                ' Offset by one from the list position: position 0 stores -1, position 1 stores 0
                ' and position 2 stores 1. No selection (-1) would store -2.
                myvalue = Me.MomentXXComboBox.SelectedIndex - 1

                If Not currentvalue = myvalue Then

                    i01 = cc4
                    i02 = i01
                    If ApplyToAllStages(CountryLookup.Project3D.DesignSections(x)) Then
                        i01 = 0
                        i02 = CountryLookup.Project3D.DesignSections(x).Stages.Count - 1
                    End If

                    For i03 = i01 To i02
                        CountryLookup.Project3D.DesignSections(x).Stages(i03).GeneralInfo.LateralAssume.MomentDirectionXX = myvalue
                    Next
                    value_selected = Me.MomentXXComboBox.SelectedIndex
                    myvaluetext = Me.MomentXXComboBox.Items(value_selected)
                    Me.MomentXXComboBox.Text = myvaluetext


                    SummaryTableBuilder.ExamineAllLinks(x, CountryLookup.Project3D.DesignSections)
                    refreshViews()
                    Me.Invalidate()

                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Mirror of the XX handler for MomentDirectionYY, with the same minus-one offset from list
    ''' position.
    ''' </summary>
    Private Sub CBX_MomentYY_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MomentYYComboBox.SelectedIndexChanged

        If Not MyTabsAreUpdatingNow Then
            Try
                Dim cc4, x, i01, i02, i03, value_selected, myvalue As Integer
                Dim myvaluetext As String
                x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
                cc4 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

                Dim currentvalue As Integer = CountryLookup.Project3D.DesignSections(x).Stages(cc4).GeneralInfo.LateralAssume.MomentDirectionYY

                myvalue = Me.MomentYYComboBox.SelectedIndex - 1

                If Not currentvalue = myvalue Then

                    i01 = cc4
                    i02 = i01
                    If ApplyToAllStages(CountryLookup.Project3D.DesignSections(x)) Then
                        i01 = 0
                        i02 = CountryLookup.Project3D.DesignSections(x).Stages.Count - 1
                    End If

                    For i03 = i01 To i02
                        CountryLookup.Project3D.DesignSections(x).Stages(i03).GeneralInfo.LateralAssume.MomentDirectionYY = myvalue
                    Next
                    value_selected = Me.MomentYYComboBox.SelectedIndex
                    myvaluetext = Me.MomentYYComboBox.Items(value_selected)
                    Me.MomentYYComboBox.Text = myvaluetext


                    SummaryTableBuilder.ExamineAllLinks(x, CountryLookup.Project3D.DesignSections)
                    refreshViews()
                    Me.Invalidate()

                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub CBX_LAT_LOADTYPE_SelectedIndexChanged(ByVal a As Object, ByVal b As EventArgs) Handles LateralLoadTypeComboBox.SelectedIndexChanged

        If Not MyTabsAreUpdatingNow Then
            Try
                Dim cc4, x, i01, i02, i03, value_selected As Integer
                Dim myvaluetext As String
                Dim myvalue As Boolean
                x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
                cc4 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

                Dim currentvalue As Boolean = CountryLookup.Project3D.DesignSections(x).Stages(cc4).GeneralInfo.LateralAssume.IsCyclicLoading

                value_selected = Me.LateralLoadTypeComboBox.SelectedIndex
                ' Index 1 of the load-type list sets IsCyclicLoading True; every other index,
                ' including no selection, sets it False.
                If value_selected = 1 Then myvalue = True
                If Not currentvalue = myvalue Then

                    i01 = cc4
                    i02 = i01
                    If ApplyToAllStages(CountryLookup.Project3D.DesignSections(x)) Then
                        i01 = 0
                        i02 = CountryLookup.Project3D.DesignSections(x).Stages.Count - 1
                    End If

                    For i03 = i01 To i02
                        CountryLookup.Project3D.DesignSections(x).Stages(i03).GeneralInfo.LateralAssume.IsCyclicLoading = myvalue
                    Next
                    myvaluetext = Me.LateralLoadTypeComboBox.Items(value_selected)
                    Me.LateralLoadTypeComboBox.Text = myvaluetext


                    SummaryTableBuilder.ExamineAllLinks(x, CountryLookup.Project3D.DesignSections)
                    refreshViews()
                    Me.Invalidate()

                End If
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Validated handler for the number of cycles. Unlike the settlement boxes, it honours
    ''' MyTabsAreUpdatingNow and writes only when the parsed value differs from the current stage's.
    ''' </summary>
    Private Sub TXT_LAT_NoCycles_Validated(ByVal a As Object, ByVal b As EventArgs) Handles LateralNoCyclesTextBox.Validated

        If Not MyTabsAreUpdatingNow Then
            Try

                Dim x, i01, i02, i03 As Integer

                Dim ccurvetype As Integer
                Dim Ymax As Integer

                x = UnitConversions.SelectedLoadCase
                x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, x)
                ccurvetype = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage


                Dim currentvalue As Integer = CountryLookup.Project3D.DesignSections(x).Stages(ccurvetype).GeneralInfo.LateralAssume.NoCycles
                ' CInt parses and rounds the text: "12" gives 12, "7.6" gives 8, and "2.5" rounds
                ' to even and gives 2. Non-numeric or empty text throws, and the catch leaves the
                ' model untouched.
                Ymax = CInt(Me.LateralNoCyclesTextBox.Text)

                If Not currentvalue = Ymax Then

                    i01 = ccurvetype
                    i02 = i01
                    If ApplyToAllStages(CountryLookup.Project3D.DesignSections(x)) Then
                        i01 = 0
                        i02 = CountryLookup.Project3D.DesignSections(x).Stages.Count - 1
                    End If

                    For i03 = i01 To i02
                        CountryLookup.Project3D.DesignSections(x).Stages(i03).GeneralInfo.LateralAssume.NoCycles = Ymax
                    Next

                    SummaryTableBuilder.ExamineAllLinks(x, CountryLookup.Project3D.DesignSections)

                    refreshViews()
                    Me.Invalidate()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Enter-key shortcut for the cycles box, passing Nothing as event arguments to
    ''' TXT_LAT_NoCycles_Validated.
    ''' </summary>
    Private Sub TXT_LAT_NoCycles_KeyPressed(ByVal a As Object, ByVal b As KeyEventArgs) Handles LateralNoCyclesTextBox.KeyDown
        Dim c As EventArgs
        Try
            If b.KeyValue.ToString = vbCr Then
                TXT_LAT_NoCycles_Validated(a, c)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub BTN_LatTests_Click(ByVal a As Object, ByVal b As EventArgs) Handles LatTestsButton.Click


        Dim IndexSelected As Integer
        ' List position minus one, so the first FilterBox entry opens FRM_LoadTest with -1.
        IndexSelected = Me.FilterBox.SelectedIndex - 1
        Dim mydialog As New FRM_LoadTest(UnitConversions.SelectedLoadCase, IndexSelected, True)


        If mydialog.GetValues Then
            ' On acceptance, the project's design sections go through
            ' MOD_DesignSection.ResetALLDesignSections.
            MOD_DesignSection.ResetALLDesignSections(MOD_3D_Project.DesignSections)

        End If

        ' The list is rebuilt from LoadTestRecordsLat and the views redrawn whether or not the
        ' dialog was accepted.
        Update_LoadTestListElegant(Me.FilterBox, CountryLookup.LoadTestRecordsLat)

        refreshViews()

    End Sub

    Private Sub CBX_LateralLoadTest_UserChangeIndex(ByVal a As Object, ByVal b As EventArgs) Handles FilterBox.SelectedIndexChanged

        If Not MyTabsAreUpdatingNow Then
            Try

                Dim x As Integer

                Dim cct As Integer
                x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, UnitConversions.SelectedLoadCase)

                ' Here the stage comes from section x's own CurrentStage, not from the selected
                ' load case as in the handlers above.
                Dim currentvalue As Integer = CountryLookup.Project3D.DesignSections(x).Stages(CountryLookup.Project3D.DesignSections(x).CurrentStage).LateralLoadTestIndex
                ' List position minus one: position 0 stores -1 and position 3 stores 2.
                cct = Me.FilterBox.SelectedIndex - 1
                If Not currentvalue = cct Then

                    CountryLookup.Project3D.DesignSections(x).Stages(CountryLookup.Project3D.DesignSections(x).CurrentStage).LateralLoadTestIndex = cct
                    ' Text is taken from LoadTestComboBox at cct + 1, the same position as the
                    ' FilterBox selection. If that list is shorter, this throws and the redraw is
                    ' skipped, though the index is already stored.
                    Me.FilterBox.Text = Me.LoadTestComboBox.Items(cct + 1)
                    refreshViews()
                    Me.Invalidate()

                End If

            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub BTN_CPT_ButtonClick(ByVal a As Object, ByVal b As EventArgs) Handles CptSplitButton.ButtonClick


        Dim IndexSelected As Integer
        IndexSelected = Me.CptComboBox.SelectedIndex - 1
        ' Opens CptForm on the CPT list position minus one. On acceptance, calculated results are
        ' reset and the CPT list is rebuilt from the project's CPTRecords.
        Dim mydialog As New CptForm(IndexSelected)

        If mydialog.GetvaluesB Then
            MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.DesignSections)
            Update_CPTListElegant(Me.CptComboBox, CountryLookup.Project3D.CPTRecords)
        End If

    End Sub

#End Region

#Region "SAP2000 Style Codes editor"
    Private Sub RBTN_SCODES_EDIT_ButtonClick(ByVal a As Object, ByVal b As EventArgs) Handles ScodesEditSplitButton.ButtonClick
        ' The dialog is only constructed, never shown or read here, so any effect of this button
        ' comes from the FRM_SoilCodeSummary constructor.
        Dim mydialog As New FRM_SoilCodeSummary(UnitConversions.SelectedLoadCase, True)
    End Sub
#End Region

#Region "Style codes editor"

    Private Sub BTN_SelectSoilCode_Click(ByVal a As Object, ByVal b As EventArgs) Handles SelectSoilCodeButton.Click
        Try
            ' The constructor takes the current stage first and the load case second. When GetVals
            ' returns True, the selected load case's own section goes to
            ' ResetCalculatedDesignSection with False.
            Dim mydialog As New FRM_Select_SoilCode(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage, UnitConversions.SelectedLoadCase)
            If mydialog.GetVals Then
                MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.Project3D.DesignSections(UnitConversions.SelectedLoadCase), False)
            End If
        Catch ex As Exception
        End Try

        ' The redraw runs even when the dialog threw or was cancelled.
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RBTM_SCODE_None_Click(ByVal a As Object, ByVal b As EventArgs) Handles CodeButton.Click
        ' Asks the user with a message chosen by stage count, then passes the answer to
        ' AnalisysCodeSelection with bh and cc4 at 0 and hr and gr False. It then resets the
        ' selected section's calculated state and updates the analysis label.
        Dim AnswerD2, bh, cc4 As Integer
        bh = 0
        cc4 = 0
        Dim hr As Boolean = False
        Dim gr As Boolean = False
        Dim en_passant As String
        Dim mytile As String
        Dim mymessage As String

        en_passant = GLOBALVARIABLE43CommandButton9

        mytile = UnitConversions.AppTitle & GLOBALVARIABLE42Button9

        ' A StageCount other than 1 keeps the first title and uses one message; exactly 1 switches
        ' both the title and the message.
        If Not UnitConversions.StageCount = 1 Then
            mymessage = GLOBALVARIABLE44MsgBox5
        Else
            mytile = UnitConversions.AppTitle & GLOBALVARIABLEDR3

            mymessage = GLOBALVARIABLES7HELP
        End If
        ' The MsgBox style comes from BinaryResources.GetInt(15). Its integer result becomes
        ' AnswerD2 and is passed on unchanged.
        AnswerD2 = MsgBox(mymessage, BinaryResources.GetInt(15), mytile)
        hr = False
        gr = False
        ' Copies CodeButton's state-0 small and large images onto CodeDropDown, so the dropdown
        ' shows this button's icon.
        Me.CodeDropDown.SmallImages.SetImage(CType(0, Elegant.Ui.RibbonGroupState), Me.CodeButton.SmallImages.GetImage(CType(0, Elegant.Ui.RibbonGroupState)))
        Me.CodeDropDown.LargeImages.SetImage(CType(0, Elegant.Ui.RibbonGroupState), Me.CodeButton.LargeImages.GetImage(CType(0, Elegant.Ui.RibbonGroupState)))
        SummaryTableBuilder.AnalisysCodeSelection(bh, cc4, AnswerD2, hr, gr, UnitConversions.SelectedLoadCase)
        MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.Project3D.DesignSections(UnitConversions.SelectedLoadCase), False)

        ' The label is rebuilt from its Tag plus the suffix each time, so repeated clicks replace
        ' the suffix rather than append to it.
        Me.AnalysisLabel.Text = Me.AnalysisLabel.Tag & en_passant
        refreshViews()
        Me.Invalidate()
    End Sub

#End Region



    ''' <summary>
    ''' Writes the SPT-based E estimate choice both to the section's Options and to the chosen stage
    ''' range. The unchanged check reads only the current stage, so nothing is written when that
    ''' stage already matches.
    ''' </summary>
    Private Sub CHK_EST_Esoil_From_SPT_Click(ByVal a As Object, ByVal b As EventArgs) Handles EsoilFromSptCheckBox.Click

        Dim x As Integer

        Try
            x = UnitConversions.SelectedLoadCase
            x = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, x)
            Dim y, i01, i02, i03 As Integer
            y = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Dim value_sptBased As Boolean = Me.EsoilFromSptCheckBox.Checked

            If value_sptBased = CountryLookup.Project3D.DesignSections(x).Stages(y).GeneralInfo.Soil_EstimateE_FromSPT Then Exit Sub

            ' Options is written once per click, independent of how many stages the range covers.
            CountryLookup.Project3D.DesignSections(x).Options.EstimateE_FromSPT = value_sptBased

            i01 = y
            i02 = i01
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(x)) Then
                i01 = 0
                i02 = CountryLookup.Project3D.DesignSections(x).Stages.Count - 1
            End If

            Try

                For i03 = i01 To i02
                    CountryLookup.Project3D.DesignSections(x).Stages(i03).GeneralInfo.Soil_EstimateE_FromSPT = value_sptBased
                Next
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        SummaryTableBuilder.ExamineAllLinks(x, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()


    End Sub


End Class
