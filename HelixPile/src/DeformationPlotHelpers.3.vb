' Averages each quad's corner results into per-node values, zeroes the nodes that lie on the
' outline traced by LoadNodes, and writes the smoothed values back into every quad's corners. It
' then finds minimum and maximum ranges over the resulting nodal lists. SmoothingStresses fills
' eight shared lists (NodalS11, NodalS22, NodalS12, ContourSeries3, ContourSeries4, NodalM12,
' ContourSeries1, Capacity), and getStressMinMax scans those same lists, so it must run afterwards
' for the ranges to reflect current results. inperimeteR and distance together provide the
' boundary test, and node ids are used as 1-based positions in Nodes.
Partial Module DeformationPlotHelpers

    Partial Public Class DeformationPlot

        ''' <summary>
        ''' Each pass seeds max and min with values read through BinaryResources, then folds in
        ''' every list entry with Math.Max and Math.Min. The seeds therefore take part in the
        ''' result, and an empty list leaves both bounds at the seeds. Pairs: NodalS11 gives
        ''' MomentX, NodalS22 gives MomentY, NodalS12 gives Stress, ContourSeries3 gives Ao,
        ''' ContourSeries4 gives Ap, NodalM12 gives M12Max and ReservedX, ContourSeries1 gives Ar,
        ''' and Capacity gives As.
        ''' </summary>
        Public Sub getStressMinMax()
            MaxMomentX = BinaryResources.GetDouble(797)
            MinMomentX = BinaryResources.GetDouble(246)
            For i = 0 To NodalS11.Count - 1
                MaxMomentX = Math.Max(MaxMomentX, NodalS11(i))
                MinMomentX = Math.Min(MinMomentX, NodalS11(i))
            Next
            MaxMomentY = BinaryResources.GetDouble(797)
            MinMomentY = BinaryResources.GetDouble(246)
            For i = 0 To NodalS22.Count - 1
                MaxMomentY = Math.Max(MaxMomentY, NodalS22(i))
                MinMomentY = Math.Min(MinMomentY, NodalS22(i))
            Next
            MaxStress = BinaryResources.GetDouble(797)
            MinStress = BinaryResources.GetDouble(246)
            For i = 0 To NodalS12.Count - 1
                MaxStress = Math.Max(MaxStress, NodalS12(i))
                MinStress = Math.Min(MinStress, NodalS12(i))
            Next
            AoMax = BinaryResources.GetDouble(797)
            AoMin = BinaryResources.GetDouble(246)
            For i = 0 To ContourSeries3.Count - 1
                AoMax = Math.Max(AoMax, ContourSeries3(i))
                AoMin = Math.Min(AoMin, ContourSeries3(i))
            Next
            ApMax = BinaryResources.GetDouble(797)
            ApMin = BinaryResources.GetDouble(246)
            For i = 0 To ContourSeries4.Count - 1
                ApMax = Math.Max(ApMax, ContourSeries4(i))
                ApMin = Math.Min(ApMin, ContourSeries4(i))
            Next
            M12Max = BinaryResources.GetDouble(797)
            ' The minimum of NodalM12 is kept in ReservedX, not in a field whose name pairs with
            ' M12Max.
            ReservedX = BinaryResources.GetDouble(246)
            For i = 0 To NodalM12.Count - 1
                M12Max = Math.Max(M12Max, NodalM12(i))
                ReservedX = Math.Min(ReservedX, NodalM12(i))
            Next
            ArMax = BinaryResources.GetDouble(797)
            ArMin = BinaryResources.GetDouble(246)
            For i = 0 To ContourSeries1.Count - 1
                ArMax = Math.Max(ArMax, ContourSeries1(i))
                ArMin = Math.Min(ArMin, ContourSeries1(i))
            Next
            AsMax = BinaryResources.GetDouble(797)
            AsMin = BinaryResources.GetDouble(246)
            For i = 0 To Capacity.Count - 1
                AsMax = Math.Max(AsMax, Capacity(i))
                AsMin = Math.Min(AsMin, Capacity(i))
            Next
        End Sub
        Public Sub SmoothingStresses()
            Dim counts() As Integer
            ' counts(k) will hold how many quad corners reference the node with id k+1; it is the
            ' divisor of each average.
            ReDim counts(Nodes.Count - 1)
            ' Clearing the lists and refilling them with zeros rebuilds each one at Nodes.Count
            ' length, so sums left over from an earlier run never carry into this one.
            NodalS11.Clear()
            NodalS22.Clear()
            NodalS12.Clear()
            ContourSeries3.Clear()
            ContourSeries4.Clear()
            NodalM12.Clear()
            ContourSeries1.Clear()
            Capacity.Clear()
            For i = 0 To Nodes.Count - 1
                NodalS11.Add(0)
                NodalS22.Add(0)
                NodalS12.Add(0)
                ContourSeries3.Add(0)
                ContourSeries4.Add(0)
                NodalM12.Add(0)
                ContourSeries1.Add(0)
                Capacity.Add(0)
            Next
            ' Scatter step: each quad adds its four corner values (indices 0 to 3 for Nodei,
            ' nodej, nodek, nodel) into slot id - 1 of the matching node, so node ids must run
            ' from 1 to Nodes.Count.
            For i = 0 To Quads.Count - 1
                NodalS11(Quads(i).Nodei.id - 1) += Quads(i).S11g(0)
                NodalS11(Quads(i).nodej.id - 1) += Quads(i).S11g(1)
                NodalS11(Quads(i).nodek.id - 1) += Quads(i).S11g(2)
                NodalS11(Quads(i).nodel.id - 1) += Quads(i).S11g(3)
                NodalS22(Quads(i).Nodei.id - 1) += Quads(i).S22g(0)
                NodalS22(Quads(i).nodej.id - 1) += Quads(i).S22g(1)
                NodalS22(Quads(i).nodek.id - 1) += Quads(i).S22g(2)
                NodalS22(Quads(i).nodel.id - 1) += Quads(i).S22g(3)
                NodalS12(Quads(i).Nodei.id - 1) += Quads(i).S12g(0)
                NodalS12(Quads(i).nodej.id - 1) += Quads(i).S12g(1)
                NodalS12(Quads(i).nodek.id - 1) += Quads(i).S12g(2)
                NodalS12(Quads(i).nodel.id - 1) += Quads(i).S12g(3)
                ' ContourSeries3, ContourSeries4, NodalM12, ContourSeries1 and Capacity accumulate
                ' M11g, M22g, M12g, Q1g and Q2g respectively.
                ContourSeries3(Quads(i).Nodei.id - 1) += Quads(i).M11g(0)
                ContourSeries3(Quads(i).nodej.id - 1) += Quads(i).M11g(1)
                ContourSeries3(Quads(i).nodek.id - 1) += Quads(i).M11g(2)
                ContourSeries3(Quads(i).nodel.id - 1) += Quads(i).M11g(3)
                ContourSeries4(Quads(i).Nodei.id - 1) += Quads(i).M22g(0)
                ContourSeries4(Quads(i).nodej.id - 1) += Quads(i).M22g(1)
                ContourSeries4(Quads(i).nodek.id - 1) += Quads(i).M22g(2)
                ContourSeries4(Quads(i).nodel.id - 1) += Quads(i).M22g(3)
                NodalM12(Quads(i).Nodei.id - 1) += Quads(i).M12g(0)
                NodalM12(Quads(i).nodej.id - 1) += Quads(i).M12g(1)
                NodalM12(Quads(i).nodek.id - 1) += Quads(i).M12g(2)
                NodalM12(Quads(i).nodel.id - 1) += Quads(i).M12g(3)
                ContourSeries1(Quads(i).Nodei.id - 1) += Quads(i).Q1g(0)
                ContourSeries1(Quads(i).nodej.id - 1) += Quads(i).Q1g(1)
                ContourSeries1(Quads(i).nodek.id - 1) += Quads(i).Q1g(2)
                ContourSeries1(Quads(i).nodel.id - 1) += Quads(i).Q1g(3)
                Capacity(Quads(i).Nodei.id - 1) += Quads(i).Q2g(0)
                Capacity(Quads(i).nodej.id - 1) += Quads(i).Q2g(1)
                Capacity(Quads(i).nodek.id - 1) += Quads(i).Q2g(2)
                Capacity(Quads(i).nodel.id - 1) += Quads(i).Q2g(3)
                counts(Quads(i).Nodei.id - 1) += 1
                counts(Quads(i).nodej.id - 1) += 1
                counts(Quads(i).nodek.id - 1) += 1
                counts(Quads(i).nodel.id - 1) += 1
            Next
            ' Dividing by the corner count turns each sum into the mean over the quads that share
            ' the node. For example, a node in two quads with S11 corner values 4 and 6 sums to
            ' 10, has count 2, and becomes 5.
            For i = 0 To Nodes.Count - 1
                NodalS11(i) = NodalS11(i) / counts(i)
                NodalS22(i) = NodalS22(i) / counts(i)
                NodalS12(i) = NodalS12(i) / counts(i)
                ContourSeries3(i) = ContourSeries3(i) / counts(i)
                ContourSeries4(i) = ContourSeries4(i) / counts(i)
                NodalM12(i) = NodalM12(i) / counts(i)
                ContourSeries1(i) = ContourSeries1(i) / counts(i)
                Capacity(i) = Capacity(i) / counts(i)
            Next
            ' Zeroing comes after averaging and before the write-back, so a node on the load
            ' outline ends at 0 both in the lists and in every quad corner that touches it.
            For i = 0 To Nodes.Count - 1
                ' inperimeteR is declared without a return type, so its result is converted with
                ' CBool.
                If CBool(inperimeteR(Nodes(i))) Then
                    NodalS11(i) = 0
                    NodalS22(i) = 0
                    NodalS12(i) = 0
                    ContourSeries3(i) = 0
                    ContourSeries4(i) = 0
                    NodalM12(i) = 0
                    ContourSeries1(i) = 0
                    Capacity(i) = 0
                End If
            Next
            ' Gather step: each quad corner is overwritten with its node's averaged value, so
            ' neighbouring quads now agree at shared nodes, and the per-element corner values from
            ' before smoothing are gone.
            For i = 0 To Quads.Count - 1
                Quads(i).S11g(0) = NodalS11(Quads(i).Nodei.id - 1)
                Quads(i).S11g(1) = NodalS11(Quads(i).nodej.id - 1)
                Quads(i).S11g(2) = NodalS11(Quads(i).nodek.id - 1)
                Quads(i).S11g(3) = NodalS11(Quads(i).nodel.id - 1)
                Quads(i).S22g(0) = NodalS22(Quads(i).Nodei.id - 1)
                Quads(i).S22g(1) = NodalS22(Quads(i).nodej.id - 1)
                Quads(i).S22g(2) = NodalS22(Quads(i).nodek.id - 1)
                Quads(i).S22g(3) = NodalS22(Quads(i).nodel.id - 1)
                Quads(i).S12g(0) = NodalS12(Quads(i).Nodei.id - 1)
                Quads(i).S12g(1) = NodalS12(Quads(i).nodej.id - 1)
                Quads(i).S12g(2) = NodalS12(Quads(i).nodek.id - 1)
                Quads(i).S12g(3) = NodalS12(Quads(i).nodel.id - 1)
                Quads(i).M11g(0) = ContourSeries3(Quads(i).Nodei.id - 1)
                Quads(i).M11g(1) = ContourSeries3(Quads(i).nodej.id - 1)
                Quads(i).M11g(2) = ContourSeries3(Quads(i).nodek.id - 1)
                Quads(i).M11g(3) = ContourSeries3(Quads(i).nodel.id - 1)
                Quads(i).M22g(0) = ContourSeries4(Quads(i).Nodei.id - 1)
                Quads(i).M22g(1) = ContourSeries4(Quads(i).nodej.id - 1)
                Quads(i).M22g(2) = ContourSeries4(Quads(i).nodek.id - 1)
                Quads(i).M22g(3) = ContourSeries4(Quads(i).nodel.id - 1)
                Quads(i).M12g(0) = NodalM12(Quads(i).Nodei.id - 1)
                Quads(i).M12g(1) = NodalM12(Quads(i).nodej.id - 1)
                Quads(i).M12g(2) = NodalM12(Quads(i).nodek.id - 1)
                Quads(i).M12g(3) = NodalM12(Quads(i).nodel.id - 1)
                Quads(i).Q1g(0) = ContourSeries1(Quads(i).Nodei.id - 1)
                Quads(i).Q1g(1) = ContourSeries1(Quads(i).nodej.id - 1)
                Quads(i).Q1g(2) = ContourSeries1(Quads(i).nodek.id - 1)
                Quads(i).Q1g(3) = ContourSeries1(Quads(i).nodel.id - 1)
                Quads(i).Q2g(0) = Capacity(Quads(i).Nodei.id - 1)
                Quads(i).Q2g(1) = Capacity(Quads(i).nodej.id - 1)
                Quads(i).Q2g(2) = Capacity(Quads(i).nodek.id - 1)
                Quads(i).Q2g(3) = Capacity(Quads(i).nodel.id - 1)
            Next
        End Sub
        ''' <summary>
        ''' Treats LoadNodes as a closed polygon and reports whether node lies on any edge,
        ''' including the closing edge from the last point back to the first. A point p is on
        ''' segment ab when d(a,p) + d(p,b) matches d(a,b) within 0.001. With a=(0,0), b=(2,0) and
        ''' p=(1,0), 1 + 1 - 2 = 0 gives True, while p=(1,1) gives about 2.83 - 2 = 0.83 and returns
        ''' False.
        ''' </summary>
        Public Function inperimeteR(node As MeshNode)
            For i = 0 To LoadNodes.Count - 2
                If Math.Abs(distance(LoadNodes(i), node) + distance(node, LoadNodes(i + 1)) - distance(LoadNodes(i), LoadNodes(i + 1))) < 0.001 Then Return True
            Next
            ' The closing edge needs at least one load node, since LoadNodes(Count - 1) is read
            ' even when the loop made no passes. With a single load node this edge has zero length
            ' and matches only a node at that same point.
            If Math.Abs(distance(LoadNodes(LoadNodes.Count - 1), node) + distance(node, LoadNodes(0)) - distance(LoadNodes(LoadNodes.Count - 1), LoadNodes(0))) < 0.001 Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Planar Euclidean distance using only x and y; for example, (0,0) to (3,4) gives 5.
        ''' </summary>
        Public Function distance(node1 As MeshNode, node2 As MeshNode)
            Return Math.Sqrt((node1.x - node2.x) ^ 2 + (node1.y - node2.y) ^ 2)
        End Function
    End Class

End Module
