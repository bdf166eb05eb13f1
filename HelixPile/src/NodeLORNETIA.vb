' Holds one model node's id, coordinates and the extra values L, Rx, Ry and Rz, and writes the
' node as an OpenSees node line.
Imports System.IO

Public Class NodeLORNETIA
    Public x As Double
    Public y As Double
    Public z As Double
    Public L As Double
    Public Rx As Double
    Public Ry As Double
    Public Rz As Double
    Public id As Integer
    ''' <summary>
    ''' The optional parameters come in the order L, Rz, Rx, Ry, which differs from the field order.
    ''' </summary>
    Public Sub New(id, x, y, z, Optional L = 0, Optional Rz = 0, Optional Rx = 0, Optional Ry = 0)
        Me.id = id
        Me.x = x
        Me.y = y
        Me.z = z
        Me.L = L
        Me.Rx = Rx
        Me.Ry = Ry
        Me.Rz = Rz


    End Sub
    Public Sub record()
        Dim file = 1
        Dim Row = New Object() {"node " & id & " " & x & " " & y & " " & z}

        ' Writes to file number 1, which must already be open through FileOpen.
        PrintLine(file, Row)

    End Sub

End Class
