' Builds the wall outline from a stack of segmental blocks. The blocks' total height and offsets
' fix a base point, from which the stack helper assembles the outline points and positions each
' block. The deduplicated points become NodeX/NodeY, which are rotated together with the blocks
' for an inclined wall. The base width and path closure are set last.
Partial Module WallStressCalculator

    Sub Set_RT_WallPath_Blocks(ByRef a As WallData, ByRef b As WallAnalysis.RetainingWall, ByRef c As ProjectInfoHelper.ProjectInfo2)

        Dim Xg, Yg As Double

        Dim N As Integer = a.Blocks.Count - BinaryResources.GetInt(0)

        If a.Blocks.Count <> 0 Then

            Dim H As Double
            Dim S As Double

            For Each xBlock In a.Blocks

                H += xBlock.Height
                ' H sums the block heights and S sums offset times span, less the share of the
                ' block at a stored index; e.g. three blocks of height 0.5 under Top 10 give Yg =
                ' 8.5.
                S += xBlock.Offset * c.Span

            Next

            S += -a.Blocks(BinaryResources.GetInt(1)).Offset * c.Span

            Yg = b.Top - H
            Xg = b.X + S

            Dim jo As New List(Of GraphDrawing2.DataPoint)

            jo = SegmentGeometry.SegmentBlock.AssemblePointsFromStack(a.Blocks, Xg, Yg, BinaryResources.GetDouble(8), c, b.Top)
            ' Points are assembled before the blocks are positioned, and both start from the same
            ' (Xg, Yg) base.
            SegmentGeometry.SegmentBlock.PositionBlockList(a.Blocks, Xg, Yg, BinaryResources.GetDouble(8), c)
            GeometryHelpers.PointListRemoveSequentialDuplicates(jo)

            N = jo.Count - BinaryResources.GetInt(0)

            ReDim a.NodeX(N), a.NodeY(N)

            For i As Integer = BinaryResources.GetInt(1) To N

                a.NodeX(i) = jo(i).X
                a.NodeY(i) = jo(i).Y

            Next

            If b.WallIsInclined Then

                ' Nodes and blocks are rotated by the same BetaWall about (b.X, b.Top), so the
                ' blocks stay aligned with the outline.
                GeometryHelpers.Rotate_CoordinatesMult(a.NodeX, a.NodeY, b.X, b.Top, GeometryHelpers.ToRadians(b.BetaWall))

                For Each xBlock In a.Blocks

                    xBlock.RotateCoordinates(b.X, b.Top, GeometryHelpers.ToRadians(b.BetaWall))

                Next

            End If

            Dim wbase As Double

            ' BaseWidth is the rounded straight-line distance between two outline nodes, taken
            ' after any rotation.
            wbase = Math.Sqrt((a.NodeX(N - BinaryResources.GetInt(0)) - a.NodeX(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11) + (a.NodeY(N - BinaryResources.GetInt(0)) - a.NodeY(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))

            a.BaseWidth = Math.Round(wbase, BinaryResources.GetInt(16))

            ' Depending on how the last node compares with the starting node, the arrays grow by
            ' one node that repeats the starting node, closing the path.
            If (a.NodeX(N) = a.NodeX(BinaryResources.GetInt(1))) = CBool(BinaryResources.GetInt(1)) And (a.NodeY(N) = a.NodeY(BinaryResources.GetInt(1))) = CBool(BinaryResources.GetInt(1)) Then

                N += BinaryResources.GetInt(0)
                ReDim Preserve a.NodeX(N), a.NodeY(N)

                a.NodeX(N) = a.NodeX(BinaryResources.GetInt(1)) : a.NodeY(N) = a.NodeY(BinaryResources.GetInt(1))

            End If

        End If

    End Sub

End Module
