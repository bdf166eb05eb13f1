' Models a two-node plane frame element with three degrees of freedom per node, whose forces and
' stiffness come from five section clones sampled along its length. Each calculate method rotates
' the global displacement increment into local axes with T and turns it into six basic
' deformations. It then gets strain at each sampling point, asks that point's section for stress
' and tangent or elastic stiffness, and integrates the results into basic forces and a basic
' stiffness. These are mapped back to local end forces and a 6x6 local stiffness, both divided by
' Seq, and rotated to global axes with T transposed. update() advances every section and stores
' the resulting end forces in Fi, which the output, restart and DOF-query methods read.
' Distributed loads are kept apart and turned into equivalent nodal forces by
' GetEquivNodalForcesDist.
Imports MathNet.Numerics.LinearAlgebra.Double

Public Class DispBeam2Dex
     Inherits Element

    Public mRi, mRj As Boolean 'If True the rotational degrees of Freedoms are active at each beam end
    Public sRi, sRj As Boolean 'If True the antiplastic axial displacement degree of freedom are active at each beam end

    ''' <summary>
    ''' Filled by update() and overwriteStressStrainState with T-transposed end forces, in the order
    ''' u, v, rotation at node i and then at node j; getStress multiplies it by T to return to local
    ''' axes.
    ''' </summary>
    Public Fi As New DenseMatrix(6, 1) 'element forces local system

    Public c As Double 'cosine member orientation
    Public s As Double 'sine of member orientation


    ''' <summary>
    ''' Global-to-local rotation: each node's 3x3 block is [c s 0; -s c 0; 0 0 1], so T*du gives
    ''' local displacements and T-transposed products bring forces and stiffness back to global
    ''' axes.
    ''' </summary>
    Dim T As New DenseMatrix(6, 6)
    Dim Lelem As Double
    ''' <summary>
    ''' Divisor applied to every end force and stiffness term in BasicForcesToLocalForces and
    ''' AssembleK_localToBasic_EulerBernoulli; a spacing of zero would make those results infinite
    ''' or NaN.
    ''' </summary>
    Dim Seq As Double

    Public section As FiberSection

    ''' <summary>
    ''' Positions in [0,1] and weights of the five sampling points, filled by SetBeamIntegration;
    ''' index i of both arrays belongs to BeamIntegrationPoints(i).
    ''' </summary>
    Dim ksi_beam() As Double
    Dim wi_beam() As Double

    ''' <summary>
    ''' One separate section clone per sampling point, so each point keeps its own material state.
    ''' </summary>
    Dim BeamIntegrationPoints() As FiberSection


    ''' <summary>
    ''' Index 0 and 1 are the intensities at the start and end of the span, passed to
    ''' GetEquivNodalForcesDist as w1 and w2; only DistributedLoad is also tallied by sign into
    ''' leftLoad and Rightload.
    ''' </summary>
    Public DistributedLoad(1) As Double
    Public ExternalDistributedLoad(1) As Double

    Public contractionTarget As Double

    Public rho As Double
    Public arayleigh, brayleigh As Double
    Public damping_Fdomain As Double

    Public Sub New(ByRef nodei As node2d, ByRef nodej As node2d, ByRef fibersection As FiberSection, ByRef spacing As Double, ByRef rho As Double, ByRef Nint As Integer, ByRef inttype As Integer)
        Me.hasDistributedLoad = True
        ReDim nodesId(1)
        NumDofs = 3
        NumNodes = 2
        ' The section is cloned before SetBeamIntegration runs because that method clones section
        ' again for each point; swapping the two lines would call cloneMe on Nothing.
        section = fibersection.cloneMe()
        SetBeamIntegration()

        Me.Seq = spacing

        nodesId(0) = nodei.nodeId
        nodesId(1) = nodej.nodeId


        ' Chord length from the node coordinates; e.g. node i at (0,0) and node j at (3,4) gives
        ' Lelem = 5, c = 0.6, s = 0.8. Coincident nodes give Lelem = 0 and NaN direction cosines.
        Lelem = Math.Sqrt((nodei.x - nodej.x) ^ 2 + (nodei.y - nodej.y) ^ 2)


        elementType = 2

        c = (nodej.x - nodei.x) / Lelem
        s = (nodej.y - nodei.y) / Lelem

        T(0, 0) = c
        T(0, 1) = s

        T(1, 1) = c
        T(1, 0) = -s

        ' Rotation entries stay 1 because a rotation about the out-of-plane axis is unchanged by
        ' an in-plane change of axes.
        T(2, 2) = 1

        T(3, 3) = c
        T(3, 4) = s

        T(4, 4) = c
        T(4, 3) = -s

        T(5, 5) = 1

    End Sub


    ''' <summary>
    ''' Five-point Gauss–Legendre rule mapped to [0,1]; the weights sum to about 1, so a weighted
    ''' sum gives an average over the length and multiplying by Lelem gives the integral.
    ''' </summary>
    Public Sub SetBeamIntegration()
        Dim np As Integer = 5
        ksi_beam = {0.04691, 0.2307655, 0.5, 0.7692345, 0.95309}
        wi_beam = {0.1184635, 0.2393145, 0.2844445, 0.2393145, 0.1184635}
        ReDim BeamIntegrationPoints(np - 1)

        For i = 0 To np - 1
            BeamIntegrationPoints(i) = section.cloneMe()
        Next

    End Sub



    'calculates updated stiffness of the element given the deltaDisp input
    Public Overrides Sub calculateStiffnessForce(ByRef du As DenseMatrix, ByRef Klocal As DenseMatrix, ByRef Fin As DenseMatrix)
        Dim eps(3) As Double
        Dim stress(3) As Double
        Dim Fbasic(5) As Double
        Dim Kcorot(5, 5) As Double
        Dim corotdisp As DenseMatrix
        ' du is treated as a 6x1 global increment; T*du gives local u, v and rotation at each end.
        corotdisp = T * du

        ' Local values go to the even slots 0, 2, 4, 6, 8, 10 of a 12-slot vector and the odd
        ' slots stay zero; slotToLocal in the later methods relies on this same even-slot layout.
        Dim dvxlocalCurrent As New DenseMatrix(12, 1)
        dvxlocalCurrent(0, 0) = corotdisp(0, 0)

        dvxlocalCurrent(2, 0) = corotdisp(1, 0)
        dvxlocalCurrent(4, 0) = corotdisp(2, 0)

        dvxlocalCurrent(6, 0) = corotdisp(3, 0)

        dvxlocalCurrent(8, 0) = corotdisp(4, 0)
        dvxlocalCurrent(10, 0) = corotdisp(5, 0)


        Dim vxBasic As Double() = localDispToBasicDisp(dvxlocalCurrent)

        Dim np As Integer = BeamIntegrationPoints.Count


        ' For each point, strain comes from the basic deformations and the point's section gives
        ' stress and tangent, then both are accumulated with the point's weight; Fbasic and Kcorot
        ' start at zero as fresh locals.
        For i As Integer = 0 To np - 1 Step 1

            eps = BasicDispToStrain(ksi_beam(i), vxBasic)
            BeamIntegrationPoints(i).calculateStress(eps, stress)
            integrationFbasic(Fbasic, stress, wi_beam(i), ksi_beam(i))
            Dim D(3, 3) As Double
            BeamIntegrationPoints(i).calculateTangentStiffness(eps, D)
            integrationKbasic(Kcorot, D, wi_beam(i), ksi_beam(i))
        Next

        'calculate internal forces in the basic system
        Dim FLocalInternal As DenseMatrix = BasicForcesToLocalForces(Fbasic)

        Fin = (T.TransposeThisAndMultiply(FLocalInternal))


        'calculates the secant stiffness matrix from basic output
        AssembleK_localToBasic_EulerBernoulli(Kcorot, Klocal)

        ' The congruence T^T K T brings the local stiffness into global axes; Klocal must already
        ' be at least 6x6 because the assembly writes into it by index.
        Klocal = (T.TransposeThisAndMultiply(Klocal.Multiply(T)))


    End Sub

    ''' <summary>
    ''' Same path as calculateStiffnessForce, except that each point gives its elastic stiffness
    ''' instead of the tangent, while forces still come from the trial stresses.
    ''' </summary>
    Public Overrides Sub calculateStiffnessForceElastic(ByRef du As DenseMatrix, ByRef Klocal As DenseMatrix, ByRef Fin As DenseMatrix)

        Dim eps(3) As Double
        Dim stress(3) As Double
        Dim Fbasic(5) As Double
        Dim Kcorot(5, 5) As Double
        Dim corotdisp As DenseMatrix
        corotdisp = T * du

        Dim dvxlocalCurrent As New DenseMatrix(12, 1)
        dvxlocalCurrent(0, 0) = corotdisp(0, 0)

        dvxlocalCurrent(2, 0) = corotdisp(1, 0)
        dvxlocalCurrent(4, 0) = corotdisp(2, 0)

        dvxlocalCurrent(6, 0) = corotdisp(3, 0)

        dvxlocalCurrent(8, 0) = corotdisp(4, 0)
        dvxlocalCurrent(10, 0) = corotdisp(5, 0)


        Dim vxBasic As Double() = localDispToBasicDisp(dvxlocalCurrent)

        Dim np As Integer = BeamIntegrationPoints.Count


        For i As Integer = 0 To np - 1 Step 1

            eps = BasicDispToStrain(ksi_beam(i), vxBasic)
            BeamIntegrationPoints(i).calculateStress(eps, stress)
            integrationFbasic(Fbasic, stress, wi_beam(i), ksi_beam(i))
            Dim D(3, 3) As Double
            BeamIntegrationPoints(i).calculateElasticStiffness(D)
            integrationKbasic(Kcorot, D, wi_beam(i), ksi_beam(i))
        Next

        'calculate internal forces in the basic system
        Dim FLocalInternal As DenseMatrix = BasicForcesToLocalForces(Fbasic)

        Fin = (T.TransposeThisAndMultiply(FLocalInternal))


        'calculates the secant stiffness matrix from basic output
        AssembleK_localToBasic_EulerBernoulli(Kcorot, Klocal)

        Klocal = (T.TransposeThisAndMultiply(Klocal.Multiply(T)))


    End Sub


    ' calculates the elastic stiffness of the element
    Public Overrides Sub calculateStiffnessElastic(ByRef Klocal As DenseMatrix)

        ' Needs no displacement: only elastic section stiffness is integrated, so the result does
        ' not depend on any trial state.
        Dim kcorot(5, 5) As Double

        Dim np As Integer = BeamIntegrationPoints.Count

        For i As Integer = 0 To np - 1 Step 1

            Dim D(3, 3) As Double
            BeamIntegrationPoints(i).calculateElasticStiffness(D)

            integrationKbasic(kcorot, D, wi_beam(i), ksi_beam(i))

        Next

        AssembleK_localToBasic_EulerBernoulli(kcorot, Klocal)

        Klocal = (T.TransposeThisAndMultiply(Klocal.Multiply(T)))


    End Sub

    'calculates just the updated nodal forces given the input
    Public Overrides Sub calculateForce(ByRef du As DenseMatrix, ByRef Fin As DenseMatrix)

        Dim eps(3) As Double
        Dim stress(3) As Double
        Dim Fbasic(5) As Double
        Dim Kcorot(5, 5) As Double
        Dim corotdisp As DenseMatrix
        ' Repeats the displacement-to-stress path without requesting stiffness, for callers that
        ' need only the resisting force.
        corotdisp = T * du

        Dim dvxlocalCurrent As New DenseMatrix(12, 1)
        dvxlocalCurrent(0, 0) = corotdisp(0, 0)

        dvxlocalCurrent(2, 0) = corotdisp(1, 0)
        dvxlocalCurrent(4, 0) = corotdisp(2, 0)

        dvxlocalCurrent(6, 0) = corotdisp(3, 0)

        dvxlocalCurrent(8, 0) = corotdisp(4, 0)
        dvxlocalCurrent(10, 0) = corotdisp(5, 0)


        Dim vxBasic As Double() = localDispToBasicDisp(dvxlocalCurrent)

        Dim np As Integer = BeamIntegrationPoints.Count

        For i As Integer = 0 To np - 1 Step 1

            eps = BasicDispToStrain(ksi_beam(i), vxBasic)
            BeamIntegrationPoints(i).calculateStress(eps, stress)
            integrationFbasic(Fbasic, stress, wi_beam(i), ksi_beam(i))
        Next
        Dim FLocalInternal As DenseMatrix = BasicForcesToLocalForces(Fbasic)

        Fin = (T.TransposeThisAndMultiply(FLocalInternal))

    End Sub

    'converts local displacements to basic deformations

    Public Function localDispToBasicDisp(ByRef du As DenseMatrix) As Double()


        ' Entry 0 is the elongation u_j − u_i; entries 3 and 4 are each end rotation plus the
        ' chord term (v_j − v_i)/Lelem. Entries 1, 2 and 5 read only odd slots, so with the
        ' callers' even-slot layout they come out zero. Example: Lelem = 2, v_i = 0, v_j = 0.02
        ' and both rotations 0 give 0.01 for entries 3 and 4.
        Dim vxBasic(5) As Double
        vxBasic(0) = du(6, 0) - du(0, 0)
        vxBasic(1) = du(5, 0) + (du(1, 0) - du(7, 0)) / Lelem
        vxBasic(2) = du(11, 0) + (du(1, 0) - du(7, 0)) / Lelem
        vxBasic(3) = du(4, 0) + (du(8, 0) - du(2, 0)) / Lelem
        vxBasic(4) = du(10, 0) + (du(8, 0) - du(2, 0)) / Lelem
        vxBasic(5) = du(9, 0) - du(3, 0)
        Return vxBasic
    End Function


    ' calculates basic reponses to strains given input and basic forces
    Public Function BasicDispToStrain(ByRef ksi As Double, ByRef v As Double()) As Double()
        ' Axial strain is v(0)/Lelem; curvatures use the second derivatives of cubic Hermite shape
        ' functions, (6ξ−4)/Lelem and (6ξ−2)/Lelem. At ξ = 0.5 these are −1/Lelem and 1/Lelem, so
        ' eps(2) = (v(4) − v(3))/Lelem; at ξ = 0 they are −4/Lelem and −2/Lelem.
        Dim eps(3) As Double

        eps(0) = v(0) / Lelem
        eps(1) = ((6 * ksi - 4) * v(1) + (6 * ksi - 2) * v(2)) / Lelem
        eps(2) = ((6 * ksi - 4) * v(3) + (6 * ksi - 2) * v(4)) / Lelem
        eps(3) = v(5) / Lelem

        Return eps

    End Function


    Function BasicForcesToLocalForces(ByRef Fbasic() As Double) As DenseMatrix

        ' calculate internal forces in the basic system
        Dim slotToLocal As Integer() = {0, -1, 1, -1, 2, -1, 3, -1, 4, -1, 5, -1}


        ' slotToLocal sends even slot 2k to local row k, so rows 0–2 belong to node i and rows 3–5
        ' to node j. Axial force is Fbasic(0), shear is the sum of the end moments over Lelem, and
        ' each term is divided by Seq; e.g. Fbasic(0) = 10 with Seq = 2 gives −5 at row 0 and +5
        ' at row 3. Fbasic(1), (2) and (5) are not read.
        Dim FLocalInternal As New DenseMatrix(6, 1)
        FLocalInternal(slotToLocal(0), 0) = -Fbasic(0) / Seq
        FLocalInternal(slotToLocal(6), 0) = Fbasic(0) / Seq

        FLocalInternal(slotToLocal(2), 0) = -(Fbasic(3) + Fbasic(4)) / Lelem / Seq
        FLocalInternal(slotToLocal(8), 0) = (Fbasic(3) + Fbasic(4)) / Lelem / Seq

        FLocalInternal(slotToLocal(4), 0) = Fbasic(3) / Seq
        FLocalInternal(slotToLocal(10), 0) = Fbasic(4) / Seq

        Return FLocalInternal

    End Function


    ''' <summary>
    ''' Adds the weighted B-transpose times stress for one point; the 1/Lelem inside B cancels the
    ''' Lelem of the integral, so no length factor appears. Fbasic must start at zero and receive
    ''' all five points.
    ''' </summary>
    Public Sub integrationFbasic(ByRef Fbasic() As Double, ByRef s() As Double, ByRef wi As Double, ByRef ksi As Double)

        Fbasic(0) = Fbasic(0) + s(0) * wi
        Fbasic(1) = Fbasic(1) + (ksi * 6 - 4) * s(1) * wi
        Fbasic(2) = Fbasic(2) + (ksi * 6 - 2) * s(1) * wi
        Fbasic(3) = Fbasic(3) + (ksi * 6 - 4) * s(2) * wi
        Fbasic(4) = Fbasic(4) + (ksi * 6 - 2) * s(2) * wi
        Fbasic(5) = Fbasic(5) + s(3) * wi

    End Sub

    ''' <summary>
    ''' Builds Kloc = Aᵀ Kbasic A, where row i of A holds the derivatives of basic deformation i
    ''' with respect to the 12 slots: vx lists the slots and Fx the matching coefficients. For
    ''' example, vx3/Fx3 say entry 3 changes by −1/Lelem per unit of slot 2, 1 per unit of slot 4
    ''' and 1/Lelem per unit of slot 8.
    ''' </summary>
    Public Sub AssembleK_localToBasic_EulerBernoulli(ByVal Kbasic(,) As Double, ByRef Kloc As DenseMatrix)


        Dim slotToLocal As Integer() = {0, -1, 1, -1, 2, -1, 3, -1, 4, -1, 5, -1}

        Dim vx0 = {0, 6}
        Dim vx1 = {1, 5, 7}
        Dim vx2 = {1, 7, 11}
        Dim vx3 = {2, 4, 8}
        Dim vx4 = {2, 8, 10}
        Dim vx5 = {3, 9}


        Dim Fx0 As Double() = {-1, 1}
        Dim Fx1 = {1 / Lelem, 1, -1 / Lelem}
        Dim Fx2 = {1 / Lelem, -1 / Lelem, 1}
        Dim Fx3 = {-1 / Lelem, 1, 1 / Lelem}
        Dim Fx4 = {-1 / Lelem, 1 / Lelem, 1}
        Dim Fx5 As Double() = {-1, 1}

        Dim vxmap()() As Integer = {vx0, vx1, vx2, vx3, vx4, vx5}
        Dim Fxmap()() As Double = {Fx0, Fx1, Fx2, Fx3, Fx4, Fx5}

        Dim i, j As Integer

        ' Only the leading 6x6 block is cleared, since the loops below accumulate with +=.
        For i = 0 To 5 Step 1
            For j = 0 To 5 Step 1
                Kloc(i, j) = 0
            Next
        Next

        ' Only the upper triangle of Kbasic is visited, so each off-diagonal term is added at both
        ' (r,c) and (c,r) to account for its mirror. Odd slots are skipped, so only terms from
        ' basic entries 0, 3 and 4 reach Kloc, each divided by Seq.
        For i = 0 To 5 Step 1
            Dim vxi() As Integer = vxmap(i)
            Dim Fxi() As Double = Fxmap(i)
            For j = i To 5 Step 1
                Dim kij As Double = Kbasic(i, j)
                If kij <> 0 Then
                Else
                    Continue For
                End If
                Dim vxj() As Integer = vxmap(j)
                Dim Fxj() As Double = Fxmap(j)
                If i = j Then
                    Dim nr As Integer
                    Dim nc As Integer
                    For nr = 0 To vxi.Length - 1 Step 1
                        Dim ri As Integer = vxi(nr)
                        Dim fr As Double = Fxi(nr)
                        For nc = 0 To vxi.Length - 1 Step 1
                            Dim ci As Integer = vxi(nc)
                            Dim cj As Double = Fxi(nc)
                            If slotToLocal(ri) = -1 OrElse slotToLocal(ci) = -1 Then
                                Continue For
                            End If
                            Kloc(slotToLocal(ri), slotToLocal(ci)) += kij * fr * cj / Seq
                        Next
                    Next
                Else
                    For nr = 0 To vxi.Length - 1
                        Dim ri As Integer = vxi(nr)
                        Dim fr As Double = Fxi(nr)
                        For nc = 0 To vxj.Length - 1 Step 1
                            Dim ci As Integer = vxj(nc)
                            Dim cj As Double = Fxj(nc)
                            Dim kij_ci_cj As Double = kij * fr * cj
                            If slotToLocal(ri) = -1 OrElse slotToLocal(ci) = -1 Then
                                Continue For
                            End If
                            Kloc(slotToLocal(ri), slotToLocal(ci)) += kij_ci_cj / Seq
                            Kloc(slotToLocal(ci), slotToLocal(ri)) += kij_ci_cj / Seq
                        Next
                    Next
                End If
            Next
        Next


    End Sub

    ' integrate kbasic given stifness matrix of the fiber at given integration location
    'fiber is already assigned 
    Sub integrationKbasic(ByRef Kbasic(,) As Double, ByRef D(,) As Double, ByRef wi As Double, ByRef ksi As Double)


        ' Adds Lelem·wi·Bᵀ D B for one point, with 1/Lelem in the axial and last rows of B and k3,
        ' k4 in the two curvature rows. Only the upper triangle of D's first three rows and D(3,3)
        ' are read; D(0,3), D(1,3) and D(2,3) play no part.
        Dim Lw As Double = Lelem * wi
        Dim ir As Double = 1 / Lelem
        Dim k3 As Double = (6 * ksi - 4) / (Lelem)
        Dim k4 As Double = (6 * ksi - 2) / (Lelem)

        Dim k00 As Double = D(0, 0)
        Dim k01 As Double = D(0, 1)
        Dim k02 As Double = D(0, 2)
        Dim k11 As Double = D(1, 1)
        Dim k12 As Double = D(1, 2)
        Dim k22 As Double = D(2, 2)


        Kbasic(0, 0) += Lw * (ir * ir * k00)
        Kbasic(0, 1) += Lw * (ir * k3 * k01)
        Kbasic(0, 2) += Lw * (ir * k4 * k01)
        Kbasic(0, 3) += Lw * (ir * k3 * k02)
        Kbasic(0, 4) += Lw * (ir * k4 * k02)

        Kbasic(1, 1) += Lw * (k3 * k3 * k11)
        Kbasic(1, 2) += Lw * (k3 * k4 * k11)
        Kbasic(2, 2) += Lw * (k4 * k4 * k11)

        Kbasic(1, 3) += Lw * (k3 * k3 * k12)
        Kbasic(1, 4) += Lw * (k3 * k4 * k12)
        Kbasic(2, 3) += Lw * (k4 * k3 * k12)
        Kbasic(2, 4) += Lw * (k4 * k4 * k12)

        Kbasic(3, 3) += Lw * (k3 * k3 * k22)
        Kbasic(3, 4) += Lw * (k3 * k4 * k22)
        Kbasic(4, 4) += Lw * (k4 * k4 * k22)

        Kbasic(5, 5) += Lw * (ir * ir * D(3, 3))


        ' Mirrors the upper triangle into the lower after each call; lower entries are
        ' overwritten, not accumulated, so Kbasic stays symmetric while callers add only through
        ' this method.
        For i As Integer = 1 To 5
            For j As Integer = 0 To i - 1
                Kbasic(i, j) = Kbasic(j, i)
            Next
        Next


    End Sub

    Public Overrides Sub update()
        'update fiber response
        Dim numip As Integer = BeamIntegrationPoints.Count

        For i As Integer = 0 To numip - 1 Step 1

            BeamIntegrationPoints(i).update()
        Next


        Dim Fbasic(5) As Double
        Dim stress(3) As Double
        For i As Integer = 0 To BeamIntegrationPoints.Count - 1 Step 1
            ' Stresses are requested with a zero strain vector, so Fi follows from the state each
            ' section holds after update(), not from a trial increment.
            BeamIntegrationPoints(i).calculateStress(New Double(3) {}, stress)
            integrationFbasic(Fbasic, stress, wi_beam(i), ksi_beam(i))
        Next
        Dim FLocalInternal As DenseMatrix = BasicForcesToLocalForces(Fbasic)

        Fi = (T.TransposeThisAndMultiply(FLocalInternal))


    End Sub

    ''' <summary>
    ''' Node i maps to Fi rows 0–2 and node j to rows 3–5; an id matching neither node or a dof
    ''' outside 0–2 returns 0, and if both nodes carry the same id the node i branch is taken.
    ''' </summary>
    Public Overrides Function returnForceContributiontoDOF(ByVal nodeid As Integer, ByVal dofid As Integer) As Double

        If nodeid = nodesId(0) Then
            If dofid = 0 Then
                Return Fi(0, 0)
            ElseIf dofid = 1 Then

                Return Fi(1, 0)
            ElseIf dofid = 2 Then
                Return Fi(2, 0)
            Else
                Return 0
            End If
        ElseIf nodeid = nodesId(1) Then
            If dofid = 0 Then
                Return Fi(3, 0)
            ElseIf dofid = 1 Then
                Return Fi(4, 0)
            ElseIf dofid = 2 Then
                Return Fi(5, 0)
            Else
                Return 0
            End If
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Has an empty body; a call leaves the element unchanged.
    ''' </summary>
    Public Overrides Sub changeStiffness(ByVal StiffnessValue As Double)

    End Sub

    ''' <summary>
    ''' T*Fi turns the stored forces back to local axes, and the equivalent nodal forces of the
    ''' combined internal and external load over the full span are subtracted. outputfile is
    ''' late-bound, so any object with a WriteLine(String) method works.
    ''' </summary>
    Public Overrides Sub getStress(ByVal outputfile As Object, ByVal i As Object)

        Dim Fnodal As New DenseMatrix(6, 1)
        Fnodal = GetEquivNodalForcesDist(Lelem, 0, Lelem, DistributedLoad(0) + ExternalDistributedLoad(0), DistributedLoad(1) + ExternalDistributedLoad(1))

        Dim F As Matrix = T.Multiply(Fi) - Fnodal

        Dim p As String = ""
        For ii = 1 To F.RowCount Step 1
            p = p & " " & F(ii - 1, 0)
        Next

        ' p already starts with a space, so two spaces separate the one-based index from the first
        ' value; readers that split with RemoveEmptyEntries are unaffected.
        outputfile.WriteLine((i + 1) & " " & p)

    End Sub

    ''' <summary>
    ''' Writes Fi as stored, in the layout overwriteStressStrainState reads back.
    ''' </summary>
    Public Overrides Sub getStressStrainState(ByVal outputfile As Object, ByVal i As Object)


        Dim p As String = ""
        For ii = 1 To Fi.RowCount Step 1
            p = p & " " & Fi(ii - 1, 0)
        Next

        outputfile.WriteLine((i + 1) & " " & p)


    End Sub
    Public Overrides Sub overwriteStressStrainState(ByRef sr As System.IO.StreamReader)


        ' Token 0 is the index written by getStressStrainState and is skipped; tokens 1 onward
        ' become Fi rows 0 onward, converted to Double on assignment, so a saved line of seven
        ' tokens restores all six rows. A second token of "No" leaves Fi unchanged.
        Dim line As String() = sr.ReadLine.Split(New String() {" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)

        If line(1) = "No" Then
            Exit Sub
        End If


        For ii = 1 To line.GetUpperBound(0) Step 1

            Fi(ii - 1, 0) = line(ii)

        Next


    End Sub


    ''' <summary>
    ''' Resets both load sets and the inherited sign-split totals leftLoad and Rightload that
    ''' addDistributedLoad builds up.
    ''' </summary>
    Public Overrides Sub clearDistributedLoad()
        ExternalDistributedLoad(0) = 0
        ExternalDistributedLoad(1) = 0

        DistributedLoad(0) = 0
        DistributedLoad(1) = 0

        leftLoad(0) = 0
        Rightload(0) = 0
        leftLoad(1) = 0
        Rightload(1) = 0

    End Sub

    Public Overrides Function getDistributedLoad() As Object

        Dim Fnodal As New DenseMatrix(6, 1)
        ' Uses the sum of internal and external intensities over the whole span, from 0 to Lelem.
        Fnodal = GetEquivNodalForcesDist(Lelem, 0, Lelem, DistributedLoad(0) + ExternalDistributedLoad(0), DistributedLoad(1) + ExternalDistributedLoad(1))

        ' Rotated with T transposed, as the internal forces are.
        Return T.TransposeThisAndMultiply(Fnodal)

    End Function
    ''' <summary>
    ''' Loads accumulate until clearDistributedLoad. Each component is also tallied by sign,
    ''' positive into leftLoad and zero or negative into Rightload; e.g. p1 = 3 then p1 = −2 leaves
    ''' DistributedLoad(0) = 1 with leftLoad(0) up by 3 and Rightload(0) down by 2.
    ''' </summary>
    Public Overrides Sub addDistributedLoad(ByVal p1 As Double, ByVal p2 As Double)

        DistributedLoad(0) += p1
        DistributedLoad(1) += p2

        If p1 > 0 Then
            leftLoad(0) += p1
        Else
            Rightload(0) += p1
        End If


        If p2 > 0 Then
            leftLoad(1) += p2
        Else
            Rightload(1) += p2
        End If

    End Sub

    ''' <summary>
    ''' External loads accumulate on their own and are not tallied into leftLoad or Rightload.
    ''' </summary>
    Public Overrides Sub addexternalDistributedLoad(ByVal p1 As Double, ByVal p2 As Double)


        ExternalDistributedLoad(0) += p1
        ExternalDistributedLoad(1) += p2


    End Sub

    ''' <summary>
    ''' End shears and moments for a load varying linearly from w1 at x1 to w2 at x2 on a span l,
    ''' computed in Single precision with late-bound parameters; the axial rows 0 and 3 stay zero.
    ''' </summary>
    Function GetEquivNodalForcesDist(ByVal l, ByRef x1, ByRef x2, ByRef w1, ByRef w2) As Object
        Dim Fnodal As New DenseMatrix(6, 1)
        Dim xa As Single = x1
        Dim xb As Single
        xb = l - xa - xb
        Dim Lp As Single = x2 - x1
        Dim x, V, U, m As Single
        ' Rj is the end-j reaction of a simply supported span, the load's moment about node i
        ' divided by l, and m is the node-i reaction from vertical equilibrium. Example: uniform w
        ' over the whole span gives Rj = −w·l/2 and m = −w·l/2.
        Dim Rj As Single = -(w1 * Lp * (Lp / 2 + xa) + (w2 - w1) * Lp / 2 * (2 * Lp / 3 + xa)) / l
        m = -(w1 + (w2 - w1) / 2) * Lp - Rj
        ' V and U each add an antiderivative evaluated at the bounds of three segments, 0 to xa,
        ' xa to xa+Lp and xa+Lp to l, i.e. before, under and after the loaded length; the terms
        ' divide by Lp, so x2 must exceed x1.
        V = 0
        x = xa

        V += m * x ^ 3 / (3 * l)
        x = 0

        V -= m * x ^ 3 / (3 * l)

        x = xa + Lp
        V += x ^ 2 * ((w1 - w2) * (10 * xa ^ 3 - 20 * xa ^ 2 * x + 15 * xa * x ^ 2 - 4 * x ^ 3) + 5 * Lp * (6 * xa ^ 2 * w1 - 8 * xa * w1 * x + x * (8 * m + 3 * w1 * x))) / (120 * Lp * l)

        x = xa

        V -= x ^ 2 * ((w1 - w2) * (10 * xa ^ 3 - 20 * xa ^ 2 * x + 15 * xa * x ^ 2 - 4 * x ^ 3) + 5 * Lp * (6 * xa ^ 2 * w1 - 8 * xa * w1 * x + x * (8 * m + 3 * w1 * x))) / (120 * Lp * l)

        x = l
        V += (-(Lp * (3 * xa * (w1 + w2) + Lp * (w1 + 2 * w2)) * x ^ 2) / 2 + (2 * m + Lp * (w1 + w2)) * x ^ 3) / (6 * l)

        x = xa + Lp
        V -= (-(Lp * (3 * xa * (w1 + w2) + Lp * (w1 + 2 * w2)) * x ^ 2) / 2 + (2 * m + Lp * (w1 + w2)) * x ^ 3) / (6 * l)

        U = 0
        x = xa
        U += m * (3 * l - 2 * x) * x ^ 2 / (6 * l)

        x = 0
        U -= m * (3 * l - 2 * x) * x ^ 2 / (6 * l)

        x = xa + Lp
        U += (x * (5 * Lp * (4 * l * (3 * xa ^ 2 * w1 + 3 * m * x - 3 * xa * w1 * x + w1 * x ^ 2) - x * (6 * xa ^ 2 * w1 + 8 * m * x - 8 * xa * w1 * x + 3 * w1 * x ^ 2)) + (w1 - w2) * (-5 * l * (-4 * xa ^ 3 + 6 * xa ^ 2 * x - 4 * xa * x ^ 2 + x ^ 3) + x * (-10 * xa ^ 3 + 20 * xa ^ 2 * x - 15 * xa * x ^ 2 + 4 * x ^ 3)))) / (120 * Lp * l)

        x = xa
        U -= (x * (5 * Lp * (4 * l * (3 * xa ^ 2 * w1 + 3 * m * x - 3 * xa * w1 * x + w1 * x ^ 2) - x * (6 * xa ^ 2 * w1 + 8 * m * x - 8 * xa * w1 * x + 3 * w1 * x ^ 2)) + (w1 - w2) * (-5 * l * (-4 * xa ^ 3 + 6 * xa ^ 2 * x - 4 * xa * x ^ 2 + x ^ 3) + x * (-10 * xa ^ 3 + 20 * xa ^ 2 * x - 15 * xa * x ^ 2 + 4 * x ^ 3)))) / (120 * Lp * l)

        x = l
        U += -(x * (Lp ^ 2 * (w1 + 2 * w2) * (2 * l - x) + 2 * m * x * (-3 * l + 2 * x) + Lp * (w1 + w2) * (6 * l * xa - 3 * l * x - 3 * xa * x + 2 * x ^ 2))) / (12 * l)

        x = xa + Lp
        U -= -(x * (Lp ^ 2 * (w1 + 2 * w2) * (2 * l - x) + 2 * m * x * (-3 * l + 2 * x) + Lp * (w1 + w2) * (6 * l * xa - 3 * l * x - 3 * xa * x + 2 * x ^ 2))) / (12 * l)


        ' l/3, l/6 and l/3 are the end rotations of a simply supported span with unit stiffness
        ' per unit end moment, at the same and the opposite end; solving this two-by-two system
        ' gives the end moments f_left and f_susp.
        Dim f_d As Single = l / 3
        Dim f_s As Single = l / 6
        Dim f_b As Single = l / 3
        Dim f_susp As Single = (f_d * V / f_s - U) / (f_s - f_d * f_b / f_s)
        Dim f_left As Single = (-f_b * f_susp - V) / f_s

        ' The end moments add a couple (f_susp − f_left)/l to the simple-span reactions, with
        ' opposite signs at the two ends so vertical equilibrium still holds.
        Fnodal(1, 0) = m + (f_susp - f_left) / l
        Fnodal(2, 0) = f_left
        Fnodal(4, 0) = Rj - (f_susp - f_left) / l
        Fnodal(5, 0) = -f_susp

        Return Fnodal
    End Function

End Class
