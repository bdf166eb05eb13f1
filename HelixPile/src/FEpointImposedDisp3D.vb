' Holds a displacement imposed at one point along one degree of freedom, stage by stage. addMesh
' places the point in the gmsh volume, FindNode later matches it to the mesh node at the same
' coordinates, and record writes one NodeAppDisp line for that node.
Imports System.IO

Public Class FEpointImposedDisp3D
    'this is a disp imposed into the shell or plane
    Public U() As Double
    Public Ndof As Integer
    Public x, y, z As Double
    Public isActive() As Boolean
    Public LoadNode As FEnode3D

    Sub New(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef isactive() As Boolean, ByRef U() As Double, ByRef ndof As Integer)
        Me.isActive = isactive
        Me.x = x
        Me.y = y
        Me.z = z
        Me.U = U
        Me.Ndof = ndof
    End Sub
    Friend Sub addMesh(ByRef gmsh As Gmsh3D)
        ' The returned index is used to clear the point's addInSurfaces and addInLines flags.
        Dim temp As Integer = gmsh.addgetPointInVolume(Me.x, Me.y, Me.z)
        gmsh.points(temp).addInSurfaces = False
        gmsh.points(temp).addInLines = False
    End Sub
    Public Sub FindNode(ByRef Nodes As List(Of FEnode3D))
        For i = 0 To Nodes.Count - 1
            ' Coordinates must match exactly, with no tolerance; the first matching node is kept,
            ' and with no match LoadNode stays unset.
            If Nodes(i).x = Me.x And Nodes(i).y = Me.y And Nodes(i).z = Me.z Then
                LoadNode = Nodes(i) : Exit Sub
            End If
        Next
    End Sub
    Sub record(ByRef outputfile As StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        ' U is indexed by stage, so it needs an entry for every stage that record is called with.
        If disablestruct Or Me.isActive(stg) = False Then Exit Sub
        outputfile.WriteLine("<NodeAppDisp id=""" & LoadNode.id & """ ndof=""" & Ndof & """ value=""" & U(stg) & """/>")

    End Sub
    Private GraphicsEl As New List(Of GraphicsObjectInt)

    Sub updateGraphics(ByRef Arrow_t As Double, ByRef scale_Force As Double, ByRef scale_Moment As Double, ByRef stg As Integer, ByRef color As Color)
    End Sub

    Sub renderGraphics()
        For i = 0 To GraphicsEl.Count - 1
            GraphicsEl(i).drawWire()
            GraphicsEl(i).drawGraphics()
        Next
    End Sub

End Class
