' Edits a linear load in a modal dialog. The constructor fills the working copy QL, copies it into
' the controls, then blocks in ShowDialog until OK or Cancel hides the form. Only when OK set
' GetVals does Getfrm copy the control values back into the caller's object. The dynamic
' excitation handlers also write to QL directly while the dialog is open.
Imports System.ComponentModel
Public Class FRM_LinearLoading
    ''' <summary>
    ''' Only the OK handler sets this to True; Cancel or closing the form leaves it False, so
    ''' nothing is written back to the caller's object.
    ''' </summary>
    Public GetVals As Boolean
    ''' <summary>
    ''' Working copy that is shown in the controls; the multiplier handlers update its dynamic
    ''' excitation fields as the user changes them.
    ''' </summary>
    Dim QL As New LinearLoad
    Public Sub New(ByRef LA As Object, ByRef MyN As Integer)
        ' This call is required by the designer.

        InitializeComponent()

        updateTimeHistoriesCombo()
        UpdateLoadTypes(LoadTypeCombo)
        InfoLabel.Text = MOD_3D_Project.GeneralInfo.unitForce
        ' The caller's object gets QL before Updatefrm copies QL into the controls, so the form
        ' shows QL as it stands after that call.
        LA.Updatefrm(QL)
        Updatefrm(QL, MyN)

        ' ShowDialog returns when an OK or Cancel handler calls Hide; the controls keep their
        ' values, so Getfrm can still read them.
        Me.ShowDialog()
        ' LA is passed to a LinearLoad parameter, so the object must convert to LinearLoad at run
        ' time.
        If GetVals Then Getfrm(LA, MyN)
        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' CDbl throws on empty or non-numeric coordinate text, and that exception is not caught here.
    ''' </summary>
    Private Sub Getfrm(ByRef loadData As LinearLoad, ByRef stageIndex As Integer)
        loadData.Name = NameTextBox.Text
        Try

            loadData.Stages(0).StartValue = CDbl(SameAllValueTextBox.Text)
        Catch ex As Exception
            SameAllValueTextBox.Text = ""
        End Try
        loadData.StartX = CDbl(X1TextBox.Text)
        loadData.EndX = CDbl(X2TextBox.Text)

        loadData.StartY = CDbl(Y1TextBox.Text)
        loadData.EndY = CDbl(Y2TextBox.Text)

        loadData.Type = LoadTypeCombo.SelectedIndex
        loadData.IsSameAllStages = SameAllStagesCheckBox.Checked
        loadData.ForceType = ForceTypeCombo.SelectedIndex
        ' With one value for all stages, every existing stage gets that value and the stage count
        ' stays the same. Otherwise the stage list is rebuilt from the grid, one stage per row in
        ' row order.
        If loadData.IsSameAllStages Then
            loadData.Stages(0).EndValue = CDbl(SameAllValueTextBox.Text)
            For i = 0 To loadData.Stages.Count - 1
                loadData.Stages(i).StartValue = CDbl(SameAllValueTextBox.Text)
                loadData.Stages(i).EndValue = CDbl(SameAllValueTextBox.Text)
            Next
        Else
            loadData.Stages.Clear()
            If StageGrid.Rows.Count > 0 Then
                For i = 0 To StageGrid.Rows.Count - 1
                    loadData.Stages.Add(New StageLinearLoadParameters)
                    ' A column 0 value of 1 marks the stage active; any other value marks it
                    ' inactive.
                    If StageGrid.Item(0, i).Value = 1 Then
                        loadData.Stages(i).IsActive = True
                    Else
                        loadData.Stages(i).IsActive = False
                    End If
                    loadData.Stages(i).StartValue = CDbl(StageGrid.Item(1, i).Value)
                    loadData.Stages(i).EndValue = CDbl(StageGrid.Item(2, i).Value)
                Next
            End If
        End If
        ' Clamps the stage index to the last stage, e.g. stageIndex 5 with 3 stages gives 2. The
        ' checkbox then overrides that stage's active flag after the grid values are applied.
        Dim effectiveStage As Integer = Math.Min(stageIndex, loadData.Stages.Count - 1)
        loadData.Stages(effectiveStage).IsActive = IsActiveCheckBox.Checked

        loadData.isDynamicExcitation = DynamicExcitationCheckBox.Checked
        ' The multiplier id is stored only when dynamic excitation is on; otherwise the load keeps
        ' its earlier id.
        If loadData.isDynamicExcitation Then loadData.excitationMultiplierId = MultiplierCombo.SelectedIndex

    End Sub
    ''' <summary>
    ''' Fills the combo in catalog order, so its selected index is the same number as the load's
    ''' Type.
    ''' </summary>
    Private Sub UpdateLoadTypes(ByRef combo As Windows.Forms.ComboBox)
        combo.Items.Clear()
        For i = 0 To LoadTypeCatalog.LoadTypeDescriptions.GetUpperBound(0)
            combo.Items.Add(LoadTypeCatalog.LoadTypeDescriptions(i))
        Next
    End Sub



    Private Sub Updatefrm(ByRef loadData As LinearLoad, ByRef stageIndex As Integer)
        Try
            ' Resizes the stages to match the selected design section's stage count; any failure
            ' is ignored and the stages stay as they were.
            loadData.AdjustForNumberOfStages(CountryLookup.DesignSections(SelectedLoadCase).GetNumberOfStages)
        Catch ex As Exception
        End Try
        NameTextBox.Text = loadData.Name
        X1TextBox.Text = loadData.StartX
        X2TextBox.Text = loadData.EndX
        Y1TextBox.Text = loadData.StartY
        Y2TextBox.Text = loadData.EndY
        LoadTypeCombo.SelectedIndex = loadData.Type
        SameAllStagesCheckBox.Checked = loadData.IsSameAllStages
        ' The grid and the single-value group are never visible together.
        GridGroup.Visible = SameAllStagesCheckBox.Checked = False
        SameAllStagesGroup.Visible = SameAllStagesCheckBox.Checked
        IsActiveCheckBox.Checked = loadData.IsActive(stageIndex)

        ForceTypeCombo.SelectedIndex = loadData.ForceType


        If SameAllStagesCheckBox.Checked Then
            Try
                ' The first stage's start value stands for all stages.
                SameAllValueTextBox.Text = loadData.Stages(0).StartValue
            Catch ex As Exception
                SameAllValueTextBox.Text = ""
            End Try
        End If
        If loadData.Stages.Count > 0 Then UpdateGrid(loadData, StageGrid)
        If loadData.isDynamicExcitation = True Then
            ' Setting Checked raises the checkbox handler, which sets QL's flag, shows the
            ' multiplier controls and may open the time history editor.
            DynamicExcitationCheckBox.Checked = True
            MultiplierCombo.SelectedIndex = loadData.excitationMultiplierId
        Else
            ' Preselects the first multiplier, so turning excitation on later already has a valid
            ' selection.
            If MultiplierCombo.Items.Count > 0 Then MultiplierCombo.SelectedIndex = 0
        End If
    End Sub




    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Hide()
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Hide()
    End Sub


    Private Sub CHK_ApplySameAllStages_CheckedChanged(sender As Object, e As EventArgs) Handles SameAllStagesCheckBox.CheckedChanged
        GridGroup.Visible = SameAllStagesCheckBox.Checked = False
        SameAllStagesGroup.Visible = SameAllStagesCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Rows are rebuilt from scratch, and row i shows stage i; a row header gets the design
    ''' section's stage name only while i is at most its stage count.
    ''' </summary>
    Private Sub UpdateGrid(ByRef loadData As LinearLoad, ByRef grid As DataGridView)
        grid.Rows.Clear()

        If loadData.Stages.Count > 0 Then
            For i = 0 To loadData.Stages.Count - 1
                grid.Rows.Add()
                If loadData.IsActive(i) Then
                    grid(0, i).Value = 1
                Else
                    grid(0, i).Value = 0
                End If
                grid(1, i).Value = loadData.Stages(i).StartValue
                grid(2, i).Value = loadData.Stages(i).EndValue
                If i <= CountryLookup.DesignSections(SelectedLoadCase).GetNumberOfStages Then grid.Rows(i).HeaderCell.Value = CountryLookup.DesignSections(SelectedLoadCase).Stages(i).Name
            Next
        End If
    End Sub
    Private Sub CBX_ForceType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ForceTypeCombo.SelectedIndexChanged
        ' Force type indices 0 to 2 show one label text, and index 3 and above show the other.
        If ForceTypeCombo.SelectedIndex < 3 Then
            InfoLabel.Text = MOD_3D_Project.GeneralInfo.unitRotation + ";" + MOD_3D_Project.GeneralInfo.Panel
        Else
            InfoLabel.Text = MOD_3D_Project.GeneralInfo.Material + ";" + MOD_3D_Project.GeneralInfo.Panel
        End If
    End Sub

    Private Sub CHBX_isdynamic_CheckedChanged(sender As Object, e As EventArgs) Handles DynamicExcitationCheckBox.CheckedChanged
        If DynamicExcitationCheckBox.Checked Then
            ' With no time histories, the editor opens; if the user still adds none, the box is
            ' unchecked again, which re-enters this handler through its Else branch and hides the
            ' controls.
            If TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count = 0 Then
                MsgBox("No time histories yet. 'Add New' need to be edited.", 27)
                Dim TH_frm As New FRM_timeHistory
                TH_frm.ShowDialog()
                If TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count = 0 Then
                    DynamicExcitationCheckBox.Checked = False 'return if there is no time history, set to 0
                    Exit Sub
                End If
                updateTimeHistoriesCombo()
                ' Refilling the combo clears its selection, so the first entry is picked.
                If MultiplierCombo.SelectedIndex = -1 Then MultiplierCombo.SelectedIndex = 0 'to avoid mistakes in bhnd
            End If
            QL.isDynamicExcitation = True
            MultiplierLabel.Visible = True
            MultiplierCombo.Visible = True
            EditTimeHistoryButton.Visible = True
        Else
            QL.isDynamicExcitation = False
            MultiplierLabel.Visible = False
            MultiplierCombo.Visible = False
            EditTimeHistoryButton.Visible = False
        End If
    End Sub

    Private Sub BTN_editTimeHistory_Click(sender As Object, e As EventArgs) Handles EditTimeHistoryButton.Click
        Dim TH_frm As New FRM_timeHistory
        TH_frm.ShowDialog()
        updateTimeHistoriesCombo()

    End Sub
    ''' <summary>
    ''' A combo index equals the position in TimeHistoryMultipliers, and that index is what gets
    ''' stored as excitationMultiplierId.
    ''' </summary>
    Sub updateTimeHistoriesCombo()
        MultiplierCombo.Items.Clear()
        For i = 0 To TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1
            MultiplierCombo.Items.Add(TimeHistoryMultiplierStore.TimeHistoryMultipliers(i).name)
        Next
    End Sub

    Private Sub CBX_dynamicMultipliers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MultiplierCombo.SelectedIndexChanged
        ' An index of -1, such as right after the items are cleared, leaves QL's id unchanged.
        If MultiplierCombo.SelectedIndex > -1 Then QL.excitationMultiplierId = MultiplierCombo.SelectedIndex
    End Sub
End Class
