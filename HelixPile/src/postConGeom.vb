''' <summary>
''' Adjusts mesh nodes geometrically. The base class does nothing, and the cylinder subclass moves
''' each node radially onto a cylinder of radius R around a centre line.
''' </summary>
Public Class postConGeom
    Public Sub New()

    End Sub


    Public Overridable Sub ModifyNode(ByRef node As FEnode3D)

    End Sub

End Class


Public Class postConGeom_Cylinder
    Inherits postConGeom
    Private CenterLine As FEline3D
    Private R As Double

    Sub New(ByRef centerline As FEline3D, ByRef R As Double)
        Me.CenterLine = centerline
        Me.R = R
    End Sub


    ''' <summary>
    ''' With the axis along z and R = 2, node (1,0,5) projects to (0,0,5), so W = (1,0,0) and the
    ''' node moves to (2,0,5).
    ''' </summary>
    Public Overrides Sub ModifyNode(ByRef node As FEnode3D)
        Dim PC_CLn = CenterLine.ProjectPointToLine(node.x, node.y, node.z)
        Dim W() = {node.x - PC_CLn(0), node.y - PC_CLn(1), node.z - PC_CLn(2)}
        Dim normW = Math.Sqrt(dotproduct3D(W, W))

        If Math.Abs(normW - R) < 1.0E-35 Then Exit Sub
        node.x = PC_CLn(0) + R / normW * W(0)
        node.y = PC_CLn(1) + R / normW * W(1)
        node.z = PC_CLn(2) + R / normW * W(2)
    End Sub
End Class
