''' <summary>
''' A modal dialog for choosing wave parameters, either typed in or picked from a table of default
''' sea-state rows. The object-taking constructor fills the grid from seaState and the text boxes
''' from the passed settings, then blocks in ShowDialog. Clicking the action column of a row
''' overwrites the boxes with values derived from that row's grid cells and list entry. After the
''' dialog closes, the box values are copied back into the settings only when OK set GetVals.
''' </summary>
Public Class FRM_WaveSelection

    ''' <summary>
    ''' Grid row i matches seaState(i) because UpdateDGV adds rows in list order, and the click
    ''' handler depends on that.
    ''' </summary>
    Dim seaState As List(Of ParameterTables.ParameterRow) = New List(Of ParameterTables.ParameterRow)
    ''' <summary>
    ''' Set by the OK handler and read by the constructor once ShowDialog returns.
    ''' </summary>
    Public GetVals As Boolean

    ''' <summary>
    ''' Scales Tmin and Hmax in the click handler, and is replaced in the second constructor for one
    ''' unit system.
    ''' </summary>
    Dim ConvUnitIS As Double = BinaryResources.GetDouble(9)
    Dim Digit As Integer = BinaryResources.GetInt(3)

    ''' <summary>
    ''' Only localizes the form and records its controls in the XML node; it loads no grid and shows
    ''' no dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        FormLocalizer.InitFormLocale(Me)
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)

    End Sub

    Public Sub New(ByRef o As Object)
        ' This call is required by designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        FormLocalizer.InitFormLocale(Me)
        seaState = ParameterTables.ParameterRow.SetDefaultCEM()
        If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(0) Then ConvUnitIS = BinaryResources.GetDouble(310)
        UpdateDGV(seaState, WaveGrid)
        UpdateForm(o)
        ShowDialog()
        ' Cancel only hides the form, so GetVals stays False and the settings are left unchanged.
        If GetVals Then GetForm(o)
    End Sub

    Private Sub DGV_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WaveGrid.CellContentClick
        Dim i = e.RowIndex
        Dim j = e.ColumnIndex
        ' Skips header clicks, whose RowIndex is -1, and any grid row beyond the list.
        If j = BinaryResources.GetInt(18) AndAlso i >= 0 AndAlso i < seaState.Count Then
            Dim Tmin As Double = CDbl(WaveGrid.Item(BinaryResources.GetInt(16), i).Value)
            Dim Hmin As Double = CDbl(WaveGrid.Item(BinaryResources.GetInt(17), i).Value)
            ' Mixes the list's Hmax with Tmin read from the grid cell, then rounds to Digit
            ' places.
            Dim Hmax As Double = Math.Round(BinaryResources.GetDouble(248) * (seaState(i).Hmax - Tmin) + Tmin, Digit)

            ' Only Tmin and Hmax are converted; Hmin is shown unconverted.
            If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(0) Then
                Tmin = Math.Round(Tmin * ConvUnitIS, Digit)
                Hmax = Math.Round(Hmax * ConvUnitIS, Digit)
            End If
            HsBox.Text = CStr(Math.Round(Tmin * BinaryResources.GetDouble(83), Digit))
            HBox.Text = CStr(Tmin)
            TpBox.Text = CStr(Hmin)
            H110Box.Text = CStr(Hmax)
            H13Box.Text = CStr(Tmin)
            ' Unlike the other boxes, this one is computed from list values rather than grid
            ' cells.
            TavgBox.Text = CStr(Math.Round(BinaryResources.GetDouble(17) * (seaState(i).Tmin + seaState(i).Rate), BinaryResources.GetInt(0)))
            T13Box.Text = CStr(Hmin)
            TlocBox.Text = CStr(Hmin)
        End If
    End Sub

    ''' <summary>
    ''' CDbl throws on non-numeric box text, and Hmo is always copied from H1_3.
    ''' </summary>
    Private Sub GetForm(ByRef settings As WaveAnalysisModule.WaveAnalysisSettings)
        settings.Hs = CDbl(HsBox.Text)
        settings.WaveHeight = CDbl(HBox.Text)
        settings.PeakPeriod = CDbl(TpBox.Text)
        settings.H1_10 = CDbl(H110Box.Text)
        settings.H1_3 = CDbl(H13Box.Text)
        settings.Hmo = settings.H1_3
        settings.Tavg = CDbl(TavgBox.Text)
        settings.SignificantPeriod = CDbl(T13Box.Text)
        settings.Tloc = CDbl(TlocBox.Text)
    End Sub

    Private Sub UpdateForm(ByRef settings As WaveAnalysisModule.WaveAnalysisSettings)
        HsUnitLabel.Text = CountryLookup.GeneralInfo().Panel
        HUnitLabel.Text = CountryLookup.GeneralInfo().Panel
        H13UnitLabel.Text = CountryLookup.GeneralInfo().Panel
        TlocUnitLabel.Text = CountryLookup.GeneralInfo().Panel
        HsBox.Text = CStr(settings.Hs)
        HBox.Text = CStr(settings.WaveHeight)
        TpBox.Text = CStr(settings.PeakPeriod)
        H110Box.Text = CStr(settings.H1_10)
        H13Box.Text = CStr(settings.H1_3)
        TavgBox.Text = CStr(settings.Tavg)
        T13Box.Text = CStr(settings.SignificantPeriod)
        TlocBox.Text = CStr(settings.Tloc)
    End Sub
    ''' <summary>
    ''' k is the index of the row just added, which assumes the grid starts empty.
    ''' </summary>
    Private Sub UpdateDGV(ByRef rows As List(Of ParameterTables.ParameterRow), ByRef grid As DataGridView)
        Dim k As Integer = -1
        For Each row In rows
            grid.Rows.Add()
            k = k + BinaryResources.GetInt(0)
            grid.Item(BinaryResources.GetInt(1), k).Value = row.Description
            grid.Item(BinaryResources.GetInt(0), k).Value = row.Hmin
            grid.Item(BinaryResources.GetInt(3), k).Value = row.Hmax
            grid.Item(BinaryResources.GetInt(2), k).Value = row.Tmin
            grid.Item(BinaryResources.GetInt(15), k).Value = row.Rate
            grid.Item(BinaryResources.GetInt(16), k).Value = row.Ratio
            grid.Item(BinaryResources.GetInt(17), k).Value = row.Limit
            grid.Item(BinaryResources.GetInt(18), k).Value = vbLf
        Next
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        GetVals = BinaryResources.GetInt(0) <> 0
        Hide()
    End Sub
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Hide()
    End Sub

End Class
