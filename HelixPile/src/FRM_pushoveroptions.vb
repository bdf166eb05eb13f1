''' <summary>
''' Dialog for editing the DX value list in the lateral pile analysis assumptions of one stage of
''' one design section. The constructor stores the section and stage indices and fills the grid from
''' that stage's DX array. The OK button writes the grid back into the same stage and sorts it,
''' while Cancel closes without writing anything.
''' </summary>
Public Class FRM_pushoveroptions
    Private sectionIndex As Integer
    Private ist As Integer
    Public Sub New(ByRef Nd As Integer, ByRef ist As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        Me.sectionIndex = Nd
        Me.ist = ist
        ' Add any initialization after the InitializeComponent() call.
        UpdateDXgrid(CountryLookup.DesignSections(Nd).Stages(ist).GeneralInfo.LateralAssume, Me.ValuesGrid)

        ' Allowing added rows shows a placeholder row, which GetDXgrid skips through IsNewRow.
        Me.ValuesGrid.AllowUserToAddRows = True
        Me.ValuesGrid.AllowUserToDeleteRows = True
    End Sub


    Private Sub GetDS_PY(ByRef dp As SummaryTableBuilder.DesignSection, ByRef ist As Integer)
        ' The loop makes exactly one pass, for stage ist.
        For ii = ist To ist
            GetDXgrid(dp.Stages(ii).GeneralInfo.LateralAssume, Me.ValuesGrid)
        Next

    End Sub

    Private Sub GetDXgrid(ByRef a As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef B As DataGridView)
        ' An empty grid leaves DX as Nothing rather than as a zero-length array.
        a.DX = Nothing
        If B.Rows.Count = 0 Then Exit Sub
        Dim jj As Integer = -1
        For ii = 0 To B.Rows.Count - 1
            If B.Rows(ii).IsNewRow = False Then
                jj = jj + 1
                ReDim Preserve a.DX(jj)
                a.DX(jj) = B.Item(0, ii).Value
            End If
        Next

        If jj > -1 Then Call Array_Sort(a.DX, False)
    End Sub


    Private Sub UpdateDXgrid(ByRef a As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef B As DataGridView)
        B.Rows.Clear()
        If a.DX Is Nothing Then Exit Sub
        ' For example, three DX entries give an upper bound of 2, so values is sized (1, 3) and
        ' columns 1 to 3 are filled.
        Dim Nrows As Integer = a.DX.GetUpperBound(0)
        Dim values(1, Nrows + 1) As String
        For Ii = 0 To Nrows
            values(0, Ii + 1) = Ii
            values(1, Ii + 1) = a.DX(Ii)
        Next
        Call SummaryTableBuilder.GenerateGridFromString(B, values, False)

    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Call GetDXgrid(CountryLookup.DesignSections(sectionIndex).Stages(ist).GeneralInfo.LateralAssume, ValuesGrid)
        Me.Close()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
End Class
