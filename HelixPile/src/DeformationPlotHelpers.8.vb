' Builds a two-layer 3D mesh of the deformed shape and draws it, and supplies the caption text and
' value range for whichever result layer is selected. draw3dDeformed offsets each node by its
' displacement times scale and places it on two layers separated by the thickness. It then turns
' every quad into faces and edges that a GraphicsObjectInt draws. getDesctiption, getminValue and
' getmaxValue all read the shared UnitConversions.ActiveLayer, so changing that value switches the
' text and the range together. PileGraphicsData averages brick results onto nodes
' (SmoothingStresses) and then scans the per-node lists for extremes, so SmoothingStresses must
' run before getStressMinMax.
Partial Module DeformationPlotHelpers
    Partial Public Class DeformationPlot

        ''' <summary>
        ''' The vertex buffer holds two copies of every node, 2 × Nodes.Count points of three
        ''' coordinates each. Slots 0 to 3N-1 hold the first layer and slots 3N to 6N-1 hold the
        ''' second. Each quad adds 24 face indices (six four-corner faces) and 24 edge indices
        ''' (twelve two-point segments). For example, with 10 nodes the vertex array has 60 entries
        ''' and quad corners with ids 1..4 map to vertices 0..3 and 10..13.
        ''' </summary>
        Public Sub draw3dDeformed(ByVal thickness As Double, ByVal scale As Double)
            Dim GrObj As New GraphicsObjectInt
            ReDim GrObj.vertices((6 * Nodes.Count - 1))
            ReDim GrObj.Wirevertices((6 * Nodes.Count - 1))
            ReDim GrObj.colors((6 * Nodes.Count - 1))
            ReDim GrObj.Wirecolors((6 * Nodes.Count - 1))

            ReDim GrObj.indices((24 * Quads.Count - 1))
            ReDim GrObj.Wireindices((24 * Quads.Count - 1))


            ' m is the running write position into the flat coordinate arrays. It advances by 3
            ' per node and is not reset between the two layer loops, so the second loop continues
            ' at 3 × Nodes.Count.
            Dim m As Integer = 0
            ' First layer: x and y are the node position plus its displacement times scale, and z
            ' is the thickness term plus the scaled z displacement. Dx, Dy and Dz are indexed by
            ' node position, so they need at least Nodes.Count entries.
            For i1 = 0 To Nodes.Count - 1
                GrObj.vertices(m) = Nodes(i1).x + scale * Dx(i1)
                GrObj.vertices(m + 1) = Nodes(i1).y + scale * Dy(i1)
                GrObj.vertices(m + 2) = thickness / BinaryResources.GetDouble(11) + scale * Dz(i1)

                GrObj.Wirevertices(m) = Nodes(i1).x + scale * Dx(i1)
                GrObj.Wirevertices(m + 1) = Nodes(i1).y + scale * Dy(i1)
                ' The wire copy uses the same x and y, but its z is the thickness term multiplied
                ' by a separate stored factor. The wire layer can therefore sit at a different
                ' height from the shaded faces.
                GrObj.Wirevertices(m + 2) = BinaryResources.GetDouble(681) * thickness / BinaryResources.GetDouble(11) + scale * Dz(i1)
                m = m + 3
            Next

            ' Second layer: identical x and y, with the thickness term negated. The two layers
            ' therefore lie on opposite sides of the scaled displacement.
            For i1 = 0 To Nodes.Count - 1
                GrObj.vertices(m) = Nodes(i1).x + scale * Dx(i1)
                GrObj.vertices(m + 1) = Nodes(i1).y + scale * Dy(i1)
                GrObj.vertices(m + 2) = -thickness / BinaryResources.GetDouble(11) + scale * Dz(i1)

                GrObj.Wirevertices(m) = Nodes(i1).x + scale * Dx(i1)
                GrObj.Wirevertices(m + 1) = Nodes(i1).y + scale * Dy(i1)
                GrObj.Wirevertices(m + 2) = BinaryResources.GetDouble(465) * thickness / BinaryResources.GetDouble(11) + scale * Dz(i1)
                m = m + 3
            Next

            ' m restarts at 0 because the colour array is filled from its start. Every one of the
            ' 2 × Nodes.Count vertices gets the same light gray, with each byte channel divided by
            ' a stored scale value.
            m = 0
            For i1 = 0 To Nodes.Count - 1
                GrObj.colors(m) = Color.LightGray.R / BinaryResources.GetDouble(669)
                GrObj.colors(m + 1) = Color.LightGray.G / BinaryResources.GetDouble(669)
                GrObj.colors(m + 2) = Color.LightGray.B / BinaryResources.GetDouble(669)
                m = m + 3
            Next

            For i1 = 0 To Nodes.Count - 1
                GrObj.colors(m) = Color.LightGray.R / BinaryResources.GetDouble(669)
                GrObj.colors(m + 1) = Color.LightGray.G / BinaryResources.GetDouble(669)
                GrObj.colors(m + 2) = Color.LightGray.B / BinaryResources.GetDouble(669)
                m = m + 3
            Next


            ' An index is a node's id minus one, plus Nodes.Count for the second layer. This is
            ' only correct if each node's id equals its position in Nodes plus one, because vertex
            ' k was written from Nodes(k).
            m = 0
            For i1 = 0 To Quads.Count - 1
                ' Offsets 0–3 are the quad's first-layer face and offsets 4–7 are the same corners
                ' in the second layer. Offsets 8–23 are four side faces, one for each quad edge
                ' (i–j, j–k, k–l, l–i), each closed by the matching second-layer corners in
                ' reverse order.
                GrObj.indices(m) = Quads(i1).Nodei.id - 1
                GrObj.indices(m + 1) = Quads(i1).nodej.id - 1
                GrObj.indices(m + 2) = Quads(i1).nodek.id - 1
                GrObj.indices(m + 3) = Quads(i1).nodel.id - 1

                GrObj.indices(m + 4) = Nodes.Count + Quads(i1).Nodei.id - 1
                GrObj.indices(m + 5) = Nodes.Count + Quads(i1).nodej.id - 1
                GrObj.indices(m + 6) = Nodes.Count + Quads(i1).nodek.id - 1
                GrObj.indices(m + 7) = Nodes.Count + Quads(i1).nodel.id - 1

                GrObj.indices(m + 8) = Quads(i1).Nodei.id - 1
                GrObj.indices(m + 9) = Quads(i1).nodej.id - 1
                GrObj.indices(m + 10) = Nodes.Count + Quads(i1).nodej.id - 1
                GrObj.indices(m + 11) = Nodes.Count + Quads(i1).Nodei.id - 1

                GrObj.indices(m + 12) = Quads(i1).nodej.id - 1
                GrObj.indices(m + 13) = Quads(i1).nodek.id - 1
                GrObj.indices(m + 14) = Nodes.Count + Quads(i1).nodek.id - 1
                GrObj.indices(m + 15) = Nodes.Count + Quads(i1).nodej.id - 1

                GrObj.indices(m + 16) = Quads(i1).nodek.id - 1
                GrObj.indices(m + 17) = Quads(i1).nodel.id - 1
                GrObj.indices(m + 18) = Nodes.Count + Quads(i1).nodel.id - 1
                GrObj.indices(m + 19) = Nodes.Count + Quads(i1).nodek.id - 1

                GrObj.indices(m + 20) = Quads(i1).nodel.id - 1
                GrObj.indices(m + 21) = Quads(i1).Nodei.id - 1
                GrObj.indices(m + 22) = Nodes.Count + Quads(i1).Nodei.id - 1
                GrObj.indices(m + 23) = Nodes.Count + Quads(i1).nodel.id - 1
                m = m + 24
            Next


            ' Wire indices are read in pairs, each pair being one line segment, so 24 entries give
            ' 12 segments per quad. The first four pairs trace the quad's outline in the first
            ' layer. The last four pairs join each corner i, j, k, l to its copy in the second
            ' layer.
            m = 0
            For i1 = 0 To Quads.Count - 1
                GrObj.Wireindices(m) = Quads(i1).Nodei.id - 1
                GrObj.Wireindices(m + 1) = Quads(i1).nodej.id - 1
                GrObj.Wireindices(m + 2) = Quads(i1).nodej.id - 1
                GrObj.Wireindices(m + 3) = Quads(i1).nodek.id - 1

                GrObj.Wireindices(m + 4) = Quads(i1).nodek.id - 1
                GrObj.Wireindices(m + 5) = Quads(i1).nodel.id - 1
                GrObj.Wireindices(m + 6) = Quads(i1).nodel.id - 1
                GrObj.Wireindices(m + 7) = Quads(i1).Nodei.id - 1

                GrObj.Wireindices(m + 8) = Nodes.Count + Quads(i1).Nodei.id - 1
                GrObj.Wireindices(m + 9) = Nodes.Count + Quads(i1).nodej.id - 1
                GrObj.Wireindices(m + 10) = Nodes.Count + Quads(i1).nodej.id - 1
                GrObj.Wireindices(m + 11) = Nodes.Count + Quads(i1).nodek.id - 1

                GrObj.Wireindices(m + 12) = Nodes.Count + Quads(i1).nodek.id - 1
                GrObj.Wireindices(m + 13) = Nodes.Count + Quads(i1).nodel.id - 1
                GrObj.Wireindices(m + 14) = Quads(i1).nodel.id - 1
                GrObj.Wireindices(m + 15) = Nodes.Count + Quads(i1).Nodei.id - 1

                GrObj.Wireindices(m + 16) = Quads(i1).Nodei.id - 1
                GrObj.Wireindices(m + 17) = Nodes.Count + Quads(i1).Nodei.id - 1
                GrObj.Wireindices(m + 18) = Quads(i1).nodej.id - 1
                GrObj.Wireindices(m + 19) = Nodes.Count + Quads(i1).nodej.id - 1

                GrObj.Wireindices(m + 20) = Quads(i1).nodek.id - 1
                GrObj.Wireindices(m + 21) = Nodes.Count + Quads(i1).nodek.id - 1
                GrObj.Wireindices(m + 22) = Quads(i1).nodel.id - 1
                GrObj.Wireindices(m + 23) = Nodes.Count + Quads(i1).nodel.id - 1
                m = m + 24
            Next

            ' Both draw calls happen only after all vertex, colour and index arrays are filled.
            ' The shaded faces are drawn first and the wire overlay second.
            GrObj.drawGraphics()
            GrObj.drawWire()


        End Sub
        ''' <summary>
        ''' Picks a caption by the ActiveLayer value. Values 1–8 embed a field of
        ''' CountryLookup.GeneralInfo(), fetched afresh on each call. Values 9–11 return a short
        ''' stress label, and any other value returns an empty string. With no As clause the
        ''' function returns Object.
        ''' </summary>
        Public Function getDesctiption()

            ' Layers 1–3 share one sentence pattern that differs only in the axis name and inserts
            ' GeneralInfo().d.
            If UnitConversions.ActiveLayer = 1 Then
                getDesctiption = "Influence line for Deflection in X direction for the point of interest (" & CountryLookup.GeneralInfo().d & ") considering the selected moving load (truck or train)" &
                                          ". The deformation scale is increased for illustration purposes"
            ElseIf UnitConversions.ActiveLayer = 2 Then
                getDesctiption = "Influence line for Deflection in Y direction for the point of interest (" & CountryLookup.GeneralInfo().d & ") considering the selected moving load (truck or train)" &
                                          ". The deformation scale is increased for illustration purposes"
            ElseIf UnitConversions.ActiveLayer = 3 Then
                getDesctiption = "Influence line for Deflection in Z direction for the point of interest (" & CountryLookup.GeneralInfo().d & ") considering the selected moving load (truck or train)" &
                                          ". The deformation scale is increased for illustration purposes"
            ElseIf UnitConversions.ActiveLayer = 4 Then
                ' Layers 4–7 insert two GeneralInfo() values: b or r for the point, and pan for
                ' the panel.
                getDesctiption = "Influence line for Normal Stress (Sxx) in X direction for the point of interest (" & CountryLookup.GeneralInfo().b & ") in pandel (" & CountryLookup.GeneralInfo().pan & ") considering the selected moving load (truck or train)" &
                                          ". The deformation scale is increased for illustration purposes"
            ElseIf UnitConversions.ActiveLayer = 5 Then
                getDesctiption = "Influence line for Normal Stress (Syy) in Y direction for the point of interest (" & CountryLookup.GeneralInfo().b & ") in pandel (" & CountryLookup.GeneralInfo().pan & ") considering the selected moving load (truck or train)" &
                                          ". The deformation scale is increased for illustration purposes"
            ElseIf UnitConversions.ActiveLayer = 6 Then
                getDesctiption = "Influence line for Shear Stress (Sxy) in XY direction for the point of interest (" & CountryLookup.GeneralInfo().r & ") in pandel (" & CountryLookup.GeneralInfo().pan & ") considering the selected moving load (truck or train)" &
                                          ". The deformation scale is increased for illustration purposes"
            ElseIf UnitConversions.ActiveLayer = 7 Then
                getDesctiption = "Influence line for Shear Stress (Sxz) in XZ direction for the point of interest (" & CountryLookup.GeneralInfo().r & ") in pandel (" & CountryLookup.GeneralInfo().pan & ") considering the selected moving load (truck or train)" &
                                          ". The deformation scale is increased for illustration purposes"
            ElseIf UnitConversions.ActiveLayer = 8 Then
                ' Layer 8 uses GeneralInfo().c and keeps the closing sentence about the
                ' deformation scale, which layers 9–11 drop.
                getDesctiption = "Influence line for Dilatation at the point of interest (" & CountryLookup.GeneralInfo().c & ") considering the selected moving load (truck or train)" &
                                          ". The deformation scale is increased for illustration purposes"
            ElseIf UnitConversions.ActiveLayer = 9 Then
                getDesctiption = "Influence line for 1st principle stress (S1)"
            ElseIf UnitConversions.ActiveLayer = 10 Then
                getDesctiption = "Influence line for 2nd principle stress (S2)"
            ElseIf UnitConversions.ActiveLayer = 11 Then
                getDesctiption = "Influence line for 3rd principle stress (S3)"
            Else
                getDesctiption = ""

            End If

        End Function
        ''' <summary>
        ''' Uses the same layer numbering as getDesctiption and getmaxValue, so a caption and its
        ''' range always refer to the same quantity. Layer 3 reads AgMin unqualified, which resolves
        ''' to the same instance member as Me.AgMin. Values outside 1–11 give 0.
        ''' </summary>
        Public Function getminValue()
            If UnitConversions.ActiveLayer = 1 Then
                getminValue = Me.DxMin
            ElseIf UnitConversions.ActiveLayer = 2 Then
                getminValue = Me.DyMin
            ElseIf UnitConversions.ActiveLayer = 3 Then
                getminValue = AgMin
            ElseIf UnitConversions.ActiveLayer = 4 Then
                getminValue = Me.ArMin
            ElseIf UnitConversions.ActiveLayer = 5 Then
                getminValue = Me.AsMin
            ElseIf UnitConversions.ActiveLayer = 6 Then
                getminValue = Me.AoMin

            ElseIf UnitConversions.ActiveLayer = 7 Then
                getminValue = Me.ApMin
            ElseIf UnitConversions.ActiveLayer = 8 Then
                getminValue = Me.AkMin
            ElseIf UnitConversions.ActiveLayer = 9 Then
                getminValue = Me.AhMin
            ElseIf UnitConversions.ActiveLayer = 10 Then
                getminValue = Me.AiMin
            ElseIf UnitConversions.ActiveLayer = 11 Then
                getminValue = Me.AjMin
            Else
                getminValue = 0
            End If

        End Function
        ''' <summary>
        ''' The upper bound partner of getminValue, with the same layer-to-field mapping:
        ''' Dxmax/DxMin, Dymax/DyMin, AgMax/AgMin, and so on. Values outside 1–11 also give 0, so an
        ''' unknown layer yields a 0-to-0 range.
        ''' </summary>
        Public Function getmaxValue()

            If UnitConversions.ActiveLayer = 1 Then
                getmaxValue = Dxmax
            ElseIf UnitConversions.ActiveLayer = 2 Then
                getmaxValue = Dymax
            ElseIf UnitConversions.ActiveLayer = 3 Then
                getmaxValue = Me.AgMax
            ElseIf UnitConversions.ActiveLayer = 4 Then
                getmaxValue = Me.ArMax
            ElseIf UnitConversions.ActiveLayer = 5 Then
                getmaxValue = Me.AsMax
            ElseIf UnitConversions.ActiveLayer = 6 Then
                getmaxValue = Me.AoMax
            ElseIf UnitConversions.ActiveLayer = 7 Then
                getmaxValue = Me.ApMax
            ElseIf UnitConversions.ActiveLayer = 8 Then
                getmaxValue = Me.AkMax
            ElseIf UnitConversions.ActiveLayer = 9 Then
                getmaxValue = Me.AhMax
            ElseIf UnitConversions.ActiveLayer = 10 Then
                getmaxValue = Me.AiMax
            ElseIf UnitConversions.ActiveLayer = 11 Then
                getmaxValue = Me.AjMax
            Else
                getmaxValue = 0
            End If

        End Function
    End Class

    Partial Friend Class PileGraphicsData
        ''' <summary>
        ''' Nodes is parallel to DisplacementX/Y/Z and ColorValues1–6: entry k in each of those
        ''' lists belongs to Nodes(k) once SmoothingStresses has run.
        ''' </summary>
        Public Nodes As New List(Of NodeLORNETIA)
        Public Bricks As New List(Of Brick)
        ''' <summary>
        ''' Each displacement Max/Min pair is written only by getDuMinMax, from the list of the same
        ''' axis.
        ''' </summary>
        Public Dxmax As Double
        Public DisplacementXMin As Double
        Public Dymax As Double
        Public DisplacementYMin As Double
        Public DisplacementZMax As Double
        Public DisplacementZMin As Double
        ''' <summary>
        ''' Max n and Min n are written only by getStressMinMax, from ColorValues n (for example,
        ''' Max4 and Min4 from ColorValues4).
        ''' </summary>
        Public Max1 As Double
        Public Min1 As Double
        Public Max2 As Double
        Public Min2 As Double
        Public Max3 As Double
        Public Min3 As Double
        Public Max4 As Double
        Public Min4 As Double
        Public Max5 As Double
        Public Min5 As Double
        Public Max6 As Double
        Public Min6 As Double
        Public DisplacementX As New List(Of Double)
        Public DisplacementY As New List(Of Double)
        Public DisplacementZ As New List(Of Double)
        ''' <summary>
        ''' Each ColorValues list is rebuilt by SmoothingStresses to hold one averaged value per
        ''' node.
        ''' </summary>
        Public ColorValues1 As New List(Of Double)
        Public ColorValues2 As New List(Of Double)
        Public ColorValues3 As New List(Of Double)
        Public ColorValues4 As New List(Of Double)
        Public ColorValues5 As New List(Of Double)
        Public ColorValues6 As New List(Of Double)

        ''' <summary>
        ''' Each maximum starts from the stored value at resource 797 and each minimum from the one
        ''' at 246. They only move via Math.Max and Math.Min. So the result is never below or above
        ''' its seed, and an empty list leaves the seeds unchanged.
        ''' </summary>
        Public Sub getDuMinMax()
            Dxmax = BinaryResources.GetDouble(797)
            Me.DisplacementXMin = BinaryResources.GetDouble(246)
            For i1 = 0 To DisplacementX.Count - 1
                Dxmax = Math.Max(Dxmax, DisplacementX(i1))
                Me.DisplacementXMin = Math.Min(Me.DisplacementXMin, DisplacementX(i1))
            Next
            ' The Y and Z scans repeat the X logic independently. The three lists may differ in
            ' length without affecting each other's bounds.
            Dymax = BinaryResources.GetDouble(797)
            Me.DisplacementYMin = BinaryResources.GetDouble(246)
            For i1 = 0 To DisplacementY.Count - 1
                Dymax = Math.Max(Dymax, DisplacementY(i1))
                Me.DisplacementYMin = Math.Min(Me.DisplacementYMin, DisplacementY(i1))
            Next
            DisplacementZMax = BinaryResources.GetDouble(797)
            Me.DisplacementZMin = BinaryResources.GetDouble(246)
            For i1 = 0 To Me.DisplacementZ.Count - 1
                DisplacementZMax = Math.Max(DisplacementZMax, Me.DisplacementZ(i1))
                Me.DisplacementZMin = Math.Min(Me.DisplacementZMin, Me.DisplacementZ(i1))
            Next
        End Sub

        Public Sub DuInElements()
        End Sub

        ''' <summary>
        ''' Runs the same seeded scan over each of the six ColorValues lists. It must run after
        ''' SmoothingStresses, which clears and refills those lists; otherwise the bounds describe
        ''' stale values.
        ''' </summary>
        Public Sub getStressMinMax()
            Me.Max1 = BinaryResources.GetDouble(797)
            Me.Min1 = BinaryResources.GetDouble(246)
            For i1 = 0 To Me.ColorValues1.Count - 1
                Me.Max1 = Math.Max(Me.Max1, Me.ColorValues1(i1))
                Me.Min1 = Math.Min(Me.Min1, Me.ColorValues1(i1))
            Next
            Me.Max2 = BinaryResources.GetDouble(797)
            Me.Min2 = BinaryResources.GetDouble(246)
            For i1 = 0 To Me.ColorValues2.Count - 1
                Me.Max2 = Math.Max(Me.Max2, Me.ColorValues2(i1))
                Me.Min2 = Math.Min(Me.Min2, Me.ColorValues2(i1))
            Next
            Me.Max3 = BinaryResources.GetDouble(797)
            Me.Min3 = BinaryResources.GetDouble(246)
            For i1 = 0 To Me.ColorValues3.Count - 1
                Me.Max3 = Math.Max(Me.Max3, Me.ColorValues3(i1))
                Me.Min3 = Math.Min(Me.Min3, Me.ColorValues3(i1))
            Next
            Me.Max4 = BinaryResources.GetDouble(797)
            Me.Min4 = BinaryResources.GetDouble(246)
            For i1 = 0 To Me.ColorValues4.Count - 1
                Me.Max4 = Math.Max(Me.Max4, Me.ColorValues4(i1))
                Me.Min4 = Math.Min(Me.Min4, Me.ColorValues4(i1))
            Next
            Me.Max5 = BinaryResources.GetDouble(797)
            Me.Min5 = BinaryResources.GetDouble(246)
            For i1 = 0 To Me.ColorValues5.Count - 1
                Me.Max5 = Math.Max(Me.Max5, Me.ColorValues5(i1))
                Me.Min5 = Math.Min(Me.Min5, Me.ColorValues5(i1))
            Next
            Me.Max6 = BinaryResources.GetDouble(797)
            Me.Min6 = BinaryResources.GetDouble(246)
            For i1 = 0 To Me.ColorValues6.Count - 1
                Me.Max6 = Math.Max(Me.Max6, Me.ColorValues6(i1))
                Me.Min6 = Math.Min(Me.Min6, Me.ColorValues6(i1))
            Next
        End Sub

        ''' <summary>
        ''' Averages brick contributions onto nodes. Each list is reset to one seed value per node,
        ''' every brick then adds into the lists and the shared counts array, and finally each
        ''' node's sums are divided by its count.
        ''' </summary>
        Public Sub SmoothingStresses()
            ' counts has one slot per node and starts at zero. It is passed to every brick so that
            ' contributions accumulate across all bricks before any division happens.
            Dim counts(Me.Nodes.Count - 1) As Integer
            Me.ColorValues1.Clear()
            Me.ColorValues2.Clear()
            Me.ColorValues3.Clear()
            Me.ColorValues4.Clear()
            ' List 6 is cleared and seeded before list 5. The order does not matter because each
            ' list is handled independently and each gets exactly Nodes.Count entries.
            Me.ColorValues6.Clear()
            Me.ColorValues5.Clear()
            For i1 = 0 To Me.Nodes.Count - 1
                Me.ColorValues1.Add(BinaryResources.GetDouble(8))
                Me.ColorValues2.Add(BinaryResources.GetDouble(8))
                Me.ColorValues3.Add(BinaryResources.GetDouble(8))
                Me.ColorValues4.Add(BinaryResources.GetDouble(8))
                Me.ColorValues6.Add(BinaryResources.GetDouble(8))
                Me.ColorValues5.Add(BinaryResources.GetDouble(8))
            Next
            ' Each brick receives this whole object along with counts. The division below treats
            ' counts(i1) as the number of contributions summed into node i1, so these calls must
            ' update both together.
            For i1 = 0 To Me.Bricks.Count - 1
                Me.Bricks(i1).UpdateStresses(Me, counts)
            Next
            ' The division runs only after every brick has contributed. For example, a node shared
            ' by 4 bricks with summed value 12.0 and count 4 ends at 3.0.
            For i1 = 0 To Me.Nodes.Count - 1
                Me.ColorValues1(i1) = Me.ColorValues1(i1) / counts(i1)
                Me.ColorValues2(i1) = Me.ColorValues2(i1) / counts(i1)
                Me.ColorValues3(i1) = Me.ColorValues3(i1) / counts(i1)
                Me.ColorValues4(i1) = Me.ColorValues4(i1) / counts(i1)
                Me.ColorValues5(i1) = Me.ColorValues5(i1) / counts(i1)
                Me.ColorValues6(i1) = Me.ColorValues6(i1) / counts(i1)
            Next
        End Sub
    End Class
End Module
