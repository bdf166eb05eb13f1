' Replacement for GeometryLib, a geometry library of the program's family (not the real library):
' only the mesh dump HelixPile reads for a building's roof (BuildingDamageAnalysis). MeshUndump
' reads the dump as Wavefront OBJ text ("v x y z" vertices, "f i j k ..." faces, 1-based, faces
' of more corners split in fans) into a SerializableMeshInfo. Normals, texture coordinates,
' groups and materials are skipped.
Namespace Global.GeometryLib

    <Serializable>
    Public Class SerializableMeshInfo
        ''' <summary>x, y, z of each vertex in turn.</summary>
        Public vertices As Single()
        ''' <summary>Three vertex indices (0-based) for each triangle.</summary>
        Public triangles As Integer()
    End Class

    Public Class _3DOBj
        ''' <summary>Reads a mesh dump; Nothing when the file is not there.</summary>
        Public Shared Function MeshUndump(fileName As String) As SerializableMeshInfo
            If Not IO.File.Exists(fileName) Then Return Nothing
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim verts As New List(Of Single)
            Dim tris As New List(Of Integer)
            For Each raw In IO.File.ReadLines(fileName)
                Dim f = raw.Trim().Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length = 0 Then Continue For
                If f(0) = "v" AndAlso f.Length >= 4 Then
                    For k As Integer = 1 To 3
                        verts.Add(Single.Parse(f(k), Globalization.NumberStyles.Float, inv))
                    Next
                ElseIf f(0) = "f" AndAlso f.Length >= 4 Then
                    Dim idx As New List(Of Integer)
                    For k As Integer = 1 To f.Length - 1
                        Dim n = Integer.Parse(f(k).Split("/"c)(0), inv)
                        idx.Add(If(n < 0, verts.Count \ 3 + n, n - 1))
                    Next
                    For k As Integer = 1 To idx.Count - 2
                        tris.Add(idx(0)) : tris.Add(idx(k)) : tris.Add(idx(k + 1))
                    Next
                End If
            Next
            Return New SerializableMeshInfo With {.vertices = verts.ToArray(), .triangles = tris.ToArray()}
        End Function
    End Class

End Namespace
