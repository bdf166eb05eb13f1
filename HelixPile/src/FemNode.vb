''' <summary>
''' Stores a node's id, coordinates and three fixity flags, which the constructor initializes and
''' fix overwrites together.
''' </summary>
Public Class FemNode
    '————节点编号
    Public id As Integer
    '————节点坐标
    Public x, y As Single
    '————节点是否固结（自由变形）
    Public fixedUx, fixedUy, fixedRz As Boolean
    Public Sub New()
        ' Each flag becomes true only when BinaryResources.GetInt(1) returns nonzero.
        fixedUx = BinaryResources.GetInt(1) <> 0
        fixedUy = BinaryResources.GetInt(1) <> 0
        fixedRz = BinaryResources.GetInt(1) <> 0
    End Sub
    Public Sub fix(FixUx As Boolean, FixUy As Boolean, FixRz As Boolean)
        fixedUx = FixUx
        fixedUy = FixUy
        fixedRz = FixRz
    End Sub
End Class
