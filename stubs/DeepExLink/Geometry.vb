' Part of the stand-in for the companion link library (DeepExLink) that exchanges the project's model
' with the outside 3D modeller. It is NOT that library: no folder here holds it, so these plain
' data classes are written from their callers in HelixPile with only the members they use.
' This file: the point (Vertex), the placement (TransformDx) and polylines.

Namespace Global.DeepExLink

    ''' <summary>A point or a size in three directions.</summary>
    <Serializable>
    <Global.System.Xml.Serialization.XmlInclude(GetType(NodeDx)), Global.System.Xml.Serialization.XmlInclude(GetType(PolylineVertexDx))>
    Public Class Vertex
        Public Property x As Double
        Public Property y As Double
        Public Property z As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal x As Double, ByVal y As Double, Optional ByVal z As Double = 0)
            Me.x = x : Me.y = y : Me.z = z
        End Sub

        Public Function Clone() As Vertex
            Return New Vertex(x, y, z)
        End Function

        Public Shared Operator +(ByVal a As Vertex, ByVal b As Vertex) As Vertex
            Return New Vertex(a.x + b.x, a.y + b.y, a.z + b.z)
        End Operator

        Public Shared Operator -(ByVal a As Vertex, ByVal b As Vertex) As Vertex
            Return New Vertex(a.x - b.x, a.y - b.y, a.z - b.z)
        End Operator

        ''' <summary>The point turned by an angle in degrees about the vertical axis through the origin.</summary>
        Friend Function RotatedZ(ByVal angleDeg As Double) As Vertex
            Dim a = angleDeg * Math.PI / 180.0
            Return New Vertex(x * Math.Cos(a) - y * Math.Sin(a), x * Math.Sin(a) + y * Math.Cos(a), z)
        End Function
    End Class

    ''' <summary>Where an entity stands: its position and its rotations in degrees about x, y and z.</summary>
    <Serializable>
    Public Class TransformDx
        Public Property Position As New Vertex()
        Public Property Rotation As New Vertex()

        ''' <summary>A point given in the entity's own axes, in world axes.</summary>
        Friend Function ToWorld(ByVal local As Vertex) As Vertex
            Return Position + local.RotatedZ(Rotation.z)
        End Function

        Friend Function ToLocal(ByVal world As Vertex) As Vertex
            Return (world - Position).RotatedZ(-Rotation.z)
        End Function
    End Class

    ''' <summary>A vertex of a 2D polyline; z carries the bulge of the arc that starts at it.</summary>
    <Serializable>
    Public Class PolylineVertexDx
        Inherits Vertex

        Public Function GetBulge() As Double
            Return z
        End Function

        Public Sub SetBulge(ByVal bulge As Double)
            z = bulge
        End Sub
    End Class

    <Serializable>
    Public Class Polyline3D
        Public Property VertexList As New List(Of PolylineVertexDx)
        Public Property isClosed As Boolean

        Public Sub AddVertex(ByVal point As Vertex)
            VertexList.Add(New PolylineVertexDx With {.x = point.x, .y = point.y})
        End Sub

        Public Sub AddVertexList(ByVal points As IEnumerable(Of Vertex))
            For Each p In points
                AddVertex(p)
            Next
        End Sub
    End Class

    ''' <summary>A named node of the model.</summary>
    <Serializable>
    Public Class NodeDx
        Inherits Vertex
        Public Property Tag As String = ""
        Public Property Name As String = ""
    End Class

End Namespace
