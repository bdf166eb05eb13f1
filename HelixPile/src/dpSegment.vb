' Holds 2D nodes carrying a mesh value, and segments that reference their start and end nodes
' without copying them.
Imports System.Runtime.CompilerServices
Imports DeepExLink
Public Class dpNode

    Public X, Y As Double
    Public Id As Integer
    Public meshD As Double

    Public Sub New(id, x, y, meshD)

        Me.Id = id
        Me.X = x
        Me.Y = y
        Me.meshD = meshD

    End Sub

    ''' <summary>
    ''' Builds a separate node from the same four field values.
    ''' </summary>
    Public Function clone()
        Return New dpNode(Me.Id, Me.X, Me.Y, meshD)
    End Function

End Class
Public Class dpSegment

    Public StartNode As dpNode
    Public EndNode As dpNode
    Public Active As Boolean = NumericConstants.GetInt(0) <> 0
    Public Id As Integer
    Public angle As Double

    ''' <summary>
    ''' Id and angle stay 0 until callers set them.
    ''' </summary>
    Public Sub New(n1 As dpNode, n2 As dpNode)

        Me.StartNode = n1
        Me.EndNode = n2

    End Sub

End Class
