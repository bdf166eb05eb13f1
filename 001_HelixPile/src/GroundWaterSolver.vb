Partial Module GroundWaterSolver

    ' Seepage results of the finite difference flow net.
    Partial Public Class SeepageSolver

        ' Darcy velocities of the flow net nodes from the solved heads: Vx = -kx dH/dx and
        ' Vy = -ky dH/dy, central differences between the active neighbours of a node (one-sided
        ' where a neighbour is missing or inactive). Nodes(column, row).
        Public Shared Sub CalculateVelocityField(ByRef Nodes(,) As FlowBoundaryHelpers.FlowNode)
            If Nodes Is Nothing Then Exit Sub
            Dim nC As Integer = Nodes.GetUpperBound(0)
            Dim nR As Integer = Nodes.GetUpperBound(1)
            For c As Integer = 0 To nC
                For r As Integer = 0 To nR
                    If Not Nodes(c, r).IsActive Then
                        Nodes(c, r).Vx = 0
                        Nodes(c, r).Vy = 0
                        Continue For
                    End If
                    Dim c1 As Integer = c, c2 As Integer = c
                    If c > 0 AndAlso Nodes(c - 1, r).IsActive Then c1 = c - 1
                    If c < nC AndAlso Nodes(c + 1, r).IsActive Then c2 = c + 1
                    Dim r1 As Integer = r, r2 As Integer = r
                    If r > 0 AndAlso Nodes(c, r - 1).IsActive Then r1 = r - 1
                    If r < nR AndAlso Nodes(c, r + 1).IsActive Then r2 = r + 1
                    Dim dx As Double = Nodes(c2, r).X - Nodes(c1, r).X
                    Dim dy As Double = Nodes(c, r2).Y - Nodes(c, r1).Y
                    If dx <> 0 Then Nodes(c, r).Vx = -Nodes(c, r).kx * (Nodes(c2, r).H - Nodes(c1, r).H) / dx Else Nodes(c, r).Vx = 0
                    If dy <> 0 Then Nodes(c, r).Vy = -Nodes(c, r).ky * (Nodes(c, r2).H - Nodes(c, r1).H) / dy Else Nodes(c, r).Vy = 0
                Next
            Next
        End Sub

    End Class

End Module
