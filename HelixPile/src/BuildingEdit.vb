''' <summary>
''' Lists the columns of one building in CountryLookup.Project3D in a combo box. When a column is
''' picked, it is coloured red, every beam it reaches through its beam-to-beam connections is
''' coloured yellow, and each one's graphics are refreshed. The constructor stores the 3D form and
''' fills the list after the controls are created.
''' </summary>
Public Class BuildingEdit
    Private FRM_3DFEM As FRM_3DFEM
    Public Sub New(ByRef FRM_3Dgraphics As FRM_3DFEM)

        ' Chiamata richiesta da Progettazione Windows Form.
        Me.FRM_3DFEM = FRM_3Dgraphics
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        loadColums()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()

    End Sub
    Public Sub loadColums()
        Me.ColumnComboBox.Items.Clear()
        For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.FeModel.Buildings(NumericConstants.GetInt(1)).columns.Count - NumericConstants.GetInt(0)
            Me.ColumnComboBox.Items.Add(CountryLookup.Project3D.FeModel.Buildings(NumericConstants.GetInt(1)).columns(i).tag)
        Next
    End Sub
    Private Sub CBX_columns_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ColumnComboBox.SelectedIndexChanged
        If Me.ColumnComboBox.SelectedIndex > -1 Then
            ' SelectedIndex is used directly as the column index, so combo entries must stay in
            ' column order. Highlights from earlier selections are not reset here.
            CountryLookup.Project3D.FeModel.Buildings(NumericConstants.GetInt(1)).columns(Me.ColumnComboBox.SelectedIndex).GraphicsSection.colorS = Color.Red
            CountryLookup.Project3D.FeModel.Buildings(NumericConstants.GetInt(1)).columns(Me.ColumnComboBox.SelectedIndex).updateGraphics_Pre()
            For j = NumericConstants.GetInt(1) To CountryLookup.Project3D.FeModel.Buildings(NumericConstants.GetInt(1)).columns(Me.ColumnComboBox.SelectedIndex).beamToBeamConnections.Count - NumericConstants.GetInt(0)
                Dim bradd = CountryLookup.Project3D.FeModel.getComponent(CountryLookup.Project3D.FeModel.Buildings(NumericConstants.GetInt(1)).columns(Me.ColumnComboBox.SelectedIndex).beamToBeamConnections(j).Beam2Tag)
                bradd.GraphicsSection.colorS = Color.Yellow
                bradd.updateGraphics_Pre()
            Next
        End If
    End Sub
End Class
