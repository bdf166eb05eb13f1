' Lets the user pick a component, one of its locations and a limit state, then has the model draw
' fragility curves on two charts. The constructor fills the component list from the model's gi
' result. Choosing a component refills the location list and selects its first entry. Any change
' to the three selections replots.
Imports System.Windows.Forms.DataVisualization.Charting

Friend Class FragilityForm

    Public PerformanceLocations As List(Of PerformanceLocation) = New List(Of PerformanceLocation)
    Public Plotter As BridgeModel
    Sub New(ByRef model As Object)
        ' This call is required by the designer.
        InitializeComponent()
        ' model is late-bound, so gi is resolved at run time; list order fixes the combo indices
        ' used later to index back into it.
        PerformanceLocations = model.gi()
        For index = 0 To PerformanceLocations.Count - 1
            ComboComponent.Items.Add(PerformanceLocations(index).component)
        Next
        Plotter = model
    End Sub

    Private Sub component_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboComponent.SelectedIndexChanged
        location.Items.Clear()
        For index = 0 To PerformanceLocations(ComboComponent.SelectedIndex).location.Count - 1
            location.Items.Add(PerformanceLocations(ComboComponent.SelectedIndex).location(index))
        Next
        ' Setting the index also raises location's SelectedIndexChanged, which plots as well.
        location.SelectedIndex = 0
        plotFragilities()
    End Sub

    Sub plotFragilities()
        ' Each "= -1 = False" means "something is selected", so nothing is drawn until all three
        ' combos have a choice.
        If location.SelectedIndex = -1 = False And ComboComponent.SelectedIndex = -1 = False And ComboLimitState.SelectedIndex = -1 = False Then
            Dim locationName As String = PerformanceLocations(ComboComponent.SelectedIndex).location(location.SelectedIndex)
            Dim componentName As String = PerformanceLocations(ComboComponent.SelectedIndex).component
            ' The limit state is passed as its raw combo index.
            Plotter.GetFragility(ChartRight, ChartLeft, componentName, locationName, ComboLimitState.SelectedIndex)
        End If
    End Sub

    Private Sub location_SelectedIndexChanged(sender As Object, e As EventArgs) Handles location.SelectedIndexChanged
        plotFragilities()
    End Sub

    Private Sub limitstate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboLimitState.SelectedIndexChanged
        plotFragilities()
    End Sub

End Class
