' Rebuilds a wall outline so a cap sits on its top. The node arrays are copied into a point list,
' and the top nodes are lowered to the cap's underside. Cap corner points, with an optional cope
' chamfer, are spliced in after the first top node, and the list is written back into NodeX and
' NodeY.
Partial Module WallStressCalculator

    Sub InsertCapToPath(ByRef a As WallData)

        Dim New_Points As New List(Of GraphDrawing2.DataPoint)

        ' Cap elevations are measured down from the highest node; e.g. a height of 10 with h2_cap
        ' 2 gives YTop1 = 8.
        Dim Wall_Height As Double = GeometryHelpers.Array_FindMax(a.NodeY)
        Dim YTop1 As Double = Wall_Height - a.h2_cap
        Dim YTop2 As Double = Wall_Height - a.h1_cap
        Dim Xinit As Double = a.NodeX(BinaryResources.GetInt(1))
        Dim Upper_Corner_1 As Integer = a.NodeX.GetUpperBound(BinaryResources.GetInt(1))
        Dim Corner_1 As Integer = BinaryResources.GetInt(1)

        ' Corner_1 becomes the first node lying exactly at the wall height; the cap points are
        ' inserted after it.
        For i = BinaryResources.GetInt(1) To Upper_Corner_1

            If a.NodeY(i) = Wall_Height Then
                Corner_1 = i
                Exit For
            End If

        Next

        For i = BinaryResources.GetInt(1) To Upper_Corner_1

            Dim T1 As New GraphDrawing2.DataPoint

            T1.X = a.NodeX(i)
            T1.Y = a.NodeY(i)

            ' Top nodes after the corner drop to YTop1 and the corner itself drops to YTop2; lower
            ' nodes keep their coordinates.
            If a.NodeY(i) = Wall_Height And i > Corner_1 Then T1.Y = YTop1
            If a.NodeY(i) = Wall_Height And i = Corner_1 Then T1.Y = YTop2

            New_Points.Add(T1)

        Next

        Dim add_Points As New List(Of GraphDrawing2.DataPoint)

        add_Points.Add(New GraphDrawing2.DataPoint With {.X = Xinit + a.L1_cap, .Y = YTop2})
        add_Points.Add(New GraphDrawing2.DataPoint With {.X = Xinit + a.L1_cap, .Y = Wall_Height})

        If a.CopeTop Then

            ' The chamfer starts Hcope/tan(AngleCope) back from the far cap edge; e.g. L1_cap 1,
            ' L2_cap 3, Hcope 1 at 45 degrees gives Xtemp = Xinit + 3.
            Dim Xtemp As Double = Xinit + a.L1_cap + a.L2_cap - a.Hcope / Math.Tan(GeometryHelpers.ToRadians(a.AngleCope))

            add_Points.Add(New GraphDrawing2.DataPoint With {.X = Xtemp, .Y = Wall_Height})
            add_Points.Add(New GraphDrawing2.DataPoint With {.X = Xinit + a.L1_cap + a.L2_cap, .Y = Wall_Height - a.Hcope})

        Else

            add_Points.Add(New GraphDrawing2.DataPoint With {.X = Xinit + a.L1_cap + a.L2_cap, .Y = Wall_Height})

        End If

        add_Points.Add(New GraphDrawing2.DataPoint With {.X = Xinit + a.L1_cap + a.L2_cap, .Y = YTop1})


        ' Walking backwards lets RemoveAt drop a point equal to its neighbour without shifting
        ' points that are still to be checked.
        For i = add_Points.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(0) Step -1

            If add_Points(i).X = add_Points(i - BinaryResources.GetInt(0)).X And add_Points(i).Y = add_Points(i - BinaryResources.GetInt(0)).Y Then

                add_Points.RemoveAt(i)

            End If

        Next

        For i = BinaryResources.GetInt(1) To add_Points.Count - BinaryResources.GetInt(0)

            New_Points.Insert(Corner_1 + BinaryResources.GetInt(0) + i, add_Points(i))

        Next


        Upper_Corner_1 = New_Points.Count - BinaryResources.GetInt(0)

        ' ReDim without Preserve clears both arrays, so New_Points must already hold the complete
        ' outline.
        ReDim a.NodeX(Upper_Corner_1), a.NodeY(Upper_Corner_1)

        For i = BinaryResources.GetInt(1) To Upper_Corner_1

            a.NodeX(i) = New_Points(i).X
            a.NodeY(i) = New_Points(i).Y

        Next


    End Sub


End Module
