' Implements a two-node 3D displacement-based beam-column element whose section response comes
' from fiber sections sampled at five points along its length. The constructor builds a 12x12
' rotation T from the node coordinates and a roll angle, clones the section for each integration
' point, then sets up a lumped mass and Rayleigh damping. Each state determination follows the
' same chain. Global displacements go through T to local axes and are reduced to six basic
' deformations. These become generalized strains at each point and are sent to that point's
' section. The results are integrated into basic forces and stiffness, expanded to local axes and
' rotated back with T transposed.
Imports MathNet.Numerics.LinearAlgebra.Double

Public Class DispBeam3D
    Inherits Element
    ''' <summary>
    ''' Block-diagonal: the constructor writes the same 3x3 direction-cosine block four times, once
    ''' for each translation or rotation triple of the two nodes (DOFs 0-2, 3-5, 6-8, 9-11).
    ''' </summary>
    Dim T As New DenseMatrix(12, 12) 'transformation matrix
    Dim Section As FiberSection
    'Integration points
    Dim ksi_beam() As Double
    Dim wi_beam() As Double
    ''' <summary>
    ''' One section per integration point, each carrying its own fiber history.
    ''' </summary>
    Dim BeamIntegrationPoints() As FiberSection
    Public Tfix As Double = 1.001
    ''' <summary>
    ''' Chord length from node i to node j; every strain, force and stiffness conversion below
    ''' divides or scales by it.
    ''' </summary>
    Public L As Double
    Dim rho As Double
    ''' <summary>
    ''' Lumped 12x12 mass: only translational diagonal entries are set.
    ''' </summary>
    Dim M(11, 11) As Double
    ''' <summary>
    ''' Rayleigh damping, accumulated in the constructor from M and the elastic stiffness.
    ''' </summary>
    Dim C(11, 11) As Double
    Dim rayleigh_Mass As Double = 0.0
    Dim rayleigh_Stiff As Double = 0.0


    ''' <summary>
    ''' Node order fixes the DOF layout: indices 0-5 belong to nodei and 6-11 to nodej, each as
    ''' translations x, y, z then rotations x, y, z. thetarot is the roll of the section about the
    ''' member axis, in radians since it goes to Math.Cos and Math.Sin.
    ''' </summary>
    Public Sub New(ByRef nodei As node2d, ByRef nodej As node2d, ByRef fiberSec As FiberSection, ByVal thetarot As Double, ByVal rho As Double, ByRef Nintg As Integer, ByRef IntType As Integer)
        'Variables assignment
        hasDistributedLoad = False
        ReDim nodesId(1)
        NumDofs = 6
        NumNodes = 2
        ' Must run before SetBeamIntegration, which clones Section again for each point.
        Section = fiberSec.cloneMe
        Me.rho = rho
        nodesId(0) = nodei.nodeId
        nodesId(1) = nodej.nodeId
        'Compute length
        L = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2 + (nodei.z - nodej.z) ^ 2)
        elementType = 2
        SetBeamIntegration() 'sets integration order, weights and abscissae
        'Comput cos, sin rotation
        Dim theta As Double = thetarot
        ' cx, s and sinth are the direction cosines of the member axis along global x, y and z;
        ' together they form the first row of each block.
        Dim cx As Double = (nodej.x - nodei.x) / L
        Dim s As Double = (nodej.y - nodei.y) / L
        Dim sinth As Double = (nodej.z - nodei.z) / L
        ' U3 is the length of the axis projected onto the x-z plane. It is zero only for an axis
        ' parallel to global y, where the general formulas would divide by zero, hence the two
        ' special branches.
        Dim U3 As Double = Math.Sqrt(cx ^ 2 + sinth ^ 2)
        If U3 <> 0 Then

            ' Example: a member along +x with theta = 0 gives cx = 1, s = sinth = 0 and U3 = 1, so
            ' each block becomes the identity.
            For i As Integer = 0 To 3
                T(0 + i * 3, 0 + i * 3) = cx
                T(0 + i * 3, 1 + i * 3) = s
                T(0 + i * 3, 2 + i * 3) = sinth
                T(1 + i * 3, 0 + i * 3) = (-cx * s * Math.Cos(theta) - sinth * Math.Sin(theta)) / U3
                T(1 + i * 3, 1 + i * 3) = U3 * Math.Cos(theta)
                T(1 + i * 3, 2 + i * 3) = (-s * sinth * Math.Cos(theta) + cx * Math.Sin(theta)) / U3
                T(2 + i * 3, 0 + i * 3) = (cx * s * Math.Sin(theta) - sinth * Math.Cos(theta)) / U3
                T(2 + i * 3, 1 + i * 3) = -U3 * Math.Sin(theta)
                T(2 + i * 3, 2 + i * 3) = (s * sinth * Math.Sin(theta) + cx * Math.Cos(theta)) / U3
            Next
        ElseIf s > 0 Then

            ' Axis along +y: local x is global y. With theta = 0, local y maps to minus global x
            ' and local z to global z.
            For i As Integer = 0 To 3
                T(0 + i * 3, 0 + i * 3) = 0
                T(0 + i * 3, 1 + i * 3) = 1
                T(0 + i * 3, 2 + i * 3) = 0
                T(1 + i * 3, 0 + i * 3) = -Math.Cos(theta)
                T(1 + i * 3, 1 + i * 3) = 0
                T(1 + i * 3, 2 + i * 3) = Math.Sin(theta)
                T(2 + i * 3, 0 + i * 3) = Math.Sin(theta)
                T(2 + i * 3, 1 + i * 3) = 0
                T(2 + i * 3, 2 + i * 3) = Math.Cos(theta)
            Next
        ElseIf s < 0 Then

            ' Axis along -y: local x is minus global y. With theta = 0, local y maps to global x
            ' and local z to global z.
            For i = 0 To 3
                T(0 + i * 3, 0 + i * 3) = 0
                T(0 + i * 3, 1 + i * 3) = -1
                T(0 + i * 3, 2 + i * 3) = 0
                T(1 + i * 3, 0 + i * 3) = Math.Cos(theta)
                T(1 + i * 3, 1 + i * 3) = 0
                T(1 + i * 3, 2 + i * 3) = Math.Sin(theta)
                T(2 + i * 3, 0 + i * 3) = -Math.Sin(theta)
                T(2 + i * 3, 1 + i * 3) = 0
                T(2 + i * 3, 2 + i * 3) = Math.Cos(theta)
            Next
        End If

        'Initialize mass matrix.
        InitializeMassMatrix(L)
        'initialize damping
        InitializeRayleighDamping()
    End Sub
    ''' <summary>
    ''' Five-point Gauss-Legendre rule mapped to 0..1. The points are symmetric about 0.5 and the
    ''' weights sum to about 1, so callers multiply by L to integrate over the real length.
    ''' </summary>
    Sub SetBeamIntegration() 'Sets beam integration information and also allocates spaces for internal variables
        Dim Nip As Integer
        Nip = 5
        ksi_beam = {0.04691, _
            0.2307655, _
            0.5, _
            0.7692345, _
            0.95309}
        wi_beam = {0.1184635,
0.2393145,
0.2844445,
0.2393145,
0.1184635}
        ReDim BeamIntegrationPoints(Nip - 1)
        For i = 0 To Nip - 1
            'Create new material point for each integration recording its state at the end of the current commited time step
            BeamIntegrationPoints(i) = Section.cloneMe
        Next
    End Sub

    ''' <summary>
    ''' Half of rho*L goes to each node's three translations and rotations get no mass. Example: rho
    ''' = 2 and L = 3 put 3 on each of M(0,0)..M(2,2) and M(6,6)..M(8,8).
    ''' </summary>
    Sub InitializeMassMatrix(ByRef length As Double)
        M(0, 0) = rho * length / 2
        M(1, 1) = rho * length / 2
        M(2, 2) = rho * length / 2
        M(6, 6) = rho * length / 2
        M(7, 7) = rho * length / 2
        M(8, 8) = rho * length / 2
    End Sub

    ''' <summary>
    ''' Adds into C rather than overwriting it, so a repeat call would double the damping. Each part
    ''' is skipped when its coefficient is not positive, and C stays zero when both are skipped.
    ''' </summary>
    Sub InitializeRayleighDamping()
        'mass proportional damping matrix C=alphaM*M
        'stiffness proportional damping matrix C=alphaK*K
        'Compute cStiff.
        If rayleigh_Stiff > 0.0 Then
            Dim Kf As DenseMatrix = DenseMatrix.Create(11, 11, 0.0)
            Call calculateStiffnessElastic(Kf) 'calculate elastic stiffness matrix
            For i = 0 To 6 * 2 - 1
                For j = 0 To 6 * 2 - 1
                    C(i, j) = C(i, j) + rayleigh_Stiff * Kf(i, j)
                Next
            Next
        End If

        'Compute cMass.
        If rayleigh_Mass > 0.0 Then
            For i = 0 To 6 * 2 - 1
                For j = 0 To 6 * 2 - 1
                    C(i, j) = C(i, j) + rayleigh_Mass * M(i, j)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' du is a 12x1 displacement vector in global axes. Fbasic and Basicstiff start at zero and are
    ''' summed over the points. Klocal is first filled with the local stiffness, then replaced by T
    ''' transposed times K times T, so it ends in global axes like Fin.
    ''' </summary>
    Public Overrides Sub calculateStiffnessForce(ByRef du As DenseMatrix, ByRef Klocal As DenseMatrix, ByRef Fin As DenseMatrix)
        'Performs state determination
        'Computes predicted stiffness and resisting forces
        Dim eps(3) As Double
        Dim s(3) As Double

        Dim Fbasic(5) As Double
        Dim Basicstiff(5, 5) As Double
        Dim ud As DenseMatrix = T * du
        'Convert to basic displacements
        Dim du_basic() = localDispToBasicDisp(ud)
        'Cycle through integration points
        For i = 0 To BeamIntegrationPoints.Count - 1
            ' The same strain goes to this point's section for both stress and tangent, so forces
            ' and stiffness describe one consistent state.
            eps = BasicDispToStrain(ksi_beam(i), du_basic)
            BeamIntegrationPoints(i).calculateStress(eps, s)
            integrationFbasic(Fbasic, s, wi_beam(i), ksi_beam(i))
            Dim tg(3, 3) As Double
            BeamIntegrationPoints(i).calculateTangentStiffness(eps, tg)
            integrationKbasic(Basicstiff, tg, wi_beam(i), ksi_beam(i))
        Next
        Dim Floc As DenseMatrix = BasicForcesToLocalForces(Fbasic)
        ' T is a rotation, so its transpose maps local forces back to global axes.
        Fin = T.TransposeThisAndMultiply(Floc)
        AssembleK_localToBasic_EulerBernoulli(Basicstiff, Klocal)
        Klocal = T.TransposeThisAndMultiply(Klocal.Multiply(T))
    End Sub

    ''' <summary>
    ''' Same chain as calculateStiffnessForce. The stiffness uses each section's elastic tangent,
    ''' while the forces still come from the section's stress for the current strain.
    ''' </summary>
    Public Overrides Sub calculateStiffnessForceElastic(ByRef du As DenseMatrix, ByRef Klocal As DenseMatrix, ByRef Fin As DenseMatrix)
        'Performs state determination
        'Computes predicted stiffness and resisting forces
        Dim eps(3) As Double
        Dim s(3) As Double

        Dim Fbasic(5) As Double
        Dim Basicstiff(5, 5) As Double
        'This is the method for the elastic case
        Dim ud As DenseMatrix = T * du
        'Convert to basic displacements
        Dim du_basic() = localDispToBasicDisp(ud)
        'Cycle through integration points
        For i = 0 To BeamIntegrationPoints.Count - 1
            eps = BasicDispToStrain(ksi_beam(i), du_basic)
            BeamIntegrationPoints(i).calculateStress(eps, s)
            integrationFbasic(Fbasic, s, wi_beam(i), ksi_beam(i))
            Dim tg(3, 3) As Double
            BeamIntegrationPoints(i).calculateElasticStiffness(tg)
            integrationKbasic(Basicstiff, tg, wi_beam(i), ksi_beam(i))
        Next
        Dim Floc As DenseMatrix = BasicForcesToLocalForces(Fbasic)
        Fin = T.TransposeThisAndMultiply(Floc)
        AssembleK_localToBasic_EulerBernoulli(Basicstiff, Klocal)
        Klocal = T.TransposeThisAndMultiply(Klocal.Multiply(T))
    End Sub
    ''' <summary>
    ''' Needs no displacement: it integrates only the elastic section tangents and returns the
    ''' initial stiffness in global axes. InitializeRayleighDamping uses it.
    ''' </summary>
    Public Overrides Sub calculateStiffnessElastic(ByRef Klocal As DenseMatrix)
        'Performs state determination
        'Computes elastic stiffness
        Dim Basicstiff(5, 5) As Double
        'Cycle through integration points
        For i = 0 To BeamIntegrationPoints.Count - 1
            Dim tg(3, 3) As Double
            BeamIntegrationPoints(i).calculateElasticStiffness(tg)
            integrationKbasic(Basicstiff, tg, wi_beam(i), ksi_beam(i))
        Next
        AssembleK_localToBasic_EulerBernoulli(Basicstiff, Klocal)
        Klocal = T.TransposeThisAndMultiply(Klocal.Multiply(T))
    End Sub

    ''' <summary>
    ''' Force-only form of the same chain, with no tangent evaluation or assembly.
    ''' </summary>
    Public Overrides Sub calculateForce(ByRef du As DenseMatrix, ByRef Fin As DenseMatrix)
        'Performs state determination
        'Computes resisting forces
        Dim eps(3) As Double
        Dim s(3) As Double

        Dim Fbasic(5) As Double
        Dim ud As DenseMatrix = T * du
        'Convert to basic displacements
        Dim du_basic() = localDispToBasicDisp(ud)
        'Cycle through integration points
        For i = 0 To BeamIntegrationPoints.Count - 1
            eps = BasicDispToStrain(ksi_beam(i), du_basic)
            BeamIntegrationPoints(i).calculateStress(eps, s)
            integrationFbasic(Fbasic, s, wi_beam(i), ksi_beam(i))
        Next
        Dim Floc As DenseMatrix = BasicForcesToLocalForces(Fbasic)
        Fin = T.TransposeThisAndMultiply(Floc)
    End Sub

    ''' <summary>
    ''' Removes rigid-body motion. v(0) is elongation, v(1) to v(4) are end rotations measured from
    ''' the chord, and v(5) is relative twist. Example: L = 2, uy = 0 at node i and 0.2 at node j,
    ''' no rotations: the chord term is -0.1, so v(1) = v(2) = -0.1.
    ''' </summary>
    Public Function localDispToBasicDisp(ByRef du As DenseMatrix) As Double()
        'Converts displacements in the local coordinate system to displacements in the basic system
        Dim v(5) As Double
        v(0) = du(6, 0) - du(0, 0)
        'rotat node i type 1
        v(1) = du(5, 0) + (du(1, 0) - du(7, 0)) / L
        'rotat node i type 2
        v(2) = du(11, 0) + (du(1, 0) - du(7, 0)) / L
        'rotat node j type 1
        v(3) = du(4, 0) + (du(8, 0) - du(2, 0)) / L
        'rotat node j type 2
        v(4) = du(10, 0) + (du(8, 0) - du(2, 0)) / L
        'twisting
        v(5) = du(9, 0) - du(3, 0)
        Return v
    End Function

    ''' <summary>
    ''' Curvature comes from the second derivative of cubic Hermite shapes in rotation-only form.
    ''' Example: ksi = 0.5 gives (v2 - v1)/L, and ksi = 0 gives (-4*v1 - 2*v2)/L. Axial strain and
    ''' twist rate are constant along the length.
    ''' </summary>
    Public Function BasicDispToStrain(ByRef ksi As Double, ByRef v() As Double) As Double()
        'Returns a vector of generalized strains
        Dim eps(3) As Double
        eps(0) = v(0) / L 'axial
        eps(1) = ((6 * ksi - 4) * v(1) + (6 * ksi - 2) * v(2)) / L 'z curvature
        eps(2) = ((6 * ksi - 4) * v(3) + (6 * ksi - 2) * v(4)) / L 'y curvature
        eps(3) = v(5) / L 'torsional curvature
        Return eps
    End Function

    ''' <summary>
    ''' Equilibrium counterpart of localDispToBasicDisp: each end shear is the sum of that plane's
    ''' end moments over L. Example: Fbasic(1) = Fbasic(2) = 10 and L = 5 give Floc(1) = 4 and
    ''' Floc(7) = -4.
    ''' </summary>
    Public Function BasicForcesToLocalForces(ByRef Fbasic() As Double) As DenseMatrix
        'Converts forces/moments in the basic coordinate system to local coordinate system
        Dim Floc As New DenseMatrix(12, 1)
        Floc(0, 0) = -Fbasic(0)
        Floc(6, 0) = Fbasic(0)
        Floc(1, 0) = (Fbasic(1) + Fbasic(2)) / L
        Floc(7, 0) = -(Fbasic(1) + Fbasic(2)) / L
        Floc(2, 0) = -(Fbasic(3) + Fbasic(4)) / L
        Floc(8, 0) = (Fbasic(3) + Fbasic(4)) / L
        Floc(3, 0) = -Fbasic(5)
        Floc(9, 0) = Fbasic(5)
        Floc(4, 0) = Fbasic(3)
        Floc(10, 0) = Fbasic(4)
        Floc(5, 0) = Fbasic(1)
        Floc(11, 0) = Fbasic(2)
        Return Floc
    End Function

    ''' <summary>
    ''' Adds one point's share of the integral of B transposed times s. The 1/L inside B cancels the
    ''' L from dx = L dksi, so neither appears. s(1) drives the z-bending pair and s(2) the
    ''' y-bending pair.
    ''' </summary>
    Sub integrationFbasic(ByRef Fbasic() As Double, ByRef s() As Double, ByRef wi As Double, ByRef ksi As Double)
        Fbasic(0) += s(0) * wi
        Fbasic(1) += (ksi * 6 - 4) * s(1) * wi
        Fbasic(2) += (ksi * 6 - 2) * s(1) * wi
        Fbasic(3) += (ksi * 6 - 4) * s(2) * wi
        Fbasic(4) += (ksi * 6 - 2) * s(2) * wi
        Fbasic(5) += s(3) * wi
    End Sub


    ''' <summary>
    ''' Forms Kloc = A transposed * Kbasic * A, where row i of A is the compatibility of basic
    ''' deformation i. Pos(i) lists its local DOFs and Shape(i) their coefficients, matching
    ''' localDispToBasicDisp; for example v(1) = du(1)/L + du(5) - du(7)/L. Only the upper triangle
    ''' of Kbasic is read. Kloc must already be 12x12 and is zeroed first.
    ''' </summary>
    Sub AssembleK_localToBasic_EulerBernoulli(ByVal Kbasic(,) As Double, ByRef Kloc As DenseMatrix)
        'State determination: predict responses, increment state variables
        'Matrix containing the positions of the displacements of the nodes
        'in the derivation of the shape function 
        Dim A() As Integer = {0, 6}
        Dim B() As Double = {-1, 1}
        Dim Cp() As Integer = {1, 5, 7}
        Dim D() As Double = {1 / L, 1, -1 / L}
        Dim E() As Integer = {1, 7, 11}
        Dim Ef() As Double = {1 / L, -1 / L, 1}
        Dim F() As Integer = {2, 4, 8}
        Dim G() As Double = {-1 / L, 1, 1 / L}
        Dim H() As Integer = {2, 8, 10}
        Dim Ig() As Double = {-1 / L, 1 / L, 1}
        Dim Jp() As Integer = {3, 9}
        Dim Kg() As Double = {-1, 1}
        Dim Pos()() As Integer = {A, Cp, E, F, H, Jp}
        Dim Shape()() As Double = {B, D, Ef, G, Ig, Kg}
        For i1 = 0 To 11
            For j1 = 0 To 11
                Kloc(i1, j1) = 0.0
            Next
        Next
        For i = 0 To 5
            Dim currentPos() As Integer = Pos(i)
            Dim currentGrad() As Double = Shape(i)
            For j = i To 5
                Dim fxx As Double = Kbasic(i, j)
                ' Zero couplings, such as torsion with the other basic terms, are skipped.
                If fxx <> 0.0 Then
                    Dim colPos() As Integer = Pos(j)
                    Dim colGrad() As Double = Shape(j)
                    If i = j Then
                        For k = 0 To currentPos.Length - 1
                            Dim currentDOF As Integer = currentPos(k)
                            Dim Bik As Double = currentGrad(k)
                            For p = 0 To currentPos.Length - 1
                                Dim colDOF As Integer = currentPos(p)
                                Kloc(currentDOF, colDOF) = Kloc(currentDOF, colDOF) + fxx * Bik * currentGrad(p)
                            Next p
                        Next k
                    Else
                        ' Off-diagonal block: each product goes to both symmetric positions, so
                        ' the lower triangle of Kbasic is never needed.
                        For k = 0 To currentPos.Length - 1
                            Dim currentDOF As Integer = currentPos(k)
                            Dim Bik As Double = currentGrad(k)
                            For p = 0 To colPos.Length - 1
                                Dim colDOF As Integer = colPos(p)
                                Dim term As Double = fxx * Bik * colGrad(p)
                                Kloc(currentDOF, colDOF) = Kloc(currentDOF, colDOF) + term
                                Kloc(colDOF, currentDOF) = Kloc(colDOF, currentDOF) + term
                            Next p
                        Next k
                    End If
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Adds L*wi*B^T*D*B for one point. B uses beta1 for axial and torsion, and beta2 and beta3 for
    ''' the two end rotations of each bending plane. D is the 4x4 section tangent ordered axial, z
    ''' curvature, y curvature, torsion; D(3,3) couples with nothing here. Example: D11 = EA gives
    ''' Kbasic(0,0) = EA/L, and D22 = EI gives Kbasic(1,1) = 4EI/L and Kbasic(1,2) = 2EI/L,
    ''' integrated exactly.
    ''' </summary>
    Sub integrationKbasic(ByRef Kbasic(,) As Double, ByRef D(,) As Double, ByRef wi As Double, ByRef ksi As Double)
        'Gauss–Legendre quadrature 
        Dim fact As Double = L * wi
        Dim beta1 As Double = 1 / L
        Dim beta2 As Double = (6 * ksi - 4) / L
        Dim beta3 As Double = (6 * ksi - 2) / L
        Dim D11 As Double = D(0, 0)
        Dim D12 As Double = D(0, 1)
        Dim D13 As Double = D(0, 2)
        Dim D22 As Double = D(1, 1)
        Dim D23 As Double = D(1, 2)
        Dim D33 As Double = D(2, 2)
        Kbasic(0, 0) += fact * (beta1 * beta1 * D11)
        Kbasic(0, 1) += fact * (beta1 * beta2 * D12)
        Kbasic(0, 2) += fact * (beta1 * beta3 * D12)
        Kbasic(0, 3) += fact * (beta1 * beta2 * D13)
        Kbasic(0, 4) += fact * (beta1 * beta3 * D13)
        Kbasic(1, 1) += fact * (beta2 * beta2 * D22)
        Kbasic(1, 2) += fact * (beta2 * beta3 * D22)
        Kbasic(2, 2) += fact * (beta3 * beta3 * D22)
        Kbasic(1, 3) += fact * (beta2 * beta2 * D23)
        Kbasic(1, 4) += fact * (beta2 * beta3 * D23)
        Kbasic(2, 3) += fact * (beta3 * beta2 * D23)
        Kbasic(2, 4) += fact * (beta3 * beta3 * D23)
        Kbasic(3, 3) += fact * (beta2 * beta2 * D33)
        Kbasic(3, 4) += fact * (beta2 * beta3 * D33)
        Kbasic(4, 4) += fact * (beta3 * beta3 * D33)
        Dim D44 As Double = D(3, 3)
        Kbasic(5, 5) += fact * (beta1 * beta1 * D44)
        ' Copies upper into lower after each point; the lower entries are overwritten, not summed,
        ' so they track the accumulated upper ones.
        For i = 1 To 5
            For j = 0 To i - 1
                Kbasic(i, j) = Kbasic(j, i)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Passes the commit to each integration point's section in turn.
    ''' </summary>
    Public Overrides Sub update() 'Commits internal fiber stresses and strain 
        For i = 0 To BeamIntegrationPoints.Count - 1
            BeamIntegrationPoints(i).update()
        Next
    End Sub

    ''' <summary>
    ''' Returns 0.0 for every node and DOF.
    ''' </summary>
    Public Overrides Function returnForceContributiontoDOF(ByVal nodeid As Integer, ByVal dofid As Integer) As Double
        If nodeid = nodesId(0) Then
            Return 0.0
        ElseIf nodeid = nodesId(1) Then
            Return 0.0
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Writes the index i + 1 followed by the 12 local end forces, node i then node j, without
    ''' rotating them to global axes. Each section is evaluated with an all-zero generalized strain
    ''' vector.
    ''' </summary>
    Public Overrides Sub getStress(ByVal outputfile As Object, ByVal i As Object)
        Dim FF As New DenseMatrix(12, 1)
        Dim Fbasic(5) As Double
        Dim s(3) As Double
        For j = 0 To BeamIntegrationPoints.Count - 1
            Dim sstate As FiberSection = BeamIntegrationPoints(j)
            Dim eps(3) As Double
            sstate.calculateStress(eps, s)
            integrationFbasic(Fbasic, s, wi_beam(j), ksi_beam(j))
        Next
        FF = BasicForcesToLocalForces(Fbasic)
        Dim stressoutput As String = ""
        For k = 1 To FF.RowCount
            stressoutput += " " & FF(k - 1, 0)
        Next
        outputfile.WriteLine(i + 1 & " " & stressoutput)
    End Sub

    ''' <summary>
    ''' Writes only the index i + 1 followed by a space.
    ''' </summary>
    Public Overrides Sub getStressStrainState(ByVal outputfile As Object, ByVal i As Object)
        Dim stressstraininfo As String = ""
        outputfile.WriteLine(i + 1 & " " & stressstraininfo)
    End Sub
    ''' <summary>
    ''' Consumes exactly one line from sr. The line must hold at least two space- or tab-separated
    ''' tokens, because data(1) is read.
    ''' </summary>
    Public Overrides Sub overwriteStressStrainState(ByRef sr As System.IO.StreamReader)
        'Read ID
        Dim data() As String = sr.ReadLine.Split(New String() {" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        If data(1) <> "No" Then
            For i As Integer = 1 To data.GetUpperBound(0)

            Next
        End If
    End Sub
    ''' <summary>
    ''' i and j must lie in 0..11.
    ''' </summary>
    Public Overrides Function getMassMatrix(ByVal i As Integer, ByVal j As Integer) As Double
        Return M(i, j)
    End Function

    Public Overrides Function getDampingMatrix(ByVal i As Integer, ByVal j As Integer) As Double
        Return C(i, j)
    End Function
End Class
