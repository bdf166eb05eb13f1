' Turns user-entered outline points into the wall's node path. The points are placed relative to
' the retaining wall's X and Top, and the path is closed back to its first node. The wall lines
' and the base lines are then built from that path.
Partial Module WallStressCalculator
    Sub Set_RT_WallPath_USER(ByRef a As WallData, ByRef b As WallAnalysis.RetainingWall, ByRef c As ProjectInfoHelper.ProjectInfo2)
        If a.UserPT.Count > BinaryResources.GetInt(0) Then
            Dim i As Integer
            Dim Since As Integer = a.UserPT.Count - BinaryResources.GetInt(0)
            Dim Maxy As Double = a.UserPT(BinaryResources.GetInt(1)).Y, Miny As Double = a.UserPT(BinaryResources.GetInt(1)).Y
            ' Without a key, the height spans the lowest to the highest user Y; with a key, the
            ' lowest Y stays at the starting point's Y.
            If Not a.UserHasKey Then
                For i = BinaryResources.GetInt(1) To Since
                    Maxy = Math.Max(Maxy, a.UserPT(i).Y)
                    Miny = Math.Min(Miny, a.UserPT(i).Y)
                Next
            Else
                For i = BinaryResources.GetInt(1) To Since
                    Maxy = Math.Max(Maxy, a.UserPT(i).Y)
                Next
            End If
            a.WallHeight = Maxy - Miny
            ReDim a.NodeX(Since), a.NodeY(Since)
            For i = BinaryResources.GetInt(1) To Since - BinaryResources.GetInt(0)
                ' Points are shifted so that a user Y equal to WallHeight lands on b.Top; e.g. Top
                ' 10, height 4 and user Y 1 give NodeY 7.
                a.NodeX(i) = b.X + a.UserPT(i).X
                a.NodeY(i) = b.Top - (a.WallHeight - a.UserPT(i).Y)
            Next
            ' Depending on how the first and last user points compare in X and Y, the last point
            ' is kept and one extra node repeating the first is appended, or the last slot is
            ' overwritten with the first node.
            If (a.UserPT(BinaryResources.GetInt(1)).X = a.UserPT(Since).X) = CBool(BinaryResources.GetInt(1)) Or (a.UserPT(BinaryResources.GetInt(1)).Y = a.UserPT(Since).Y) = CBool(BinaryResources.GetInt(1)) Then
                i = Since : a.NodeX(i) = b.X + a.UserPT(i).X : a.NodeY(i) = b.Top - (a.WallHeight - a.UserPT(i).Y)
                Since += BinaryResources.GetInt(0)
                ReDim Preserve a.NodeX(Since), a.NodeY(Since)
                a.NodeX(Since) = a.NodeX(BinaryResources.GetInt(1)) : a.NodeY(Since) = a.NodeY(BinaryResources.GetInt(1))
            Else
                a.NodeX(Since) = a.NodeX(BinaryResources.GetInt(1)) : a.NodeY(Since) = a.NodeY(BinaryResources.GetInt(1))
            End If
            Set_RT_Wall_Lines(a, b)
            Set_RT_WallBaseUserLines(a)
        End If
    End Sub
End Module
