''' <summary>
''' Edits an area load in a modal dialog. The constructor fills the load type list and the unit
''' label, then has the passed object fill the form's working AreaLoad through its Type member.
''' Updatefrm shows that load in the controls, and the constructor then blocks in ShowDialog. OK
''' sets GetVals before hiding, and only then does Getfrm write the controls back into the passed
''' object; Cancel hides with GetVals still False. When the same-for-all-stages box is ticked one
''' pressure is used, otherwise a per-stage grid of active flags and pressures.
''' </summary>
Public Class FRM_AreaLoad
    ''' <summary>
    ''' Set only by the OK button and read after ShowDialog returns, to decide whether to write the
    ''' values back.
    ''' </summary>
    Public GetVals As Boolean

    ''' <summary>
    ''' Working copy shown in the form; its Surface is what the edit-points dialog receives and what
    ''' Getfrm copies out.
    ''' </summary>
    Dim m_AreaLoad As New AreaLoads.AreaLoad

    Public Sub New(ByRef LA As Object, ByRef MyN As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        UpdateLoadTypes(LoadTypeComboBox)
        UnitLabel.Text = CountryLookup.GeneralInfo.Solvent
        ' Add any initialization after the InitializeComponent() call.
        LA.Type(m_AreaLoad)
        Updatefrm(m_AreaLoad, MyN)
        ShowDialog()
        If GetVals Then
            Getfrm(LA, MyN)
        End If

    End Sub
    ''' <summary>
    ''' Writes the controls into a; b is the stage index the dialog was opened for.
    ''' </summary>
    Private Sub Getfrm(ByRef a As AreaLoads.AreaLoad, ByRef b As Integer)
        a.Name = NameTextBox.Text
        a.IsFullAreaLoad = FullAreaCheckBox.Checked

        ' A non-numeric entry leaves the pressure of stage 0 unchanged and puts "Missing Value"
        ' back in the box.
        Try
            a.Stages(0).Pressure = CDbl(ValueTextBox.Text)
        Catch ex As Exception
            ValueTextBox.Text = "Missing Value"
        End Try

        a.Type = LoadTypeComboBox.SelectedIndex
        a.IsSameAllStages = SameAllStagesCheckBox.Checked
        If a.IsSameAllStages Then
            a.Stages(0).Pressure = CDbl(ValueTextBox.Text)
            ' Clamps b to the last stage, e.g. b = 5 with 3 stages marks stage 2 active; the other
            ' stages keep their flags.
            Dim i As Integer = Math.Min(b, a.Stages.Count - 1)
            a.Stages(i).IsActive = True
            For i = 0 To a.Stages.Count - 1
                a.Stages(i).Pressure = CDbl(ValueTextBox.Text)
            Next
        Else
            ' Per-stage mode rebuilds the list from the grid, so the stage count becomes the
            ' grid's row count.
            a.Stages.Clear()
            If StagesGrid.Rows.Count > 0 Then

                For i = 0 To StagesGrid.Rows.Count - 1
                    a.Stages.Add(New AreaLoads.StageAreaLoadParameters)
                    ' Column 0 holds 1 for an active stage, as written by UpdateGrid.
                    If StagesGrid.Item(0, i).Value = 1 Then
                        a.Stages(i).IsActive = True
                    Else
                        a.Stages(i).IsActive = False
                    End If
                    a.Stages(i).Pressure = CDbl(StagesGrid.Item(1, i).Value)

                Next
            End If

        End If
        ' Gives a a fresh SurfaceLine and passes both surfaces to Copy so the working surface's
        ' points carry over.
        a.Surface = New SurfaceLineModule.SurfaceLine
        m_AreaLoad.Surface.Copy(m_AreaLoad.Surface, a.Surface)
    End Sub

    Private Sub UpdateLoadTypes(ByRef a As ComboBox)
        a.Items.Clear()
        For i = 0 To LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions.GetUpperBound(0)
            a.Items.Add(LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(i))
        Next
    End Sub

    Private Sub Updatefrm(ByRef a As AreaLoads.AreaLoad, ByRef b As Integer)

        NameTextBox.Text = a.Name
        FullAreaCheckBox.Checked = a.IsFullAreaLoad
        LoadTypeComboBox.SelectedIndex = a.Type
        SameAllStagesCheckBox.Checked = a.IsSameAllStages
        ' The grid shows only in per-stage mode and the value box only in same-for-all mode; the
        ' checkbox handler keeps this in step.
        GridGroupBox.Visible = SameAllStagesCheckBox.Checked = False
        ValueGroupBox.Visible = SameAllStagesCheckBox.Checked
        ActiveCheckBox.Checked = a.IsActive(b)
        If SameAllStagesCheckBox.Checked Then
            Try
                ValueTextBox.Text = a.Stages(0).Pressure

            Catch ex As Exception
                ValueTextBox.Text = "Missing Value"
            End Try
        End If
        If a.Stages.Count > 0 Then
            UpdateGrid(a, StagesGrid)
        End If
    End Sub
    Private Sub CHK_ApplyToFullArea_CheckedChanged(sender As Object, e As EventArgs) Handles FullAreaCheckBox.CheckedChanged
        ' Surface points can be edited only when the load does not cover the full area.
        EditPointsButton.Visible = FullAreaCheckBox.Checked = False
    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Hide()
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' GetVals stays False, so the constructor skips the write-back.
        Hide()
    End Sub
    Private Sub CHK_ApplySameAllStages_CheckedChanged(sender As Object, e As EventArgs) Handles SameAllStagesCheckBox.CheckedChanged
        GridGroupBox.Visible = SameAllStagesCheckBox.Checked = False
        ValueGroupBox.Visible = SameAllStagesCheckBox.Checked
    End Sub
    Private Sub UpdateGrid(ByRef Lh As AreaLoads.AreaLoad, ByRef a As DataGridView)
        a.Rows.Clear()
        ' The stage count comes from the design section of the selected load case.
        Dim noOfStages As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GetNumberOfStages()
        If Lh.Stages.Count > 0 Then
            ' A failed resize is ignored, and the grid then shows the stages as they are.
            Try
                Lh.AdjustForNumberOfStages(noOfStages)
            Catch ex As Exception
            End Try
            For i = 0 To Lh.Stages.Count - 1
                a.Rows.Add()
                If Lh.IsActive(i) Then

                    a.Item(0, i).Value = 1
                Else
                    a.Item(0, i).Value = 0
                End If

                a.Item(1, i).Value = Lh.Stages(i).Pressure
                If i <= noOfStages Then
                    a.Rows.Item(i).HeaderCell.Value = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(i).Name
                End If

            Next
        End If
    End Sub

    Private Sub BTN_EditPTS_Click(sender As Object, e As EventArgs) Handles EditPointsButton.Click
        ' Passes the working surface, which Getfrm copies into the result when OK is chosen.
        Dim FRML As New FRM_EditSurfaceLine(m_AreaLoad.Surface)
    End Sub
End Class
