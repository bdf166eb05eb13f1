''' <summary>
''' Builds a two-dimensional Gmsh geometry script from a rectangular outer boundary and any number
''' of quadrilateral inner loops. Coordinates pass through getline and getpoint, which share the
''' points and Lines lists and merge repeated points and edges. Later loops therefore reuse earlier
''' edges by signed id. outputmodel then writes points, lines, loops, surfaces and recombine
''' commands in that order, and it derives the loop and surface ids from the final line count.
''' </summary>
Public Class GmshMesh
    Public externalLoop As New GmshLineloop
    Public externalSurface As New GmshSurface
    Public points As New List(Of GmshNode)
    Public Lines As New List(Of GmshLine)
    Public lineLoops As New List(Of GmshLineloop)
    Public Surfaces As New List(Of GmshSurface)
    ''' <summary>
    ''' The four edges run bottom, right, top and then left, and each corner gets the soil mesh
    ''' size.
    ''' </summary>
    Sub New(ByRef left As Double, bottom As Double, right As Double, top As Double, meshDsoil As Double)

        Call externalLoop.AddLine(Me.getline(left, bottom, right, bottom, meshDsoil, meshDsoil))
        Call externalLoop.AddLine(Me.getline(right, bottom, right, top, meshDsoil, meshDsoil))
        Call externalLoop.AddLine(Me.getline(right, top, left, top, meshDsoil, meshDsoil))
        Call externalLoop.AddLine(Me.getline(left, top, left, bottom, meshDsoil, meshDsoil))
    End Sub
    ''' <summary>
    ''' The vertex order sets the loop's direction, and an edge shared with an earlier loop comes
    ''' back with a negative id when it is traversed backwards.
    ''' </summary>
    Public Sub addQuad(x1, y1, x2, y2, x3, y3, x4, y4, meshQuad)
        Dim li As New GmshLineloop
        Call li.AddLine(Me.getline(x1, y1, x2, y2, meshQuad, meshQuad))
        Call li.AddLine(Me.getline(x2, y2, x3, y3, meshQuad, meshQuad))
        Call li.AddLine(Me.getline(x3, y3, x4, y4, meshQuad, meshQuad))
        Call li.AddLine(Me.getline(x4, y4, x1, y1, meshQuad, meshQuad))
        Call Me.lineLoops.Add(li)

    End Sub
    Public Sub addCircle(x1, y1, x2, y2, x3, y3, x4, y4)


    End Sub

    ''' <summary>
    ''' Matching uses exact equality and returns a zero-based index. For example, adding (0,0) with
    ''' size 2 and then with size 0.5 returns the same index and leaves the size at 0.5.
    ''' </summary>
    Public Function getpoint(ByVal x, y, meshD)
        For pp = 0 To Me.points.Count - 1
            If (x = Me.points(pp).x And y = Me.points(pp).y) Then
                Me.points(pp).meshD = Math.Min(meshD, Me.points(pp).meshD)
                Return pp
            End If
        Next pp

        Call Me.points.Add(New GmshNode(0, x, y, meshD))
        Return Me.points.Count - 1
    End Function
    Public Function getline(ByVal x1, y1, x2, y2, meshD1, meshd2)
        Dim startPoint As Integer = Me.getpoint(x1, y1, meshD1)
        Dim endPoint As Integer = Me.getpoint(x2, y2, meshd2)
        For pp = 0 To Me.Lines.Count - 1
            If Me.Lines(pp).Node1 = startPoint And Me.Lines(pp).Node2 = endPoint Then
                Return pp + 1
            End If
            If Me.Lines(pp).Node1 = endPoint And Me.Lines(pp).Node2 = startPoint Then
                Return 0 - (pp + 1)
            End If
        Next pp
        Call Me.Lines.Add(New GmshLine(startPoint, endPoint))
        Return Me.Lines.Count
    End Function
    Public Sub outputmodel(ByVal outputfile)

        Call outPoints(outputfile)
        Call outLines(outputfile)

        Call outExternalLoop(outputfile)
        Call outLineLoops(outputfile)
        ' The outer loop id is Lines.Count+1, the same id outExternalLoop writes, and quad loop pp
        ' gets Lines.Count+2+pp. With 12 lines and 2 quads, the loops are 13, 14 and 15.
        Me.externalSurface.Lineloopid = Me.Lines.Count + 1
        Me.externalSurface.HoleLoopids.Clear()
        For pp = 0 To Me.lineLoops.Count - 1
            Me.externalSurface.HoleLoopids.Add(Me.Lines.Count + 1 + 1 + pp)
        Next pp
        ' Surfaces is rebuilt on every call, so repeated output does not add duplicates.
        Surfaces.Clear()
        For pp = 0 To Me.lineLoops.Count - 1
            Me.Surfaces.Add(New GmshSurface(Me.Lines.Count + 1 + 1 + pp))
        Next pp
        Call outsurfaces(outputfile)
        Call outrecombine(outputfile)
    End Sub


    Public Sub outPoints(ByVal outputfile)
        For pp = 0 To points.Count - 1
            ' Gmsh point ids are the list index plus one, z is 0, and the fourth value is the mesh
            ' size.
            outputfile.writeln("Point(" & pp + 1 & ")={" & points(pp).x & "," & points(pp).y & "," & 0 & "," & points(pp).meshD & "};")
        Next pp
    End Sub
    Public Sub outLines(ByVal outputfile)
        For pp = 0 To Lines.Count - 1
            ' Node indices are stored zero-based, so each one is shifted to match the one-based
            ' point ids.
            outputfile.writeln("Line(" & pp + 1 & ")={" & Lines(pp).Node1 + 1 & "," & Lines(pp).Node2 + 1 & "};")
        Next pp
    End Sub
    Public Sub outExternalLoop(ByVal outputfile)
        Dim st As String = ""
        For pp = 0 To externalLoop.lines.Count - 2
            st = st & externalLoop.lines(pp) & ","
        Next pp
        ' The last id is added without a trailing comma, which needs at least one line in the
        ' loop.
        st = st & externalLoop.lines(externalLoop.lines.Count - 1)
        outputfile.writeln("Line Loop(" & Lines.Count + 1 & ")={" & st & "};")
    End Sub
    Public Sub outLineLoops(ByVal outputfile)
        For pp = 0 To lineLoops.Count - 1
            Dim st As String = ""
            For pm = 0 To Me.lineLoops(pp).lines.Count - 2
                st = st & Me.lineLoops(pp).lines(pm) & ","
            Next pm
            ' Builds the list the same way as the outer loop.
            st = st & Me.lineLoops(pp).lines(lineLoops(pp).lines.Count - 1)
            outputfile.writeln("Line Loop(" & Lines.Count + 1 + 1 + pp & ")={" & st & "};")
        Next pp
    End Sub

    Public Sub outsurfaces(ByVal outputfile)
        ' Surface 1 is the outer domain with the quads as holes, and the quad surfaces take ids
        ' from 2 upward.
        outputfile.writeln("Surface(" & 1 & ")={" & externalSurface.getSt & "};")

        For pp = 0 To Me.Surfaces.Count - 1
            outputfile.writeln("Surface(" & pp + 2 & ")={" & Surfaces(pp).getSt & "};")
        Next pp
    End Sub
    Public Sub outrecombine(ByVal outputfile)
        ' Recombine asks Gmsh to merge triangles into quadrilaterals on each surface.
        outputfile.writeln("Recombine Surface {" & 1 & "};")
        outputfile.writeln("Mesh.Algorithm =  8;" & 1 & "};")

        For pp = 0 To Me.Surfaces.Count - 1
            outputfile.writeln("Recombine Surface {" & pp + 2 & "};")
            outputfile.writeln("Mesh.Algorithm =  8;" & pp + 2 & "};")
        Next pp
    End Sub
    Public Sub ReadMesh(ByVal meshdir)

    End Sub

End Class
Public Class GmshNode
    Public x, y As Double
    Public id As Integer
    Public meshD As Double
    Sub New(ByVal id, x, y, meshD)
        Me.id = id
        Me.x = x
        Me.y = y
        Me.meshD = meshD
    End Sub
    Public Function clone()
        ' Copies all four fields into a new node.
        Return New GmshNode(Me.id, Me.x, Me.y, meshD)
    End Function
End Class
Public Class GmshQuad
    Public node1, node2, node3, node4 As Integer
    Public xc, yc As Double
    Sub New(ByVal node1, node2, node3, node4, xc, yc)
        Me.node1 = node1
        Me.node2 = node2
        Me.node3 = node3
        Me.node4 = node4
        Me.xc = xc
        Me.yc = yc
    End Sub
End Class

Public Class GmshSurface
    Public Lineloopid As Integer
    Public HoleLoopids As New List(Of Integer)
    Public Sub New(ByVal lineloopid)
        Me.Lineloopid = lineloopid
    End Sub
    Sub New()

    End Sub
    Public Function getSt()
        Dim st As String
        ' Gives the boundary loop first and then the holes. Loop 13 with holes 14 and 15 yields
        ' "13,14,15".
        st = Me.Lineloopid

        For pp = 0 To Me.HoleLoopids.Count - 1
            st = st & "," & Me.HoleLoopids(pp)
        Next pp
        Return st
    End Function
End Class
