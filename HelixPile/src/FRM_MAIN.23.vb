Imports Dima.DesignManager
Imports System.Math
Imports System.ComponentModel
Imports Clipper2Lib
Imports DeepEx
Imports DeepEx.OpenGL_GridTool
Imports OpenTK

Imports DeepEx.CAD3D.MySolidBuilder
Imports DeepEx.CAD3D
Imports DeepEx.SolidOperations
Imports DeepEx.Utils
Imports DeepEx.Math3D
Imports DeepEx.DataStructures
Imports Newtonsoft.Json
Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form


    Private Sub TOG_RES_Xaxis_Click(sender As Object, e As EventArgs) Handles ResXAxisToggle.Click, XAxisToggle.Click, XAxisToggle2.Click
        ' sender is accessed late-bound, so the same code serves all three toggles. Its Pressed
        ' state is converted and stored as BaseUnitIndex.
        LateralPileDrawing.DrawingSettings.BaseUnitIndex = sender.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' Finds a tab captioned _ThisCap_Plan and, if present, calls Focus on it and returns, so the
    ''' plan tab is created at most once. Otherwise it hosts a new FRM_DrawPlanNew for the selected
    ''' section in a new tab, records the pair and selects the tab. Any exception is swallowed,
    ''' which can leave a half-built tab.
    ''' </summary>
    Private Sub BTN_DS_PLAN_Click(sender As Object, e As EventArgs) Handles DsPlanButton.Click, PlanButton.Click
        Dim MyTabPage As TabPage
        Try
            For Each atab As TabPage In DesignSectionTabs.TabPages
                If atab.Text = _ThisCap_Plan Then
                    atab.Focus()
                    Exit Sub
                End If
            Next
            Dim FRM_planview As New FRM_DrawPlanNew(SelectedLoadCase, False)
            MyTabPage = New TabPage(_ThisCap_Plan)
            MyTabPage.Controls.Add(FRM_planview)
            ' tabFormHashPlan maps the tab page to its plan form. A new TabPage is created each
            ' time, so the key never repeats.
            tabFormHashPlan.Add(MyTabPage, FRM_planview)
            DesignSectionTabs.TabPages.Add(MyTabPage)
            DesignSectionTabs.SelectTab(MyTabPage)

            ' ResultsTab is set on the selected section itself, not on its parent as the value
            ' handlers below use.
            MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).ResultsTab = MyTabPage
            FRM_planview.Dock = DockStyle.Fill

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the same FRM_DrawPlanNew as the plan button but with True, under the _ThisCap_Frame3D
    ''' caption. Add3DtabOrFocus checks the same caption, so whichever creates that tab first blocks
    ''' the other. This tab is not recorded in a lookup table. The form is constructed outside the
    ''' Try, so a constructor exception is not caught here.
    ''' </summary>
    Private Sub Add_Frame3D_ViewTab()
        For Each atab As TabPage In DesignSectionTabs.TabPages
            If atab.Text = _ThisCap_Frame3D Then
                atab.Focus()
                Exit Sub
            End If
        Next
        Dim FRM_planview As New FRM_DrawPlanNew(SelectedLoadCase, True)
        Try
            Dim MyTabPage = New TabPage(_ThisCap_Frame3D)
            MyTabPage.Controls.Add(FRM_planview)
            DesignSectionTabs.TabPages.Add(MyTabPage)
            DesignSectionTabs.SelectTab(MyTabPage)

            MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).ResultsTab = MyTabPage
            FRM_planview.Dock = DockStyle.Fill

        Catch ex As Exception
        End Try
    End Sub
#Region "VIEW"
    ''' <summary>
    ''' Skipped while MyTabsAreUpdatingNow is set, so filling the control from project data does not
    ''' write back. The value is stored on the parent design section and the views refresh even if
    ''' storing failed.
    ''' </summary>
    Private Sub NUM_ViewY_Validated(sender As Object, e As EventArgs) Handles ViewYInput.Validated, ViewYInput.LostFocus
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Try
            Dim DesignSelectionKey = SelectedLoadCase
            DesignSelectionKey = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, DesignSelectionKey)
            MOD_3D_Project.Project3D.DesignSections(DesignSelectionKey).ViewY = Convert.ToDouble(ViewYInput.Value)
        Catch ex As Exception
        End Try
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub NUM_ResultAxesZ_KeyPressed(sender As Object, e As KeyEventArgs) Handles ViewYInput.KeyDown
        Dim args As System.EventArgs
        Try
            If e.KeyValue.ToString() = ChrW(Keys.Enter).ToString Then
                ' args is passed without a value. The validation handler never reads its
                ' arguments.
                NUM_ViewY_Validated(sender, args)
                ViewYInput.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub NUM_ResultAxesZ_ValueChanged(sender As Object, e As EventArgs) Handles ViewYInput.ValueChanged
        ' Routing ValueChanged to the same handler stores each change at once. A single edit can
        ' therefore write and refresh several times through ValueChanged, Validated and LostFocus.
        NUM_ViewY_Validated(sender, e)
    End Sub
    ''' <summary>
    ''' Same pattern as NUM_ViewY_Validated, storing ViewWidth on the parent section.
    ''' </summary>
    Private Sub NUM_ViewWidth_Validated(sender As Object, e As EventArgs) Handles ViewWidthInput.Validated, ViewWidthInput.LostFocus
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Try
            Dim DesignSelectionKey = SelectedLoadCase
            DesignSelectionKey = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, DesignSelectionKey)
            MOD_3D_Project.Project3D.DesignSections(DesignSelectionKey).ViewWidth = Convert.ToDouble(ViewWidthInput.Value)
        Catch ex As Exception
        End Try
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub NUM_ViewWidth_KeyPressed(sender As Object, e As KeyEventArgs) Handles ViewWidthInput.KeyDown
        Dim args As System.EventArgs
        Try
            If e.KeyValue.ToString() = ChrW(Keys.Enter).ToString Then
                NUM_ViewWidth_Validated(sender, args)
                ViewWidthInput.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub NUM_ViewWidth_ValueChanged(sender As Object, e As EventArgs) Handles ViewWidthInput.ValueChanged
        ' As with ViewY, every value change is written immediately.
        NUM_ViewWidth_Validated(sender, e)
    End Sub
#End Region

    ''' <summary>
    ''' Each cap toggle's Tag names a layer. Clicking the toggle of the active layer releases it and
    ''' sets ActiveLayer to 0. Otherwise a pressed toggle makes its Tag active, and SelectedNode is
    ''' cleared and the FEM toggles released, so a cap layer and a node are never selected together.
    ''' </summary>
    Private Sub TOG_RES_CAP_DYY_Click(sender As Object, e As EventArgs) Handles CapDyyToggle1.Click, CapDyyToggle2.Click, CapDownwardToggle.Click, CapDyyToggle4.Click, CapDyyToggle5.Click, CapDyyToggle6.Click, CapDyyToggle7.Click, CapReleaseToggle.Click
        If ActiveLayer = sender.Tag Then
            sender.Pressed = False
            ActiveLayer = 0
        Else
            If sender.Pressed Then
                ActiveLayer = sender.Tag
            End If
            ' This runs even when the clicked toggle was released rather than pressed.
            SelectedNode = -1
            depresssoil()
        End If
        refreshViews()
    End Sub
    ''' <summary>
    ''' Releases the nine toggles handled by TOG_RESFEM_Click. A toggle added to that handler needs
    ''' a line here too.
    ''' </summary>
    Sub depresssoil()
        ResfemToggle.Pressed = False
        ResfemSecondToggle.Pressed = False
        ResfemThirdToggle.Pressed = False
        ResfemFourthToggle.Pressed = False
        ResfemFifthToggle.Pressed = False
        ResfemSixthToggle.Pressed = False
        ResfemSeventhToggle.Pressed = False
        ResfemEighthToggle.Pressed = False
        ResfemNinthToggle.Pressed = False
    End Sub
    ''' <summary>
    ''' Releases the eight toggles handled by TOG_RES_CAP_DYY_Click, mirroring depresssoil.
    ''' </summary>
    Sub depressCap()
        CapDownwardToggle.Pressed = False
        CapDyyToggle6.Pressed = False
        CapDyyToggle7.Pressed = False
        CapDyyToggle1.Pressed = False
        CapDyyToggle2.Pressed = False
        CapDyyToggle4.Pressed = False
        CapDyyToggle5.Pressed = False
        CapReleaseToggle.Pressed = False
    End Sub
    Private Sub TOG_RESFEM_Click(sender As Object, e As EventArgs) Handles ResfemToggle.Click, ResfemSecondToggle.Click, ResfemThirdToggle.Click, ResfemFourthToggle.Click, ResfemFifthToggle.Click, ResfemSixthToggle.Click, ResfemSeventhToggle.Click, ResfemEighthToggle.Click, ResfemNinthToggle.Click
        ' Mirror of the cap handler. Clicking the selected node's toggle clears SelectedNode to
        ' -1. Pressing another selects its Tag, clears ActiveLayer and the cap toggles, and opens
        ' or focuses the 3D tab.
        If SelectedNode = sender.Tag Then
            sender.Pressed = False
            SelectedNode = -1
        Else
            If sender.Pressed Then
                SelectedNode = sender.Tag
                ActiveLayer = 0
                depressCap()
                Add3DtabOrFocus()
            End If
        End If
        refreshViews()
    End Sub
    Private Sub BTN_PileCap3D_Click(sender As Object, e As EventArgs) Handles PileCap3DButton.Click
        Add3DtabOrFocus()
    End Sub

    ''' <summary>
    ''' Opens the 3D view at most once per caption. Its extents come from the selected section's
    ''' ProjectInfo: lx = Left + Right, ly copies lx, and lz = Top. For example, Left 5, Right 7 and
    ''' Top 10 give a 12 by 12 by 10 view.
    ''' </summary>
    Private Sub Add3DtabOrFocus()
        Try
            For Each atab As TabPage In DesignSectionTabs.TabPages
                If atab.Text = _ThisCap_Frame3D Then
                    atab.Focus()
                    Exit Sub
                End If
            Next
            Dim lx, ly, lz As Double
            lx = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).ProjectInfo.Left + MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).ProjectInfo.Right
            ly = lx
            lz = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).ProjectInfo.Top
            Dim FRM_3dview As New FRM_3DVIEW(lx, ly, lz)
            Dim MyTabPage = New TabPage(_ThisCap_Frame3D)
            MyTabPage.Controls.Add(FRM_3dview)
            ' Unlike Add_Frame3D_ViewTab, this tab is recorded in tabFormHash3D with its form.
            tabFormHash3D.Add(MyTabPage, FRM_3dview)
            DesignSectionTabs.TabPages.Add(MyTabPage)
            DesignSectionTabs.SelectTab(MyTabPage)

            MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).ResultsTab = MyTabPage
            FRM_3dview.Dock = DockStyle.Fill

        Catch ex As Exception
        End Try
    End Sub

    Private Sub TOG_ADD_PILE_Click(sender As Object, e As EventArgs) Handles AddPileToggle.Click
        ' The toggle's Tag identifies the command, and its pressed state tells DeepCommandManager
        ' whether to enter or leave it.
        DeepCommandManager.PushButton(AddPileToggle.Tag, sender.Pressed)
    End Sub
    Private Sub TOG_PILECAP_DRAW_Click(sender As Object, e As EventArgs) Handles PileCapDrawToggle.Click
        DeepCommandManager.PushButton(PileCapDrawToggle.Tag, sender.Pressed)
    End Sub
    Private Sub CHK_UsePileAnalysisProfiles_Click(sender As Object, e As EventArgs) Handles UsePileAnalysisProfilesCheck.Click
        Try
            Dim DesignSelectionKey = SelectedLoadCase
            DesignSelectionKey = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, DesignSelectionKey)
            ' Stored on the parent section. ExamineAllLinks runs inside the same Try, so it is
            ' skipped if the store fails.
            MOD_3D_Project.Project3D.DesignSections(DesignSelectionKey).UseDeepFoundation = UsePileAnalysisProfilesCheck.Checked
            MOD_DesignSection.ExamineAllLinks(DesignSelectionKey, MOD_3D_Project.Project3D.DesignSections)
        Catch ex As Exception
        End Try
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub CBX_Helical_Su_Disturbance_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HelicalDisturbanceComboBox.SelectedIndexChanged
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Try
            Dim ds = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, SelectedLoadCase)
            Dim l = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            ' Combo positions are shifted down by one: position 0 stores -1 and position 2 stores
            ' 1. Nothing is written when the stored value already matches.
            Dim theselect = HelicalDisturbanceComboBox.SelectedIndex - 1
            If Not MOD_3D_Project.Project3D.DesignSections(ds).Stages(l).GeneralInfo.DistrubanceMethodHelical_Clays = theselect Then
                Dim i0 As Integer = l
                Dim sc = i0
                Dim ec = i0
                ' When ApplyToAllStages holds, the range becomes 0 to Count - 1, covering every
                ' stage of the parent. Otherwise only stage l is written.
                If ApplyToAllStages(CountryLookup.Project3D.DesignSections(ds)) Then
                    sc = 0
                    ec = MOD_3D_Project.Project3D.DesignSections(ds).Stages.Count - 1
                End If
                For sc = sc To ec
                    MOD_3D_Project.Project3D.DesignSections(ds).Stages(sc).GeneralInfo.DistrubanceMethodHelical_Clays = HelicalDisturbanceComboBox.SelectedIndex - 1
                Next
                ' Items(theselect + 1) is the item at the current SelectedIndex, so the selection
                ' is set back to the item already chosen.
                Dim a0 = CStr(HelicalDisturbanceComboBox.Items(theselect + 1))
                HelicalDisturbanceComboBox.SelectedItem = a0
                MOD_DesignSection.ExamineAllLinks(ds, MOD_3D_Project.Project3D.DesignSections)
                refreshViews()
                Me.Invalidate()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CHK_UseSeismic_CheckedChanged(sender As Object, e As EventArgs) Handles EquipmentCheck.CheckedChanged
        ' Runs on every CheckedChanged, including programmatic ones, so the panel's enabled state
        ' always follows the check box.
        SeismicPanel.Enabled = EquipmentCheck.Checked
    End Sub
    ''' <summary>
    ''' Writes EQ_Use for the current stage of the parent only, with no apply-to-all prompt. Before
    ''' that it passes two fixed indices to ReportModule.SelectConfigTextByIndex.
    ''' </summary>
    Private Sub CHK_UseEQ_Click(sender As Object, e As EventArgs) Handles EquipmentCheck.Click
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Dim seisvar = EquipmentCheck.Checked
        Dim ds As Integer
        Try
            Dim ls = 3369
            ReportModule.SelectConfigTextByIndex(ls)
            ls = 2258
            ReportModule.SelectConfigTextByIndex(ls)
            Dim l = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            ds = SelectedLoadCase
            ds = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, ds)
            MOD_3D_Project.Project3D.DesignSections(ds).Stages(l).EQ_Use = EquipmentCheck.Checked
            SeismicPanel.Enabled = EquipmentCheck.Checked
        Catch ex As Exception
        End Try
        ' ds stays 0 if the lookup in the Try failed. ExamineAllLinks is outside the Try, so its
        ' exceptions are not caught here.
        MOD_DesignSection.ExamineAllLinks(ds, MOD_3D_Project.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Stores EQ_ax for the current stage of the parent. It skips while tabs are updating and
    ''' relinks and refreshes after every attempt.
    ''' </summary>
    Private Sub RTXT_aX_Validated(sender As Object, e As EventArgs) Handles AxNumericUpDown.Validated
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Dim ds As Integer
        Try
            ds = SelectedLoadCase
            ds = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, ds)
            Dim l = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            MOD_3D_Project.Project3D.DesignSections(ds).Stages(l).EQ_ax = Convert.ToDouble(AxNumericUpDown.Value)
        Catch ex As Exception
        End Try
        MOD_DesignSection.ExamineAllLinks(ds, MOD_3D_Project.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub RTXT_aX_KeyPressed(sender As Object, e As KeyEventArgs) Handles AxNumericUpDown.KeyDown
        Dim args As System.EventArgs
        Try
            If e.KeyValue.ToString() = ChrW(Keys.Enter).ToString Then
                ' The handler ignores its arguments, so args can be passed without a value.
                RTXT_aX_Validated(sender, args)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub RTXT_EQ_Ax_ValueChanged(sender As Object, e As EventArgs) Handles AxNumericUpDown.ValueChanged
        ' Each value change writes EQ_ax immediately, not only on validation.
        RTXT_aX_Validated(sender, e)
    End Sub
    ''' <summary>
    ''' Same pattern as RTXT_aX_Validated, for EQ_ay.
    ''' </summary>
    Private Sub RTXT_aY_Validated(sender As Object, e As EventArgs) Handles AyNumericUpDown.Validated
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Dim ds As Integer
        Try
            ds = SelectedLoadCase
            ds = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, ds)
            Dim l = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            MOD_3D_Project.Project3D.DesignSections(ds).Stages(l).EQ_ay = Convert.ToDouble(AyNumericUpDown.Value)
        Catch ex As Exception
        End Try
        MOD_DesignSection.ExamineAllLinks(ds, MOD_3D_Project.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub RTXT_aY_KeyPressed(sender As Object, e As KeyEventArgs) Handles AyNumericUpDown.KeyDown
        Dim args As System.EventArgs
        Try
            If e.KeyValue.ToString() = ChrW(Keys.Enter).ToString Then
                RTXT_aY_Validated(sender, args)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub RTXT_EQ_Ay_ValueChanged(sender As Object, e As EventArgs) Handles AyNumericUpDown.ValueChanged
        ' Each value change writes EQ_ay immediately.
        RTXT_aY_Validated(sender, e)
    End Sub


    ''' <summary>
    ''' Same pattern as RTXT_aX_Validated, for EQ_az. RTXT_az_Validating below runs its range check
    ''' first.
    ''' </summary>
    Private Sub RTXT_aZ_Validated(sender As Object, e As EventArgs) Handles AzNumericUpDown.Validated
        If MyTabsAreUpdatingNow = True Then Exit Sub
        Dim ds As Integer
        Try
            ds = SelectedLoadCase
            ds = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, ds)
            Dim l = MOD_3D_Project.Project3D.DesignSections(SelectedLoadCase).CurrentStage
            MOD_3D_Project.Project3D.DesignSections(ds).Stages(l).EQ_az = Convert.ToDouble(AzNumericUpDown.Value)
        Catch ex As Exception
        End Try
        MOD_DesignSection.ExamineAllLinks(ds, MOD_3D_Project.Project3D.DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub
    Private Sub RTXT_aZ_KeyPressed(sender As Object, e As KeyEventArgs) Handles AzNumericUpDown.KeyDown
        Dim args As System.EventArgs
        Try
            If e.KeyValue.ToString() = ChrW(Keys.Enter).ToString Then
                RTXT_aZ_Validated(sender, args)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks the typed az against _minbyUserf and _maxultimateDecByEq. Outside that range, OK
    ''' replaces the text with the bound and Cancel keeps the typed value: 1.4 with OK becomes 1.
    ''' Text that does not parse sets e.Cancel, which keeps focus on the control.
    ''' </summary>
    Private Sub RTXT_az_Validating(sender As Object, e As CancelEventArgs) Handles AzNumericUpDown.Validating
        Try
            Dim dc = CDbl(sender.Text)
            If dc > _maxultimateDecByEq Then
                If MsgBox("Ultimate safety density factor applied to axial equivalent load [" & dc & "] is greater than code range [0-" & _maxultimateDecByEq & "]!" & vbCrLf &
                          "Press OK to use " & _maxultimateDecByEq & " or Cancel to keep applied value",
                          vbOKCancel, AppTitle & ": " & _ThisCap_Frame3D & " tab (Seismic design parameters)") = MsgBoxResult.Ok Then
                    sender.Text = _maxultimateDecByEq
                End If
            End If
            If dc < _minbyUserf Then
                If MsgBox("User applied factor " & dc & "] is less than minimum allowable value of " & _minbyUserf,
                          vbOKCancel, AppTitle & ": " & _ThisCap_Frame3D & " tab (Seismic design parameters)") = MsgBoxResult.Ok Then
                    sender.Text = _minbyUserf
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    ' Captions of the plan tab and of the 3D frame tab (a tab with the caption is focused, not added again).
    Private Const _ThisCap_Plan As String = "Plan"
    Private Const _ThisCap_Frame3D As String = "3D Frame"
    ' Range of the vertical seismic coefficient az: the loads are factored by (1 - az), so az stays within 0 to 1.
    Private Const _maxultimateDecByEq As Double = 1.0
    ''' <summary>
    ''' Lower bound for the check in RTXT_az_Validating, so any negative az triggers the prompt.
    ''' </summary>
    Private Const _minbyUserf As Double = 0.0
End Class
