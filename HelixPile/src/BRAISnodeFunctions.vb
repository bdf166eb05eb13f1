Module BRAISnodeFunctions

    Function BRAISnodeDistance(ByRef nodei As NodeLORNETIA, ByRef nodej As NodeLORNETIA) As Double
        Return Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
    End Function
    Public Sub AddNodeNonDiplicate(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double, ByRef vertexlist As List(Of NodeLORNETIA))
        For i As Integer = 0 To vertexlist.Count - 1
            ' Coordinates are compared after rounding to 7 decimals, so 1.00000001 and 1.0 count
            ' as the same point; on a match the routine returns without adding anything.
            If Math.Round(vertexlist(i).x, 7) = Math.Round(xo, 7) AndAlso Math.Round(vertexlist(i).y, 7) = Math.Round(yo, 7) AndAlso Math.Round(vertexlist(i).z, 7) = Math.Round(zo, 7) Then Return
        Next
        ' A new node gets id 0 and zero for its other numeric arguments; only the coordinates come
        ' from the input.
        vertexlist.Add(New NodeLORNETIA(0, xo, yo, zo, 0, 0, 0, 0))
    End Sub

    Sub SortBydistanceWithId(ByRef xo As Double, ByRef yo As Double, ByRef zo As Double, ByRef vertexlist As List(Of NodeLORNETIA))
        ' This is an insertion sort that starts at index 1, so lists with zero or one entry are
        ' left unchanged.
        For i As Integer = 1 To vertexlist.Count - 1
            Dim distancei = Math.Sqrt((vertexlist(i).y - yo) ^ 2 + (vertexlist(i).x - xo) ^ 2 + (vertexlist(i).z - zo) ^ 2)
            Dim id As Integer = vertexlist(i).id
            Dim hx As Double = vertexlist(i).x
            Dim hy As Double = vertexlist(i).y
            Dim hz As Double = vertexlist(i).z

            Dim j As Integer = i - 1
            Do While j >= 0
                ' Negating both sides makes this test stop when node j is at least as far as node
                ' i, so shifting continues only past nearer nodes. The list therefore ends
                ' farthest-first, with ties keeping their order; for example, distances [1, 3]
                ' become [3, 1].
                If -Math.Sqrt((vertexlist(j).y - yo) ^ 2 + (vertexlist(j).x - xo) ^ 2 + (vertexlist(j).z - zo) ^ 2) <= -distancei Then
                    Exit Do
                End If
                ' Field values are copied rather than list entries, so each NodeLORNETIA object keeps
                ' its slot and only id, x, y and z move.
                vertexlist(j + 1).y = vertexlist(j).y
                vertexlist(j + 1).id = vertexlist(j).id
                vertexlist(j + 1).x = vertexlist(j).x
                vertexlist(j + 1).z = vertexlist(j).z
                j -= 1
            Loop
            ' The held values go into the slot just after the last node that stopped the shift.
            vertexlist(j + 1).y = hy
            vertexlist(j + 1).x = hx
            vertexlist(j + 1).z = hz
            vertexlist(j + 1).id = id
        Next
    End Sub

End Module
