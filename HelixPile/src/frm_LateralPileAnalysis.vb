''' <summary>
''' Edits the lateral pile analysis assumptions of one design-section stage in a modal dialog. The
''' constructor loads the stage's settings into the controls, blocks on ShowDialog, and copies the
''' controls back only if OK was pressed. The copy goes to one section or all sections, and to one
''' stage or all stages. The two grids are filled by the Update methods and read back by the
''' matching Get methods. The shared head-iteration flag is the one value that outlives the dialog.
''' </summary>
Public Class FRM_LateralPileAnalysis
    ''' <summary>
    ''' Set only by the OK button; Cancel or closing the window leaves it False, so nothing is
    ''' written back.
    ''' </summary>
    Public GetValues As Boolean
    ' The "apply as global option" check of the head iteration; kept for the session, shown again on the next opening.
    Private Shared UseIterationMethoForHead As Boolean

    ''' <summary>
    ''' nDES and iST are indexes into CountryLookup.DesignSections and its Stages; the controls are
    ''' filled from that one stage before the dialog opens.
    ''' </summary>
    Public Sub New(ByRef nDES As Integer, ByRef iST As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        UpdatePYpileData(CountryLookup.DesignSections(nDES).Stages(iST).GeneralInfo.LateralAssume)
        DxValueColumn.HeaderText = DxValueColumn.HeaderText & "" & CountryLookup.GeneralInfo.d & ""
        PyDColumn.HeaderText = PyDColumn.HeaderText & "" & CountryLookup.GeneralInfo.pan & ""
        DxReportLabel2.Text = CountryLookup.GeneralInfo.d
        ' Blocks until the form hides; OK and Cancel hide rather than close, so the controls can
        ' still be read below.
        Me.ShowDialog()
        If GetValues Then
            ' With all sections chosen, every section gets the same values at stage iST, or at all
            ' its stages, and the whole collection is reset; otherwise only section nDES is
            ' written and reset.
            If ApplyToAllSectionsCheck2.Checked Then
                For IG = 0 To CountryLookup.DesignSections.GetUpperBound(0)
                    GetDS_PY(CountryLookup.DesignSections(IG), iST)
                Next
                MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.DesignSections)
            Else
                GetDS_PY(CountryLookup.DesignSections(nDES), iST)
                MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.DesignSections(nDES), False)
            End If
        End If
    End Sub

    Private Sub CHK_Cyclic_CheckedChanged(sender As Object, e As EventArgs) Handles CyclicLoadingCheck.CheckedChanged
        CyclePanel.Visible = CyclicLoadingCheck.Checked
    End Sub
    ''' <summary>
    ''' Pushes stored assumptions into the controls; the checkbox handlers then show or hide the
    ''' cyclic, p-y and tolerance panels to match.
    ''' </summary>
    Private Sub UpdatePYpileData(ByRef p As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions)
        CyclicLoadingCheck.Checked = p.IsCyclicLoading
        NonLinearCheck2.Checked = p.NonLinearPile
        CycleCountBox.Text = p.NoCycles
        HeadFixedCheck.Checked = p.HeadIsFixedForRotation
        UsePyMultipliersCheck.Checked = p.UsePYmultipliers
        CyclicDeflectionCheck2.Checked = p.EstimatePropertiesFromSPTOrCPT
        ReportAtDxCheck2.Checked = p.ReportAtDXlevel
        DxReportBox2.Text = p.DXreport
        IgnoreGeorgiadisCheck2.Checked = p.IgnoreGeorgiadisCorrect
        PDeltaEffectsCheck2.Checked = p.IncludePdeltaEffects
        ApplyGlobalOptionCheck2.Checked = UseIterationMethoForHead

        ' Adding and deleting rows is enabled after filling, so the grid carries a trailing new
        ' row that the Get methods skip.
        UpdateDXgrid(p, DxGrid)
        DxGrid.AllowUserToAddRows = True
        DxGrid.AllowUserToDeleteRows = True

        UpdatePYgrid(p, PyGrid)
        PyGrid.AllowUserToAddRows = True
        PyGrid.AllowUserToDeleteRows = True

        TolerancePercentBox2.Text = p.CustomTolerancePercent
        UseCustomToleranceCheck2.Checked = p.UseCustomTolerance
    End Sub
    ''' <summary>
    ''' Builds a string table with row 0 holding each entry's index and row 1 its value; column 0 is
    ''' left unfilled. For three DX values the table is 2 by 4, with columns 1 to 3 used.
    ''' </summary>
    Private Sub UpdateDXgrid(ByRef p As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef gv As DataGridView)
        gv.Rows.Clear()
        If Not p.DX Is Nothing Then
            Dim NcolDX As Integer = p.DX.GetUpperBound(0)
            Dim d(0 To 1, 0 To NcolDX + 1) As String
            For i = 0 To NcolDX
                d(0, i + 1) = i
                d(1, i + 1) = p.DX(i)
            Next
            SummaryTableBuilder.GenerateGridFromString(gv, d, False)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds DX from column 0 of every committed row and sorts it; with only the new row, Ncol
    ''' stays -1 and DX stays Nothing.
    ''' </summary>
    Private Sub GetDXgrid(ByRef p As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef gv As DataGridView)
        p.DX = Nothing
        ' A nonzero row count converts to True, so an empty grid skips the loop.
        If (gv.Rows.Count) Then
            Dim Ncol As Integer = -1
            For i = 0 To gv.Rows.Count - 1
                If gv.Rows(i).IsNewRow Then Continue For
                Ncol += 1
                ReDim Preserve p.DX(Ncol)
                p.DX(Ncol) = gv.Item(0, i).Value
            Next
            If Ncol > -1 Then
                GeometryHelpers.Array_Sort(p.DX, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same layout as UpdateDXgrid, but rows 1 to 3 hold each multiplier's D, P and y.
    ''' </summary>
    Private Sub UpdatePYgrid(ByRef p As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef gv As DataGridView)
        gv.Rows.Clear()
        If Not p.PYmult Is Nothing Then
            Dim NcolDX As Integer = p.PYmult.GetUpperBound(0)
            Dim d(0 To 3, 0 To NcolDX + 1) As String
            For i = 0 To NcolDX
                d(0, i + 1) = i
                d(1, i + 1) = p.PYmult(i).D
                d(2, i + 1) = p.PYmult(i).P
                d(3, i + 1) = p.PYmult(i).y
            Next
            SummaryTableBuilder.GenerateGridFromString(gv, d, False)
        End If
    End Sub
    ''' <summary>
    ''' Reads columns 0 to 2 of each committed row as D, P and y, growing PYmult one entry per row.
    ''' </summary>
    Private Sub GetPYgrid(ByRef p As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef gv As DataGridView)
        p.PYmult = Nothing
        If (gv.Rows.Count) Then
            Dim Ncol As Integer = -1
            For i = 0 To gv.Rows.Count - 1
                If Not gv.Rows(i).IsNewRow Then
                    Ncol += 1
                    ReDim Preserve p.PYmult(Ncol)
                    p.PYmult(Ncol).D = gv.Item(0, i).Value
                    p.PYmult(Ncol).P = gv.Item(1, i).Value
                    p.PYmult(Ncol).y = gv.Item(2, i).Value
                End If
                p.SortPYmult()
            Next
        End If
    End Sub

    ''' <summary>
    ''' The full settings go to stage iST, or to every stage of ds when all stages are checked. For
    ''' four stages and iST = 2 with the box unchecked, only stage 2 changes.
    ''' </summary>
    Private Sub GetDS_PY(ByRef ds As SummaryTableBuilder.DesignSection, ByRef iST As Integer)
        Dim s1 As Integer = iST
        Dim S2 As Integer = iST
        If ApplyToAllStagesCheck2.Checked Then
            s1 = 0
            S2 = ds.Stages.Count - 1
        End If
        For i = s1 To S2
            GetPYpileData(ds.Stages(i).GeneralInfo.LateralAssume)
        Next
        ' The report level and its flag are copied to every stage whatever the stage choice, so
        ' all stages report at the same depth.
        For i = 0 To ds.Stages.Count - 1
            ds.Stages(i).GeneralInfo.LateralAssume.DXreport = DxReportBox2.Text
            ds.Stages(i).GeneralInfo.LateralAssume.ReportAtDXlevel = ReportAtDxCheck2.Checked
        Next
    End Sub
    Private Sub GetPYpileData(ByRef p As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions)
        p.IsCyclicLoading = CyclicLoadingCheck.Checked
        p.NonLinearPile = NonLinearCheck2.Checked
        p.NoCycles = CycleCountBox.Text
        p.HeadIsFixedForRotation = HeadFixedCheck.Checked
        p.UsePYmultipliers = UsePyMultipliersCheck.Checked
        p.EstimatePropertiesFromSPTOrCPT = CyclicDeflectionCheck2.Checked
        p.DXreport = DxReportBox2.Text
        p.ReportAtDXlevel = ReportAtDxCheck2.Checked
        p.IgnoreGeorgiadisCorrect = IgnoreGeorgiadisCheck2.Checked
        ' Writes the shared flag, not a field of p, so it is the same for every stage and section
        ' written.
        UseIterationMethoForHead = ApplyGlobalOptionCheck2.Checked
        p.CustomTolerancePercent = TolerancePercentBox2.Text
        p.UseCustomTolerance = UseCustomToleranceCheck2.Checked
        p.IncludePdeltaEffects = PDeltaEffectsCheck2.Checked
        GetDXgrid(p, DxGrid)
        GetPYgrid(p, PyGrid)
    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton2.Click
        GetValues = True
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton2.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' A fresh assumptions object supplies the DX shown; if its DX is Nothing the grid is just
    ''' cleared. Nothing is stored until OK.
    ''' </summary>
    Private Sub BTN_RESET_DX_Click(sender As Object, e As EventArgs) Handles ResetDxButton.Click
        Dim p = New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
        UpdateDXgrid(p, DxGrid)
    End Sub

    Private Sub CHK_UsePYmult_CheckedChanged(sender As Object, e As EventArgs) Handles UsePyMultipliersCheck.CheckedChanged
        PyGroup.Visible = UsePyMultipliersCheck.Checked
    End Sub

    ''' <summary>
    ''' Fills the grid from SetDefaultPYmult on a new object; the stage's own list changes only when
    ''' OK copies the grid back.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles ResetPyButton.Click
        Dim p = New MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
        p.SetDefaultPYmult()
        UpdatePYgrid(p, PyGrid)
    End Sub

    Private Sub CHK_UseCustomTol_CheckedChanged(sender As Object, e As EventArgs) Handles UseCustomToleranceCheck2.CheckedChanged
        CustomTolerancePanel2.Visible = UseCustomToleranceCheck2.Checked
    End Sub
End Class
