''' <summary>
''' Lets the user choose how the 3D project's soil layering is defined: from one selected boring, or
''' from a geological model built over all borings. The constructor fills the boring list and loads
''' the current choices from CountryLookup.Project3D.SoilStratigraphy. OK writes them back, builds
''' the model's volumes in the model case, and calls update3DFEM. The type combo switches pages in a
''' tab control whose headers are hidden.
''' </summary>
Public Class FRM_FEM3D_soilStratigraphy
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        StratigraphyTypeBox.SelectedIndex = 0
        StratigraphyTypeBox.Enabled = True
        ' A 1-pixel fixed tab size hides the headers, so only StratigraphyTypeBox changes the
        ' page.
        Tabs.ItemSize = New Size(0, 1)
        Tabs.SizeMode = TabSizeMode.Fixed

        'BORINGS
        For i As Integer = 1 To CountryLookup.Project3D.Borings.Count - 1
            ' The loop starts at 1, skipping boring 0, so list index i shows Borings(i + 1).
            BoringBox.Items.Add(CountryLookup.Project3D.Borings(i).Name)
        Next

        ' BoringIndex is 1-based: BoringIndex 2 selects list entry 1.
        BoringBox.SelectedIndex = CountryLookup.Project3D.SoilStratigraphy.BoringIndex - 1
        StratigraphyTypeBox.SelectedIndex = CountryLookup.Project3D.SoilStratigraphy.StratigraphyType
        RestructureTypeBox.SelectedIndex = CountryLookup.Project3D.SoilStratigraphy.RestructureType
        ExtrapolationTypeBox.SelectedIndex = CountryLookup.Project3D.SoilStratigraphy.ExtrapolationType

    End Sub

    Private Sub BTN_ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        If StratigraphyTypeBox.SelectedIndex = 0 Then
            CountryLookup.Project3D.SoilStratigraphy.StratigraphyType = 0
            CountryLookup.Project3D.SoilStratigraphy.BoringIndex = BoringBox.SelectedIndex + 1
            CountryLookup.Project3D.SoilStratigraphy.AdjustBoringToMax()
            CountryLookup.Project3D.update3DFEM(22)

        ElseIf StratigraphyTypeBox.SelectedIndex = 1 Then
            CountryLookup.Project3D.SoilStratigraphy.StratigraphyType = 1

            ' The model is built from every boring and the two chosen combo indices, before those
            ' indices are stored.
            CountryLookup.Project3D.SoilStratigraphy.GEOmodel = New geologicalModel3D(CountryLookup.Project3D, CountryLookup.Project3D.Borings, ExtrapolationTypeBox.SelectedIndex, RestructureTypeBox.SelectedIndex)
            CountryLookup.Project3D.SoilStratigraphy.RestructureType = RestructureTypeBox.SelectedIndex
            CountryLookup.Project3D.SoilStratigraphy.ExtrapolationType = ExtrapolationTypeBox.SelectedIndex

            CountryLookup.Project3D.SoilStratigraphy.GEOmodel.CreateVolumes()
            CountryLookup.Project3D.update3DFEM(22)

        End If


        Me.Close()
    End Sub

    Private Sub BTN_cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Cancel still calls AdjustBoringToMax, even though no other setting is written.
        CountryLookup.Project3D.SoilStratigraphy.AdjustBoringToMax()
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles CheckBoringsButton.Click
        Dim st As New LayerData(BoringBox.SelectedIndex + 1, 0, True, True)
        ' update3DFEM runs only when the layer editor reports OK; the boring list is rebuilt
        ' either way so that name changes show.
        If st.GetVals = True Then
            CountryLookup.Project3D.update3DFEM(22)
        End If
        Dim selIndex As Integer = BoringBox.SelectedIndex
        BoringBox.Items.Clear()
        For i As Integer = 1 To CountryLookup.Project3D.Borings.Count - 1
            BoringBox.Items.Add(CountryLookup.Project3D.Borings(i).Name)
        Next
        ' The earlier selection is restored, limited by Math.Min to Borings.Count - 1.
        BoringBox.SelectedIndex = Math.Min(selIndex, CountryLookup.Project3D.Borings.Count - 1)

    End Sub

    Private Sub CBX_soilStratType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StratigraphyTypeBox.SelectedIndexChanged
        Tabs.SelectedIndex = StratigraphyTypeBox.SelectedIndex

    End Sub
End Class
