''' <summary>
''' Holds the restraint of one node, with one flag for each translation and rotation axis, and
''' writes it out as a single "fix" text line.
''' </summary>
Public Class fixityFEM
    Public nodeI As Integer
    Public fixX As Boolean
    Public fixY As Boolean
    Public fixZ As Boolean
    Public fixRX As Boolean
    Public fixRY As Boolean
    Public fixRZ As Boolean
    Sub New(ByRef nodei As Integer, ByRef fixX As Boolean, ByRef fixY As Boolean, ByRef fixZ As Boolean, ByRef fixRX As Boolean, ByRef fixRY As Boolean, ByRef fixRZ As Boolean)
        Me.nodeI = nodei
        Me.fixX = fixX
        Me.fixY = fixY
        Me.fixZ = fixZ
        Me.fixRX = fixRX
        Me.fixRY = fixRY
        Me.fixRZ = fixRZ
    End Sub
    ''' <summary>
    ''' The line gives the node number and then the six flags in the constructor's order, each
    ''' separated by one space.
    ''' </summary>
    Public Sub record()
        ' File number 1 must already be open. The flags print as True or False.
        PrintLine(1, "fix " & nodeI & " " & fixX & " " & fixY & " " & fixZ & " " & fixRX & " " & fixRY & " " & fixRZ)

    End Sub
End Class
