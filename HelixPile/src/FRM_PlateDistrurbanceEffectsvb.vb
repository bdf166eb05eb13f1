''' <summary>
''' Edits the disturbance table of the shared CodeTables.PileHandler in a modal grid. The
''' constructor fills the grid from the table's four parallel arrays, blocks in ShowDialog, and
''' writes the grid back only when OK was pressed. Each grid row holds one index across all four
''' arrays.
''' </summary>
Public Class FRM_PlateDistrurbanceEffectsvb
    Public GetVals As Boolean
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UpdateFrm(CodeTables.PileHandler)
        Me.ShowDialog()
        ' Only the OK handler sets this, so Cancel or closing the window leaves the table
        ' unchanged.
        If GetVals Then
            GetFRM(CodeTables.PileHandler)
        End If

    End Sub

    Private Sub UpdateFrm(ByRef pFRMLints As CodeTables.FactorTable)
        ResultsGrid.Rows.Clear()
        If pFRMLints Is Nothing OrElse pFRMLints.Disturbance Is Nothing Then Exit Sub
        Dim vals(3) As String
        ' The length of Disturbance sets the row count, so the other three arrays must be at least
        ' as long.
        For Lintr = 0 To pFRMLints.Disturbance.GetUpperBound(0)
            vals(0) = pFRMLints.Disturbance(Lintr)
            vals(1) = pFRMLints.ElasticDisturbance(Lintr)
            vals(2) = pFRMLints.Diameters(Lintr)
            vals(3) = pFRMLints.ElasticTensionDisturbance(Lintr)
            ResultsGrid.Rows.Add(vals)
            ' Row headers show 1-based positions, so array index 0 appears as row 1.
            ResultsGrid.Rows(Lintr).HeaderCell.Value = (Lintr + 1).ToString
        Next
        ResultsGrid.RowHeadersVisible = True
    End Sub

    Private Sub GetFRM(ByRef pFRMLints As CodeTables.FactorTable)
        If pFRMLints Is Nothing Then
            pFRMLints = New CodeTables.FactorTable
        End If
        ' A grid holding only the blank new-row placeholder counts as empty and sets all four
        ' arrays to Nothing.
        If ResultsGrid.Rows.Count = 0 OrElse (ResultsGrid.Rows.Count = 1 AndAlso ResultsGrid.Rows(0).IsNewRow) Then
            pFRMLints.Disturbance = Nothing
            pFRMLints.ElasticDisturbance = Nothing
            pFRMLints.Diameters = Nothing
            pFRMLints.ElasticTensionDisturbance = Nothing
            Exit Sub
        End If
        ' The count starts at -1 so the first kept row lands at index 0. For example, three filled
        ' rows plus the placeholder give arrays with indices 0 to 2.
        Dim pFRMLintsCount As Integer = -1
        For Lintr As Integer = 0 To ResultsGrid.Rows.Count - 1
            If Not ResultsGrid.Rows(Lintr).IsNewRow Then
                pFRMLintsCount += 1
                ReDim Preserve pFRMLints.Disturbance(pFRMLintsCount)
                ReDim Preserve pFRMLints.ElasticDisturbance(pFRMLintsCount)
                ReDim Preserve pFRMLints.Diameters(pFRMLintsCount)
                ReDim Preserve pFRMLints.ElasticTensionDisturbance(pFRMLintsCount)
                pFRMLints.Disturbance(pFRMLintsCount) = ResultsGrid.Item(0, Lintr).Value
                pFRMLints.ElasticDisturbance(pFRMLintsCount) = ResultsGrid.Item(1, Lintr).Value
                pFRMLints.Diameters(pFRMLintsCount) = ResultsGrid.Item(2, Lintr).Value
                pFRMLints.ElasticTensionDisturbance(pFRMLintsCount) = ResultsGrid.Item(3, Lintr).Value
            End If
        Next
    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        ' Hide ends ShowDialog, so the constructor can still read the grid afterwards.
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        'Cancel Changes
        Me.Hide()
    End Sub

End Class
