' Holds a node's coordinates, neighbour indices, flags and numeric attributes. clone copies every
' field into a new node, and rotateDeg converts degrees to radians before calling rotateRad, which
' turns x and y about the origin in place.
Imports Microsoft.VisualBasic

Partial Public Class sNodeCl
    Inherits System.Object

    Friend name As String
    Friend x As Double
    Friend y As Double
    Friend z As Double

    Friend PrevIndex As Integer
    Friend NextIndex As Integer

    Friend IsSelected As Boolean
    Friend IsFixed As Boolean

    Friend Group As Integer
    Friend Order As Integer
    Friend IsHidden As Boolean
    Friend IsLocked As Boolean

    Public Tolerance As Double
    Public Scale As Double
    Public Elevation As Double
    Public Magnitude As Double

    Friend Function clone() As sNodeCl

        Dim newnode As sNodeCl = New sNodeCl() With {.x = Me.x, .y = Me.y, .z = Me.z, .name = name, .IsHidden = Me.IsHidden,
            .NextIndex = Me.NextIndex, .PrevIndex = Me.PrevIndex, .IsFixed = Me.IsFixed, .IsSelected = Me.IsSelected, .Group = Me.Group,
            .Order = Me.Order, .IsLocked = Me.IsLocked,
            .Tolerance = Me.Tolerance, .Scale = Me.Scale, .Elevation = Elevation, .Magnitude = Me.Magnitude}

        Return newnode

    End Function


    Friend Sub rotateRad(angle As Double)

        Dim x1 As Double
        Dim y1 As Double

        ' The angle is negated, so a positive angle turns clockwise: x=1, y=0 at 90° gives c=0,
        ' s=−1, so the node moves to (0, −1).
        Dim c As Double = Math.Cos(-angle)
        Dim s As Double = Math.Sin(-angle)
        x1 = x * c - y * s
        y1 = x * s + y * c

        ' Both results are computed before either is stored, so the new y still uses the old x.
        Me.x = x1
        Me.y = y1

    End Sub
    Friend Sub rotateDeg(angle As Double)
        Try

            Me.rotateRad(angle * Math.PI / 180.0)
        Catch ex As Exception

        End Try

    End Sub
End Class
