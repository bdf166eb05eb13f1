Imports ETABSv1
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports Microsoft.Office.Interop
Imports OpenTK.Graphics.OpenGL
Imports OpenTK.GLControl
Imports SAP2000v1
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml.Serialization

Partial Public Class FRM_Main
    Inherits Form

    ' Number of points along a pile that its 3D results are interpolated at (PileModel.InterpolateStresspointfor3D):
    ' the pile group's own calls pass 37 (PileAnalysisModule2.14); no file declares the name.
    Private Enum SATYPE
        paxial = 37
    End Enum

    ''' <summary>
    ''' When the selected time step changes, the stored results shown for the current stage are
    ''' replaced by that step's results. This happens only when the stage's analysis type is Dynamic
    ''' and the section IsCalculated. With ModelType SSI_FEM_Cmd and mode SSI_, the first anchor's
    ''' pile results are copied. With StrFEMinterface, footing 0's pile springs are swapped and
    ''' every pile's stress points are reprocessed. With External_FEM, the FEM output is imported
    ''' again for the chosen step.
    ''' </summary>
    Private Sub CBX_dynamicTimestepView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DynamicTimestepComboBox.SelectedIndexChanged
        Dim dsInd As Integer = SelectedLoadCase
        ' Clamps CurrentStage into 0..Count-1. With 3 stages, CurrentStage 5 gives 2 and -1 gives
        ' 0; with no stages, Min gives -1 and Max lifts it to 0.
        Dim stageidx As Integer = Math.Max(0, Math.Min(CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages.Count - 1))
        ' The operator is And, not AndAlso, so IsCalculated is read even when the stage is not
        ' dynamic.
        If CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages(stageidx).StageInfo.ThisStageLoads.AnalysisType = AnalysisType.Dynamic And CountryLookup.Project3D.DesignSections(SelectedLoadCase).IsCalculated Then
            If CountryLookup.Project3D.DesignSections(SelectedLoadCase).ModelType = FEModel.SSI_FEM_Cmd Then
                If CountryLookup.Project3D.DesignSections(SelectedLoadCase).DeepFNDanalysisMode = AnalysisModeFNDN.SSI_ Then
                    ' Copies the step chosen in the combo box from PYpileRESDyn into PYpileRES
                    ' field by field, so PYpileRES keeps its own array and only its values change.
                    copypileStressComponents(CountryLookup.Project3D.DesignSections(SelectedLoadCase).Anchors3(0).MyRes.StressPoints(stageidx).PYpileRES, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Anchors3(0).MyRes.StressPoints(stageidx).PYpileRESDyn(DynamicTimestepComboBox.SelectedIndex))
                    Call refreshViews()
                ElseIf CountryLookup.Project3D.DesignSections(SelectedLoadCase).DeepFNDanalysisMode = AnalysisModeFNDN.StrFEMinterface Then
                    ' SelectedIndex is -1 while the box has no selection, and -1 cannot index
                    ' PileSpringGroups.
                    If DynamicTimestepComboBox.SelectedIndex > -1 Then
                        ' The stage's active PileSprings are replaced by the spring set stored for
                        ' this step.
                        CountryLookup.Project3D.DesignSections(SelectedLoadCase).Footings(0).PileSprings(stageidx) = CountryLookup.Project3D.DesignSections(SelectedLoadCase).Footings(0).PileSpringGroups(stageidx)(DynamicTimestepComboBox.SelectedIndex)
                        For jj As Integer = 0 To CountryLookup.Project3D.DesignSections(SelectedLoadCase).Footings(0).Piles.Count - 1
                            copypileStressComponents(CountryLookup.Project3D.DesignSections(SelectedLoadCase).Footings(0).Piles(jj).Element.MyRes.StressPoints(stageidx).PYpileRES, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Footings(0).Piles(jj).Element.MyRes.StressPoints(stageidx).PYpileRESDyn(DynamicTimestepComboBox.SelectedIndex))

                            ' A new PileModel is created only to call its helpers on this pile's
                            ' stress point. InterpolateStresspointfor3D runs after the copy, and
                            ' SetMaxMinStressPointVals follows it.
                            Dim int0nii As New PileAnalysisModule2.PileModel
                            With int0nii
                                .InterpolateStresspointfor3D(SATYPE.paxial, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Footings(0).Piles(jj).Element.MyRes.StressPoints(stageidx), 0, 0, 0)
                                Call int0nii.SetMaxMinStressPointVals(CountryLookup.Project3D.DesignSections(SelectedLoadCase).Footings(0).Piles(jj).Element.MyRes.StressPoints(stageidx))
                            End With
                        Next
                    End If
                    refreshViews()
                End If
            Else
                If CountryLookup.Project3D.DesignSections(SelectedLoadCase).ModelType = FEModel.External_FEM Then
                    If DynamicTimestepComboBox.SelectedIndex > -1 Then
                        ' ModelIndexAlt records the step index before ImportOutputFEM is called
                        ' for the section.
                        CountryLookup.Project3D.DesignSections(SelectedLoadCase).ModelIndexAlt = DynamicTimestepComboBox.SelectedIndex
                        CountryLookup.Project3D.DesignSections(SelectedLoadCase).ImportOutputFEM(SelectedLoadCase)
                        Call refreshViews()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the listed moment, shear, displacement, rotation, reaction and axial fields from b(i)
    ''' to a(i) for every index of a; any other field of a keeps its value. b must hold at least as
    ''' many entries as a, since its bound is not checked. Both arrays are ByRef, but neither array
    ''' reference is replaced.
    ''' </summary>
    Friend Sub copypileStressComponents(ByRef a() As MOD_HelicalPileResults.PYpileResult, ByRef b() As MOD_HelicalPileResults.PYpileResult)
        For i As Integer = 0 To a.GetUpperBound(0)
            a(i).MTOP_XX = b(i).MTOP_XX
            a(i).MBOT_XX = b(i).MBOT_XX
            a(i).VTOP_XX = b(i).VTOP_XX
            a(i).VBOT_XX = b(i).VBOT_XX
            a(i).MTOP_YY = b(i).MTOP_YY
            a(i).MBOT_YY = b(i).MBOT_YY
            a(i).VTOP_YY = b(i).VTOP_YY
            a(i).VBOT_YY = b(i).VBOT_YY
            a(i).MTOP_XX_global = b(i).MTOP_XX_global
            a(i).MBOT_XX_global = b(i).MBOT_XX_global
            a(i).VTOP_XX_global = b(i).VTOP_XX_global
            a(i).VBOT_XX_global = b(i).VBOT_XX_global
            a(i).MTOP_YY_global = b(i).MTOP_YY_global
            a(i).MBOT_YY_global = b(i).MBOT_YY_global
            a(i).VTOP_YY_global = b(i).VTOP_YY_global
            a(i).VBOT_YY_global = b(i).VBOT_YY_global
            a(i).MTOP_COMB = b(i).MTOP_COMB
            a(i).MBOT_COMB = b(i).MBOT_COMB
            a(i).VTOP_COMB = b(i).VTOP_COMB
            a(i).VBOT_COMB = b(i).VBOT_COMB
            a(i).DX = b(i).DX
            a(i).DY = b(i).DY
            a(i).DZ = b(i).DZ
            a(i).DxMax = b(i).DxMax
            a(i).RX = b(i).RX
            a(i).RY = b(i).RY
            a(i).RZ = b(i).RZ
            a(i).HReaction_XX = b(i).HReaction_XX
            a(i).HReaction_YY = b(i).HReaction_YY
            a(i).HReaction_XX_global = b(i).HReaction_XX_global
            a(i).HReaction_YY_global = b(i).HReaction_YY_global
            a(i).HReaction_COMB = b(i).HReaction_COMB
            a(i).FReaction_XX = b(i).FReaction_XX
            a(i).FReaction_YY = b(i).FReaction_YY
            a(i).Paxial = b(i).Paxial
            a(i).PaxialBot = b(i).PaxialBot
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the time-step list for the current stage. The list is always cleared first; for a
    ''' Dynamic stage, the video group is enabled and DYN_N entries labelled by time are added.
    ''' Example: DYN_N = 3 and DYN_dt = 0.01 give "dt = 0", "dt = 0.01" and "dt = 0.02". The item
    ''' index is the same index the time-step handler uses to pick the stored dynamic results. For
    ''' other analysis types, the list stays empty and VideoRibbonGroup is not changed here.
    ''' </summary>
    Sub updateDynamicPropertieS()
        DynamicTimestepComboBox.Items.Clear()

        Dim dsInd As Integer = SelectedLoadCase
        ' Uses the same clamping as the time-step handler, so a stale CurrentStage still picks a
        ' valid stage.
        Dim stageidx As Integer = Math.Max(0, Math.Min(CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages.Count - 1))
        If CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages(stageidx).StageInfo.ThisStageLoads.AnalysisType = AnalysisType.Dynamic Then
            VideoRibbonGroup.Enabled = True
            For i = 0 To CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages(stageidx).StageInfo.ThisStageLoads.DYN_N - 1
                DynamicTimestepComboBox.Items.Add("dt = " & i * CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages(stageidx).StageInfo.ThisStageLoads.DYN_dt)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads one slab result set from text files in pileGroupFolder whose names end with anfolder.
    ''' Displacements come from disp, optional reactions from rectf and plate stresses from stressv,
    ''' and pile forces come through getPushoverFYpilegroup when reactImported is set. Each file is
    ''' waited for before use. Lines are split on commas and spaces with empty entries dropped, and
    ''' the text fields are converted to numbers by late binding.
    ''' </summary>
    Friend Sub analysisResultsPilegroupSLabDyn(ByRef pileGroupSlabResults As DeformationPlot, pileGroupFolder As String, ByRef imp_disp As Boolean, ByRef reactImported As Boolean, Optional ByRef anfolder As String = "")
        ' Files are deleted at the end only when ShowHints is False; with hints on, they stay in
        ' the folder.
        Dim deletefiles As Boolean = ShowHints

        Dim fname As String = pileGroupFolder & "\disp" & anfolder & ".txt"
        Call UnitConversions.WaitFileToOpen(fname)
        Call UnitConversions.WaitIfFileExists(pileGroupFolder & "\disp" & anfolder & ".txt")
        Dim pt_file As String = pileGroupFolder & "\disp" & anfolder & ".txt"
        Dim objReader As New System.IO.StreamReader(pt_file)
        Dim line As String
        Dim listArray As String()
        Dim strArray0 As String() = New String(2) {}
        strArray0(0) = ","
        strArray0(1) = " "
        Dim ln As Integer = 0
        Do While objReader.EndOfStream = False
            line = objReader.ReadLine
            listArray = line.Split(strArray0, StringSplitOptions.RemoveEmptyEntries)
            ' Columns 0, 1 and 3 give Dx, Dy and Dz, each multiplied by DIST_GEN_M; column 2 is
            ' not used.
            pileGroupSlabResults.Dx.Add(listArray(0) * CountryLookup.GeneralInfo.DIST_GEN_M)
            pileGroupSlabResults.Dy.Add(listArray(1) * CountryLookup.GeneralInfo.DIST_GEN_M)
            pileGroupSlabResults.Dz.Add(listArray(3) * CountryLookup.GeneralInfo.DIST_GEN_M)
            ln = ln + 1
        Loop
        objReader.Dispose()

        ' These two calls run after the whole disp file is read and before WorkBuffer is used
        ' below.
        pileGroupSlabResults.DuInElements
        pileGroupSlabResults.getDuMinMax
        If imp_disp Then
            ' Each rectf value is divided by the WorkBuffer entry for its line, so rectf must not
            ' have more lines than WorkBuffer has entries. A zero entry yields an infinite or NaN
            ' value rather than an exception.
            Dim tlist As List(Of Double) = pileGroupSlabResults.WorkBuffer
            fname = pileGroupFolder & "\rectf" & anfolder & ".txt"
            Call UnitConversions.WaitFileToOpen(fname)
            Call UnitConversions.WaitIfFileExists(pileGroupFolder & "\rectf" & anfolder & ".txt")

            pt_file = pileGroupFolder & "\rectf" & anfolder & ".txt"
            objReader = New System.IO.StreamReader(pt_file)
            ln = 0
            Do While objReader.EndOfStream = False
                line = objReader.ReadLine
                listArray = line.Split(strArray0, StringSplitOptions.RemoveEmptyEntries)
                pileGroupSlabResults.ContourSeries5.Add(listArray(0) / tlist(ln))
                ln = ln + 1
            Loop
            objReader.Dispose()
            pileGroupSlabResults.reactionInElements
            pileGroupSlabResults.getReactionMinMax()
        Else
            ' Without imported reactions, ContourSeries5 gets one zero per node, so it has as many
            ' entries as Dx either way.
            For ln = 0 To pileGroupSlabResults.Dx.Count - 1
                pileGroupSlabResults.ContourSeries5.Add(0)
            Next
        End If
        fname = pileGroupFolder & "\stressv" & anfolder & ".txt"
        Call UnitConversions.WaitFileToOpen(fname)
        Call UnitConversions.WaitIfFileExists(pileGroupFolder & "\stressv" & anfolder & ".txt")
        pt_file = pileGroupFolder & "\stressv" & anfolder & ".txt"
        objReader = New System.IO.StreamReader(pt_file)
        ln = 0
        ' Each stressv line fills one quad, in file order. The file must therefore have no more
        ' lines than Quads has entries, and each line needs at least 77 fields, since index 76 is
        ' the highest one read.
        Do While objReader.EndOfStream = False
            line = objReader.ReadLine
            listArray = line.Split(strArray0, StringSplitOptions.RemoveEmptyEntries)
            ' Slots are filled in the order 0, 1, 3, 2 from a mixed column order. Slot 0 takes
            ' columns 0, 1, 3, 2 and 15 to 18, and slot 1 takes 19 to 26. Slot 3 takes 27, 28, 14,
            ' 66, 42 and 67 to 69, and slot 2 takes 70 to 76 and 43.
            pileGroupSlabResults.Quads(ln).S11g(0) = listArray(0)
            pileGroupSlabResults.Quads(ln).S22g(0) = listArray(1)
            pileGroupSlabResults.Quads(ln).S12g(0) = listArray(3)
            pileGroupSlabResults.Quads(ln).M11g(0) = listArray(2)
            pileGroupSlabResults.Quads(ln).M22g(0) = listArray(15)
            pileGroupSlabResults.Quads(ln).M12g(0) = listArray(16)
            pileGroupSlabResults.Quads(ln).Q1g(0) = listArray(17)
            pileGroupSlabResults.Quads(ln).Q2g(0) = listArray(18)

            pileGroupSlabResults.Quads(ln).S11g(1) = listArray(19)
            pileGroupSlabResults.Quads(ln).S22g(1) = listArray(20)
            pileGroupSlabResults.Quads(ln).S12g(1) = listArray(21)
            pileGroupSlabResults.Quads(ln).M11g(1) = listArray(22)
            pileGroupSlabResults.Quads(ln).M22g(1) = listArray(23)
            pileGroupSlabResults.Quads(ln).M12g(1) = listArray(24)
            pileGroupSlabResults.Quads(ln).Q1g(1) = listArray(25)
            pileGroupSlabResults.Quads(ln).Q2g(1) = listArray(26)

            pileGroupSlabResults.Quads(ln).S11g(3) = listArray(27)
            pileGroupSlabResults.Quads(ln).S22g(3) = listArray(28)
            pileGroupSlabResults.Quads(ln).S12g(3) = listArray(14)
            pileGroupSlabResults.Quads(ln).M11g(3) = listArray(66)
            pileGroupSlabResults.Quads(ln).M22g(3) = listArray(42)
            pileGroupSlabResults.Quads(ln).M12g(3) = listArray(67)
            pileGroupSlabResults.Quads(ln).Q1g(3) = listArray(68)
            pileGroupSlabResults.Quads(ln).Q2g(3) = listArray(69)

            pileGroupSlabResults.Quads(ln).S11g(2) = listArray(70)
            pileGroupSlabResults.Quads(ln).S22g(2) = listArray(71)
            pileGroupSlabResults.Quads(ln).S12g(2) = listArray(72)
            pileGroupSlabResults.Quads(ln).M11g(2) = listArray(73)
            pileGroupSlabResults.Quads(ln).M22g(2) = listArray(74)
            pileGroupSlabResults.Quads(ln).M12g(2) = listArray(75)
            pileGroupSlabResults.Quads(ln).Q1g(2) = listArray(76)
            pileGroupSlabResults.Quads(ln).Q2g(2) = listArray(43)
            ' Called once per quad, after all four slots are set.
            pileGroupSlabResults.Quads(ln).allocateStressesandRotate()
            ln = ln + 1
        Loop
        objReader.Dispose()

        ' Smoothing and the stress extremes run only after the last line, once every quad holds
        ' its values.
        pileGroupSlabResults.SmoothingStresses()
        pileGroupSlabResults.getStressMinMax()

        ' rectf is not in this delete list and stays in the folder.
        If deletefiles = False Then
            My.Computer.FileSystem.DeleteFile(pileGroupFolder & "\disp" & anfolder & ".txt")
            My.Computer.FileSystem.DeleteFile(pileGroupFolder & "\stressv" & anfolder & ".txt")
        End If
        ' reacts.txt is waited for but not opened here; getPushoverFYpilegroup receives the folder
        ' and the same result object, and pu.txt is deleted afterwards when hints are off.
        If reactImported Then
            FileUtilities.DefaultLog.WriteMSG("Importing reactions for " & pileGroupFolder & "\..." & vbNewLine)
            fname = pileGroupFolder & "\reacts.txt"
            Call UnitConversions.WaitFileToOpen(fname)
            Call UnitConversions.WaitIfFileExists(pileGroupFolder & "\reacts.txt")
            AnalysisFileIO.getPushoverFYpilegroup(pileGroupFolder, pileGroupSlabResults, 0)
            If deletefiles = False Then
                My.Computer.FileSystem.DeleteFile(pileGroupFolder & "\pu.txt")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Acts as play/pause for the time-step animation. When paused and not at the last step, the
    ''' timer restarts with a 45 ms interval; otherwise the timer stops and DynVideoPause is set.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles SixthActionButton.Click
        If DynVideoPause Then
            If DynamicTimestepComboBox.SelectedIndex < DynamicTimestepComboBox.Items.Count - 1 Then
                VideoRefreshTimer.Interval = 45
                DynVideoPause = False
                Call VideoRefreshTimer.Start()
            End If
        Else
            Call VideoRefreshTimer.Stop()
            DynVideoPause = True

        End If
    End Sub
    ''' <summary>
    ''' Each tick selects the next step. Setting SelectedIndex raises SelectedIndexChanged, so the
    ''' step's results are loaded and drawn through the time-step handler. The timer stops once the
    ''' last item is selected. Example: with 4 items at index 2, a tick moves to 3 and stops the
    ''' timer.
    ''' </summary>
    Private Sub VideoTimer_Tick(sender As Object, e As EventArgs) Handles VideoRefreshTimer.Tick
        If DynamicTimestepComboBox.SelectedIndex < DynamicTimestepComboBox.Items.Count - 1 Then
            DynamicTimestepComboBox.SelectedIndex = DynamicTimestepComboBox.SelectedIndex + 1
        End If
        If DynamicTimestepComboBox.SelectedIndex = DynamicTimestepComboBox.Items.Count - 1 Then Call VideoRefreshTimer.Stop()
    End Sub
    ''' <summary>
    ''' Opens the dynamic options on the selected section itself and its clamped stage. After the
    ''' dialog closes, links are re-examined and the section list rebuilt whatever the user chose,
    ''' with errors ignored, and the views are redrawn.
    ''' </summary>
    Private Sub BTN_DynamicSettings_Click(sender As Object, e As EventArgs) Handles DynamicSettingsButton.Click
        Dim DesignsectionInd As Integer = SelectedLoadCase
        Dim st As Integer = Math.Max(0, Math.Min(CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages.Count - 1))

        Dim optionsForm As New FRM_DynamicAnalysisOptions(CountryLookup.Project3D.DesignSections(DesignsectionInd), st)
        optionsForm.ShowDialog()
        Try
            Call SummaryTableBuilder.ExamineAllLinks(DesignsectionInd, CountryLookup.Project3D.DesignSections)
            Update_DesignSectionElegant(DesignSectionList, CountryLookup.Project3D.DesignSections)
        Catch ex As Exception

        End Try


        Call refreshViews()
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles FirstGroupBox.Enter

    End Sub


    Private Sub TOG_ANALYSIS_WINKLER_PressedChanged(sender As Object, e As EventArgs) Handles AnalysisWinklerToggle.PressedChanged

    End Sub

    Private Sub TOG_LAT_DEFINED_PressedChanged(sender As Object, e As EventArgs) Handles LatDefinedToggle.Click, LatPushoverToggle.Click, LatDynamicToggle.Click, LatDefinedClickToggle.Click
        Dim js As Integer = sender.Value
    End Sub
    ''' <summary>
    ''' Runs on PressedChanged of the defined-loads toggle without looking at Pressed. The stage's
    ''' lateral analysis type becomes Winkler unless it already is, across all stages when
    ''' ApplyToAllStages is True. The split button then copies the toggle's text and images, and
    ''' SPLT_LAT_ANALYSIS_TYPE_ButtonClick later compares against that text.
    ''' </summary>
    Private Sub TOG_LAT_DEFINED_PressedChanged_1(sender As Object, e As EventArgs) Handles LatDefinedToggle.PressedChanged
        If MyTabsAreUpdatingNow Then Exit Sub

        Try
            Dim parind As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            ' The stage index comes from the selected load case, while the writes go to the parent
            ' section parind.
            Dim st As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            If CountryLookup.Project3D.DesignSections(parind).Stages(st).StageInfo.ThisStageLoads.AnalysisType = AnalysisType.Winkler Then Exit Sub
            Dim chngeTo As Integer = AnalysisType.Winkler
            Dim StartStage As Integer = st, EndStage As Integer = st
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(parind)) Then
                StartStage = 0
                EndStage = CountryLookup.Project3D.DesignSections(parind).Stages.Count - 1
            End If
            For j = StartStage To EndStage
                CountryLookup.Project3D.DesignSections(parind).Stages(j).StageInfo.ThisStageLoads.AnalysisType = chngeTo

            Next
            LatAnalysisTypeButton.Text = LatDefinedToggle.Text
            LatAnalysisTypeButton.DefaultLargeImage = LatDefinedToggle.DefaultLargeImage
            LatAnalysisTypeButton.DefaultSmallImage = LatDefinedToggle.DefaultSmallImage
            Call SummaryTableBuilder.ExamineAllLinks(parind, CountryLookup.Project3D.DesignSections)

            Call refreshViews()
            Me.Invalidate()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Performs the same steps for the pushover toggle, setting AnalysisType.Push.
    ''' </summary>
    Private Sub TOG_LAT_PUSHOVER_PressedChanged(sender As Object, e As EventArgs) Handles LatPushoverToggle.PressedChanged
        If MyTabsAreUpdatingNow Then Exit Sub
        Try
            Dim parind As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            Dim st As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            If CountryLookup.Project3D.DesignSections(parind).Stages(st).StageInfo.ThisStageLoads.AnalysisType = AnalysisType.Push Then Exit Sub
            Dim chngeTo As Integer = AnalysisType.Push
            Dim StartStage As Integer = st, EndStage As Integer = st
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(parind)) Then
                StartStage = 0
                EndStage = CountryLookup.Project3D.DesignSections(parind).Stages.Count - 1
            End If
            For j = StartStage To EndStage
                CountryLookup.Project3D.DesignSections(parind).Stages(j).StageInfo.ThisStageLoads.AnalysisType = chngeTo

            Next
            LatAnalysisTypeButton.Text = LatPushoverToggle.Text
            LatAnalysisTypeButton.DefaultLargeImage = LatPushoverToggle.DefaultLargeImage
            LatAnalysisTypeButton.DefaultSmallImage = LatPushoverToggle.DefaultSmallImage
            Call SummaryTableBuilder.ExamineAllLinks(parind, CountryLookup.Project3D.DesignSections)

            Call refreshViews()
            Me.Invalidate()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Performs the same steps for the dynamic toggle, setting AnalysisType.Dynamic; the time-step
    ''' list itself is built by updateDynamicPropertieS.
    ''' </summary>
    Private Sub TOG_LAT_DYNAMIC_PressedChanged(sender As Object, e As EventArgs) Handles LatDynamicToggle.PressedChanged
        If MyTabsAreUpdatingNow Then Exit Sub
        Try
            Dim parind As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            Dim st As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            If CountryLookup.Project3D.DesignSections(parind).Stages(st).StageInfo.ThisStageLoads.AnalysisType = AnalysisType.Dynamic Then Exit Sub
            Dim chngeTo As Integer = AnalysisType.Dynamic
            Dim StartStage As Integer = st, EndStage As Integer = st
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(parind)) Then
                StartStage = 0
                EndStage = CountryLookup.Project3D.DesignSections(parind).Stages.Count - 1
            End If
            For j = StartStage To EndStage
                CountryLookup.Project3D.DesignSections(parind).Stages(j).StageInfo.ThisStageLoads.AnalysisType = chngeTo

            Next
            LatAnalysisTypeButton.Text = LatDynamicToggle.Text
            LatAnalysisTypeButton.DefaultLargeImage = LatDynamicToggle.DefaultLargeImage
            LatAnalysisTypeButton.DefaultSmallImage = LatDynamicToggle.DefaultSmallImage
            Call SummaryTableBuilder.ExamineAllLinks(parind, CountryLookup.Project3D.DesignSections)
            Call refreshViews()
            Me.Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Chooses the options dialog by comparing the split button's caption with each toggle's text,
    ''' which the three PressedChanged handlers copy there. Defined loads open no dialog. Pushover
    ''' passes section and stage indices to FRM_pushoveroptions, while dynamic passes the parent
    ''' section object to FRM_DynamicAnalysisOptions. Nothing is redrawn afterwards.
    ''' </summary>
    Private Sub SPLT_LAT_ANALYSIS_TYPE_ButtonClick(sender As Object, e As EventArgs) Handles LatAnalysisTypeButton.ButtonClick
        Dim parind As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
        Dim st As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
        If LatAnalysisTypeButton.Text = LatDefinedToggle.Text Then

        ElseIf LatAnalysisTypeButton.Text = LatPushoverToggle.Text Then
            Dim optionsForm As New FRM_pushoveroptions(parind, st)
            optionsForm.ShowDialog()
        ElseIf LatAnalysisTypeButton.Text = LatDynamicToggle.Text Then
            Dim optionsForm As New FRM_DynamicAnalysisOptions(CountryLookup.Project3D.DesignSections(parind), st)
            optionsForm.ShowDialog()
        End If
    End Sub
    ' Lateral analysis kinds behind the three lateral toggles (defined loads, pushover, dynamic),
    ' numbered as LateralPileAnalysisAssumptions numbers them.
    Private Enum AnalysisType As Integer
        Winkler = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_SingleLoad
        Push = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_PushOver
        Dynamic = MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions.AnalysisType_Dynamic
    End Enum
    ''' <summary>
    ''' Gives a second set of names to the same three numbers: HeadLoading equals Winkler,
    ''' HeadDesignLoad equals Push, and Combined equals Dynamic.
    ''' </summary>
    Private Enum AnalysisTypes As Integer
        HeadLoading = AnalysisType.Winkler
        HeadDesignLoad = AnalysisType.Push
        Combined = AnalysisType.Dynamic
    End Enum

    ' The deep foundation analysis modes (DeepFNDanalysisMode) and model types (ModelType) that the
    ' results ribbon tells apart. No file gives their numbers: numbered in the order used here.
    Public Enum AnalysisModeFNDN
        SSI_
        StrFEMinterface
    End Enum
    ''' <summary>
    ''' With default numbering, SSI_FEM_Cmd is 0 and External_FEM is 1, the same numbers the Winkler
    ''' and FEM toggles write into ModelType.
    ''' </summary>
    Public Enum FEModel
        SSI_FEM_Cmd
        External_FEM
    End Enum
End Class
