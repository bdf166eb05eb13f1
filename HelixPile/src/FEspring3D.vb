' Holds a spring with three stiffnesses between two nodes and writes it as OpenSees commands. Each
' call creates a new fixed node and three elastic materials, numbered from running counters that
' the caller passes through successive calls.
Imports DeepEx
Imports netDxf
Imports OpenTK

Public Class FEspring3D
    Public eleid As Integer
    Public nodei As FEnode3D, nodej As FEnode3D
    Public kx As Double, ky As Double, kz As Double, krx As Double, kry As Double, krz As Double
    Public dir1(2) As Double, dir2(2) As Double, dir3(2) As Double
    ''' <summary>
    ''' Only kx, ky and kz are set here.
    ''' </summary>
    Public Sub New(ByRef eleid As Integer, ByRef nodei As FEnode3D, ByRef nodej As FEnode3D, ByRef kx As Double, ByRef ky As Double, ByRef kz As Double)
        Me.eleid = eleid
        Me.nodei = nodei
        Me.nodej = nodej
        Me.kx = kx
        Me.ky = ky
        Me.kz = kz
    End Sub

    Public Sub recordOpensees(ByRef nodeid As Integer, ByRef uniaxialMat As Integer)
        'In input, nodeid and uniaxialMat are passed by ref. 
        'They return with the last used nodeid+1 and uniaxialMat+3.

        PrintLine(1, "node " & nodeid + 1 & " " & nodei.x & " " & nodei.y & " " & nodei.z)
        ' File number 1 must already be open for writing, and the new node gets all three
        ' translations fixed.
        PrintLine(1, "fix " & nodeid + 1 & " 1 1 1")
        PrintLine(1, "node " & nodej.id & " " & nodeid + 1 & " ndf 1")
        PrintLine(1, "uniaxialMaterial Elastic " & uniaxialMat + 1 & " " & Me.kx)
        PrintLine(1, "uniaxialMaterial Elastic " & uniaxialMat + 2 & " " & Me.ky)
        PrintLine(1, "uniaxialMaterial Elastic " & uniaxialMat + 3 & " " & Me.kz)
        ' Joins nodei to the new node with a zeroLength element that uses the kx, ky and kz
        ' materials in directions 1, 2 and 3.
        PrintLine(1, "element zeroLength " & eleid & " " & nodei.id & " " & nodeid + 1 & " -mat " & uniaxialMat + 1 & " " & uniaxialMat + 2 & " " & uniaxialMat + 3 & " -dir " & 1 & " " & 2 & " " & 3)
        nodeid += 1
        uniaxialMat += 3
    End Sub

End Class
