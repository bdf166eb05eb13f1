''' <summary>
''' Geometry helpers for lists of NodeLORNETIA. They give the Euclidean distance between two nodes,
''' add a node only when no existing node matches it to seven decimals, and reorder a node list by
''' distance from a reference point. Both list routines change the passed list in place.
''' </summary>
Module NodeGeometry

    Function BRAISnodeDistance(ByRef a As NodeLORNETIA, ByRef b As NodeLORNETIA) As Double
        Return Math.Sqrt(Math.Pow((a.x - b.x), 2) + Math.Pow((a.y - b.y), 2) + Math.Pow((a.z - b.z), 2))
    End Function

    ''' <summary>
    ''' This is a linear scan. Coordinates are compared after rounding to 7 decimals, so 1.00000001
    ''' and 1.0 count as the same point. A newly added node always gets id 0.
    ''' </summary>
    Public Sub AddNodeNonDiplicate(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef nodes As List(Of NodeLORNETIA))
        For i = 0 To nodes.Count - 1
            If Math.Round(nodes(i).x, 7) = Math.Round(a, 7) AndAlso Math.Round(nodes(i).y, 7) = Math.Round(b, 7) AndAlso Math.Round(nodes(i).z, 7) = Math.Round(c, 7) Then
                Exit Sub
            End If
        Next
        nodes.Add(New NodeLORNETIA(0, a, b, c))
    End Sub

    Public Sub SortBydistanceWithId(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef nod As List(Of NodeLORNETIA))


        ' Insertion sort that puts the farthest nodes first. Shifting stops once an earlier node
        ' is at least as far, so distances 1,3 become 3,1 and ties keep their order. Only x, y, z
        ' and id move; L and the rotations stay with their slot.
        For i As Integer = 1 To nod.Count - 1
            Dim temp As Double = Math.Sqrt(Math.Pow((nod(i).y - b), 2) + Math.Pow((nod(i).x - a), 2) + Math.Pow((nod(i).z - c), 2))
            Dim t = nod(i).id
            Dim valx As Double = nod(i).x
            Dim valy As Double = nod(i).y
            Dim valz As Double = nod(i).z
            Dim j As Integer
            For j = i - 1 To 0 Step -1
                If (-Math.Sqrt(Math.Pow(nod(j).y - b, 2) + Math.Pow((nod(j).x - a), 2) + Math.Pow((nod(j).z - c), 2)) <= -temp) Then
                    Exit For
                End If
                nod(j + 1).y = nod(j).y
                nod(j + 1).id = nod(j).id
                nod(j + 1).x = nod(j).x
                nod(j + 1).z = nod(j).z
            Next j
            nod(j + 1).y = valy
            nod(j + 1).x = valx
            nod(j + 1).z = valz
            nod(j + 1).id = t

        Next


    End Sub
End Module
