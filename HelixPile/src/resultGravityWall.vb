' Holds a triangulated result mesh with horizontal and vertical displacement per node, and copies
' those node displacements onto each result triangle's corners; clear empties all lists so they
' can be refilled.
Imports TriangleNet.Geometry

Public Class resultGravityWall

    ''' <summary>
    ''' DisplacementX and DisplacementY are indexed by node ID shifted by a fixed offset, so their
    ''' order must follow node numbering.
    ''' </summary>
    Public Nodes As New List(Of Vertex), DisplacementX As New List(Of Double), DisplacementY As New List(Of Double)
    Public TriangleList As New List(Of ResultTriangle)

    Public active As Boolean

    Public Sub clear()
        Nodes.Clear()
        DisplacementX.Clear()
        DisplacementY.Clear()
        TriangleList.Clear()
    End Sub

    Public Sub updateTrianglesDu()
        For i = BinaryResources.GetInt(1) To TriangleList.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            ' Fill both displacement lists before calling this, or the lookups here go out of
            ' range.
            TriangleList(i).ux(BinaryResources.GetInt(1)) = DisplacementX(TriangleList(i).Nodei.ID - BinaryResources.GetInt(0))
            TriangleList(i).ux(BinaryResources.GetInt(0)) = DisplacementX(TriangleList(i).SecondNode.ID - BinaryResources.GetInt(0))
            TriangleList(i).ux(BinaryResources.GetInt(3)) = DisplacementX(TriangleList(i).nodek.ID - BinaryResources.GetInt(0))

            ' uz takes the vertical values in the same corner slots as ux.
            TriangleList(i).uz(BinaryResources.GetInt(1)) = DisplacementY(TriangleList(i).Nodei.ID - BinaryResources.GetInt(0))
            TriangleList(i).uz(BinaryResources.GetInt(0)) = DisplacementY(TriangleList(i).SecondNode.ID - BinaryResources.GetInt(0))
            TriangleList(i).uz(BinaryResources.GetInt(3)) = DisplacementY(TriangleList(i).nodek.ID - BinaryResources.GetInt(0))
        Next
    End Sub
End Class
