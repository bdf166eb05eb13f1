' Lets the user pick a monitored component, one of its locations and a limit state, then draws the
' matching fragility curves into two charts through the bridge model. The constructor fills the
' component list from the model's monitored locations. Choosing a component refills the location
' list and selects its first entry. A change to any of the three lists triggers a redraw, which
' runs only once all three have a selection.
Partial Friend Class Form_Fragilities

    Public componentList As New List(Of PerformanceLocation)
    Public bridgemodel As BridgeModel

    Public Sub New(ByRef bridgemodel As Object)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        componentList = bridgemodel.GetPerformanceMonitoredLocations()
        For i = 0 To componentList.Count - 1
            component.Items.Add(componentList(i).component)
        Next
        Me.bridgemodel = bridgemodel
    End Sub
    Private Sub component_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles component.SelectedIndexChanged
        location.Items.Clear()
        For i = 0 To componentList(component.SelectedIndex).location.Count - 1
            location.Items.Add(componentList(component.SelectedIndex).location(i))
        Next
        ' Setting the index raises location_SelectedIndexChanged, which already plots, so the call
        ' below draws the same curves again.
        location.SelectedIndex = 0

        plotFragilities()
    End Sub

    Public Sub plotFragilities()
        If location.SelectedIndex <> -1 And component.SelectedIndex <> -1 And limitstate.SelectedIndex <> -1 Then
            Dim locationStr = componentList(component.SelectedIndex).location.Item(location.SelectedIndex)
            Dim componentStr = componentList(component.SelectedIndex).component
            bridgemodel.GetFragility(Chart1, Chart2, componentStr, locationStr, limitstate.SelectedIndex)
        End If

    End Sub

    Private Sub location_SelectedIndexChanged(sender As Object, e As EventArgs) Handles location.SelectedIndexChanged
        plotFragilities()
    End Sub

    Private Sub limitstate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles limitstate.SelectedIndexChanged
        plotFragilities()
    End Sub
End Class
