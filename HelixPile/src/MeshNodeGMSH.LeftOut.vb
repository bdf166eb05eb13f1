' Stores a mesh node's x, y, id and meshD values and can copy them into a new node.
Imports DeepExLinkCsharp

Public Class MeshNodeGMSH

    Public _
        x As Double,
        y As Double,
        id As Integer,
        meshD As Double

    Public Sub New(id, x, y, meshD)
        Me.id = id
        Me.x = x
        Me.y = y
        Me.meshD = meshD
    End Sub

    ''' <summary>
    ''' Returns Object, so callers must cast the copy back to MeshNodeGMSH.
    ''' </summary>
    Public Function clone() As Object
        Return New MeshNodeGMSH(id, x, y, meshD)
    End Function

End Class
