Public Class FRM_FIN_ARRANGEMENTS
    Public GetVals As Boolean

    Friend Sub New(ByRef Confis As List(Of PileFinModule.PileFinArrangement))
        ' This call is required by the designer.
        InitializeComponent()
        L = PileFinModule.PileFinArrangement.CloneList(Confis)

        'Carga los tipos de diseño de aletamientos del modelo de pilote:
        Call UpdateConfigSelect(CountryLookup.Project3D.PileFinConfigs)

        NameColumn.HeaderText += "-" + CountryLookup.Project3D.GeneralInfo.Pan + "°"

        'Actualiza el dataview de tipos de diseño
        Call UpdateDGV(L)

        Me.ShowDialog()

        If GetVals Then
            'retorna los valores ingresados:
            Confis = PileFinModule.PileFinArrangement.CloneList(L)
        End If

    End Sub

    Dim L As New List(Of PileFinModule.PileFinArrangement)

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        'Boton para crear o agregar una zona o layer
        'Inicia un layer:
        Dim CLAY As New PileFinModule.PileFinArrangement()
        CLAY.Offset = 8

        If L.Count > 0 Then
            'Crea un layer a partir del ultimo registro
            CLAY = L(L.Count - 1).Clone
            CLAY.Offset = L(L.Count - 1).Offset + 60

        ElseIf CountryLookup.Project3D.PileFinConfigs.Count > 0 Then
            CLAY.ConfigTag = CountryLookup.Project3D.PileFinConfigs(0).TAG 'Selecciona la primera zona disponible
        End If
        L.Add(CLAY)
        ArrangementsGrid.Rows.Add()
        Call UpdateDGVrow(L.Count - 1, L(L.Count - 1))
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    Private Sub UpdateConfigSelect(ByRef Confis As List(Of PileFinModule.PileFinConfiguration))
        'Carga los tipos de diseños:
        ConfigColumn.Items.Clear()
        ConfigColumn.Items.Add("-NINGUNO-")
        For Each Confi In Confis
            ConfigColumn.Items.Add(Confi.NAME)
        Next
    End Sub

    Private Sub UpdateDGV(ByRef L As List(Of PileFinModule.PileFinArrangement))
        Call ArrangementsGrid.Rows.Clear() 'Limpia la tabla
        Dim i As Integer = -1
        For Each CLAY In L
            ArrangementsGrid.Rows.Add()
            i += 1
            Call UpdateDGVrow(i, CLAY)
        Next
    End Sub
    Private Sub UpdateDGVrow(ByVal i As Integer, c As PileFinModule.PileFinArrangement)
        ArrangementsGrid.Item(0, i).Value = c.Offset
        If c.IsAnchored Then
            ArrangementsGrid.Item(1, i).Value = 1
        Else
            ArrangementsGrid.Item(1, i).Value = 0
        End If
        ArrangementsGrid.Item(2, i).Value = c.THETA_DEG
        Dim index As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, c.ConfigTag) 'Return the config index based on id
        index += 1
        ArrangementsGrid.Item(3, i).Value = ConfigColumn.Items.Item(index) 'Use index + 1 because the first item is "None"
        ArrangementsGrid.Item(4, i).Value = "+"
    End Sub

    Private Sub DGV_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles ArrangementsGrid.UserDeletingRow
        Dim index = e.Row.Index
        Try
            L.RemoveAt(index)
        Catch ex As Exception
            'No hay filas que borrar!
        End Try
    End Sub

    Private Sub DGV_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles ArrangementsGrid.CellClick
        Dim columnIndex As Integer = e.ColumnIndex
        If columnIndex = 4 Then
            'Create and select new config
            If New FRM_PileFins(CountryLookup.Project3D.PileFinConfigs, -1).GetVals Then
                'Actualiza la tabla:
                Call UpdateConfigSelect(CountryLookup.Project3D.PileFinConfigs)
                For i = 0 To L.Count - 1
                    Call UpdateDGVrow(i, L(i))
                Next
            End If
        End If
    End Sub

    Private Sub DGV_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles ArrangementsGrid.CellValidating
        'Captura y valida los datos que se ingresan a la tabla
        Dim RowIndex As Integer = e.RowIndex

        Try
            'Procesado de columnas
            Select Case e.ColumnIndex
                Case 0 'Titulo
                    If IsNumeric(e.FormattedValue) Then
                        L(RowIndex).Offset = e.FormattedValue
                    Else
                        Throw New Exception
                    End If

                Case 1 'Activar
                    If e.FormattedValue.ToString = "1" Then
                        L(RowIndex).IsAnchored = True
                    Else
                        L(RowIndex).IsAnchored = False
                    End If
                Case 2
                    If IsNumeric(e.FormattedValue) Then
                        L(RowIndex).THETA_DEG = e.FormattedValue
                    Else
                        Throw New Exception
                    End If

                Case 3 'Config

                    For i = 0 To ConfigColumn.Items.Count - 1
                        If e.FormattedValue = ConfigColumn.Items.Item(i).ToString Then
                            If i = 0 Then 'NONE
                                L(RowIndex).ConfigTag = ""
                            Else
                                L(RowIndex).ConfigTag = CountryLookup.Project3D.PileFinConfigs(i - 1).TAG
                            End If
                        End If
                    Next

            End Select
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

End Class
