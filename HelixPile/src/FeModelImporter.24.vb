' Writes a constraint file for nodes in Nodes2 that lie on the model's outer faces, one line per
' node: its id from Nodes followed by three values joined by a decoded separator. A node is
' written only if its Ndof matches a resource value, and the three values depend on which faces it
' touches. The x test uses XMin or XMax, the y test uses Width or YMax, and the z test uses
' ZLevel.
Partial Friend Class FeModelImporter
    Public Sub exportConstraints(ByVal a As Object)

        Dim s As String
        ' The output path is the caller's argument with a decoded suffix appended, so `a` must
        ' convert to a path prefix.
        s = a & TextDecoder.Decode("", 63060)
        Dim i As Integer
        ' StreamWriter replaces any existing file, and the Using block closes it even if a write
        ' throws.
        Using sw As New IO.StreamWriter(s)
            ' The loop bounds come from BinaryResources, and the id is read from Nodes at the same
            ' index as Nodes2, so the two lists must line up index for index.
            For i = BinaryResources.GetInt(1) To Nodes2.Count - BinaryResources.GetInt(0)
                If Nodes2(i).Ndof = BinaryResources.GetInt(2) Then
                    If Nodes2(i).x = XMin Or Nodes2(i).x = XMax Then
                        If Nodes2(i).y = Width Or Nodes2(i).y = YMax Then
                            ' At ZLevel every branch writes the same triple, GetInt(0) three
                            ' times, whatever the x and y tests gave.
                            If Nodes2(i).z = ZLevel Then
                                sw.WriteLine(Nodes(i).id & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0))
                            Else
                                ' A node on both an x face and a y face, but off ZLevel, gets
                                ' GetInt(0), GetInt(0), GetInt(1).
                                sw.WriteLine(Nodes(i).id & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(1))
                            End If

                        Else
                            If Nodes2(i).z = ZLevel Then
                                sw.WriteLine(Nodes(i).id & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0))
                            Else
                                ' A node on an x face only gets GetInt(0), GetInt(1), GetInt(1).
                                sw.WriteLine(Nodes(i).id & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(1) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(1))
                            End If

                        End If

                    Else
                        If Nodes2(i).y = Width Or Nodes2(i).y = YMax Then
                            If Nodes2(i).z = ZLevel Then
                                sw.WriteLine(Nodes(i).id & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0))
                            Else
                                ' A node on a y face only gets GetInt(1), GetInt(0), GetInt(1),
                                ' the x-face pattern with its first two values swapped.
                                sw.WriteLine(Nodes(i).id & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(1) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(1))
                            End If

                        Else
                            ' A node on neither an x face nor a y face is written only at ZLevel
                            ' and is skipped otherwise.
                            If Nodes2(i).z = ZLevel Then
                                sw.WriteLine(Nodes(i).id & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 59995) & BinaryResources.GetInt(0))
                            End If

                        End If

                    End If

                End If

            Next
        End Using
    End Sub
End Class
