' Represents one ten-node tetrahedral element and everything done with it: geometry derived at
' construction, locating and interpolating at points, quadratic shape functions with their
' Jacobian at four Gauss points, load lines written to CSV writers, nodal averaging of Gauss-point
' results, and triangle meshes for drawing. Node1 to Node4 are the corners and Node5 to Node10 the
' mid-side nodes; every method reads them through these shared references. Centroid, radius, face
' areas and volume are cached once by the constructor, so later node moves do not update them. The
' Gauss-point arrays (StressXX, Pexc, Head and the rest, index 0 to 3) are filled elsewhere and
' must be set before UpdateStresses or InterpolateValue reads them.
Imports MathNet.Numerics.LinearAlgebra.[Double]

Partial Public Class FEquadTetrahedral3D


    ' surrounding node
    Public Node1, Node2, Node3, Node4, Node5, Node6, Node7, Node8, Node9, Node10 As FEnode3D
    'body load
    Public BodyLoadX, BodyLoadY, BodyLoadZ As Double
    ''' <summary>
    ''' Zero-based material index; record writes it plus one, so MaterialId 0 appears as 1 in the
    ''' element line.
    ''' </summary>
    Public MaterialId As Integer
    ''' <summary>
    ''' First column of every element and body-load line; the constructor never sets it, so it stays
    ''' 0 until assigned.
    ''' </summary>
    Public ElementId As Integer
    'center coordinates
    Public CentroidX, CentroidY, CentroidZ, CentroidRadius As Double
    'center of each face
    Public FaceCentroidX(3), FaceCentroidY(3), FaceCentroidZ(3) As Double
    'bounding box
    Public Xmin, Xmax, Ymin, MaxY, Zmin, MaxZ As Double
    'face area
    Public area(3) As Double

    'finite element state-variables-----------------------------

    'element material properties
    Public PermeabilityX, PermeabilityY, PermeabilityZ, RestEarthPressureCoefficient As Double
    'density
    Public Density As Double
    'element volume
    Public Volume As Double

    'is yield active
    Public Active() As Boolean

    'stresses
    Public StressXX(3), StressYY(3), StressZZ(3), StressXY(3), StressYZ(3), StressZX(3) As Double
    'nodal pore pressure
    Public Pexc(3) As Double
    'nodal steady state pore water pressure
    Public Psteady(3) As Double
    'nodal total head
    Public Head(3) As Double

    'water darcy flow velocities
    Public FlowX(3), FlowY(3), Qabs(3) As Double

    'state variable at element's gaussian integration points. can be mapped to a variable: yield/moment (for frame element), stiffness,....
    Public state(3) As Double
    'failureration, equivalent plastic deviatoric strain
    Public FailureRatio(3), lodeAngle(3) As Double

    'POST-PROCESSIn------------------------------------------------------------------
    ' graphics object of the gauss point state
    Public StatesgraphicsObject As New List(Of GraphicsObjectInt)


    ''' <summary>
    ''' Keeps references to the ten nodes, not copies. The face tables further down tie Node5 to
    ''' Node10 to edges 1-2, 2-3, 1-3, 1-4, 2-4 and 3-4. All derived geometry uses the corners only:
    ''' the centroid is the plain mean of the four corners, and mid-side nodes off the straight
    ''' edges do not affect the box, radius, areas or volume.
    ''' </summary>
    Sub New(ByRef N1 As FEnode3D, ByRef N2 As FEnode3D, ByRef N3 As FEnode3D, ByRef N4 As FEnode3D, ByRef N5 As FEnode3D, ByRef N6 As FEnode3D, ByRef N7 As FEnode3D, ByRef N8 As FEnode3D, ByRef N9 As FEnode3D, ByRef N10 As FEnode3D)
        ' All ten fields are assigned before any geometry is computed because
        ' ComputeTetrahedronVolume reads Node1 to Node4 through these fields, not through the
        ' parameters.
        Me.Node1 = N1
        Me.Node2 = N2
        Me.Node3 = N3
        Me.Node4 = N4
        Me.Node5 = N5
        Me.Node6 = N6
        Me.Node7 = N7
        Me.Node8 = N8
        Me.Node9 = N9
        Me.Node10 = N10
        'center and radius
        CentroidX = (N1.x + N2.x + N3.x + N4.x) / 4
        CentroidY = (N1.y + N2.y + N3.y + N4.y) / 4
        CentroidZ = (N1.z + N2.z + N3.z + N4.z) / 4

        'bounding box
        Xmin = Math.Min(Math.Min(N1.x, N2.x), Math.Min(N3.x, N4.x))
        ' The bounding box spans the four corners only; mid-side node coordinates are not included
        ' in it.
        Ymin = Math.Min(Math.Min(N1.y, N2.y), Math.Min(N3.y, N4.y))
        Zmin = Math.Min(Math.Min(N1.z, N2.z), Math.Min(N3.z, N4.z))

        Xmax = Math.Max(Math.Max(N1.x, N2.x), Math.Max(N3.x, N4.x))
        MaxY = Math.Max(Math.Max(N1.y, N2.y), Math.Max(N3.y, N4.y))
        MaxZ = Math.Max(Math.Max(N1.z, N2.z), Math.Max(N3.z, N4.z))

        'center of faces
        FaceCentroidX(0) = (N1.x + N2.x + N3.x) / 3
        ' Face k here, in area(k) and in the traction methods has the same corners: 0 = nodes
        ' 1,2,3; 1 = nodes 1,2,4; 2 = nodes 1,3,4; 3 = nodes 2,3,4.
        FaceCentroidY(0) = (N1.y + N2.y + N3.y) / 3
        FaceCentroidZ(0) = (N1.z + N2.z + N3.z) / 3
        FaceCentroidX(1) = (N1.x + N2.x + N4.x) / 3
        FaceCentroidY(1) = (N1.y + N2.y + N4.y) / 3
        FaceCentroidZ(1) = (N1.z + N2.z + N4.z) / 3
        FaceCentroidX(2) = (N1.x + N3.x + N4.x) / 3
        FaceCentroidY(2) = (N1.y + N3.y + N4.y) / 3
        FaceCentroidZ(2) = (N1.z + N3.z + N4.z) / 3
        FaceCentroidX(3) = (N2.x + N3.x + N4.x) / 3
        FaceCentroidY(3) = (N2.y + N3.y + N4.y) / 3
        FaceCentroidZ(3) = (N2.z + N3.z + N4.z) / 3


        'size 
        CentroidRadius = Math.Sqrt((CentroidX - N1.x) ^ 2 + (CentroidY - N1.y) ^ 2 + (CentroidZ - N1.z) ^ 2)
        ' Radius is the largest centroid-to-corner distance. For corners (0,0,0), (1,0,0),
        ' (0,1,0), (0,0,1) the centroid is (0.25,0.25,0.25) and Node2 is farthest at sqrt(0.6875)
        ' ≈ 0.829.
        CentroidRadius = Math.Max(CentroidRadius, Math.Sqrt((CentroidX - N2.x) ^ 2 + (CentroidY - N2.y) ^ 2 + (CentroidZ - N2.z) ^ 2))
        CentroidRadius = Math.Max(CentroidRadius, Math.Sqrt((CentroidX - N3.x) ^ 2 + (CentroidY - N3.y) ^ 2 + (CentroidZ - N3.z) ^ 2))
        CentroidRadius = Math.Max(CentroidRadius, Math.Sqrt((CentroidX - N4.x) ^ 2 + (CentroidY - N4.y) ^ 2 + (CentroidZ - N4.z) ^ 2))

        '4 faces
        area(0) = FaceArea(N1.x, N2.x, N3.x, N1.y, N2.y, N3.y, N1.z, N2.z, N3.z)
        ' For the same unit corners area(0) is 0.5 and area(3), the slanted face, is sqrt(3)/2 ≈
        ' 0.866.
        area(1) = FaceArea(N1.x, N2.x, N4.x, N1.y, N2.y, N4.y, N1.z, N2.z, N4.z)
        area(2) = FaceArea(N1.x, N3.x, N4.x, N1.y, N3.y, N4.y, N1.z, N3.z, N4.z)
        area(3) = FaceArea(N2.x, N3.x, N4.x, N2.y, N3.y, N4.y, N2.z, N3.z, N4.z)

        'volume
        Volume = ComputeTetrahedronVolume()
    End Sub

    ''' <summary>
    ''' Deep-copies the ten nodes through FEnode3D.copyme and builds a new element on them, so the
    ''' copy's geometry is recomputed. Material, permeability, body load and Gauss-point state
    ''' fields are not carried over and start at their defaults in the copy.
    ''' </summary>
    Public Function copyme()

        Dim N1 As FEnode3D = Me.Node1.copyme
        Dim N2 As FEnode3D = Me.Node2.copyme
        Dim N3 As FEnode3D = Me.Node3.copyme
        Dim N4 As FEnode3D = Me.Node4.copyme
        Dim N5 As FEnode3D = Me.Node5.copyme
        Dim N6 As FEnode3D = Me.Node6.copyme
        Dim N7 As FEnode3D = Me.Node7.copyme
        Dim N8 As FEnode3D = Me.Node8.copyme
        Dim N9 As FEnode3D = Me.Node9.copyme
        Dim N10 As FEnode3D = Me.Node10.copyme
        Return New FEquadTetrahedral3D(N1, N2, N3, N4, N5, N6, N7, N8, N9, N10)

    End Function

    ''' <summary>
    ''' Returns the four barycentric weights {Node1, Node2, Node3, Node4} of the point. They sum to
    ''' 1 and are all non-negative inside the tetrahedron; a point outside gets at least one
    ''' negative weight.
    ''' </summary>
    Public Function getBarycentric(ByRef xp As Double, ByRef yp As Double, ByRef zp As Double) As Double()
        ' Call the method to compute barycentric coordinates
        Dim pt As New FEnode3D(0, xp, yp, zp, 0)
        Dim alpha, beta, gamma, delta As Double
        ComputeBarycentricCoordinates(pt, alpha, beta, gamma, delta)

        ' Proceed with the calculations using the computed coordinates
        Dim w(3) As Double
        w(0) = alpha
        w(1) = beta
        w(2) = gamma
        w(3) = delta

        Return w
    End Function

    ''' <summary>
    ''' Two-stage containment test. The cheap sphere check rejects far points, and only points that
    ''' pass it pay for the four sub-volume computations in IsPointInsideTetrahedron.
    ''' </summary>
    Public Function IsWithin(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean

        ' A point farther from the centroid than CentroidRadius plus 0.001 (in coordinate units)
        ' cannot be inside, because every point of the tetrahedron lies within the farthest corner
        ' distance of the centroid.
        If (Math.Sqrt((x - CentroidX) ^ 2 + (y - CentroidY) ^ 2 + (z - CentroidZ) ^ 2) > CentroidRadius + 0.001) Then
            Return False
        End If

        Return IsPointInsideTetrahedron(x, y, z)
    End Function

    ' Check if a point is inside the tetrahedron
    Public Function IsPointInsideTetrahedron(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        ' Call the method to compute barycentric coordinates
        Dim pt As New FEnode3D(0, x, y, z, 0)
        Dim alpha, beta, gamma, delta As Double
        ComputeBarycentricCoordinates(pt, alpha, beta, gamma, delta)

        ' A point is inside the tetrahedron if all barycentric coordinates are non-negative
        If alpha >= -0.000001 AndAlso beta >= -0.000001 AndAlso gamma >= -0.000001 AndAlso delta >= -0.000001 Then
            Return True
        Else
            Return False
        End If
    End Function

    ' Compute barycentric coordinates for a point P in a tetrahedron ABCD
    Sub ComputeBarycentricCoordinates(ByRef p As FEnode3D, ByRef Alpha As Double, ByRef Beta As Double, ByRef Gamma As Double, ByRef Delta As Double)

        ' Calculate the volumes of the sub-tetrahedrons
        Dim V1 As Double = ComputeVolume(Node1, Node2, Node3, p)
        ' Each sub-volume pairs a face with P and weighs the corner opposite that face: V1 (face
        ' 1,2,3) goes to Node4, V2 (1,3,4) to Node2, V3 (1,4,2) to Node3 and V4 (3,2,4) to Node1.
        ' The face windings keep all four signs consistent, so their sum is the signed element
        ' volume wherever P is.
        Dim V2 As Double = ComputeVolume(Node1, Node3, Node4, p)
        Dim V3 As Double = ComputeVolume(Node1, Node4, Node2, p)
        Dim V4 As Double = ComputeVolume(Node3, Node2, Node4, p)

        ' Calculate the total volume of the tetrahedron ABCD
        Dim VTotal As Double = V1 + V2 + V3 + V4

        ' Calculate the barycentric coordinates
        Alpha = V4 / VTotal
        ' Example with corners (0,0,0), (1,0,0), (0,1,0), (0,0,1): P = (0.25,0.25,0.25) gives each
        ' sub-volume 0.25/6, so all four weights are 0.25. P at Node4 gives V1 = 1/6 and the rest
        ' 0, so Delta = 1.
        Beta = V2 / VTotal
        Gamma = V3 / VTotal
        Delta = V1 / VTotal
    End Sub

    ' Compute the volume of a tetrahedron given its four vertices
    Function ComputeVolume(ByVal A As FEnode3D, ByVal B As FEnode3D, ByVal C As FEnode3D, ByVal P As FEnode3D) As Double
        ' Signed volume (AB × AC)·AP / 6. It is zero when P lies in the plane of A, B and C, and
        ' changes sign as P crosses that plane; that sign change is what makes outside weights
        ' negative.
        Dim AB As Double() = {B.x - A.x, B.y - A.y, B.z - A.z}
        Dim AC As Double() = {C.x - A.x, C.y - A.y, C.z - A.z}
        Dim AP As Double() = {P.x - A.x, P.y - A.y, P.z - A.z}
        Dim tetVolume As Double = VectorMath.dotproduct3D(VectorMath.crossproduct3D(AB, AC), AP) / 6
        Return tetVolume
    End Function

    ''' <summary>
    ''' Linear interpolation with the corner barycentric weights; mid-side nodal values are not
    ''' used. ValueType picks the field: 6, 7 and 8 are ux, uy and uz; 15 is the displacement
    ''' magnitude; 0 to 5 are the stress components. Any other code reaches the end with no Return
    ''' and yields 0.
    ''' </summary>
    Function InterpolateValue(ByRef ValueType As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double

        Dim p As New FEnode3D(0, x, y, z, 0)
        Dim P1, P2, P3, P4 As Double
        ComputeBarycentricCoordinates(p, P1, P2, P3, P4)

        If ValueType = 6 Then
            Return Node1.ux * P1 + Node2.ux * P2 + Node3.ux * P3 + Node4.ux * P4
        ElseIf ValueType = 7 Then
            Return Node1.uy * P1 + Node2.uy * P2 + Node3.uy * P3 + Node4.uy * P4
        ElseIf ValueType = 8 Then
            Return Node1.uz * P1 + Node2.uz * P2 + Node3.uz * P3 + Node4.uz * P4
        ElseIf ValueType = 15 Then
            ' Interpolates the four corner magnitudes, which is not the magnitude of the
            ' interpolated vector. For corner magnitudes 1, 1, 0, 0 at equal weights this gives
            ' 0.5.
            Return VectorNorm({Node1.ux, Node1.uy, Node1.uz}) * P1 + VectorNorm({Node2.ux, Node2.uy, Node2.uz}) * P2 + VectorNorm({Node3.ux, Node3.uy, Node3.uz}) * P3 + VectorNorm({Node4.ux, Node4.uy, Node4.uz}) * P4


            'istress
        ElseIf ValueType = 0 Then
            ' Stress entries 0 to 3 are weighted by the weights of Node1 to Node4 in that order.
            Return StressXX(0) * P1 + StressXX(1) * P2 + StressXX(2) * P3 + StressXX(3) * P4
            'jstress
        ElseIf ValueType = 1 Then
            Return StressYY(0) * P1 + StressYY(1) * P2 + StressYY(2) * P3 + StressYY(3) * P4
            'kstress
        ElseIf ValueType = 2 Then
            Return StressZZ(0) * P1 + StressZZ(1) * P2 + StressZZ(2) * P3 + StressZZ(3) * P4
            'txy
        ElseIf ValueType = 3 Then
            Return StressXY(0) * P1 + StressXY(1) * P2 + StressXY(2) * P3 + StressXY(3) * P4
            'txz
        ElseIf ValueType = 4 Then
            Return StressZX(0) * P1 + StressZX(1) * P2 + StressZX(2) * P3 + StressZX(3) * P4
            'tyz
        ElseIf ValueType = 5 Then
            Return StressYZ(0) * P1 + StressYZ(1) * P2 + StressYZ(2) * P3 + StressYZ(3) * P4
        End If
    End Function

    ''' <summary>
    ''' Euclidean length of the first three entries; any later entries are ignored.
    ''' </summary>
    Public Function VectorNorm(ByRef v As Double())
        Return Math.Sqrt(v(0) ^ 2 + v(1) ^ 2 + v(2) ^ 2)
    End Function
    ''' <summary>
    ''' Returns {ux, uy, uz} at the point, linearly interpolated from the four corner displacements
    ''' with the barycentric weights; mid-side displacements do not take part.
    ''' </summary>
    Public Function InterpolateDisplacement3D(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double()


        Dim P As New FEnode3D(0, x, y, z, 0)
        Dim alpha, beta, gamma, delta As Double
        ComputeBarycentricCoordinates(P, alpha, beta, gamma, delta)
        Dim disp(2) As Double
        disp(0) = Node1.ux * alpha + Node2.ux * beta + Node3.ux * gamma + Node4.ux * delta
        disp(1) = Node1.uy * alpha + Node2.uy * beta + Node3.uy * gamma + Node4.uy * delta
        disp(2) = Node1.uz * alpha + Node2.uz * beta + Node3.uz * gamma + Node4.uz * delta

        Return disp

    End Function

    ''' <summary>
    ''' Writes one comma-separated element line: ElementId, the ten node ids in Node1 to Node10
    ''' order, MaterialId + 1, PermeabilityX, PermeabilityY, PermeabilityZ and Density.
    ''' </summary>
    Public Sub record(ByRef outputFile As System.IO.StreamWriter)

        outputFile.WriteLine("" & ElementId & "," & Node1.id & "," & Node2.id & "," & Node3.id & "," & Node4.id & "," & Node5.id & "," & Node6.id & "," & Node7.id & "," & Node8.id & "," & Node9.id & "," & Node10.id & "," & MaterialId + 1 & "," & PermeabilityX & "," & PermeabilityY & "," & PermeabilityZ & "," & Density)
    End Sub
    ''' <summary>
    ''' Writes ElementId followed by the stored body load components.
    ''' </summary>
    Public Sub recordBodyLoad(ByRef outputFile As System.IO.StreamWriter)
        outputFile.WriteLine("" & ElementId & "," & BodyLoadX & "," & BodyLoadY & "," & BodyLoadZ)
    End Sub
    ''' <summary>
    ''' Same line layout, but takes the three components from w(0) to w(2) instead of the stored
    ''' fields; w needs at least three entries.
    ''' </summary>
    Public Sub recordBodyLoad(ByRef outputFile As System.IO.StreamWriter, ByRef w() As Double)
        outputFile.WriteLine("" & ElementId & "," & w(0) & "," & w(1) & "," & w(2))
    End Sub
    ''' <summary>
    ''' Writes the uniform traction (qx, qy, qz) on face faceid as forces on the three mid-side
    ''' nodes of that face only, each getting traction times face area divided by 3; corners get
    ''' nothing. Example: q = (0, 0, -10) on a face of area 0.5 writes z = -1.667 for each of three
    ''' nodes, totalling -5. A faceid outside 0 to 3 writes nothing.
    ''' </summary>
    Public Sub recordTractionLoad(ByRef outputFile As System.IO.StreamWriter, ByRef faceid As Integer, ByRef qx As Double, ByRef qy As Double, ByRef qz As Double)

        If faceid = 0 Then
            outputFile.WriteLine("" & Node5.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
            outputFile.WriteLine("" & Node6.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
            outputFile.WriteLine("" & Node7.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
        ElseIf faceid = 1 Then
            outputFile.WriteLine("" & Node5.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
            outputFile.WriteLine("" & Node8.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
            outputFile.WriteLine("" & Node9.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
        ElseIf faceid = 2 Then
            outputFile.WriteLine("" & Node7.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
            outputFile.WriteLine("" & Node8.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
            outputFile.WriteLine("" & Node10.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
        ElseIf faceid = 3 Then
            outputFile.WriteLine("" & Node6.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
            outputFile.WriteLine("" & Node9.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
            outputFile.WriteLine("" & Node10.id & "," & qx * area(faceid) / 3 & "," & qy * area(faceid) / 3 & "," & qz * area(faceid) / 3)
        End If
    End Sub
    ''' <summary>
    ''' Adds three red arrows for the same per-node traction force that recordTractionLoad writes,
    ''' placed at the face's mid-side nodes. trSize is the force magnitude times 75, and the length
    ''' argument passed to createArrow is scale_Trap times that: with |q| = 10 and area 0.5, trSize
    ''' = 125. graphicObjects3D is late bound and only needs an add method.
    ''' </summary>
    Public Sub AddGraphicsTractionLoad(ByRef graphicObjects3D As Object, ByRef faceid As Integer, ByRef qx As Double, ByRef qy As Double, ByRef qz As Double, ByRef arrow_t As Double, ByRef scale_Trap As Double)

        ' Each arrow gets its own object, and each is added once to graphicObjects3D.
        Dim g As New GraphicsObjectInt
        Dim g2 As New GraphicsObjectInt
        Dim g3 As New GraphicsObjectInt

        'dim the traction for the field
        Dim trSize As Double = (Math.Sqrt(qx ^ 2 + qy ^ 2 + qz ^ 2) * area(faceid) / 3) * 75

        If faceid = 0 Then

            g.createArrow({Node5.x, Node5.y, Node5.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g)
            g2.createArrow({Node6.x, Node6.y, Node6.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g2)
            g3.createArrow({Node7.x, Node7.y, Node7.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g3)
        ElseIf faceid = 1 Then


            g.createArrow({Node5.x, Node5.y, Node5.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g)
            g2.createArrow({Node8.x, Node8.y, Node8.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g2)
            g3.createArrow({Node9.x, Node9.y, Node9.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g3)

        ElseIf faceid = 2 Then
            g.createArrow({Node7.x, Node7.y, Node7.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g)
            g2.createArrow({Node8.x, Node8.y, Node8.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g2)
            g3.createArrow({Node10.x, Node10.y, Node10.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g3)
        ElseIf faceid = 3 Then

            g.createArrow({Node6.x, Node6.y, Node6.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g)
            g2.createArrow({Node9.x, Node9.y, Node9.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g2)
            g3.createArrow({Node10.x, Node10.y, Node10.z}, {qx * area(faceid) / 3, qy * area(faceid) / 3, qz * area(faceid) / 3}, arrow_t, scale_Trap * trSize, Color.Red)
            graphicObjects3D.add(g3)

        End If
    End Sub
    ''' <summary>
    ''' Writes six force lines for face faceid, first its three corners and then its three mid-side
    ''' nodes. Each FEpressureField3D turns its component field into six equivalent nodal forces
    ''' through getEquivalentNodalForce, filling fx, fy and fz in the same order as nodeIds. A
    ''' faceid outside 0 to 3 writes nothing.
    ''' </summary>
    Public Sub recordTractionLoad_NC(ByRef outputFile As System.IO.StreamWriter, ByRef faceid As Integer, ByRef qx As FEpressureField3D, ByRef qy As FEpressureField3D, ByRef qz As FEpressureField3D)

        Dim fx(5), fy(5), fz(5) As Double

        If faceid = 0 Then
            ' The order must match the node order passed to getEquivalentNodalForce: line p pairs
            ' nodeIds(p) with fx(p), fy(p) and fz(p).
            Dim nodeIds() As Double = {Node1.id, Node2.id, Node3.id, Node5.id, Node6.id, Node7.id}
            qx.getEquivalentNodalForce(Node1, Node2, Node3, Node5, Node6, Node7, fx, area(faceid))
            qy.getEquivalentNodalForce(Node1, Node2, Node3, Node5, Node6, Node7, fy, area(faceid))
            qz.getEquivalentNodalForce(Node1, Node2, Node3, Node5, Node6, Node7, fz, area(faceid))

            For p = 0 To 5
                outputFile.WriteLine("" & nodeIds(p) & "," & fx(p) & "," & fy(p) & "," & fz(p))
            Next
        ElseIf faceid = 1 Then

            Dim nodeIds() As Double = {Node1.id, Node2.id, Node4.id, Node5.id, Node8.id, Node9.id}
            qx.getEquivalentNodalForce(Node1, Node2, Node4, Node5, Node8, Node9, fx, area(faceid))
            qy.getEquivalentNodalForce(Node1, Node2, Node4, Node5, Node8, Node9, fy, area(faceid))
            qz.getEquivalentNodalForce(Node1, Node2, Node4, Node5, Node8, Node9, fz, area(faceid))

            For p = 0 To 5
                outputFile.WriteLine("" & nodeIds(p) & "," & fx(p) & "," & fy(p) & "," & fz(p))
            Next
        ElseIf faceid = 2 Then

            Dim nodeIds() As Double = {Node1.id, Node3.id, Node4.id, Node7.id, Node8.id, Node10.id}
            qx.getEquivalentNodalForce(Node1, Node3, Node4, Node7, Node8, Node10, fx, area(faceid))
            qy.getEquivalentNodalForce(Node1, Node3, Node4, Node7, Node8, Node10, fy, area(faceid))
            qz.getEquivalentNodalForce(Node1, Node3, Node4, Node7, Node8, Node10, fz, area(faceid))

            For p = 0 To 5
                outputFile.WriteLine("" & nodeIds(p) & "," & fx(p) & "," & fy(p) & "," & fz(p))
            Next
        ElseIf faceid = 3 Then
            Dim nodeIds() As Double = {Node2.id, Node3.id, Node4.id, Node6.id, Node9.id, Node10.id}
            qx.getEquivalentNodalForce(Node2, Node3, Node4, Node6, Node9, Node10, fx, area(faceid))
            qy.getEquivalentNodalForce(Node2, Node3, Node4, Node6, Node9, Node10, fy, area(faceid))
            qz.getEquivalentNodalForce(Node2, Node3, Node4, Node6, Node9, Node10, fz, area(faceid))

            For p = 0 To 5
                outputFile.WriteLine("" & nodeIds(p) & "," & fx(p) & "," & fy(p) & "," & fz(p))
            Next
        End If

    End Sub
    ''' <summary>
    ''' Area of the triangle through the three points, as half the length of (P2 - P1) × (P3 - P1).
    ''' For (0,0,0), (1,0,0), (0,1,0) the cross product is (0,0,1), giving 0.5. Collinear points
    ''' give 0.
    ''' </summary>
    Public Function FaceArea(ByVal x1 As Double, ByVal x2 As Double, ByVal x3 As Double, ByVal y1 As Double, ByVal y2 As Double, ByVal y3 As Double, ByVal z1 As Double, ByVal z2 As Double, ByVal z3 As Double) As Double
        ' area of the triangular face through three nodes: half the length of (P2 - P1) x (P3 - P1)
        Dim cx As Double = (y2 - y1) * (z3 - z1) - (z2 - z1) * (y3 - y1)
        Dim cy As Double = (z2 - z1) * (x3 - x1) - (x2 - x1) * (z3 - z1)
        Dim cz As Double = (x2 - x1) * (y3 - y1) - (y2 - y1) * (x3 - x1)
        Return 0.5 * Math.Sqrt(cx * cx + cy * cy + cz * cz)
    End Function

    ''' <summary>
    ''' Signed volume from the determinant of the rows [1, x, y, z] of the four corners, divided by
    ''' 6. Its sign depends on corner order; the order used by the render and face-normal windings
    ''' gives a positive value.
    ''' </summary>
    Public Function ComputeTetrahedronVolume()

        Dim l(3, 3) As Double
        l(0, 0) = 1
        l(0, 1) = Node1.x
        l(0, 2) = Node1.y
        l(0, 3) = Node1.z

        l(1, 0) = 1
        l(1, 1) = Node2.x
        l(1, 2) = Node2.y
        l(1, 3) = Node2.z

        l(2, 0) = 1
        l(2, 1) = Node3.x
        l(2, 2) = Node3.y
        l(2, 3) = Node3.z

        l(3, 0) = 1
        l(3, 1) = Node4.x
        l(3, 2) = Node4.y
        l(3, 3) = Node4.z

        ' For corners (0,0,0), (1,0,0), (0,1,0), (0,0,1) the matrix is lower triangular with unit
        ' diagonal, so the determinant is 1 and the volume is 1/6.
        Return Determinant4x4(l) / 6

    End Function
    ''' <summary>
    ''' Closed-form 4x4 determinant written out as products of entries and 2x2 minors.
    ''' </summary>
    Public Function Determinant4x4(ByRef A As Double(,))
        Return A(2, 0) * A(0, 1) * (A(1, 2) * A(3, 3) - A(3, 2) * A(1, 3)) - A(2, 2) * A(0, 1) * (A(1, 0) * A(3, 3) - A(3, 0) * A(1, 3)) _
             + A(2, 3) * A(0, 1) * (A(1, 0) * A(3, 2) - A(3, 0) * A(1, 2)) + A(0, 0) * A(1, 1) * (A(2, 2) * A(3, 3) - A(3, 2) * A(2, 3)) _
             - A(2, 0) * A(1, 1) * (A(0, 2) * A(3, 3) - A(3, 2) * A(0, 3)) + A(3, 0) * A(1, 1) * (A(0, 2) * A(2, 3) - A(2, 2) * A(0, 3)) _
             - A(0, 0) * A(2, 1) * (A(1, 2) * A(3, 3) - A(3, 2) * A(1, 3)) + A(0, 2) * A(2, 1) * (A(1, 0) * A(3, 3) - A(3, 0) * A(1, 3)) _
             - A(0, 3) * A(2, 1) * (A(1, 0) * A(3, 2) - A(3, 0) * A(1, 2)) + A(0, 0) * A(3, 1) * (A(1, 2) * A(2, 3) - A(2, 2) * A(1, 3)) _
             - A(1, 0) * A(3, 1) * (A(0, 2) * A(2, 3) - A(2, 2) * A(0, 3)) + A(2, 0) * A(3, 1) * (A(0, 2) * A(1, 3) - A(1, 2) * A(0, 3))

    End Function
    ''' <summary>
    ''' Cofactor expansion of a full 3x3 determinant down column 1; every entry is read, and the
    ''' result equals Determinant3x3.
    ''' </summary>
    Public Function Determinant3x3Sparse(ByRef A As Double(,))
        Return -A(0, 1) * (A(1, 0) * A(2, 2) - A(2, 0) * A(1, 2)) - A(2, 1) * (A(0, 0) * A(1, 2) - A(1, 0) * A(0, 2)) + A(1, 1) * (A(0, 0) * A(2, 2) - A(2, 0) * A(0, 2))
    End Function
    ''' <summary>
    ''' Maps Gauss point i (0 to 3) from natural coordinates (r, s, t) to global x, y, z by summing
    ''' the ten quadratic shape functions times the node coordinates, so curved edges are followed.
    ''' With straight edges on the unit corners the mapping is the identity, and point 0 returns
    ''' (0.5854, 0.1382, 0.1382).
    ''' </summary>
    Public Sub GetGaussPointCoordinates(ByRef i As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double)

        Dim r, s, t As Double
        ' Each point takes one larger coordinate and equal smaller ones. Point 3 has all three
        ' small, and 1 - r - s - t is then also 0.138, which puts it nearest Node1; points 0, 1
        ' and 2 lie nearest Node2, Node3 and Node4. Any other i leaves r, s and t at 0, the Node1
        ' corner.
        If (i = 0) Then
            r = 0.5854101966249685
            s = 0.1381966011250105
            t = 0.1381966011250105
        ElseIf (i = 1) Then
            r = 0.1381966011250105
            s = 0.5854101966249685
            t = 0.1381966011250105
        ElseIf (i = 2) Then
            r = 0.1381966011250105
            s = 0.1381966011250105
            t = 0.5854101966249685
        ElseIf (i = 3) Then
            r = 0.1381966011250105
            s = 0.1381966011250105
            t = 0.1381966011250105
        End If

        Dim xs As Double() = {Node1.x, Node2.x, Node3.x, Node4.x, Node5.x, Node6.x, Node7.x, Node8.x, Node9.x, Node10.x}
        Dim ys As Double() = {Node1.y, Node2.y, Node3.y, Node4.y, Node5.y, Node6.y, Node7.y, Node8.y, Node9.y, Node10.y}
        Dim zs As Double() = {Node1.z, Node2.z, Node3.z, Node4.z, Node5.z, Node6.z, Node7.z, Node8.z, Node9.z, Node10.z}
        Dim _x, _y, _z As Double
        ' ShapeFunction is numbered 1 to 10 while the arrays are zero-based, hence n - 1.
        For n = 1 To 10
            _x += ShapeFunction(n, r, s, t) * xs(n - 1)
            _y += ShapeFunction(n, r, s, t) * ys(n - 1)
            _z += ShapeFunction(n, r, s, t) * zs(n - 1)
        Next
        x = _x
        y = _y
        z = _z
    End Sub

    ''' <summary>
    ''' Quadratic ten-node shape function i (1 to 10) at natural coordinates (r, s, t); any other i
    ''' returns 0. Corners are 1 at their own node and 0 at the others: at r = 1, s = t = 0,
    ''' function 2 is 1 while functions 1 and 5 are 0.
    ''' </summary>
    Public Function ShapeFunction(ByRef i As Integer, ByRef r As Double, ByRef s As Double, ByRef t As Double) As Double

        If (i = 1) Then
            ' Written in r, s and t. With L = 1 - r - s - t this is L(2L - 1), which is 1 at r = s
            ' = t = 0.
            ShapeFunction = 1 - 3 * (r + s + t) + 2 * (r ^ 2 + s ^ 2 + t ^ 2 + 2 * r * s + 2 * r * t + 2 * s * t)
        ElseIf (i = 2) Then
            ShapeFunction = 2 * r ^ 2 - r
        ElseIf (i = 3) Then
            ShapeFunction = 2 * s ^ 2 - s
        ElseIf (i = 4) Then
            ShapeFunction = 2 * t ^ 2 - t
        ElseIf (i = 5) Then
            ' This is 4rL, the edge 1-2 function. Functions 6 to 10 follow the same pattern for
            ' edges 2-3 (4rs), 1-3 (4sL), 1-4 (4tL), 2-4 (4rt) and 3-4 (4st).
            ShapeFunction = (r - r ^ 2 - r * s - r * t) * 4
        ElseIf (i = 6) Then
            ShapeFunction = 4 * r * s
        ElseIf (i = 7) Then
            ShapeFunction = (s - s ^ 2 - r * s - t * s) * 4
        ElseIf (i = 8) Then
            ShapeFunction = (t - t ^ 2 - r * t - s * t) * 4
        ElseIf (i = 9) Then
            ShapeFunction = 4 * r * t

        ElseIf (i = 10) Then
            ShapeFunction = 4 * s * t

        Else
            ShapeFunction = 0
        End If
    End Function
    ''' <summary>
    ''' Derivatives of the ten shape functions with respect to r at Gauss point iGP; entry k belongs
    ''' to Node(k+1). Entries left unassigned (Node3, Node4 and Node10) stay 0 because their
    ''' functions do not depend on r.
    ''' </summary>
    Public Function getNr(ByRef iGP As Double) As DenseVector
        Dim r, s, t As Double
        If (iGP = 0) Then
            r = 0.5854101966249685
            s = 0.1381966011250105
            t = 0.1381966011250105
        ElseIf (iGP = 1) Then
            r = 0.1381966011250105
            s = 0.5854101966249685
            t = 0.1381966011250105
        ElseIf (iGP = 2) Then
            r = 0.1381966011250105
            s = 0.1381966011250105
            t = 0.5854101966249685
        ElseIf (iGP = 3) Then
            r = 0.1381966011250105
            s = 0.1381966011250105
            t = 0.1381966011250105
        End If
        Dim N(9) As Double
        ' Derivative of L(2L - 1), which is -3 + 4(r + s + t). At point 3, with r = s = t = 0.138,
        ' this is about -2.447.
        N(0) = -3 + 2 * (2 * r + 2 * s + 2 * t)
        N(1) = 4 * r - 1
        N(4) = 4 * (1 - 2 * r - s - t)
        N(5) = 4 * s
        N(6) = -4 * s
        N(7) = -4 * t
        N(8) = 4 * t

        Return New DenseVector(N)
    End Function
    ''' <summary>
    ''' Derivatives with respect to s at Gauss point iGP, indexed like getNr. Node2, Node4 and Node9
    ''' stay 0 because their functions do not depend on s.
    ''' </summary>
    Public Function getNs(ByRef iGP As Double) As DenseVector
        Dim r, s, t As Double
        If (iGP = 0) Then
            r = 0.5854101966249685
            s = 0.1381966011250105
            t = 0.1381966011250105
        ElseIf (iGP = 1) Then
            r = 0.1381966011250105
            s = 0.5854101966249685
            t = 0.1381966011250105
        ElseIf (iGP = 2) Then
            r = 0.1381966011250105
            s = 0.1381966011250105
            t = 0.5854101966249685
        ElseIf (iGP = 3) Then
            r = 0.1381966011250105
            s = 0.1381966011250105
            t = 0.1381966011250105
        End If
        Dim N(9) As Double
        N(0) = -3 + 2 * (2 * r + 2 * s + 2 * t)
        N(2) = 4 * s - 1
        N(4) = -4 * r
        N(5) = 4 * r
        N(6) = 4 * (1 - 2 * s - r - t)
        N(7) = -4 * t
        N(9) = 4 * t
        Return New DenseVector(N)
    End Function
    ''' <summary>
    ''' Derivatives with respect to t at Gauss point iGP, indexed like getNr. Node2, Node3 and Node6
    ''' stay 0 because their functions do not depend on t.
    ''' </summary>
    Public Function getNt(ByRef iGP As Double) As DenseVector
        Dim r, s, t As Double
        If (iGP = 0) Then
            r = 0.5854101966249685
            s = 0.1381966011250105
            t = 0.1381966011250105
        ElseIf (iGP = 1) Then
            r = 0.1381966011250105
            s = 0.5854101966249685
            t = 0.1381966011250105
        ElseIf (iGP = 2) Then
            r = 0.1381966011250105
            s = 0.1381966011250105
            t = 0.5854101966249685
        ElseIf (iGP = 3) Then
            r = 0.1381966011250105
            s = 0.1381966011250105
            t = 0.1381966011250105
        End If
        Dim N(9) As Double
        N(0) = -3 + 2 * (2 * r + 2 * s + 2 * t)
        N(3) = 4 * t - 1
        N(4) = -4 * r
        N(6) = -4 * s
        N(7) = 4 * (1 - 2 * t - r - s)
        N(8) = 4 * r
        N(9) = 4 * s

        Return New DenseVector(N)
    End Function
    ''' <summary>
    ''' Global derivative dN/dx of shape function i (zero-based, 0 to 9) at Gauss point iGP, by the
    ''' chain rule through the inverse Jacobian. Nothing is cached: each call rebuilds all three
    ''' derivative vectors and the Jacobian inverse.
    ''' </summary>
    Public Function getNx(ByRef i As Integer, ByRef iGP As Integer)
        Dim r, s, t As Double

        ' Here r, s and t hold derivative values of function i, not coordinates.
        r = getNr(iGP)(i)
        s = getNs(iGP)(i)
        t = getNt(iGP)(i)

        Dim inv As Double(,) = getJinv(iGP)
        ' Row 0 of the inverse Jacobian gives the x-derivative: dN/dx = inv(0,0)·dN/dr +
        ' inv(0,1)·dN/ds + inv(0,2)·dN/dt. getNy and getNz use rows 1 and 2 in the same way.
        Return r * inv(0, 0) + s * inv(0, 1) + t * inv(0, 2)
    End Function
    Public Function getNy(ByRef i As Integer, ByRef iGP As Integer)
        Dim r, s, t As Double

        r = getNr(iGP)(i)
        s = getNs(iGP)(i)
        t = getNt(iGP)(i)
        Dim inv As Double(,) = getJinv(iGP)
        Return r * inv(1, 0) + s * inv(1, 1) + t * inv(1, 2)
    End Function
    Public Function getNz(ByRef i As Integer, ByRef iGP As Integer)
        Dim r, s, t As Double

        r = getNr(iGP)(i)
        s = getNs(iGP)(i)
        t = getNt(iGP)(i)
        Dim inv As Double(,) = getJinv(iGP)
        Return r * inv(2, 0) + s * inv(2, 1) + t * inv(2, 2)
    End Function
    ''' <summary>
    ''' Jacobian of the quadratic map at Gauss point iGP, built from the ten node coordinates,
    ''' returned inverted. For straight edges on the unit corners, J and its inverse are both the
    ''' identity.
    ''' </summary>
    Public Function getJinv(ByRef iGP As Integer)
        Dim nry As DenseVector = getNr(iGP)
        Dim nsy As DenseVector = getNs(iGP)
        Dim nty As DenseVector = getNt(iGP)

        Dim x As Double() = {Node1.x, Node2.x, Node3.x, Node4.x, Node5.x, Node6.x, Node7.x, Node8.x, Node9.x, Node10.x}
        Dim vx As DenseVector = New DenseVector(x)
        Dim y As Double() = {Node1.y, Node2.y, Node3.y, Node4.y, Node5.y, Node6.y, Node7.y, Node8.y, Node9.y, Node10.y}
        Dim vy As DenseVector = New DenseVector(y)
        Dim z As Double() = {Node1.z, Node2.z, Node3.z, Node4.z, Node5.z, Node6.z, Node7.z, Node8.z, Node9.z, Node10.z}
        Dim vz As DenseVector = New DenseVector(z)

        ' J(i, j) is the derivative of global coordinate j (x, y, z) with respect to natural
        ' coordinate i (r, s, t). Because rows are natural directions, the inverse turns natural
        ' derivatives into global ones as getNx, getNy and getNz use it.
        Dim J(2, 2) As Double

        J(0, 0) = nry.DotProduct(vx)
        J(0, 1) = nry.DotProduct(vy)
        J(0, 2) = nry.DotProduct(vz)


        J(1, 0) = nsy.DotProduct(vx)
        J(1, 1) = nsy.DotProduct(vy)
        J(1, 2) = nsy.DotProduct(vz)


        J(2, 0) = nty.DotProduct(vx)
        J(2, 1) = nty.DotProduct(vy)
        J(2, 2) = nty.DotProduct(vz)

        Return inv3x3(J)

    End Function
    ''' <summary>
    ''' Cofactor expansion along row 0.
    ''' </summary>
    Public Function Determinant3x3(ByRef A As Double(,))

        Return A(0, 0) * (A(1, 1) * A(2, 2) - A(1, 2) * A(2, 1)) - A(0, 1) * (A(1, 0) * A(2, 2) - A(1, 2) * A(2, 0)) + A(0, 2) * (A(1, 0) * A(2, 1) - A(1, 1) * A(2, 0))
    End Function
    ''' <summary>
    ''' Inverse as adjugate over determinant. A singular matrix has det = 0, and every entry becomes
    ''' infinite or NaN in Double arithmetic.
    ''' </summary>
    Public Function inv3x3(ByRef A As Double(,)) As Double(,)

        Dim inv(2, 2) As Double

        Dim det As Double = Determinant3x3(A)

        inv(0, 0) = (A(1, 1) * A(2, 2) - A(1, 2) * A(2, 1)) / det
        inv(0, 1) = -(A(0, 1) * A(2, 2) - A(0, 2) * A(2, 1)) / det
        inv(0, 2) = (A(0, 1) * A(1, 2) - A(1, 1) * A(0, 2)) / det

        inv(1, 0) = -(A(1, 0) * A(2, 2) - A(2, 0) * A(1, 2)) / det
        inv(1, 1) = (A(0, 0) * A(2, 2) - A(0, 2) * A(2, 0)) / det
        inv(1, 2) = -(A(0, 0) * A(1, 2) - A(0, 2) * A(1, 0)) / det

        inv(2, 0) = (A(1, 0) * A(2, 1) - A(2, 0) * A(1, 1)) / det
        inv(2, 1) = -(A(0, 0) * A(2, 1) - A(2, 0) * A(0, 1)) / det
        inv(2, 2) = (A(0, 0) * A(1, 1) - A(1, 0) * A(0, 1)) / det

        Return inv
    End Function
    ''' <summary>
    ''' Adds this element's Gauss-point results into nodal arrays of _bridge, which are indexed by
    ''' node id - 1, so ids are one-based and the arrays must hold every id. Sums accumulate across
    ''' elements, so the arrays and counter must be zeroed before the first element, and adding an
    ''' element twice counts it twice.
    ''' </summary>
    Friend Sub UpdateStresses(ByRef _bridge As soilMediumResults3D, ByRef _gbrgNodeCounter As Integer(), ByRef _UpdateSection As Boolean)

        ' Each corner takes the value of its nearest Gauss point: point 0 goes to Node2, 1 to
        ' Node3, 2 to Node4 and 3 to Node1.
        _bridge.sxx(Node2.id - 1) += StressXX(0)
        _bridge.sxx(Node3.id - 1) += StressXX(1)
        _bridge.sxx(Node4.id - 1) += StressXX(2)
        _bridge.sxx(Node1.id - 1) += StressXX(3)

        ' Each mid-side node takes the mean of its two edge corners' values. Node5 on edge 1-2
        ' gets (point 3 + point 0) / 2; with 10 and 20 it gets 15.
        _bridge.sxx(Node5.id - 1) += (StressXX(3) + StressXX(0)) / 2
        _bridge.sxx(Node6.id - 1) += (StressXX(1) + StressXX(0)) / 2
        _bridge.sxx(Node7.id - 1) += (StressXX(3) + StressXX(1)) / 2
        _bridge.sxx(Node8.id - 1) += (StressXX(3) + StressXX(2)) / 2
        _bridge.sxx(Node9.id - 1) += (StressXX(0) + StressXX(2)) / 2
        _bridge.sxx(Node10.id - 1) += (StressXX(1) + StressXX(2)) / 2

        _bridge.syy(Node2.id - 1) += StressYY(0)
        _bridge.syy(Node3.id - 1) += StressYY(1)
        _bridge.syy(Node4.id - 1) += StressYY(2)
        _bridge.syy(Node1.id - 1) += StressYY(3)

        _bridge.syy(Node5.id - 1) += (StressYY(3) + StressYY(0)) / 2
        _bridge.syy(Node6.id - 1) += (StressYY(1) + StressYY(0)) / 2
        _bridge.syy(Node7.id - 1) += (StressYY(3) + StressYY(1)) / 2
        _bridge.syy(Node8.id - 1) += (StressYY(3) + StressYY(2)) / 2
        _bridge.syy(Node9.id - 1) += (StressYY(0) + StressYY(2)) / 2
        _bridge.syy(Node10.id - 1) += (StressYY(1) + StressYY(2)) / 2

        _bridge.szz(Node2.id - 1) += StressZZ(0)
        _bridge.szz(Node3.id - 1) += StressZZ(1)
        _bridge.szz(Node4.id - 1) += StressZZ(2)
        _bridge.szz(Node1.id - 1) += StressZZ(3)

        _bridge.szz(Node5.id - 1) += (StressZZ(3) + StressZZ(0)) / 2
        _bridge.szz(Node6.id - 1) += (StressZZ(1) + StressZZ(0)) / 2
        _bridge.szz(Node7.id - 1) += (StressZZ(3) + StressZZ(1)) / 2
        _bridge.szz(Node8.id - 1) += (StressZZ(3) + StressZZ(2)) / 2
        _bridge.szz(Node9.id - 1) += (StressZZ(0) + StressZZ(2)) / 2
        _bridge.szz(Node10.id - 1) += (StressZZ(1) + StressZZ(2)) / 2

        _bridge.txy(Node2.id - 1) += StressXY(0)
        _bridge.txy(Node3.id - 1) += StressXY(1)
        _bridge.txy(Node4.id - 1) += StressXY(2)
        _bridge.txy(Node1.id - 1) += StressXY(3)

        _bridge.txy(Node5.id - 1) += (StressXY(3) + StressXY(0)) / 2
        _bridge.txy(Node6.id - 1) += (StressXY(1) + StressXY(0)) / 2
        _bridge.txy(Node7.id - 1) += (StressXY(3) + StressXY(1)) / 2
        _bridge.txy(Node8.id - 1) += (StressXY(3) + StressXY(2)) / 2
        _bridge.txy(Node9.id - 1) += (StressXY(0) + StressXY(2)) / 2
        _bridge.txy(Node10.id - 1) += (StressXY(1) + StressXY(2)) / 2

        _bridge.txz(Node2.id - 1) += StressZX(0)
        _bridge.txz(Node3.id - 1) += StressZX(1)
        _bridge.txz(Node4.id - 1) += StressZX(2)
        _bridge.txz(Node1.id - 1) += StressZX(3)

        _bridge.txz(Node5.id - 1) += (StressZX(3) + StressZX(0)) / 2
        _bridge.txz(Node6.id - 1) += (StressZX(1) + StressZX(0)) / 2
        _bridge.txz(Node7.id - 1) += (StressZX(3) + StressZX(1)) / 2
        _bridge.txz(Node8.id - 1) += (StressZX(3) + StressZX(2)) / 2
        _bridge.txz(Node9.id - 1) += (StressZX(0) + StressZX(2)) / 2
        _bridge.txz(Node10.id - 1) += (StressZX(1) + StressZX(2)) / 2

        _bridge.tyz(Node2.id - 1) += StressYZ(0)
        _bridge.tyz(Node3.id - 1) += StressYZ(1)
        _bridge.tyz(Node4.id - 1) += StressYZ(2)
        _bridge.tyz(Node1.id - 1) += StressYZ(3)

        _bridge.tyz(Node5.id - 1) += (StressYZ(3) + StressYZ(0)) / 2
        _bridge.tyz(Node6.id - 1) += (StressYZ(1) + StressYZ(0)) / 2
        _bridge.tyz(Node7.id - 1) += (StressYZ(3) + StressYZ(1)) / 2
        _bridge.tyz(Node8.id - 1) += (StressYZ(3) + StressYZ(2)) / 2
        _bridge.tyz(Node9.id - 1) += (StressYZ(0) + StressYZ(2)) / 2
        _bridge.tyz(Node10.id - 1) += (StressYZ(1) + StressYZ(2)) / 2

        'pore water pressurs
        _bridge.Pexcess(Node2.id - 1) += Pexc(0)
        _bridge.Pexcess(Node3.id - 1) += Pexc(1)
        _bridge.Pexcess(Node4.id - 1) += Pexc(2)
        _bridge.Pexcess(Node1.id - 1) += Pexc(3)

        _bridge.Pexcess(Node5.id - 1) += (Pexc(3) + Pexc(0)) / 2
        _bridge.Pexcess(Node6.id - 1) += (Pexc(1) + Pexc(0)) / 2
        _bridge.Pexcess(Node7.id - 1) += (Pexc(3) + Pexc(1)) / 2
        _bridge.Pexcess(Node8.id - 1) += (Pexc(3) + Pexc(2)) / 2
        _bridge.Pexcess(Node9.id - 1) += (Pexc(0) + Pexc(2)) / 2
        _bridge.Pexcess(Node10.id - 1) += (Pexc(1) + Pexc(2)) / 2

        'ste  water head
        If _UpdateSection = True Then

            ' Head and Psteady are added only when _UpdateSection is True, while the counter below
            ' is raised in both cases.
            _bridge.Head(Node2.id - 1) += Head(0)
            _bridge.Head(Node3.id - 1) += Head(1)
            _bridge.Head(Node4.id - 1) += Head(2)
            _bridge.Head(Node1.id - 1) += Head(3)

            _bridge.Head(Node5.id - 1) += (Head(3) + Head(0)) / 2
            _bridge.Head(Node6.id - 1) += (Head(1) + Head(0)) / 2
            _bridge.Head(Node7.id - 1) += (Head(3) + Head(1)) / 2
            _bridge.Head(Node8.id - 1) += (Head(3) + Head(2)) / 2
            _bridge.Head(Node9.id - 1) += (Head(0) + Head(2)) / 2
            _bridge.Head(Node10.id - 1) += (Head(1) + Head(2)) / 2

            'ste  pore water pressure
            _bridge.Psteadystate(Node2.id - 1) += Psteady(0)
            _bridge.Psteadystate(Node3.id - 1) += Psteady(1)
            _bridge.Psteadystate(Node4.id - 1) += Psteady(2)
            _bridge.Psteadystate(Node1.id - 1) += Psteady(3)

            _bridge.Psteadystate(Node5.id - 1) += (Psteady(3) + Psteady(0)) / 2
            _bridge.Psteadystate(Node6.id - 1) += (Psteady(1) + Psteady(0)) / 2
            _bridge.Psteadystate(Node7.id - 1) += (Psteady(3) + Psteady(1)) / 2
            _bridge.Psteadystate(Node8.id - 1) += (Psteady(3) + Psteady(2)) / 2
            _bridge.Psteadystate(Node9.id - 1) += (Psteady(0) + Psteady(2)) / 2
            _bridge.Psteadystate(Node10.id - 1) += (Psteady(1) + Psteady(2)) / 2
        End If


        'darcy flow
        _bridge.qx(Node2.id - 1) += FlowX(0)
        _bridge.qx(Node3.id - 1) += FlowX(1)
        _bridge.qx(Node4.id - 1) += FlowX(2)
        _bridge.qx(Node1.id - 1) += FlowX(3)

        _bridge.qx(Node5.id - 1) += (FlowX(3) + FlowX(0)) / 2
        _bridge.qx(Node6.id - 1) += (FlowX(1) + FlowX(0)) / 2
        _bridge.qx(Node7.id - 1) += (FlowX(3) + FlowX(1)) / 2
        _bridge.qx(Node8.id - 1) += (FlowX(3) + FlowX(2)) / 2
        _bridge.qx(Node9.id - 1) += (FlowX(0) + FlowX(2)) / 2
        _bridge.qx(Node10.id - 1) += (FlowX(1) + FlowX(2)) / 2

        _bridge.qy(Node2.id - 1) += FlowY(0)
        _bridge.qy(Node3.id - 1) += FlowY(1)
        _bridge.qy(Node4.id - 1) += FlowY(2)
        _bridge.qy(Node1.id - 1) += FlowY(3)

        _bridge.qy(Node5.id - 1) += (FlowY(3) + FlowY(0)) / 2
        _bridge.qy(Node6.id - 1) += (FlowY(1) + FlowY(0)) / 2
        _bridge.qy(Node7.id - 1) += (FlowY(3) + FlowY(1)) / 2
        _bridge.qy(Node8.id - 1) += (FlowY(3) + FlowY(2)) / 2
        _bridge.qy(Node9.id - 1) += (FlowY(0) + FlowY(2)) / 2
        _bridge.qy(Node10.id - 1) += (FlowY(1) + FlowY(2)) / 2

        _bridge.qabs(Node2.id - 1) += Qabs(0)
        _bridge.qabs(Node3.id - 1) += Qabs(1)
        _bridge.qabs(Node4.id - 1) += Qabs(2)
        _bridge.qabs(Node1.id - 1) += Qabs(3)

        _bridge.qabs(Node5.id - 1) += (Qabs(3) + Qabs(0)) / 2
        _bridge.qabs(Node6.id - 1) += (Qabs(1) + Qabs(0)) / 2
        _bridge.qabs(Node7.id - 1) += (Qabs(3) + Qabs(1)) / 2
        _bridge.qabs(Node8.id - 1) += (Qabs(3) + Qabs(2)) / 2
        _bridge.qabs(Node9.id - 1) += (Qabs(0) + Qabs(2)) / 2
        _bridge.qabs(Node10.id - 1) += (Qabs(1) + Qabs(2)) / 2

        'failure ratio
        _bridge.failureRatio(Node2.id - 1) += FailureRatio(0)
        _bridge.failureRatio(Node3.id - 1) += FailureRatio(1)
        _bridge.failureRatio(Node4.id - 1) += FailureRatio(2)
        _bridge.failureRatio(Node1.id - 1) += FailureRatio(3)

        _bridge.failureRatio(Node5.id - 1) += (FailureRatio(3) + FailureRatio(0)) / 2
        _bridge.failureRatio(Node6.id - 1) += (FailureRatio(1) + FailureRatio(0)) / 2
        _bridge.failureRatio(Node7.id - 1) += (FailureRatio(3) + FailureRatio(1)) / 2
        _bridge.failureRatio(Node8.id - 1) += (FailureRatio(3) + FailureRatio(2)) / 2
        _bridge.failureRatio(Node9.id - 1) += (FailureRatio(0) + FailureRatio(2)) / 2
        _bridge.failureRatio(Node10.id - 1) += (FailureRatio(1) + FailureRatio(2)) / 2

        'lodeAngle
        _bridge.lodeAngle(Node2.id - 1) += lodeAngle(0)
        _bridge.lodeAngle(Node3.id - 1) += lodeAngle(1)
        _bridge.lodeAngle(Node4.id - 1) += lodeAngle(2)
        _bridge.lodeAngle(Node1.id - 1) += lodeAngle(3)

        _bridge.lodeAngle(Node5.id - 1) += (lodeAngle(3) + lodeAngle(0)) / 2
        _bridge.lodeAngle(Node6.id - 1) += (lodeAngle(1) + lodeAngle(0)) / 2
        _bridge.lodeAngle(Node7.id - 1) += (lodeAngle(3) + lodeAngle(1)) / 2
        _bridge.lodeAngle(Node8.id - 1) += (lodeAngle(3) + lodeAngle(2)) / 2
        _bridge.lodeAngle(Node9.id - 1) += (lodeAngle(0) + lodeAngle(2)) / 2
        _bridge.lodeAngle(Node10.id - 1) += (lodeAngle(1) + lodeAngle(2)) / 2

        ' Each of the ten nodes gets one count per element that added to it.
        _gbrgNodeCounter(Node1.id - 1) += 1
        _gbrgNodeCounter(Node2.id - 1) += 1
        _gbrgNodeCounter(Node3.id - 1) += 1
        _gbrgNodeCounter(Node4.id - 1) += 1
        _gbrgNodeCounter(Node5.id - 1) += 1
        _gbrgNodeCounter(Node6.id - 1) += 1
        _gbrgNodeCounter(Node7.id - 1) += 1
        _gbrgNodeCounter(Node8.id - 1) += 1
        _gbrgNodeCounter(Node9.id - 1) += 1
        _gbrgNodeCounter(Node10.id - 1) += 1

    End Sub
    ''' <summary>
    ''' Builds a flat-shaded mesh of the four faces, 12 vertices (3 per face, none shared) so each
    ''' face keeps its own normal, plus a wireframe of the triangle edges. With ShowDeform, each
    ''' corner is moved by deformscale times its displacement; mid-side nodes are not drawn.
    ''' </summary>
    Public Function renderObject(ByRef color As Color, ByRef ShowDeform As Boolean, Optional ByRef deformscale As Double = 1.0)
        Dim g As New GraphicsObjectInt
        Dim ux As Double = 0
        ' ux is a 0/1 switch, not a displacement. Example: x = 2, Node ux = 0.01 and deformscale =
        ' 100 draw at 3 when ShowDeform is on and at 2 when it is off.
        If ShowDeform Then ux = 1
        g.PlotGraphicsType = 0
        g.renderingStyle = 1
        Dim ntri As Integer = 4
        ' Three coordinates for each of three vertices per triangle: 9 × 4 = 36 values, and 3 × 4
        ' = 12 indices.
        ReDim g.vertices((9 * ntri) - 1)
        ReDim g.normals((9 * ntri) - 1)
        ReDim g.colors((9 * ntri) - 1)
        ReDim g.indices(((3 * ntri)) - 1)
        Dim k As Integer = 0
        For it = 0 To 3
            Dim N1, N2, N3 As FEnode3D
            ' Windings (1,2,3), (1,4,2), (1,3,4) and (4,3,2) are chosen so the negated cross
            ' product in TriangleNormal points out of the element when its node order gives a
            ' positive volume.
            If it = 0 Then
                N1 = New FEnode3D(0, Node1.x + ux * deformscale * Node1.ux, Node1.y + ux * deformscale * Node1.uy, Node1.z + ux * deformscale * Node1.uz, 0)
                N2 = New FEnode3D(0, Node2.x + ux * deformscale * Node2.ux, Node2.y + ux * deformscale * Node2.uy, Node2.z + ux * deformscale * Node2.uz, 0)
                N3 = New FEnode3D(0, Node3.x + ux * deformscale * Node3.ux, Node3.y + ux * deformscale * Node3.uy, Node3.z + ux * deformscale * Node3.uz, 0)
            ElseIf it = 1 Then
                N1 = New FEnode3D(0, Node1.x + ux * deformscale * Node1.ux, Node1.y + ux * deformscale * Node1.uy, Node1.z + ux * deformscale * Node1.uz, 0)
                N2 = New FEnode3D(0, Node4.x + ux * deformscale * Node4.ux, Node4.y + ux * deformscale * Node4.uy, Node4.z + ux * deformscale * Node4.uz, 0)
                N3 = New FEnode3D(0, Node2.x + ux * deformscale * Node2.ux, Node2.y + ux * deformscale * Node2.uy, Node2.z + ux * deformscale * Node2.uz, 0)
            ElseIf it = 2 Then
                N1 = New FEnode3D(0, Node1.x + ux * deformscale * Node1.ux, Node1.y + ux * deformscale * Node1.uy, Node1.z + ux * deformscale * Node1.uz, 0)
                N2 = New FEnode3D(0, Node3.x + ux * deformscale * Node3.ux, Node3.y + ux * deformscale * Node3.uy, Node3.z + ux * deformscale * Node3.uz, 0)
                N3 = New FEnode3D(0, Node4.x + ux * deformscale * Node4.ux, Node4.y + ux * deformscale * Node4.uy, Node4.z + ux * deformscale * Node4.uz, 0)



            ElseIf it = 3 Then
                N1 = New FEnode3D(0, Node4.x + ux * deformscale * Node4.ux, Node4.y + ux * deformscale * Node4.uy, Node4.z + ux * deformscale * Node4.uz, 0)
                N2 = New FEnode3D(0, Node3.x + ux * deformscale * Node3.ux, Node3.y + ux * deformscale * Node3.uy, Node3.z + ux * deformscale * Node3.uz, 0)
                N3 = New FEnode3D(0, Node2.x + ux * deformscale * Node2.ux, Node2.y + ux * deformscale * Node2.uy, Node2.z + ux * deformscale * Node2.uz, 0)

            End If

            ' Triangle k occupies vertices 3k to 3k + 2, which start at array offset 9k.
            g.vertices(9 * k) = N1.x
            g.vertices(9 * k + 1) = N1.y
            g.vertices(9 * k + 2) = N1.z

            g.vertices(9 * k + 3) = N2.x
            g.vertices(9 * k + 4) = N2.y
            g.vertices(9 * k + 5) = N2.z

            g.vertices(9 * k + 6) = N3.x
            g.vertices(9 * k + 7) = N3.y
            g.vertices(9 * k + 8) = N3.z

            ' The normal is written into vertex 3k's slot and copied to the other two vertices, so
            ' the face shades flat.
            Me.TriangleNormal(N1, N2, N3, g.normals(9 * k), g.normals(9 * k + 1), g.normals(9 * k + 2))


            g.normals(9 * k + 3) = g.normals(9 * k)
            g.normals(9 * k + 4) = g.normals(9 * k + 1)
            g.normals(9 * k + 5) = g.normals(9 * k + 2)

            g.normals(9 * k + 6) = g.normals(9 * k)
            g.normals(9 * k + 7) = g.normals(9 * k + 1)
            g.normals(9 * k + 8) = g.normals(9 * k + 2)

            ' Color bytes 0 to 255 become 0 to 1 values; R = 255 gives 1.0.
            g.colors(9 * k) = color.R / 255
            g.colors(9 * k + 1) = color.G / 255
            g.colors(9 * k + 2) = color.B / 255

            g.colors(9 * k + 3) = color.R / 255
            g.colors(9 * k + 4) = color.G / 255
            g.colors(9 * k + 5) = color.B / 255

            g.colors(9 * k + 6) = color.R / 255
            g.colors(9 * k + 7) = color.G / 255
            g.colors(9 * k + 8) = color.B / 255

            ' Indices are just 0 to 11 in order, because no vertex is shared.
            g.indices(3 * k) = 3 * k
            g.indices(3 * k + 1) = 3 * k + 1
            g.indices(3 * k + 2) = 3 * k + 2


            k += 1
        Next
        ' Wirevertices refers to the same vertex array as vertices.
        g.Wirevertices = g.vertices
        ReDim g.Wirecolors((9 * ntri) - 1)
        ReDim g.Wireindices(((6 * ntri)) - 1)
        For i = 0 To 3
            ' Three line segments per triangle as index pairs: (3i, 3i+1), (3i+1, 3i+2) and (3i+2,
            ' 3i), so 6 indices each and 24 in all.
            g.Wireindices(6 * i) = 3 * i
            g.Wireindices(6 * i + 1) = 3 * i + 1
            g.Wireindices(6 * i + 2) = 3 * i + 1

            g.Wireindices(6 * i + 3) = 3 * i + 2
            g.Wireindices(6 * i + 4) = 3 * i + 2
            g.Wireindices(6 * i + 5) = 3 * i
        Next

        Return g
    End Function
    ''' <summary>
    ''' Same mesh and wireframe as renderObject, but built from the xv, yv and zv coordinates of the
    ''' corners, with the same optional displacement. Here deformscale must be passed.
    ''' </summary>
    Public Function renderObjectVirt(ByRef color As Color, ByRef ShowDeform As Boolean, ByRef deformscale As Double)
        Dim g As New GraphicsObjectInt
        Dim ux As Double = 0
        If ShowDeform Then ux = 1
        g.PlotGraphicsType = 0
        g.renderingStyle = 1
        Dim ntri As Integer = 4
        ReDim g.vertices((9 * ntri) - 1)
        ReDim g.normals((9 * ntri) - 1)
        ReDim g.colors((9 * ntri) - 1)
        ReDim g.indices(((3 * ntri)) - 1)
        Dim k As Integer = 0
        For it = 0 To 3
            Dim N1, N2, N3 As FEnode3D
            If it = 0 Then
                N1 = New FEnode3D(0, Node1.xv + ux * deformscale * Node1.ux, Node1.yv + ux * deformscale * Node1.uy, Node1.zv + ux * deformscale * Node1.uz, 0)
                N2 = New FEnode3D(0, Node2.xv + ux * deformscale * Node2.ux, Node2.yv + ux * deformscale * Node2.uy, Node2.zv + ux * deformscale * Node2.uz, 0)
                N3 = New FEnode3D(0, Node3.xv + ux * deformscale * Node3.ux, Node3.yv + ux * deformscale * Node3.uy, Node3.zv + ux * deformscale * Node3.uz, 0)
            ElseIf it = 1 Then
                N1 = New FEnode3D(0, Node1.xv + ux * deformscale * Node1.ux, Node1.yv + ux * deformscale * Node1.uy, Node1.zv + ux * deformscale * Node1.uz, 0)
                N2 = New FEnode3D(0, Node4.xv + ux * deformscale * Node4.ux, Node4.yv + ux * deformscale * Node4.uy, Node4.zv + ux * deformscale * Node4.uz, 0)
                N3 = New FEnode3D(0, Node2.xv + ux * deformscale * Node2.ux, Node2.yv + ux * deformscale * Node2.uy, Node2.zv + ux * deformscale * Node2.uz, 0)
            ElseIf it = 2 Then
                N1 = New FEnode3D(0, Node1.xv + ux * deformscale * Node1.ux, Node1.yv + ux * deformscale * Node1.uy, Node1.zv + ux * deformscale * Node1.uz, 0)
                N2 = New FEnode3D(0, Node3.xv + ux * deformscale * Node3.ux, Node3.yv + ux * deformscale * Node3.uy, Node3.zv + ux * deformscale * Node3.uz, 0)
                N3 = New FEnode3D(0, Node4.xv + ux * deformscale * Node4.ux, Node4.yv + ux * deformscale * Node4.uy, Node4.zv + ux * deformscale * Node4.uz, 0)
            ElseIf it = 3 Then
                N1 = New FEnode3D(0, Node4.xv + ux * deformscale * Node4.ux, Node4.yv + ux * deformscale * Node4.uy, Node4.zv + ux * deformscale * Node4.uz, 0)
                N2 = New FEnode3D(0, Node3.xv + ux * deformscale * Node3.ux, Node3.yv + ux * deformscale * Node3.uy, Node3.zv + ux * deformscale * Node3.uz, 0)
                N3 = New FEnode3D(0, Node2.xv + ux * deformscale * Node2.ux, Node2.yv + ux * deformscale * Node2.uy, Node2.zv + ux * deformscale * Node2.uz, 0)
            End If

            g.vertices(9 * k) = N1.x
            g.vertices(9 * k + 1) = N1.y
            g.vertices(9 * k + 2) = N1.z

            g.vertices(9 * k + 3) = N2.x
            g.vertices(9 * k + 4) = N2.y
            g.vertices(9 * k + 5) = N2.z

            g.vertices(9 * k + 6) = N3.x
            g.vertices(9 * k + 7) = N3.y
            g.vertices(9 * k + 8) = N3.z

            Me.TriangleNormal(N1, N2, N3, g.normals(9 * k), g.normals(9 * k + 1), g.normals(9 * k + 2))


            g.normals(9 * k + 3) = g.normals(9 * k)
            g.normals(9 * k + 4) = g.normals(9 * k + 1)
            g.normals(9 * k + 5) = g.normals(9 * k + 2)

            g.normals(9 * k + 6) = g.normals(9 * k)
            g.normals(9 * k + 7) = g.normals(9 * k + 1)
            g.normals(9 * k + 8) = g.normals(9 * k + 2)

            g.colors(9 * k) = color.R / 255
            g.colors(9 * k + 1) = color.G / 255
            g.colors(9 * k + 2) = color.B / 255

            g.colors(9 * k + 3) = color.R / 255
            g.colors(9 * k + 4) = color.G / 255
            g.colors(9 * k + 5) = color.B / 255

            g.colors(9 * k + 6) = color.R / 255
            g.colors(9 * k + 7) = color.G / 255
            g.colors(9 * k + 8) = color.B / 255

            g.indices(3 * k) = 3 * k
            g.indices(3 * k + 1) = 3 * k + 1
            g.indices(3 * k + 2) = 3 * k + 2


            k += 1
        Next
        g.Wirevertices = g.vertices
        ReDim g.Wirecolors((9 * ntri) - 1)
        ReDim g.Wireindices(((6 * ntri)) - 1)
        For i = 0 To 3
            g.Wireindices(6 * i) = 3 * i
            g.Wireindices(6 * i + 1) = 3 * i + 1
            g.Wireindices(6 * i + 2) = 3 * i + 1

            g.Wireindices(6 * i + 3) = 3 * i + 2
            g.Wireindices(6 * i + 4) = 3 * i + 2
            g.Wireindices(6 * i + 5) = 3 * i
        Next
        Return g
    End Function


    Public Sub updateState()
        StatesgraphicsObject.Clear()

        For i = 0 To 3
            Dim state_i As Double = state(i)
            Dim maxmumstate As Double = 0
        Next
    End Sub

    Public Sub renderState()


        For j = 0 To StatesgraphicsObject.Count - 1
        Next
    End Sub
    ''' <summary>
    ''' Unit normal of p1, p2, p3 as the negated, normalised (p2 - p1) × (p3 - p1). For (0,0,0),
    ''' (1,0,0), (0,1,0) it gives (0,0,-1). Coincident or collinear points make the length 0 and the
    ''' normal NaN.
    ''' </summary>
    Public Sub TriangleNormal(ByRef p1 As FEnode3D, ByRef p2 As FEnode3D, ByRef p3 As FEnode3D, ByRef nx As Double, ByRef ny As Double, ByRef nz As Double)

        nx = ((p2.y - p1.y) * (p3.z - p1.z) - (p3.y - p1.y) * (p2.z - p1.z))
        ny = ((p2.z - p1.z) * (p3.x - p1.x) - (p3.z - p1.z) * (p2.x - p1.x))
        nz = ((p2.x - p1.x) * (p3.y - p1.y) - (p3.x - p1.x) * (p2.y - p1.y))
        Dim l As Double = Math.Sqrt(nx ^ 2 + ny ^ 2 + nz ^ 2)
        nx = -nx / l
        ny = -ny / l
        nz = -nz / l
    End Sub
    ''' <summary>
    ''' Unit normal of face j, using the same windings as renderObject and the same corners as
    ''' area(j). For the unit corners, face 0 gives (0,0,-1) and face 1 gives (0,-1,0), both
    ''' pointing out of the element.
    ''' </summary>
    Public Function TriangleNormalFace(ByRef j As Integer)
        'returns the face normal
        Dim st, sq, sr As FEnode3D
        ' Any j outside 0 to 3 leaves st, sq and sr as Nothing, and the next line throws a
        ' NullReferenceException.
        If j = 0 Then
            st = Node1
            sq = Node2
            sr = Node3

        ElseIf j = 1 Then
            st = Node1
            sq = Node4
            sr = Node2

        ElseIf j = 2 Then
            st = Node1
            sq = Node3
            sr = Node4

        ElseIf j = 3 Then
            st = Node2
            sq = Node4
            sr = Node3

        End If
        Dim nx As Double = ((sq.y - st.y) * (sr.z - st.z) - (sr.y - st.y) * (sq.z - st.z))
        Dim ny As Double = ((sq.z - st.z) * (sr.x - st.x) - (sr.z - st.z) * (sq.x - st.x))
        Dim nz As Double = ((sq.x - st.x) * (sr.y - st.y) - (sr.x - st.x) * (sq.y - st.y))
        Dim l As Double = Math.Sqrt(nx ^ 2 + ny ^ 2 + nz ^ 2)
        nx = -nx / l
        ny = -ny / l
        nz = -nz / l
        Return {nx, ny, nz}
    End Function

    ''' <summary>
    ''' Corner nodes of face j in the winding used by TriangleNormalFace; any j outside 0 to 3
    ''' returns an empty list.
    ''' </summary>
    Function NodesOfFace(ByRef j As Double)
        Dim nodes As New List(Of FEnode3D)
        If j = 0 Then
            nodes.Add(Node1)
            nodes.Add(Node2)
            nodes.Add(Node3)

        ElseIf j = 1 Then
            nodes.Add(Node1)
            nodes.Add(Node4)
            nodes.Add(Node2)

        ElseIf j = 2 Then
            nodes.Add(Node1)
            nodes.Add(Node3)
            nodes.Add(Node4)

        ElseIf j = 3 Then
            nodes.Add(Node2)
            nodes.Add(Node4)
            nodes.Add(Node3)

        End If
        Return nodes
    End Function
End Class
