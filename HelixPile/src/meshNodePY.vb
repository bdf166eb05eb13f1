' Holds one pile mesh node's coordinates, applied loads and moments, and deflection and width
' results, and writes text commands describing the node to file number 1 through PrintLine. Option
' Strict Off lets the Object constructor arguments and the untyped fixity arguments convert
' implicitly to the field types. File 1 must already be open before any record method is called.
Option Strict Off

Public Class meshNodePY
    Public id As Single
    Public x As Single
    Public y As Single
    Public z As Single

    Public LoadX As Single
    Public LoadY As Single
    Public LoadZ As Single

    Public MomentX As Single 'moment
    Public MomentY As Single
    Public MomentZ As Single
    '' operator forces and displacement ''
    Public Deflection As Single
    Public DeflectionX As Single
    Public DeflectionY As Single
    Public ProjectionLength As Single
    Public LfromTOP As Double
    Public D As Double 'pile width at the node
    Public Dx As Double
    Public Dy As Double

    Public Sub New(ByVal id As Object, ByVal x As Object, ByVal y As Object, ByVal z As Object)
        Me.id = id
        Me.x = x
        Me.y = y
        Me.z = z
    End Sub

    Public Sub New()


    End Sub
    ''' <summary>
    ''' The 2D form writes x and z and leaves out y.
    ''' </summary>
    Public Sub recordNode()
        PrintLine(1, "node " & id & "," & x & "," & z)
    End Sub
    Public Sub recordNode3D()
        PrintLine(1, "node " & id & "," & x & "," & y & "," & z)
    End Sub
    Public Sub recordfixity(fixX, fixZ, fixRy)
        PrintLine(1, "fix " & Me.id & "," & fixX & "," & fixZ & "," & fixRy)
    End Sub
    Public Sub recordfixity3D(fixX, fixY, fixZ, fixRx, fixRy, fixRz)
        PrintLine(1, "fix " & Me.id & "," & fixX & "," & fixY & "," & fixZ & "," & fixRx & "," & fixRy & "," & fixRz)
    End Sub
    ''' <summary>
    ''' The 2D load writes LoadX, LoadZ and MomentY, matching the x-z plane used by recordNode.
    ''' </summary>
    Public Sub recordPointLoad()
        PrintLine(1, "load " & Me.id & "," & LoadX & "," & LoadZ & "," & MomentY)
    End Sub
    Public Sub recordPointLoad3D()
        PrintLine(1, "load " & Me.id & "," & LoadX & "," & LoadY & "," & LoadZ & "," & MomentX & "," & MomentY & "," & MomentZ)
    End Sub
    Public Sub recordDispRecorder(Optional ByVal dir As Integer = 1)
        PrintLine(1, "dispRecorder(disp)," & Me.id & "," & dir & ",`TOP@dsifd@disp.out`")
    End Sub
    ''' <summary>
    ''' Only coordinates are copied, so id, loads and results are left at zero in the copy.
    ''' </summary>
    Public Function Clone()
        Dim P As New meshNodePY
        P.x = x
        P.y = y
        P.z = z
        Return P
    End Function
    Public Function DistanceFromNode(ByRef p As meshNodePY) As Double
        Return Math.Sqrt((p.x - x) ^ 2 + (p.y - y) ^ 2 + (p.z - z) ^ 2)
    End Function
End Class
