Public Class FRM_TabulatedData
    Sub New(Values, names)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If names.count > 0 Then
            For h = 0 To names.count - 1
                DataGrid.Columns.Add("CoordinateName", names(h))
            Next
        End If
        If Values.count > 0 Then

            If Values(0).count > 0 Then
                For h = 0 To Values(0).count - 1
                    DataGrid.Rows.Add(1)
                    For g = 0 To Values.Count - 1
                        DataGrid.Rows(h).Cells(g).Value = Values(g)(h)
                    Next
                Next
            End If
        End If
    End Sub


End Class
