''' <summary>
''' Classes for a 3D finite-element mesh and for shell displacement rules that write node
''' displacements to a text file. MeshNode3D holds coordinates. MeshSegment3D links two or three
''' nodes. MeshSurface3D groups segments. The FEimposedDispShell3D subclasses each turn a node
''' position and a stage index into a direction times a factor read from that stage's FactorField
''' entry. For every node, record writes three "disp" lines, one per axis component.
''' </summary>
Public Class MeshNode3D
    Public x As Double
    Public y As Double
    Public z As Double
    Public id As Integer
    Public addInVolume As Boolean = False
    Public addInLines As Boolean = False
    Public addInSurfaces As Boolean = False
    ''' <summary>
    ''' The parameters have no type, so they arrive as Object and are converted to Integer or Double
    ''' when assigned to the typed fields.
    ''' </summary>
    Sub New(ByVal id, ByVal x, ByVal y, ByVal z)
        Me.id = id
        Me.x = x
        Me.y = y
        Me.z = z
    End Sub
    ''' <summary>
    ''' Copies only id and coordinates, so the three add flags of the copy start as False whatever
    ''' the source holds.
    ''' </summary>
    Function clone() As Object
        Return New MeshNode3D(Me.id, Me.x, Me.y, Me.z)
    End Function
End Class
Public Class MeshSegment3D
    Public n1 As MeshNode3D
    Public n2 As MeshNode3D
    Public Active As Boolean = True
    Public addInVolume As Boolean = False
    Public id As Integer
    ''' <summary>
    ''' Set to 0 by the two-node constructor and 1 by the three-node constructor, so code can check
    ''' type before reading n3, which stays Nothing for two-node segments.
    ''' </summary>
    Public type As Integer
    Public n3 As MeshNode3D
    Sub New(ByVal id As Integer, ByVal n1 As MeshNode3D, ByVal n2 As MeshNode3D)
        Me.id = id
        Me.n1 = n1
        Me.n2 = n2
        Me.type = 0
    End Sub
    Sub New(ByVal id As Integer, ByVal n1 As MeshNode3D, ByVal n2 As MeshNode3D, ByVal n3 As MeshNode3D)
        Me.id = id
        Me.n1 = n1
        Me.n2 = n2
        Me.n3 = n3
        Me.type = 1
    End Sub

End Class
Public Class MeshSurface3D
    Public segmentlist As New List(Of HelixPile.MeshSegment3D)
    Public id As Integer
    Public type As Integer
    Public dir As New List(Of Integer)
    ''' <summary>
    ''' The passed list object itself is stored, replacing the field's initial empty list, so later
    ''' changes to it through either reference are seen by both.
    ''' </summary>
    Sub New(ByRef id As Integer, ByRef segmentlist As List(Of HelixPile.MeshSegment3D), ByVal type As Integer)
        Me.id = id
        Me.segmentlist = segmentlist
        Me.type = type
    End Sub


End Class
Public Class MeshVolume3D
End Class
Public Class FEimposedDispShell3D
    Public IsActive() As Boolean
    ''' <summary>
    ''' Indexed by the stage number passed to record, so it needs an entry for every stage that is
    ''' recorded.
    ''' </summary>
    Public FactorField() As FEFactorField3D
    ''' <summary>
    ''' The base version writes nothing; subclasses decide the direction.
    ''' </summary>
    Overridable Sub record(ByRef outputFile As System.IO.StreamWriter,
            ByRef stg As Integer, ByRef nodeid As Integer, ByRef xo As Double, ByRef yo As Double, ByRef zo As Double)

    End Sub
End Class
Public Class FEimposedDispShell3D_CylinderCenterOriented
    Inherits FEimposedDispShell3D
    Public centerline As FEline3D
    Sub New(ByRef activeStages() As Boolean, ByRef centerline As FEline3D)
        Me.IsActive = activeStages
        Me.centerline = centerline
    End Sub
    Overrides Sub record(ByRef outputFile As System.IO.StreamWriter, ByRef stg As Integer, ByRef nodeid As Integer, ByRef xo As Double, ByRef yo As Double, ByRef zo As Double)
        ' The direction runs from the node to its projection on the centerline. For a centerline
        ' along the z axis and a node at (1,0,0), p is (-1,0,0). With factor 0.5 the three lines
        ' carry -0.5, 0 and 0. A node lying on the line gives a zero vector, and norm3D then
        ' yields NaN.
        Dim xp As Double() = centerline.ProjectPointToLine(xo, yo, zo)
        Dim p As Double() = New Double(2) {}
        p(0) = xp(0) - xo
        p(1) = xp(1) - yo
        p(2) = xp(2) - zo
        Dim direction As Double() = norm3D(p)
        Dim factor As Double = Me.FactorField(stg).getFactor(xo, yo, zo)
        outputFile.WriteLine("disp" & vbTab & nodeid & vbTab & direction(0) * factor)
        outputFile.WriteLine("disp" & vbTab & nodeid & vbTab & direction(1) * factor)
        outputFile.WriteLine("disp" & vbTab & nodeid & vbTab & direction(2) * factor)
    End Sub
End Class
Public Class FEimposedDispShell3D_SingleDirection
    Inherits FEimposedDispShell3D
    Public centerline As FEline3D
    Private N As Double()
    Sub New(ByRef activeStages() As Boolean, ByRef N As Double())
        Me.IsActive = activeStages
        Me.centerline = centerline
        Me.N = N
    End Sub
    ''' <summary>
    ''' N is used as given, without normalizing, so its length scales the written values along with
    ''' the factor.
    ''' </summary>
    Overrides Sub record(ByRef outputFile As System.IO.StreamWriter, ByRef stg As Integer, ByRef nodeid As Integer, ByRef xo As Double, ByRef yo As Double, ByRef zo As Double)
        Dim factor As Double = Me.FactorField(stg).getFactor(xo, yo, zo)
        outputFile.WriteLine("disp" & vbTab & nodeid & vbTab & N(0) * factor)
        outputFile.WriteLine("disp" & vbTab & nodeid & vbTab & N(1) * factor)
        outputFile.WriteLine("disp" & vbTab & nodeid & vbTab & N(2) * factor)
    End Sub
End Class
