Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports Elegant.Ui
Imports DevExpress.XtraReports.Wizards
Imports System.Drawing.Printing
Imports DeepEx
Imports System.Math
Imports DevExpress.Utils.Drawing
Imports Microsoft.Office.Interop
Imports DeepEx.GH_Io.Types.DocObjects.Mesh
Imports DeepEx.GH_Io.Types.DocObjects
Imports DeepEx.SectionAndElementsExtended
Imports DeepExCommands
Imports DeepEx.Graphics.V3d
Imports DeepEx.Graphics
Imports DeepEx.DeepProps_module
Imports DeepEx.Fern
Imports DeepEx.MSH
Imports DeepEx.MSH.Mesher3D_module
Imports DeepEx.Graphics.V3d._3DO_OP
Imports DeepEx.Geometry2D
Imports DeepEx.Nodes
Imports DeepEx.DeepProps_module._RockType

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

#Region "Bearing Stamndard"


#End Region
#Region "SHAFT CAPACITY TAB"

#End Region
#Region "CORROSION TAB"

#End Region
#Region "APPLICATION TAB"

#End Region
#Region "Modifications For Settlement"

#End Region

    ''' <summary>
    ''' Copies the bearing-capacity formulation chosen in the combo box into the stage data of the
    ''' design section that owns the selected load case, then relinks and redraws. Nothing runs
    ''' while MyTabsAreUpdatingNow is set, so filling the controls from the model in code does not
    ''' write back into it. The combo index is stored unchanged, so the order of the box items must
    ''' match the stored formulation codes.
    ''' </summary>
    Private Sub CBX_BearingFormula_ChangedIndex(a As Object, b As System.EventArgs) Handles BearingFormulaBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow Then
        Else
            ' Any exception during lookup or writing ends the handler without a message. Stages
            ' already written in the loop keep their new value, and the relink and redraw calls
            ' are skipped.
            Try
                ' The owning section comes from GetMyDSparent. The stage index, however, is read
                ' from the selected load case's own CurrentStage, and the reads and writes below
                ' go to the parent section at that stage index.
                Dim myds As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
                Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
                Dim index1 = CountryLookup.Project3D.DesignSections(myds).Stages(mystage).GeneralInfo.BearingCapacityFormulation

                Dim index2 = Me.BearingFormulaBox.SelectedIndex

                ' Only a real change triggers the writes and the relink and redraw. Reselecting
                ' the value already stored does nothing.
                If index1 <> index2 Then
                    ' Stage range to update: by default only the current stage, or every stage
                    ' when ApplyToAllStages approves it for this section. For example, with three
                    ' stages and current stage 1, the loop writes stage 1 alone, or stages 0, 1
                    ' and 2.
                    Dim st1 As Integer = mystage
                    Dim st2 As Integer = st1
                    If Me.ApplyToAllStages(CountryLookup.Project3D.DesignSections(myds)) Then
                        st1 = 0
                        st2 = CountryLookup.Project3D.DesignSections(myds).Stages.Count - 1
                    End If
                    For st As Integer = st1 To st2
                        CountryLookup.Project3D.DesignSections(myds).Stages(st).GeneralInfo.BearingCapacityFormulation = CInt(index2)
                    Next
                    Dim kl = CStr(Me.BearingFormulaBox.Items(index2))
                    Me.BearingFormulaBox.Text = kl

                    ' Runs only after every targeted stage has been written, so ExamineAllLinks
                    ' sees the complete update. The views are then refreshed and the form
                    ' repainted.
                    SummaryTableBuilder.ExamineAllLinks(myds, CountryLookup.Project3D.DesignSections)
                    Me.refreshViews()
                    Me.Invalidate()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Follows the same steps as the bearing formulation handler, but stores the combo index as the
    ''' shaft friction method of the stage range.
    ''' </summary>
    Private Sub CBX_CylinderMethod_ChangedIndex(a As Object, b As System.EventArgs) Handles CylinderMethodBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow Then
        Else
            Try
                Dim myds As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
                Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
                ' The stored value for the current stage is the reference for the change test. In
                ' apply-to-all mode, other stages may hold different values and still be
                ' overwritten.
                Dim index1 = CountryLookup.Project3D.DesignSections(myds).Stages(mystage).GeneralInfo.Shaft_Friction_Method

                Dim index2 = Me.CylinderMethodBox.SelectedIndex

                If index1 <> index2 Then
                    Dim st1 As Integer = mystage
                    Dim st2 As Integer = st1
                    If Me.ApplyToAllStages(CountryLookup.Project3D.DesignSections(myds)) Then
                        st1 = 0
                        st2 = CountryLookup.Project3D.DesignSections(myds).Stages.Count - 1
                    End If
                    For st As Integer = st1 To st2
                        CountryLookup.Project3D.DesignSections(myds).Stages(st).GeneralInfo.Shaft_Friction_Method = CInt(index2)
                    Next
                    ' Sets the box text to the chosen item's string so the displayed text matches
                    ' the stored index.
                    Dim kl = CStr(Me.CylinderMethodBox.Items(index2))
                    Me.CylinderMethodBox.Text = kl

                    SummaryTableBuilder.ExamineAllLinks(myds, CountryLookup.Project3D.DesignSections)
                    Me.refreshViews()
                    Me.Invalidate()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Stores the combo index as the side-rock method for drilled piles in the stage range. One
    ''' particular choice first shows a caution before the value is written.
    ''' </summary>
    Private Sub CBX_DrilledPile_MethodSideRock_ChangedIndex(a As Object, b As System.EventArgs) Handles DrilledPileSideRockComboBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow Then
        Else
            Try
                Dim myds As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
                Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
                Dim index1 = CountryLookup.Project3D.DesignSections(myds).Stages(mystage).GeneralInfo.DrilledPile_MethodSideRock

                Dim index2 = Me.DrilledPileSideRockComboBox.SelectedIndex

                If index1 <> index2 Then
                    Dim st1 As Integer = mystage
                    Dim st2 As Integer = st1
                    ' The caution appears when the chosen index equals BinaryResources.GetInt(16).
                    ' The box offers only OK, so it informs the user but never cancels; the stage
                    ' loop below still runs.
                    If index2 = BinaryResources.GetInt(16) Then MsgBox(txt_ATT & "The following approach may overestimates side resistance and it is adopted for compatibility with techniques already in use in east Asia countries (Japan, China, Taiwan), United States that are gaining recognition in Europe.", MsgBoxStyle.OkOnly, AppTitle & txt_ATT & "CAUTIONS")

                    If Me.ApplyToAllStages(CountryLookup.Project3D.DesignSections(myds)) Then
                        st1 = 0
                        st2 = CountryLookup.Project3D.DesignSections(myds).Stages.Count - 1
                    End If
                    For st As Integer = st1 To st2
                        CountryLookup.Project3D.DesignSections(myds).Stages(st).GeneralInfo.DrilledPile_MethodSideRock = CInt(index2)
                    Next
                    Dim kl = CStr(Me.DrilledPileSideRockComboBox.Items(index2))
                    Me.DrilledPileSideRockComboBox.Text = kl

                    SummaryTableBuilder.ExamineAllLinks(myds, CountryLookup.Project3D.DesignSections)
                    Me.refreshViews()
                    Me.Invalidate()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Stores the adhesion mode inside the stage's MyTB data. The guard, stage range and refresh
    ''' steps are the same as in the other combo handlers.
    ''' </summary>
    Private Sub CBX_Creductions_ChangedIndex(a As Object, b As System.EventArgs) Handles AdhesionModeBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow Then
        Else
            Try
                Dim myds As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
                Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage

                Dim index2 = Me.AdhesionModeBox.SelectedIndex

                ' Compares the stored Adhesion_Mode directly with the new index, with no local
                ' copy of the old value.
                If CountryLookup.Project3D.DesignSections(myds).Stages(mystage).GeneralInfo.MyTB.Adhesion_Mode <> index2 Then
                    Dim st1 As Integer = mystage
                    Dim st2 As Integer = st1
                    If Me.ApplyToAllStages(CountryLookup.Project3D.DesignSections(myds)) Then
                        st1 = 0
                        st2 = CountryLookup.Project3D.DesignSections(myds).Stages.Count - 1
                    End If
                    For st As Integer = st1 To st2
                        ' Reads SelectedIndex again instead of using index2. Both hold the same
                        ' value here.
                        CountryLookup.Project3D.DesignSections(myds).Stages(st).GeneralInfo.MyTB.Adhesion_Mode = Me.AdhesionModeBox.SelectedIndex
                    Next
                    Dim kl = CStr(Me.AdhesionModeBox.Items(index2))
                    ' Restores the display through SelectedItem rather than Text as in the sibling
                    ' handlers. Assigning the item already selected leaves the index unchanged.
                    Me.AdhesionModeBox.SelectedItem = kl


                    SummaryTableBuilder.ExamineAllLinks(myds, CountryLookup.Project3D.DesignSections)
                    Me.refreshViews()
                    Me.Invalidate()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Changes only panel visibility. The model is updated by the Click handler below.
    ''' </summary>
    Private Sub CHK_ExamineCorrosion_CheckedChanged(a As Object, b As System.EventArgs) Handles ExamineCorrosionCheck.CheckedChanged
        Me.CorrosionPanel.Visible = ExamineCorrosionCheck.Checked
    End Sub
    ''' <summary>
    ''' A WinForms CheckBox raises Click after a user toggle, with Checked already holding the new
    ''' state. Setting Checked in code does not raise Click, so filling the control from code does
    ''' not reach this handler even without the MyTabsAreUpdatingNow guard.
    ''' </summary>
    Private Sub CHK_ExamineCorrosion_Click(a As Object, b As System.EventArgs) Handles ExamineCorrosionCheck.Click
        Dim myDS As Integer
        Try
            myDS = SelectedLoadCase


            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, myDS)

            Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim kl As Boolean = ExamineCorrosionCheck.Checked
            ' If the new state equals the one stored for the current stage, Return leaves before
            ' the relink and redraw at the end.
            If kl = CountryLookup.Project3D.DesignSections(myDS).Stages(mystage).GeneralInfo.ExamineDesignLife Then
                Return
            End If

            Dim st1 As Integer = mystage
            Dim st2 As Integer = st1
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                st1 = 0
                st2 = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If

            ' Inner Try around the loop: a failure partway leaves earlier stages written and still
            ' continues to the relink below.
            Try
                Dim st As Integer
                For st = st1 To st2
                    CountryLookup.Project3D.DesignSections(myDS).Stages(st).GeneralInfo.ExamineDesignLife = kl

                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        ' Sits outside both Try blocks, so the relink and redraw run even when the section lookup
        ' above failed. Only the early Return skips them.
        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        Me.refreshViews()

        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Stores the pile structural code, which is shifted by one against the combo index.
    ''' </summary>
    Private Sub CBX_PileSTRmethod_ChangedIndex(a As Object, b As System.EventArgs) Handles PileStrMethodBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow Then
        Else
            Try
                Dim myds As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
                Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
                Dim index1 = CountryLookup.Project3D.DesignSections(myds).Stages(mystage).GeneralInfo.PileSTRcode

                ' The stored code is one less than the box index. The first item, index 0, is
                ' stored as -1, and the fourth item, index 3, is stored as 2.
                Dim index2 = Me.PileStrMethodBox.SelectedIndex - 1

                If index1 <> index2 Then
                    Dim st1 As Integer = mystage
                    Dim st2 As Integer = st1
                    If Me.ApplyToAllStages(CountryLookup.Project3D.DesignSections(myds)) Then
                        st1 = 0
                        st2 = CountryLookup.Project3D.DesignSections(myds).Stages.Count - 1
                    End If
                    For st As Integer = st1 To st2
                        CountryLookup.Project3D.DesignSections(myds).Stages(st).GeneralInfo.PileSTRcode = CInt(index2)
                    Next
                    ' Adds the one back to turn the stored code into the box item again.
                    Dim kl = CStr(Me.PileStrMethodBox.Items(index2 + 1))
                    Me.PileStrMethodBox.Text = kl

                    SummaryTableBuilder.ExamineAllLinks(myds, CountryLookup.Project3D.DesignSections)
                    Me.refreshViews()
                    Me.Invalidate()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Stores the combo index as the corrosion approach of the stage range, following the same
    ''' guard and change test as the other combo handlers.
    ''' </summary>
    Private Sub CBX_CORMETHOD_ChangedIndex(a As Object, b As System.EventArgs) Handles CorMethodComboBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow Then
        Else
            Try
                Dim myds As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
                Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
                Dim index2 = Me.CorMethodComboBox.SelectedIndex

                If CountryLookup.Project3D.DesignSections(myds).Stages(mystage).GeneralInfo.CorrosionApproach <> index2 Then
                    Dim st1 As Integer = mystage
                    Dim st2 As Integer = st1
                    If Me.ApplyToAllStages(CountryLookup.Project3D.DesignSections(myds)) Then
                        st1 = 0
                        st2 = CountryLookup.Project3D.DesignSections(myds).Stages.Count - 1
                    End If
                    For st As Integer = st1 To st2
                        CountryLookup.Project3D.DesignSections(myds).Stages(st).GeneralInfo.CorrosionApproach = CInt(index2)
                    Next
                    Dim kl = CStr(Me.CorMethodComboBox.Items(index2))
                    Me.CorMethodComboBox.Text = kl
                    SummaryTableBuilder.ExamineAllLinks(myds, CountryLookup.Project3D.DesignSections)
                    Me.refreshViews()
                    Me.Invalidate()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs on LostFocus, and on Enter through the KeyDown handler below. It parses, clamps and
    ''' stores the design time for the stage range, then relinks and redraws.
    ''' </summary>
    Private Sub TXT_DESIGNTIME_Validated(a As Object, b As System.EventArgs) Handles DesignTimeTextBox.LostFocus
        Dim myDS As Integer
        Dim mystage As Integer
        Try
            myDS = SelectedLoadCase


            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, myDS)
            mystage = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage

            ' The sender is an Object, so Text is read late-bound and converted to Double by
            ' Visual Basic. Non-numeric text throws and jumps to the outer Catch.
            Dim kl As Double = a.Text
            ' Applies a lower bound from BinaryResources.GetDouble(8). An entry below that floor
            ' is raised to it before the change test, so an entry that clamps to the stored value
            ' counts as no change.
            kl = Math.Max(kl, BinaryResources.GetDouble(8))
            If kl = CountryLookup.Project3D.DesignSections(myDS).Stages(mystage).GeneralInfo.TimeDesign Then
                Return
            End If


            Dim st1 As Integer = mystage
            Dim st2 As Integer = st1
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                st1 = 0

                st2 = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If


            Try
                Dim st As Integer
                For st = st1 To st2
                    CountryLookup.Project3D.DesignSections(myDS).Stages(st).GeneralInfo.TimeDesign = kl


                Next
            Catch ex As Exception
            End Try

            ' Writes the clamped value back so the box shows exactly what was stored.
            Me.DesignTimeTextBox.Text = kl
        Catch ex As Exception

            ' When parsing or lookup fails, the box is reset to the stored TimeDesign. If even
            ' that lookup fails, it falls back to BinaryResources.GetInt(54).
            Try
                DesignTimeTextBox.Text = CountryLookup.Project3D.DesignSections(myDS).Stages(mystage).GeneralInfo.TimeDesign
            Catch exEE As Exception
                DesignTimeTextBox.Text = BinaryResources.GetInt(54)
            End Try
        End Try

        ' Also runs after a failed parse, because it sits outside the Try. Only the
        ' unchanged-value Return skips it.
        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        Me.refreshViews()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' KeyValue 13 is the Enter key, compared here through its string form.
    ''' </summary>
    Private Sub TXT_DESIGNTIME_KeyPressed(a As Object, b As KeyEventArgs) Handles DesignTimeTextBox.KeyDown
        Try
            If b.KeyValue.ToString = "13" Then
                ' Passes Nothing as the event args. The validation handler reads only the sender.
                TXT_DESIGNTIME_Validated(a, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the helical pile support editor for the parent section and the selected load case's
    ''' current stage. The model is relinked and redrawn only when GetValues returns True.
    ''' </summary>
    Private Sub BTN_EditPile_Click(a As Object, b As System.EventArgs) Handles EditPileButton.Click
        Dim mydS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
        Dim mystage = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage

        Dim bb As New FRM_HelicalPileSupport(0, mystage, mydS, False)
        If bb.GetValues Then

            SummaryTableBuilder.ExamineAllLinks(mydS, CountryLookup.Project3D.DesignSections)
            Me.refreshViews()

            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Ties two controls to the check state: the panel is hidden and the group disabled whenever
    ''' settlement analysis is off.
    ''' </summary>
    Private Sub CHK_PerformSettlement_CheckedChanged(a As Object, b As System.EventArgs) Handles PerformSettlementCheck.CheckedChanged
        Me.SettlementPanel.Visible = PerformSettlementCheck.Checked
        Me.SettlementGroup.Enabled = PerformSettlementCheck.Checked
    End Sub
    ''' <summary>
    ''' Stores the settlement-analysis flag across the stage range, using the same unchanged test,
    ''' nested Try blocks and unconditional refresh as the corrosion Click handler.
    ''' </summary>
    Private Sub CHK_PerformSettlement_Click(a As Object, b As System.EventArgs) Handles PerformSettlementCheck.Click
        Dim myDS As Integer
        Try
            myDS = SelectedLoadCase
            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, myDS)

            Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim kl As Boolean = PerformSettlementCheck.Checked
            If kl = CountryLookup.Project3D.DesignSections(myDS).Stages(mystage).GeneralInfo.PerformSettlementAnalysis Then
                Return
            End If

            Dim st1 As Integer = mystage
            Dim st2 As Integer = st1
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                st1 = 0
                st2 = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If

            Try
                Dim st As Integer
                For st = st1 To st2
                    CountryLookup.Project3D.DesignSections(myDS).Stages(st).GeneralInfo.PerformSettlementAnalysis = kl
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        Me.refreshViews()

        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Unlike the sibling handlers, this always writes every stage from 0 to Count-1 and ignores
    ''' ApplyToAllStages. The optimization flag therefore stays the same across all stages of the
    ''' section.
    ''' </summary>
    Private Sub CHK_SETTLE_USEOPT_Click(a As Object, b As System.EventArgs) Handles SettleUseOptCheckBox.Click
        Dim myDS As Integer
        Try
            myDS = SelectedLoadCase
            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, myDS)

            Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim kl As Boolean = SettleUseOptCheckBox.Checked
            If kl = CountryLookup.Project3D.DesignSections(myDS).Stages(mystage).GeneralInfo.Settlement_UseForOptimization Then
                Return
            End If

            ' The range is fixed here. The change test still compares only against the current
            ' stage's stored flag.
            Dim st1 As Integer = 0
            Dim st2 As Integer = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1


            Try
                Dim st As Integer
                For st = st1 To st2
                    CountryLookup.Project3D.DesignSections(myDS).Stages(st).GeneralInfo.Settlement_UseForOptimization = kl
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        Me.refreshViews()

        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Stores whether the capacity is defined from settlement, following the same pattern as the
    ''' other check-box Click handlers.
    ''' </summary>
    Private Sub CHK_DefineCapfromPY_Click(a As Object, b As System.EventArgs) Handles DefineCapFromPyCheck.Click
        Dim myDS As Integer
        Try
            myDS = SelectedLoadCase
            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, myDS)

            Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim kl As Boolean = DefineCapFromPyCheck.Checked
            If kl = CountryLookup.Project3D.DesignSections(myDS).Stages(mystage).GeneralInfo.DefineCapFromSettlement Then
                Return
            End If

            Dim st1 As Integer = mystage
            Dim st2 As Integer = st1
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                st1 = 0
                st2 = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If

            Try
                Dim st As Integer
                For st = st1 To st2
                    CountryLookup.Project3D.DesignSections(myDS).Stages(st).GeneralInfo.DefineCapFromSettlement = kl
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        Me.refreshViews()

        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Stores whether settlement includes corrosion, over the current stage or all stages as
    ''' ApplyToAllStages decides.
    ''' </summary>
    Private Sub CHK_Settlement_IncludeCorrosion_Click(a As Object, b As System.EventArgs) Handles SettlementCorrosionCheck.Click
        Dim myDS As Integer
        Try
            myDS = SelectedLoadCase
            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, myDS)

            Dim mystage As Integer = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            Dim kl As Boolean = SettlementCorrosionCheck.Checked
            If kl = CountryLookup.Project3D.DesignSections(myDS).Stages(mystage).GeneralInfo.Settlement_IncludeCorrosion Then
                Return
            End If

            Dim st1 As Integer = mystage
            Dim st2 As Integer = st1
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                st1 = 0
                st2 = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If

            Try
                Dim st As Integer
                For st = st1 To st2
                    CountryLookup.Project3D.DesignSections(myDS).Stages(st).GeneralInfo.Settlement_IncludeCorrosion = kl
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        Me.refreshViews()

        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Opens the pile criteria dialog. When GetVals returns True, every design section is reset
    ''' rather than a single section being relinked.
    ''' </summary>
    Private Sub BTN_PY_Criteria_Click(a As Object, b As System.EventArgs) Handles PyCriteriaButton.Click

        Dim bb As New FRM_PileCriteria

        If bb.GetVals Then
            ' Resets the whole collection through CountryLookup.DesignSections, not the
            ' Project3D.DesignSections collection used by the other handlers.
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections)
            Me.refreshViews()

            Me.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Parses the shaft settlement Rm value from the sender's text and clamps it to a range. It
    ''' then stores the value for the stage range and relinks and redraws, as the design-time
    ''' handler does.
    ''' </summary>
    Private Sub TXT_Rm_Validated(a As Object, b As System.EventArgs) Handles RmTextBox.LostFocus
        Dim myDS As Integer
        Dim mystage As Integer
        Try
            myDS = SelectedLoadCase


            myDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, myDS)
            mystage = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage

            Dim kl As Double = a.Text
            ' First raises the value to the lower bound from GetDouble(102), then caps it at
            ' GetDouble(93). Because Min runs last, the cap decides the result if the two bounds
            ' ever cross.
            kl = Math.Max(kl, BinaryResources.GetDouble(102))
            kl = Math.Min(kl, BinaryResources.GetDouble(93))
            If kl = CountryLookup.Project3D.DesignSections(myDS).Stages(mystage).GeneralInfo.Settlement_Shaft_RM Then
                Return
            End If


            Dim st1 As Integer = mystage
            Dim st2 As Integer = st1
            If ApplyToAllStages(CountryLookup.Project3D.DesignSections(myDS)) Then
                st1 = 0
                st2 = CountryLookup.Project3D.DesignSections(myDS).Stages.Count - 1
            End If


            Try
                Dim st As Integer
                For st = st1 To st2
                    CountryLookup.Project3D.DesignSections(myDS).Stages(st).GeneralInfo.Settlement_Shaft_RM = kl

                Next
            Catch ex As Exception
            End Try
            ' Shows the clamped value, so an out-of-range entry is replaced by the bound actually
            ' stored.
            Me.RmTextBox.Text = kl
        Catch ex As Exception

            Try
                RmTextBox.Text = CountryLookup.Project3D.DesignSections(myDS).Stages(mystage).GeneralInfo.Settlement_Shaft_RM
            Catch exEE As Exception
                ' Last fallback when even the stored Rm cannot be read: the box gets
                ' BinaryResources.GetInt(15).
                RmTextBox.Text = BinaryResources.GetInt(15)
            End Try
        End Try

        ' Runs after both success and failure of the parse. Only the unchanged-value Return above
        ' skips it.
        SummaryTableBuilder.ExamineAllLinks(myDS, CountryLookup.Project3D.DesignSections)
        Me.refreshViews()
        Me.Invalidate()
    End Sub


End Class
