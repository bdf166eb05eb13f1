Imports DeepEx

Public Class Brick
    Public eletag As Integer
    Public Node1 As Integer
    Public node2 As Integer
    Public node3 As Integer
    Public node4 As Integer
    Public node5 As Integer
    Public node6 As Integer
    Public node7 As Integer
    Public node8 As Integer
    Public matTag As Integer
    Public Volume As Double
    Public BodyForceZ As Double
    Public Node1n As NodeLORNETIA
    Public node2n As NodeLORNETIA
    Public node3n As NodeLORNETIA
    Public node4n As NodeLORNETIA
    Public Node5n As NodeLORNETIA
    Public node6n As NodeLORNETIA
    Public node7n As NodeLORNETIA
    Public node8n As NodeLORNETIA
    ''' <summary>
    ''' Each stress array holds one value per corner, and index 0..7 follows node1..node8.
    ''' UpdateStresses reads them in that order.
    ''' </summary>
    Public Sxx(7) As Double
    Public Syy(7) As Double
    Public Szz(7) As Double
    Public Sxy(7) As Double
    Public Syz(7) As Double
    Public Szx(7) As Double

    Public DisplacementX(7) As Double

    Public DisplacementY(7) As Double
    Public DisplacementZ(7) As Double

    Public Rec(7) As Double
    ''' <summary>
    ''' The Integer 1 converts to True, so every new brick starts active.
    ''' </summary>
    Public active As Boolean = 1


    Public Sub New(ByVal eletag As Integer, ByVal node1 As Integer, ByVal node2 As Integer, ByVal node3 As Integer, ByVal node4 As Integer, ByVal node5 As Integer, ByVal node6 As Integer, ByVal node7 As Integer, ByVal node8 As Integer, ByVal mattag As Integer, ByVal volume As Double)
        Me.eletag = eletag
        Me.Node1 = node1
        Me.node2 = node2
        Me.node3 = node3
        Me.node4 = node4
        Me.node5 = node5
        Me.node6 = node6
        Me.node7 = node7
        Me.node8 = node8
        Me.matTag = mattag
        Me.Volume = volume
    End Sub
    ''' <summary>
    ''' Fills the eight node fields from a shared node list, treating node numbers as 1-based: Node1
    ''' = 5 reads soilNodes(4). Only id and x, y, z are copied into a new NodeLORNETIA, and the
    ''' other four constructor arguments are zero. A node number of 0, or one above the list count,
    ''' throws an out-of-range exception. UpdateStresses relies on this having run first.
    ''' </summary>
    Public Sub addNodeCords(ByVal soilNodes As List(Of NodeLORNETIA))
        Me.Node1n = New NodeLORNETIA(soilNodes(Node1 - 1).id, soilNodes(Node1 - 1).x, soilNodes(Node1 - 1).y, soilNodes(Node1 - 1).z, 0, 0, 0, 0)
        node2n = New NodeLORNETIA(soilNodes(node2 - 1).id, soilNodes(node2 - 1).x, soilNodes(node2 - 1).y, soilNodes(node2 - 1).z, 0, 0, 0, 0)
        node3n = New NodeLORNETIA(soilNodes(node3 - 1).id, soilNodes(node3 - 1).x, soilNodes(node3 - 1).y, soilNodes(node3 - 1).z, 0, 0, 0, 0)
        node4n = New NodeLORNETIA(soilNodes(node4 - 1).id, soilNodes(node4 - 1).x, soilNodes(node4 - 1).y, soilNodes(node4 - 1).z, 0, 0, 0, 0)
        Me.Node5n = New NodeLORNETIA(soilNodes(node5 - 1).id, soilNodes(node5 - 1).x, soilNodes(node5 - 1).y, soilNodes(node5 - 1).z, 0, 0, 0, 0)
        node6n = New NodeLORNETIA(soilNodes(node6 - 1).id, soilNodes(node6 - 1).x, soilNodes(node6 - 1).y, soilNodes(node6 - 1).z, 0, 0, 0, 0)
        node7n = New NodeLORNETIA(soilNodes(node7 - 1).id, soilNodes(node7 - 1).x, soilNodes(node7 - 1).y, soilNodes(node7 - 1).z, 0, 0, 0, 0)
        node8n = New NodeLORNETIA(soilNodes(node8 - 1).id, soilNodes(node8 - 1).x, soilNodes(node8 - 1).y, soilNodes(node8 - 1).z, 0, 0, 0, 0)
    End Sub
    ''' <summary>
    ''' Writes one text line to file number 1, which must already be open. The corner numbers are
    ''' written as nodes 5–8 first, then 1–4. The body force line carries zero for x and y and only
    ''' BodyForceZ for z. For example, tag 3 on material 1 gives "element brick 3 n5 n6 n7 n8 n1 n2
    ''' n3 n4 1 -bodyforces 0 0 BodyForceZ".
    ''' </summary>
    Public Sub record()
        PrintLine(1, "element brick " & eletag & " " & node5 & " " & node6 & " " & node7 & " " & node8 & " " & Node1 & " " & node2 & " " & node3 & " " & node4 & " " & matTag & " " & "-bodyforces" & " " & 0 & " " & 0 & " " & BodyForceZ)
    End Sub
    ''' <summary>
    ''' Adds this brick's corner stresses into six per-node sums, indexed by node id − 1. It also
    ''' counts one hit per corner in avgmatrix, so the caller can divide each sum by its count to
    ''' average a node shared by several bricks. Two bricks sharing node 7 with Sxx of 10 and 20
    ''' leave a sum of 30 and a count of 2, which averages to 15. ByRef on m lets changes reach the
    ''' caller if PileGraphicsData is a structure.
    ''' </summary>
    Friend Sub UpdateStresses(ByRef m As DeformationPlotHelpers.PileGraphicsData, ByRef avgmatrix() As Integer)

        m.ColorValues1(Me.Node1n.id - 1) += Me.Sxx(0)
        m.ColorValues1(Me.node2n.id - 1) += Me.Sxx(1)
        m.ColorValues1(Me.node3n.id - 1) += Me.Sxx(2)
        m.ColorValues1(Me.node4n.id - 1) += Me.Sxx(3)

        m.ColorValues1(Me.Node5n.id - 1) += Me.Sxx(4)
        m.ColorValues1(Me.node6n.id - 1) += Me.Sxx(5)
        m.ColorValues1(Me.node7n.id - 1) += Me.Sxx(6)
        m.ColorValues1(Me.node8n.id - 1) += Me.Sxx(7)

        m.ColorValues2(Me.Node1n.id - 1) += Me.Syy(0)
        m.ColorValues2(Me.node2n.id - 1) += Me.Syy(1)
        m.ColorValues2(Me.node3n.id - 1) += Me.Syy(2)
        m.ColorValues2(Me.node4n.id - 1) += Me.Syy(3)

        m.ColorValues2(Me.Node5n.id - 1) += Me.Syy(4)
        m.ColorValues2(Me.node6n.id - 1) += Me.Syy(5)
        m.ColorValues2(Me.node7n.id - 1) += Me.Syy(6)
        m.ColorValues2(Me.node8n.id - 1) += Me.Syy(7)

        m.ColorValues3(Me.Node1n.id - 1) += Me.Szz(0)
        m.ColorValues3(Me.node2n.id - 1) += Me.Szz(1)
        m.ColorValues3(Me.node3n.id - 1) += Me.Szz(2)
        m.ColorValues3(Me.node4n.id - 1) += Me.Szz(3)

        m.ColorValues3(Me.Node5n.id - 1) += Me.Szz(4)
        m.ColorValues3(Me.node6n.id - 1) += Me.Szz(5)
        m.ColorValues3(Me.node7n.id - 1) += Me.Szz(6)
        m.ColorValues3(Me.node8n.id - 1) += Me.Szz(7)

        m.ColorValues4(Me.Node1n.id - 1) += Me.Sxy(0)
        m.ColorValues4(Me.node2n.id - 1) += Me.Sxy(1)
        m.ColorValues4(Me.node3n.id - 1) += Me.Sxy(2)
        m.ColorValues4(Me.node4n.id - 1) += Me.Sxy(3)

        m.ColorValues4(Me.Node5n.id - 1) += Me.Sxy(4)
        m.ColorValues4(Me.node6n.id - 1) += Me.Sxy(5)
        m.ColorValues4(Me.node7n.id - 1) += Me.Sxy(6)
        m.ColorValues4(Me.node8n.id - 1) += Me.Sxy(7)

        ' ColorValues5 takes Szx and ColorValues6 takes Syz, which reverses the order in which the
        ' fields are declared.
        m.ColorValues5(Me.Node1n.id - 1) += Me.Szx(0)
        m.ColorValues5(Me.node2n.id - 1) += Me.Szx(1)
        m.ColorValues5(Me.node3n.id - 1) += Me.Szx(2)
        m.ColorValues5(Me.node4n.id - 1) += Me.Szx(3)

        m.ColorValues5(Me.Node5n.id - 1) += Me.Szx(4)
        m.ColorValues5(Me.node6n.id - 1) += Me.Szx(5)
        m.ColorValues5(Me.node7n.id - 1) += Me.Szx(6)
        m.ColorValues5(Me.node8n.id - 1) += Me.Szx(7)

        m.ColorValues6(Me.Node1n.id - 1) += Me.Syz(0)
        m.ColorValues6(Me.node2n.id - 1) += Me.Syz(1)
        m.ColorValues6(Me.node3n.id - 1) += Me.Syz(2)
        m.ColorValues6(Me.node4n.id - 1) += Me.Syz(3)

        m.ColorValues6(Me.Node5n.id - 1) += Me.Syz(4)
        m.ColorValues6(Me.node6n.id - 1) += Me.Syz(5)
        m.ColorValues6(Me.node7n.id - 1) += Me.Syz(6)
        m.ColorValues6(Me.node8n.id - 1) += Me.Syz(7)

        ' Each brick adds exactly one count per corner, whatever the stress values are.
        avgmatrix(Me.Node1n.id - 1) += 1
        avgmatrix(Me.node2n.id - 1) += 1
        avgmatrix(Me.node3n.id - 1) += 1
        avgmatrix(Me.node4n.id - 1) += 1
        avgmatrix(Me.Node5n.id - 1) += 1
        avgmatrix(Me.node6n.id - 1) += 1
        avgmatrix(Me.node7n.id - 1) += 1
        avgmatrix(Me.node8n.id - 1) += 1

    End Sub
End Class
Public Class ElasticBeam
    Public eletag As Integer
    Private Nodei As Integer
    Private Nodej As Integer
    Private A As Double
    Private E As Double
    Private G As Double
    Private J As Double
    Private Iy As Double
    Private Iz As Double
    Private dirx As Double
    Private diry As Double
    Private dirz As Double
    Private mass As Double
    ''' <summary>
    ''' The parameters are untyped, so they are late-bound Objects. Nodei and Nodej must expose an
    ''' id member, and only that id is stored. The remaining values are converted to Double on
    ''' assignment.
    ''' </summary>
    Public Sub New(ByVal eletag, ByVal Nodei, ByVal Nodej, ByVal A, ByVal E, ByVal G, ByVal J, ByVal Iy, ByVal Iz, ByVal dirx, ByVal diry, ByVal dirz, ByVal mass)
        Me.eletag = eletag
        Me.Nodei = Nodei.id
        Me.Nodej = Nodej.id
        Me.A = A
        Me.E = E
        Me.G = G
        Me.J = J
        Me.Iy = Iy
        Me.Iz = Iz
        Me.dirx = dirx
        Me.diry = diry
        Me.dirz = dirz
        Me.mass = mass


    End Sub
    ''' <summary>
    ''' Writes two lines to open file number 1. The first is a linear geometric transformation
    ''' tagged with eletag. The second is the element line, which reuses eletag as its
    ''' transformation tag, so each beam has its own transformation.
    ''' </summary>
    Public Sub record()
        PrintLine(1, "geomTransf Linear" & " " & eletag & " " & Me.dirx & " " & diry & " " & dirz)
        PrintLine(1, "element elasticBeamColumn" & " " & eletag & " " & Me.Nodei & " " & Me.Nodej & " " & A & " " & E & " " & G & " " & J & " " & Iy & " " & Iz & " " & eletag & " " & "-mass" & " " & mass)
    End Sub
    Public Sub recordGravityLoad(ByVal q, ByVal dir)
        ' Combines self-weight and the applied load. For example, mass 2 and q 0 give eel =
        ' −19.62.
        Dim eel = -Me.mass * 9.81 + q
        ' With dir 0, the single load value is −eel, so the example writes 19.62.
        If dir = 0 Then
            PrintLine(1, "eleLoad" & " " & "-ele" & " " & eletag & " " & "-type" & " " & "-beamUniform" & " " & -eel)
        ElseIf dir = 1 Then
            PrintLine(1, "eleLoad" & " " & "-ele" & " " & eletag & " " & "-type" & " " & "-beamUniform" & " " & eel & " " & 0)
        ElseIf dir = 2 Then
            PrintLine(1, "eleLoad" & " " & "-ele" & " " & eletag & " " & "-type" & " " & "-beamUniform" & " " & eel & " " & 0)
        End If



    End Sub
End Class
