''' <summary>
''' A modal dialog that lists generated lines in a grid and records which ones the user keeps in
''' FRM_checked, one Boolean per row. The constructor fills one row per entry of costs, reading the
''' other lists at the same index, so each must be at least that long, then blocks in ShowDialog.
''' Callers read FRM_checked after New returns: OK copies the checkbox column, while Cancel sets
''' every entry to False.
''' </summary>
Public Class FRM_SubwayOptimizationGeneratedLines
    Public FRM_checked As New List(Of Boolean)

    Public Sub New(ByRef costs As List(Of Double), ByRef stations As List(Of Integer), ByRef names As List(Of String), ByRef smoothed As List(Of Boolean))
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        For i As Integer = 0 To costs.Count - 1 Step 1
            FRM_checked.Add(True)
            LinesGrid.Rows.Add()
            LinesGrid.Item(0, i).Value = names(i)
            LinesGrid.Item(1, i).Value = stations(i)
            ' Only the magnitude is shown, so a cost of -12.5 appears as 12.5.
            LinesGrid.Item(2, i).Value = Math.Abs(costs(i))
            LinesGrid.Item(3, i).Value = smoothed(i).ToString()
            LinesGrid.Item(4, i).Value = True
        Next

        ' New does not return until OK or Cancel hides the form.
        Me.ShowDialog()
    End Sub

    Private Sub BTN_OK1_Click(sender As System.Object, e As System.EventArgs) Handles OkButton.Click
        For i As Integer = 0 To FRM_checked.Count - 1 Step 1
            ' Column 4 is the checkbox column, which starts as True for every row.
            If LinesGrid.Item(4, i).Value = True Then
                FRM_checked(i) = True
            Else
                FRM_checked(i) = False
            End If
        Next
        Me.Hide()
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        For i As Integer = 0 To FRM_checked.Count - 1 Step 1
            FRM_checked(i) = False
        Next
        Me.Hide()
    End Sub

End Class
