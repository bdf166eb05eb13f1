''' <summary>
''' Holds mesh nodes and six-node triangular elements with their loads, stiffnesses and material id,
''' and writes elements as comma-separated lines to a writer passed in by the caller. Each element
''' keeps references to its six node objects and derives its mass from the vertical load. Copying an
''' element also copies its nodes, so the copy shares no node objects with the source.
''' </summary>
Public Class FENode
    Public Id As Integer
    Public X As Double
    Public Y As Double
    Public ndofs As Integer
    Public SuperStructure As Boolean = 0
    Public active As Boolean = False
    Public SortValue As Double
    Sub New(ByRef id, ByRef x, ByRef y, ByRef NDOFs)
        Me.Id = id
        Me.X = x
        Me.Y = y
        Me.ndofs = NDOFs
    End Sub
    Public Function copyme()
        ' Only Id, coordinates and DOF count carry over; SuperStructure, active and SortValue
        ' return to their defaults in the copy.
        Return New FENode(Id, X, Y, ndofs)
    End Function
End Class
Public Class FEquadTriangle
    Public Node1 As FENode
    Public Node2 As FENode
    Public Node3 As FENode
    Public Node4 As FENode
    Public Node5 As FENode
    Public Node6 As FENode
    Public LoadX As Double
    Public LoadY As Double
    Public MaterialId As Integer
    Public ElementId As Integer
    Public CentroidX As Double
    Public CentroidY As Double
    Public StiffnessX As Double
    Public StiffnessY As Double
    Public mass As Double
    Public active As Boolean = False
    Public KoNC As Double '### for rayleigh
    Sub New(ByVal eleid, ByVal N1, ByVal N2, ByVal N3, ByVal N4, ByVal N5, ByVal N6, ByVal xc, ByVal yc, ByVal matid, ByVal wx, ByVal wy, ByVal kx, ByVal ky)
        ElementId = eleid
        Me.Node1 = N1
        Me.Node2 = N2
        Me.Node3 = N3
        Me.Node4 = N4
        Me.Node5 = N5
        Me.Node6 = N6
        Me.CentroidX = xc
        Me.CentroidY = yc
        MaterialId = matid
        Me.LoadX = wx
        Me.LoadY = wy
        Me.StiffnessX = kx
        Me.StiffnessY = ky
        ' Mass is -wy divided by gravity, 9.81 m/s² for SI or 386 in/s² for any other unit system;
        ' for example, wy = -19.62 in SI gives mass 2.
        If MOD_3D_Project.Project3D.GeneralInfo.UnitSystem = UnitConversions.UnitConversion.enumUnitSystem.SI Then
            mass = -wy / 9.81
        Else
            mass = -wy / 386
        End If
    End Sub
    Public Function copyme() As FEquadTriangle
        ' The constructor recomputes mass from LoadY, while active and KoNC are not carried over.
        Return New FEquadTriangle(ElementId, Node1.copyme, Node2.copyme, Node3.copyme, Node4.copyme, Node5.copyme, Node6.copyme, CentroidX, CentroidY, MaterialId, LoadX, LoadY, StiffnessX, StiffnessY)
    End Function
    Public Sub record(ByVal outputfile)
        outputfile.writeline("Triangle, " & Node1.Id & ", " & Node2.Id & ", " & Node3.Id & ", " & Node4.Id & ", " & Node5.Id & ", " & Node6.Id & ", " & MaterialId & ", " & StiffnessX & ", " & StiffnessY & ", , , " & mass)
    End Sub
    Public Sub recordBodyLoadCrossed(ByVal outputfile, ByVal wxtrian, ByVal wxtrap, ByVal wytrian, ByVal wytrap, ByVal r1, ByVal r2, ByVal r3)
        ' This uses write rather than writeline, so the caller must end the line.
        outputfile.write("Triangle, " & ElementId & "," & wxtrian & "," & wxtrap & "," & wytrian & "," & wytrap & "," & r1 & "," & r2 & "," & r3)
    End Sub
    Public Sub recordBodyLoadnew(ByVal outputFile)
        outputFile.writeline("Triangle, " & ElementId & ", " & LoadX & ", " & LoadY)
    End Sub
    Public Sub recordBodyEQ(ByVal outputFile, ByVal ax, ByVal ay)
        ' Each acceleration is scaled by the absolute vertical load; for example, ax = 0.2 and
        ' LoadY = -50 write 10. The caller must also end the line here.
        outputFile.write("Triangle, " & ElementId & ", " & ax * Math.Abs(LoadY) & ", " & ay * Math.Abs(LoadY))
    End Sub
    ''' <summary>
    ''' Only i of 1, 2 or 3 returns a node; any other value returns Nothing.
    ''' </summary>
    Public Function getNode(ByVal i)
        Dim foundNode
        If i = 1 Then
            foundNode = Node1
        ElseIf i = 2 Then
            foundNode = Node2
        ElseIf i = 3 Then
            foundNode = Node3
        End If
        Return foundNode
    End Function
End Class
