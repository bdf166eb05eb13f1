' Fills the flow-node grid with an initial head before flow cycles run, in three column bands.
' Columns before StartIndex get an upstream head, columns after EndIndex get a downstream head,
' and the band from StartIndex to EndIndex gets a transition between them. Without a water line,
' the two heads are Options.Z and Options.PrimaryValue and the band is interpolated linearly in X.
' With a water line, heads come from Options.CustomSurface at each column's x. Every node given a
' head also has its Cohesion set to the same value and is then passed to Set_StandardGWTboundary,
' so that routine sees the new head.
Partial Module FlowBoundaryHelpers
    'SECTION 14.***************************************************************************************************************************************
    ''' <summary>Sets the full flow nodes at the initial condition 
    ''' <para>FlowCycle: The initial flow cycle</para></summary>
    ''' <param name="Node">Node</param>
    ''' <param name="Nodes">Flow field nodes</param>
    ''' <param name="Options">Analysis options</param>
    ''' <param name="NodeBot"> </param>
    ''' <param name="StartIndex">The start index along the x axis</param>
    ''' <param name="EndIndex">The end index along the x axis</param>
    ''' <param name="j">The start index of the flow layer</param>    
    ''' <remarks></remarks>
    Public Sub Set_FullFlowNodes(FlowCycle As Integer, ByRef Node As WallAnalysis.WallSolver, ByRef Nodes(,) As FlowNode, ByRef Options As AnalysisOptions, ByRef NodeBot() As Integer, StartIndex As Integer, EndIndex As Integer, j As Integer, ByRef SideDrain As Boolean)

        Dim i, j2, p1, p2 As Integer
        Dim k, HeadR, slope As Double

        ' UseWaterLine picks between constant heads from Options and heads read from
        ' CustomSurface; both branches walk the same three column bands.
        If Options.UseWaterLine = False Then

            k = Options.Z
            HeadR = Options.PrimaryValue
            ' p2 bounds the column loops over the first index and p1 bounds the layer loops over
            ' the second index; each loop stops BinaryResources.GetInt(0) short of its bound.
            p2 = Nodes.GetUpperBound(BinaryResources.GetInt(1))
            p1 = Nodes.GetUpperBound(BinaryResources.GetInt(0))
            For i = BinaryResources.GetInt(0) To StartIndex - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' The layer loop starts at the column's NodeBot entry, raised to the loop's
                ' minimum start value, so nodes below a column's bottom keep their old head.
                For j2 = System.Math.Max(NodeBot(i), BinaryResources.GetInt(0)) To p1 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Nodes(i, j2).H = k
                    Nodes(i, j2).Cohesion = k
                    Set_StandardGWTboundary(Nodes, i, j2, BinaryResources.GetInt(1))
                Next
            Next
            If SideDrain Then
                ' Heads rise or fall linearly in X between StartIndex and EndIndex on layer j, so
                ' those two nodes need different X. For example, k = 10, HeadR = 4 and an X span
                ' from 0 to 20 give slope -0.3, and a node at X = 5 gets 8.5.
                slope = (HeadR - k) / (Nodes(EndIndex, j).X - Nodes(StartIndex, j).X)
                For i = StartIndex To EndIndex Step BinaryResources.GetInt(0)
                    ' With a side drain, filling starts just above layer j instead of at NodeBot,
                    ' so nodes at or below layer j are left as they were.
                    For j2 = j + BinaryResources.GetInt(0) To p1 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Nodes(i, j2).H = k + slope * (Nodes(i, j2).X - Nodes(StartIndex, j).X)
                        Nodes(i, j2).Cohesion = Nodes(i, j2).H
                        Set_StandardGWTboundary(Nodes, i, j2, BinaryResources.GetInt(1))
                    Next
                Next
            Else
                slope = (HeadR - k) / (Nodes(EndIndex, j).X - Nodes(StartIndex, j).X)
                For i = StartIndex To EndIndex Step BinaryResources.GetInt(0)
                    For j2 = System.Math.Max(NodeBot(i), BinaryResources.GetInt(0)) To p1 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Nodes(i, j2).H = k + slope * (Nodes(i, j2).X - Nodes(StartIndex, j).X)
                        Nodes(i, j2).Cohesion = Nodes(i, j2).H
                        Set_StandardGWTboundary(Nodes, i, j2, BinaryResources.GetInt(1))
                    Next
                Next
            End If
            ' Columns past EndIndex all take the downstream head HeadR.
            For i = EndIndex + BinaryResources.GetInt(0) To p2 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                For j2 = System.Math.Max(NodeBot(i), BinaryResources.GetInt(0)) To p1 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Nodes(i, j2).H = HeadR
                    Nodes(i, j2).Cohesion = HeadR
                    Set_StandardGWTboundary(Nodes, i, j2, BinaryResources.GetInt(1))
                Next
            Next
        Else

            k = Options.Z
            HeadR = Options.PrimaryValue
            p2 = Nodes.GetUpperBound(BinaryResources.GetInt(1))
            p1 = Nodes.GetUpperBound(BinaryResources.GetInt(0))
            For i = BinaryResources.GetInt(0) To StartIndex - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' k is recomputed for each column as the surface height at that column's reference
                ' node x, so every node in that column shares one head.
                k = Options.CustomSurface.Y_Surface(Nodes(i, BinaryResources.GetInt(1)).X)
                For j2 = System.Math.Max(NodeBot(i), BinaryResources.GetInt(0)) To p1 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Nodes(i, j2).H = k
                    Nodes(i, j2).Cohesion = k
                    Set_StandardGWTboundary(Nodes, i, j2, BinaryResources.GetInt(1))
                Next
            Next
            If SideDrain Then
                ' Here the endpoint heads come from the surface at StartIndex and EndIndex, and
                ' the band between them is interpolated linearly as in the constant-head case.
                k = Options.CustomSurface.Y_Surface(Nodes(StartIndex, BinaryResources.GetInt(1)).X)
                HeadR = Options.CustomSurface.Y_Surface(Nodes(EndIndex, BinaryResources.GetInt(1)).X)
                slope = (HeadR - k) / (Nodes(EndIndex, j).X - Nodes(StartIndex, j).X)
                For i = StartIndex To EndIndex Step BinaryResources.GetInt(0)
                    For j2 = j + BinaryResources.GetInt(0) To p1 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Nodes(i, j2).H = k + slope * (Nodes(i, j2).X - Nodes(StartIndex, j).X)
                        Nodes(i, j2).Cohesion = Nodes(i, j2).H
                        Set_StandardGWTboundary(Nodes, i, j2, BinaryResources.GetInt(1))
                    Next
                Next
            Else
                For i = StartIndex To EndIndex Step BinaryResources.GetInt(0)
                    ' Without a side drain, slope holds the surface height at the column's x
                    ' rather than a gradient, so each column in the band simply follows the
                    ' surface.
                    slope = Options.CustomSurface.Y_Surface(Nodes(i, BinaryResources.GetInt(1)).X)
                    For j2 = System.Math.Max(NodeBot(i), BinaryResources.GetInt(0)) To p1 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Nodes(i, j2).H = slope
                        Nodes(i, j2).Cohesion = Nodes(i, j2).H
                        Set_StandardGWTboundary(Nodes, i, j2, BinaryResources.GetInt(1))
                    Next
                Next
            End If
            For i = EndIndex + BinaryResources.GetInt(0) To p2 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' HeadR is overwritten for each downstream column with that column's surface
                ' height, replacing the PrimaryValue set earlier.
                HeadR = Options.CustomSurface.Y_Surface(Nodes(i, BinaryResources.GetInt(1)).X)
                For j2 = System.Math.Max(NodeBot(i), BinaryResources.GetInt(0)) To p1 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Nodes(i, j2).H = HeadR
                    Nodes(i, j2).Cohesion = HeadR
                    Set_StandardGWTboundary(Nodes, i, j2, BinaryResources.GetInt(1))
                Next
            Next
        End If
    End Sub
End Module
