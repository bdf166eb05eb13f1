' Applies a fixed 2D transform of rotation, then scaling, then translation, to either raw
' coordinates or a vertex. translatePoint2D returns a three-element array and translateVertex
' returns a new vertex. Both pass Z through unchanged. With rotation 90, scale 2 and dx=10, dy=0,
' the point (1,0) rotates to (0,-1), scales to (0,-2) and ends at (10,-2).
Imports HelixPile.ObbeNia

Friend Class PointTransform2
    Private Const epsArea As Double = 0.0000001

    Friend dx, dy As Double
    Friend _scaleX, _scaleY As Double
    Friend _rotationDegrees As Double
    Public Sub New(dx As Double, dy As Double,
                  Optional sx As Double = 1.0#, Optional sy As Double = 1.0#,
                  Optional rot_angle As Double = 0.0#)
        Me.dx = dx : Me.dy = dy
        Me._scaleX = sx : Me._scaleY = sy
        Me._rotationDegrees = rot_angle
    End Sub
    Public Function translatePoint2D(x As Double, y As Double, Optional z As Double = 0.0#) As Double()
        Dim result As Double() = New Double(2) {}
        Dim xx As Double = x, yy As Double = y
        If Me._rotationDegrees > epsArea Then  'rotation
            Dim ra As Double = deg2rad(Me._rotationDegrees)
            Dim co As Double = Math.Cos(ra),
                si As Double = Math.Sin(ra)
            ' This turns the point clockwise in a Y-up system: at 90 degrees (1,0) becomes (0,-1).
            xx = x * co + y * si
            yy = -x * si + y * co
        End If
        ' Scaling follows rotation, so the factors act along the output axes rather than the
        ' point's original ones.
        xx *= Me._scaleX : yy *= Me._scaleY  'scaling
        result(0) = xx + Me.dx  'translation
        result(1) = yy + Me.dy
        result(2) = z
        Return result
    End Function
    Public Function translateVertex(v As sVertexType) As sVertexType
        ' The result is a fresh vertex; the input v is left unchanged.
        translateVertex = New sVertexType
        Dim xx As Double = v.X, yy As Double = v.Y
        If System.Math.Abs(Me._rotationDegrees) > epsArea Then  'rotation
            Dim ra As Double = deg2rad(Me._rotationDegrees)
            Dim co As Double = Math.Cos(ra),
                si As Double = Math.Sin(ra)
            xx = v.X * co + v.Y * si
            yy = -v.X * si + v.Y * co
        End If
        xx *= Me._scaleX : yy *= Me._scaleY  'scaling
        translateVertex.X = xx + Me.dx  'translation
        translateVertex.Y = yy + Me.dy
        ' Only X and Y are transformed; Z is copied as is.
        translateVertex.Z = v.Z
    End Function
    Private Function deg2rad(degree As Double) As Double
        deg2rad = degree * Math.PI / 180
    End Function
End Class
