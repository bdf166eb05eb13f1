Friend Class Form_CompVisualizer
    Public componentList As New List(Of PerformanceLocation)
    Public bridgeModelRef As BridgeModel
    Public analysisid As Integer = 0 'Used to run the visualizer from an analysis result
    Public dt As Double = 0
    Public analysisurl As String 'needed for time histories of nodes of multi-point components.
    Public Sub New(ComponentList As List(Of PerformanceLocation), bridgemodel As BridgeModel, dt As Double, analysisURL As String)

        InitializeComponent()
        Me.bridgeModelRef = bridgemodel
        Me.componentList = ComponentList
        Me.dt = dt

        ' Items keep the list order, so component.SelectedIndex indexes componentList directly.
        For i = 0 To ComponentList.Count - 1
            component.Items.Add(ComponentList(i).component)
        Next
        Me.analysisurl = analysisURL
    End Sub
    Public Function GetMonitoredLocation()
        Dim location As Object
        ' An element is Nothing when its combo box has no selection.
        location = {component.SelectedItem, Me.location.SelectedItem}
        Return location
    End Function
    Private Sub component_SelectedIndexChanged(sender As Object, e As EventArgs) Handles component.SelectedIndexChanged
        location.Items.Clear()
        For i = 0 To Me.componentList(component.SelectedIndex).location.Count - 1
            Me.location.Items.Add(componentList(component.SelectedIndex).location(i))
        Next

    End Sub

    Private Sub location_SelectedIndexChanged(sender As Object, e As EventArgs) Handles location.SelectedIndexChanged
        Dim Mlocation = GetMonitoredLocation() 'this is an object containing two properties component name and location
        ' Runs only when both combo boxes have a selection.
        If Mlocation(0) <> "" And Mlocation(1) <> "" Then
            ' With no positive time step the chart is left as is, but the component drawing and
            ' limit state still update.
            If Me.dt > 0 Then
                bridgeModelRef.ChartTHperformance(Chart2, Mlocation(0), Mlocation(1), Me.analysisurl, 0, Me.dt) 'show the chart

            End If
            ChartHelpers.NewPointChart(Chart2) 'change the point based on the mouse
            Using g As System.Drawing.Graphics = PictureBox1.CreateGraphics
                Dim propertiesObj = bridgeModelRef.drawPerformanceComponent(PictureBox1, g, Mlocation(0), Mlocation(1)) ' draw component based on location info 
                DamageText.Text = propertiesObj.maintext
            End Using
        End If

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub

    ''' <summary>
    ''' Redraws on every repaint, because anything drawn through CreateGraphics on a selection
    ''' change is lost when the box repaints.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        Dim Mlocation = GetMonitoredLocation() 'this is an object containing two properties component name and location
        If Mlocation(0) <> "" And Mlocation(1) <> "" Then
            Dim propertiesObj = bridgeModelRef.drawPerformanceComponent(PictureBox1, e.Graphics, Mlocation(0), Mlocation(1)) ' draw component based on location info 
            DamageText.Text = propertiesObj.maintext
        End If
    End Sub
    ''' <summary>
    ''' Moves the time marker on the last series to iteration * dt, for example 50 * 0.02 = 1.0 s.
    ''' </summary>
    Public Sub Addtimestep(iteration)
        Dim time_point As Double = iteration * dt ' this is the next time in the iteration
        ' Skipped when the chart has no series yet.
        If Chart2.Series.Count > 0 Then
            Chart2.Series(Chart2.Series.Count - 1).Points.Clear()
            ChartHelpers.ChartaddLine(Chart2, Chart2.Series.Count - 1, time_point, 0) 'add the point
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim Mlocation = GetMonitoredLocation() 'this is an object containing two properties component name and location
        If Mlocation(0) <> "" Or Mlocation(1) <> "" Then
            If Me.dt > 0 Then
                Dim time As List(Of Object), response As List(Of String)
                time = New List(Of Object)
                response = New List(Of String)

                ' The two lists go in empty and are passed on to the table window.
                bridgeModelRef.getChartSeries(Chart2, Mlocation(0), Mlocation(1), Me.analysisurl, 0, Me.dt, time, response)  'get the data from the chart
                Dim Frm As New FRM_TabulatedData(time, response)
                Frm.ShowDialog()
            Else
                MsgBox("dt<=0")
            End If
        Else
            MsgBox("Select Component.")
        End If
    End Sub
End Class
