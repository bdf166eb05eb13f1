' Plots one chosen result quantity of a slab along a straight line across it, and can copy the
' sampled points to the clipboard. The constructor fills the slab list from the model's walls and
' selects the first, which triggers sampling; changing slab or quantity samples again.
' ExportStressGraph turns two points given in the slab's local axes into global coordinates and
' samples the quantity at evenly spaced points between them into slabM11Graph. It records a
' position for each point in L and hands both arrays to CurvePicker as one curve. PlotButton's
' handler reads the same two arrays, so it reflects the latest sampling.
Imports correlationControl


Friend Class StressGraphForm
    Dim slab As CountryLookup.ProjectModel

    ''' <summary>
    ''' Vettore dei risultati
    ''' </summary>
    ''' <remarks></remarks>
    Private slabM11Graph() As Double
    ''' <summary>
    ''' Position of each sample, built in ExportStressGraph; always the same length as slabM11Graph.
    ''' </summary>
    Private L() As Double

    Public Sub New(ByRef model As CountryLookup.ProjectModel)
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        CurvePicker.showPanel(False)
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        'modello 3d
        slab = model
        ' The slab list must be filled before an index is selected below; with no walls the input,
        ' main and plot groups are disabled so nothing can be sampled.
        UpdateCBX()

        If SlabTagCombo.Items.Count > 0 Then
            ' Selecting index 0 raises SelectedIndexChanged, which samples the first slab at once.
            SlabTagCombo.SelectedIndex = 0
        Else
            InputGroup.Enabled = False
            MainGroup.Enabled = False
            PlotGroup.Enabled = False
        End If

        ' Raises StressCombo's handler, which samples the selected slab again with the first
        ' quantity; with no slab its guard skips the call.
        StressCombo.SelectedIndex = 0
    End Sub

    Public Sub UpdateCBX()

        ' Clearing first keeps the combo in step with the model: item i is the tag of walls(i).
        SlabTagCombo.Items.Clear()


        For i = 0 To slab.FeModel.walls.Count - 1
            SlabTagCombo.Items.Add(slab.FeModel.walls.Item(i).tag)
        Next
    End Sub
    Private Sub CBX_slabTags_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SlabTagCombo.SelectedIndexChanged
        Me.ExportStressGraph(Me.SlabTagCombo.SelectedItem)
    End Sub
    Public Sub ExportStressGraph(ByRef tag As String)


        Dim wall As HelixPile.FEslab3D = slab.FeModel.getComponent(tag) 'recupero muro
        ' j is the number of intervals, so j = 42 gives 43 sample points (i = 0 to 42), and both
        ' arrays are sized to 43 entries.
        Dim j As Integer = 42
        ' ReDim without Preserve zeroes both arrays on every call, even when the coordinate check
        ' below fails, so a clipboard copy then yields zeros.
        ReDim slabM11Graph(0 + j)
        ReDim L(0 + j)

        Dim Z_walls As New List(Of Double)

        'determino l'escursione massima
        'edit 10/11/2015
        If Not (IsNumeric(Me.CoordBoxA.Text) = False Or IsNumeric(Me.CoordBoxD.Text) = False) Then
            If Not (IsNumeric(Me.CoordBoxC.Text) = False Or IsNumeric(Me.CoordBoxB.Text) = False) Then 'controllo se il punto è corretto


                '******calcolo la y
                Dim x1 As Double = wall.PerimeterX(0) + CDbl(Me.CoordBoxA.Text) * wall.LocalAxis1(0) + CDbl(Me.CoordBoxD.Text) * wall.LocalAxis2(0)
                Dim y1 As Double = wall.PerimeterY(0) + CDbl(Me.CoordBoxA.Text) * wall.LocalAxis1(1) + CDbl(Me.CoordBoxD.Text) * wall.LocalAxis2(1)
                Dim z1 As Double = wall.PerimeterZ(0) + CDbl(Me.CoordBoxA.Text) * wall.LocalAxis1(2) + CDbl(Me.CoordBoxD.Text) * wall.LocalAxis2(2)

                ' End point uses C along LocalAxis1 and B along LocalAxis2 from the same vertex.
                Dim x2 As Double = wall.PerimeterX(0) + CDbl(Me.CoordBoxC.Text) * wall.LocalAxis1(0) + CDbl(Me.CoordBoxB.Text) * wall.LocalAxis2(0)
                Dim y2 As Double = wall.PerimeterY(0) + CDbl(Me.CoordBoxC.Text) * wall.LocalAxis1(1) + CDbl(Me.CoordBoxB.Text) * wall.LocalAxis2(1)
                Dim z2 As Double = wall.PerimeterZ(0) + CDbl(Me.CoordBoxC.Text) * wall.LocalAxis1(2) + CDbl(Me.CoordBoxB.Text) * wall.LocalAxis2(2)

                For i = 0 To j
                    ' Linear interpolation: i=0 gives the start point and i=j the end point; with
                    ' x1=0 and x2=4.2 each step adds 0.1.
                    Dim x As Double = x1 + i * (x2 - x1) / j
                    Dim y As Double = y1 + i * (y2 - y1) / j
                    Dim z As Double = z1 + i * (z2 - z1) / j


                    ' Each branch sets the axis title and reads the value at (x,y,z) from the
                    ' matching slab getter; an item matching no branch leaves the sample at zero.
                    If Me.StressCombo.SelectedItem = "N11" Then
                        Me.CurvePicker.XAxisTitle = "Membrane Force-xx N11 [kN/m]" + CountryLookup.Project3D.GeneralInfo.b + TextDecoder.Decode("", 62469) + CountryLookup.Project3D.GeneralInfo.pan + "]"
                        slabM11Graph(i) = wall.getN11slabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "N22" Then
                        Me.CurvePicker.XAxisTitle = "Membrane Force-zz N22 [kN/m]" + CountryLookup.Project3D.GeneralInfo.b + TextDecoder.Decode("", 62469) + CountryLookup.Project3D.GeneralInfo.pan + "]"
                        slabM11Graph(i) = wall.getN22slabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "N12" Then
                        Me.CurvePicker.XAxisTitle = "Membrane Shear Tau-xz N12 [kN/m]" + CountryLookup.Project3D.GeneralInfo.b + TextDecoder.Decode("", 62469) + CountryLookup.Project3D.GeneralInfo.pan + "]"
                        slabM11Graph(i) = wall.getN12slabValue(x, y, z)
                    ElseIf Me.StressCombo.SelectedItem = "M11" Then
                        Me.CurvePicker.XAxisTitle = "Bending Moment-xx M11 [kNm/m]"
                        slabM11Graph(i) = wall.getM11slabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "M12" Then
                        Me.CurvePicker.XAxisTitle = "Bending Torque M12 [kNm/m]"
                        slabM11Graph(i) = wall.getM12slabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "M22" Then
                        Me.CurvePicker.XAxisTitle = "Bending Moment-zz M22 [kNm/m]"
                        slabM11Graph(i) = wall.getM22slabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "Q1" Then
                        Me.CurvePicker.XAxisTitle = "Q1 NTC18 [kN/m]" + CountryLookup.Project3D.GeneralInfo.b + TextDecoder.Decode("", 62469) + CountryLookup.Project3D.GeneralInfo.pan + "]"
                        slabM11Graph(i) = wall.getQ1slabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "Q2" Then
                        Me.CurvePicker.XAxisTitle = "Q2 NTC18 [kN/m]" + CountryLookup.Project3D.GeneralInfo.b + TextDecoder.Decode("", 62469) + CountryLookup.Project3D.GeneralInfo.pan + "]"
                        slabM11Graph(i) = wall.getQ2slabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "Ux(g)" Then
                        Me.CurvePicker.XAxisTitle = "Displacement Ux(g) [" + CountryLookup.Project3D.GeneralInfo.d + "]"
                        slabM11Graph(i) = wall.getUxGslabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "Uy(g)" Then
                        Me.CurvePicker.XAxisTitle = "Displacement Uy(g) [" + CountryLookup.Project3D.GeneralInfo.d + "]"
                        slabM11Graph(i) = wall.getUyGslabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "Uz(g)" Then
                        Me.CurvePicker.XAxisTitle = "Displacement Uz(g) [" + CountryLookup.Project3D.GeneralInfo.d + "]"
                        slabM11Graph(i) = wall.getUzGslabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "Rx(g)" Then
                        Me.CurvePicker.XAxisTitle = "Rotation Rx(g) [rad]"
                        slabM11Graph(i) = wall.getRxGslabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "Ry(g)" Then
                        Me.CurvePicker.XAxisTitle = "Rotation Ry(g) [rad]"
                        slabM11Graph(i) = wall.getRyGslabValue(x, y, z)

                    ElseIf Me.StressCombo.SelectedItem = "Rz(g)" Then
                        Me.CurvePicker.XAxisTitle = "Rotation Rz(g) [rad]"
                        slabM11Graph(i) = wall.getRzGslabValue(x, y, z)

                    End If


                    ' Position is the sum of the three coordinate offsets from the start point;
                    ' e.g. offsets (0.1, 0, 0.2) give 0.3.
                    L(i) = (z - z1) + (x - x1) + (y - y1)
                Next

                ' Removes earlier curves so only the current line is shown.
                Me.CurvePicker.clearCurves()
                Me.CurvePicker.addCurve(New GraphCurve("", Drawing.Color.Black, slabM11Graph, L))

            End If
        End If
    End Sub

    Private Sub BTN_close_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StressCombo.SelectedIndexChanged
        ' Keeps the handler from sampling before a slab is selected, as during construction or
        ' with an empty model.
        If Me.SlabTagCombo.Items.Count > 0 AndAlso Me.SlabTagCombo.SelectedIndex > -1 Then
            Me.ExportStressGraph(Me.SlabTagCombo.SelectedItem)
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles PlotButton.Click
        Dim s As String = ""
        ' Writes one line per sample, value then position, separated by a tab.
        For i = 0 To slabM11Graph.GetUpperBound(0)
            s = s + CStr(slabM11Graph(i)) + vbTab + CStr(L(i)) + Environment.NewLine

        Next
        My.Computer.Clipboard.SetText(s)
    End Sub
End Class
