' Holds a node pair and writes an equalDof line that ties degrees of freedom 1 to 3 into file
' number 1.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Public Class equalDOF
    Public nodei As Integer
    Public nodej As Integer
    Public Sub New(nodei, nodej)
        Me.nodei = nodei
        Me.nodej = nodej
    End Sub
    Public Sub record()
        Dim file = 1
        Dim Row = New Object() {"equalDof " & nodei & " " & nodej & " 1 2 3"}
        PrintLine(file, Row)
    End Sub


End Class
