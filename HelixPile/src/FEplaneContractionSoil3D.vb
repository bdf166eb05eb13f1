' Holds a tagged planar polygon, given by its perimeter nodes, and imposes a displacement on the
' soil nodes lying on it at each active stage. The constructor copies the perimeter coordinates,
' builds the plane from the first three vertices and splits the polygon into triangles.
' FindSoilNodesAndElements keeps the nodes that are on the plane and inside a triangle, and record
' writes them out, so it must run first.
Imports System.IO

Public Class FEplaneContractionSoil3D
    Public tag As String
    Public xp(), yp(), zp() As Double
    Public Plane As FEplane3D
    Public meshTriangles As New List(Of surfaceTriangle)
    Public imposeDisp As FEimposedDispShell3D

    Public isActive() As Boolean
    Public includeperimeter As Boolean

    ''' <summary>
    ''' The perimeter needs at least three nodes, since the plane uses vertices 0, 1 and 2; the
    ''' isActive array is shared with the caller, not copied.
    ''' </summary>
    Sub New(ByRef tag As String, ByRef perimeter As List(Of FEnode3D), ByRef imposeDisp As FEimposedDispShell3D, ByRef isActive() As Boolean, ByRef IncludePerimeter As Boolean)
        Me.tag = tag
        Me.isActive = isActive
        Me.imposeDisp = imposeDisp
        includeperimeter = IncludePerimeter
        ReDim xp(perimeter.Count - 1), yp(perimeter.Count - 1), zp(perimeter.Count - 1)
        For i = 0 To perimeter.Count - 1
            xp(i) = perimeter(i).x
            yp(i) = perimeter(i).y
            zp(i) = perimeter(i).z
        Next
        Plane = New FEplane3D(xp(1), yp(1), zp(1), xp(0), yp(0), zp(0), xp(2), yp(2), zp(2))
        'create triangles
        createLocTriangles()
    End Sub

    Sub createLocTriangles()
        meshTriangles.Clear()
        ' Upper bound 3 means four vertices, which give triangles (1,0,2) and (1,2,3) sharing the
        ' edge from vertex 1 to vertex 2; three vertices give the single triangle (1,0,2).
        If xp.GetUpperBound(0) = 3 Then
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, xp(1), yp(1), zp(1)), New surfacePoint(0, xp(0), yp(0), zp(0)), New surfacePoint(0, xp(2), yp(2), zp(2))))
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, xp(1), yp(1), zp(1)), New surfacePoint(0, xp(2), yp(2), zp(2)), New surfacePoint(0, xp(3), yp(3), zp(3))))

        ElseIf xp.GetUpperBound(0) = 2 Then
            meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, xp(1), yp(1), zp(1)), New surfacePoint(0, xp(0), yp(0), zp(0)), New surfacePoint(0, xp(2), yp(2), zp(2))))

        Else

            ' The gmsh scratch folder, as the other gmsh meshers take it (UnitConversions.ErrorMessage).
            Dim GmshPath As String = UnitConversions.ErrorMessage & "\"
            ' More than four vertices are meshed by gmsh: the surface is written to input.geo,
            ' gmsh runs in that folder, and each linear triangle read back becomes a
            ' surfaceTriangle.
            Dim doc As New Gmsh3D
            doc.addplanarSurfaceMultiPoints(xp, yp, zp)
            doc.outMesh2Dsurfaces(GmshPath & "input.geo")
            doc.meshorder = 1
            doc.rungmsh3D(GmshPath)
            doc.ReadMesh(GmshPath)
            For i = 0 To doc.TriangleLinearElements.Count - 1
                meshTriangles.Add(New surfaceTriangle(0, New surfacePoint(0, doc.TriangleLinearElements(i).Node1.x, doc.TriangleLinearElements(i).Node1.y, doc.TriangleLinearElements(i).Node1.z),
                                  New surfacePoint(0, doc.TriangleLinearElements(i).Node2.x, doc.TriangleLinearElements(i).Node2.y, doc.TriangleLinearElements(i).Node2.z),
                                  New surfacePoint(0, doc.TriangleLinearElements(i).Node3.x, doc.TriangleLinearElements(i).Node3.y, doc.TriangleLinearElements(i).Node3.z)))
            Next

        End If
    End Sub
    Friend Sub addMesh(ByRef gmsh As Gmsh3D)

    End Sub
    Public ImposedNodes As New List(Of FEnode3D)
    Public Sub FindSoilNodesAndElements(ByRef soilNodes As List(Of FEnode3D))
        ' Cleared first so that a repeated call does not keep or duplicate earlier nodes.
        ImposedNodes.Clear()
        For i = 0 To soilNodes.Count - 1
            If Plane.IsInPlane(soilNodes(i).x, soilNodes(i).y, soilNodes(i).z) Then
                If withinperimeter(soilNodes(i).x, soilNodes(i).y, soilNodes(i).z) Then
                    ImposedNodes.Add(soilNodes(i))
                End If
            End If
        Next
    End Sub
    Public Function withinperimeter(ByVal xo As Double, ByVal yo As Double, ByVal zo As Double) As Boolean
        Dim within As Boolean = False
        ' Stops at the first triangle containing the point; with no triangles the result is False.
        For i = 0 To meshTriangles.Count - 1
            If meshTriangles(i).withinTriangle(xo, yo, zo) Then
                within = True
                GoTo jumpout
            End If
        Next
jumpout:
        Return within
    End Function
    Public Function OnPerimeter(ByVal xo As Double, ByVal yo As Double, ByVal zo As Double) As Boolean
    End Function
    Sub record(ByRef outputfile As StreamWriter, ByRef stg As Integer, ByRef disablestruct As Boolean)
        ' stg must index isActive even when disablestruct is True, because Or evaluates both
        ' operands.
        If disablestruct Or Me.isActive(stg) = False Then Exit Sub
        For i = 0 To ImposedNodes.Count - 1
            If ImposedNodes(i).Active(stg) Then
                ' Only nodes active at this stage are written, each through imposeDisp.record with
                ' its id and coordinates.
                imposeDisp.record(outputfile, stg, ImposedNodes(i).id, ImposedNodes(i).x, ImposedNodes(i).y, ImposedNodes(i).z)
            End If
        Next
    End Sub

End Class
