' Builds neighbour lists and normalised weights for nodes of a two-dimensional FlowNode grid, then
' uses them either to relax heads over repeated sweeps or to fill heads from a triangle-based
' result set. Set_StandardGWTboundary stores neighbour indices in Nodes and Edges, the last
' neighbour index in Zone, and the weights in Stresses. Perform_FiniteDifferenceFlowIterations
' reads exactly those three fields for every active, non-top node, so the first routine must have
' run on a node before the second updates it. The iteration treats Cohesion as the previous value
' and H as the new one, and copies H back into Cohesion after each full sweep. The FEM variant
' sets H directly from each node's coordinates instead.
Partial Friend Module FlowBoundaryHelpers


    ''' <summary>
    ''' Sets the standard proportion values, depending on the geometry
    ''' </summary>
    Public Sub Set_StandardGWTboundary(ByRef P(,) As FlowNode, ByVal I As Integer, ByVal J As Integer, ByVal Geometry As Integer)

        ' n is the last neighbour index for the chosen layout. It stays 0 when Geometry is outside
        ' 0 to 8; VL is then never allocated, so the final copy loop fails.
        Dim k As Integer
        Dim n As Integer

        Dim kSum As Double
        Dim LP(), CR(), VU(), KX(), KY(), VL() As Double

        Select Case Geometry
            Case 0
                'Standard
                n = 3
                ' ReDim Preserve keeps existing entries up to index n. Nodes and Edges are
                ' overwritten just below, and Stresses is fully overwritten at the end.
                ReDim Preserve P(I, J).Stresses(n)
                ReDim Preserve P(I, J).Nodes(n)
                ReDim Preserve P(I, J).Edges(n)

                ReDim LP(n)
                ReDim CR(n)
                ReDim VU(n)
                ReDim KX(n)
                ReDim KY(n)
                ReDim VL(n)

                ' Zone holds the last neighbour index, and the iteration routine uses it as its
                ' loop bound, so it must match the array sizes set above.
                P(I, J).Zone = n

                ' Slot order here is (I+1,J), (I,J-1), (I-1,J), (I,J+1). Each neighbour must lie
                ' inside P, or the lookups in the loop throw.
                P(I, J).Nodes(0) = I + 1
                P(I, J).Edges(0) = J
                P(I, J).Nodes(1) = I
                P(I, J).Edges(1) = J - 1
                P(I, J).Nodes(2) = I - 1
                P(I, J).Edges(2) = J
                P(I, J).Nodes(3) = I
                P(I, J).Edges(3) = J + 1

                ' CR and VU are the absolute X and Y offsets to neighbour k, and LP is the
                ' straight-line distance. kx and ky are read from the neighbour, not from this
                ' node.
                For k = 0 To n

                    'Set values
                    CR(k) = Math.Abs(P(I, J).X - P(P(I, J).Nodes(k), P(I, J).Edges(k)).X)
                    VU(k) = Math.Abs(P(I, J).Y - P(P(I, J).Nodes(k), P(I, J).Edges(k)).Y)
                    LP(k) = Math.Sqrt((Math.Pow(CR(k), 2.0#) + Math.Pow(VU(k), 2.0#)))

                    KX(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).kx
                    KY(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).ky

                Next k

                ' Each weight is the neighbour's conductivity times the distance on the opposite
                ' side, and kSum makes the four weights add up to 1. Example: all kx and ky 1,
                ' LP(0)=1, LP(2)=2, LP(1)=LP(3)=1 gives kSum=2+1+1+1=5, so VL(0)=0.4 and the rest
                ' are 0.2. The nearer (I+1,J) side weighs more. If all conductivities are 0, kSum
                ' is 0 and the weights are NaN.
                kSum = LP(2) * KX(0) + LP(0) * KX(2) + KY(1) * LP(3) + KY(3) * LP(1)

                VL(0) = KX(0) * LP(2) / kSum
                VL(1) = KY(1) * LP(3) / kSum
                VL(2) = KX(2) * LP(0) / kSum
                VL(3) = KY(3) * LP(1) / kSum

            Case 1
                'Triangular
                n = 2
                ReDim Preserve P(I, J).Stresses(n)
                ReDim Preserve P(I, J).Nodes(n)
                ReDim Preserve P(I, J).Edges(n)

                ReDim KX(n)
                ReDim KY(n)
                ReDim VL(n)
                ReDim CR(n)
                ReDim VU(n)
                ReDim LP(n)

                P(I, J).Zone = n

                P(I, J).Nodes(0) = I + 1
                P(I, J).Edges(0) = J
                P(I, J).Nodes(1) = I
                P(I, J).Edges(1) = J - 1
                P(I, J).Nodes(2) = I - 1
                P(I, J).Edges(2) = J

                For k = 0 To n

                    'Set values
                    CR(k) = Math.Abs(P(I, J).X - P(P(I, J).Nodes(k), P(I, J).Edges(k)).X)
                    VU(k) = Math.Abs(P(I, J).Y - P(P(I, J).Nodes(k), P(I, J).Edges(k)).Y)
                    LP(k) = Math.Sqrt((Math.Pow(CR(k), 2.0#) + Math.Pow(VU(k), 2.0#)))

                    KX(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).kx
                    KY(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).ky

                Next k

                ' Here each weight is conductivity divided by distance. The (I,J-1) term is
                ' doubled, and no (I,J+1) neighbour is read. A zero distance makes that term
                ' infinite, which gives NaN for it and 0 for the others.
                kSum = KX(0) / LP(0) + KX(2) / LP(2) + 2 * KY(1) / LP(1)

                VL(0) = KX(0) / LP(0) / kSum
                VL(1) = 2 * KY(1) / LP(1) / kSum
                VL(2) = KX(2) / LP(2) / kSum

            Case 2
                'Triangular
                n = 2
                ReDim Preserve P(I, J).Stresses(n)
                ReDim Preserve P(I, J).Nodes(n)
                ReDim Preserve P(I, J).Edges(n)

                ReDim KX(n)
                ReDim KY(n)
                ReDim VL(n)
                ReDim CR(n)
                ReDim VU(n)
                ReDim LP(n)

                P(I, J).Zone = n

                ' Neighbours are (I+1,J), (I,J-1) and (I,J+1). The (I+1,J) term is doubled in kSum
                ' below, and (I-1,J) is not read.
                P(I, J).Nodes(0) = I + 1
                P(I, J).Edges(0) = J
                P(I, J).Nodes(1) = I
                P(I, J).Edges(1) = J - 1
                P(I, J).Nodes(2) = I
                P(I, J).Edges(2) = J + 1

                For k = 0 To n

                    'Set values
                    CR(k) = Math.Abs(P(I, J).X - P(P(I, J).Nodes(k), P(I, J).Edges(k)).X)
                    VU(k) = Math.Abs(P(I, J).Y - P(P(I, J).Nodes(k), P(I, J).Edges(k)).Y)
                    LP(k) = Math.Sqrt((Math.Pow(CR(k), 2.0#) + Math.Pow(VU(k), 2.0#)))

                    KX(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).kx
                    KY(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).ky

                Next k

                kSum = 2 * KX(0) / LP(0) + KY(1) / LP(1) + KY(2) / LP(2)

                VL(0) = 2 * KX(0) / LP(0) / kSum
                VL(1) = KY(1) / LP(1) / kSum
                VL(2) = KY(2) / LP(2) / kSum

            Case 3
                'Triangular
                n = 2
                ReDim Preserve P(I, J).Stresses(n)
                ReDim Preserve P(I, J).Nodes(n)
                ReDim Preserve P(I, J).Edges(n)

                ReDim KX(n)
                ReDim KY(n)
                ReDim VL(n)
                ReDim CR(n)
                ReDim VU(n)
                ReDim LP(n)

                P(I, J).Zone = n

                P(I, J).Nodes(0) = I + 1
                P(I, J).Edges(0) = J
                ' Slots 0 and 1 both name (I+1,J), so that node enters the weighted sum twice,
                ' once through each weight.
                P(I, J).Nodes(1) = I + 1
                P(I, J).Edges(1) = J
                P(I, J).Nodes(2) = I
                P(I, J).Edges(2) = J + 1

                For k = 0 To n

                    'Set values
                    CR(k) = Math.Abs(P(I, J).X - P(P(I, J).Nodes(k), P(I, J).Edges(k)).X)
                    VU(k) = Math.Abs(P(I, J).Y - P(P(I, J).Nodes(k), P(I, J).Edges(k)).Y)
                    LP(k) = Math.Sqrt((Math.Pow(CR(k), 2.0#) + Math.Pow(VU(k), 2.0#)))

                    KX(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).kx
                    KY(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).ky

                Next k

                kSum = KX(0) / LP(0) + KX(1) / LP(1) + 2 * KY(2) / LP(2)

                VL(0) = KX(0) / LP(0) / kSum
                VL(1) = KX(1) / LP(1) / kSum
                VL(2) = 2 * KY(2) / LP(2) / kSum

            Case 4
                'Triangular
                n = 2
                ReDim Preserve P(I, J).Stresses(n)
                ReDim Preserve P(I, J).Nodes(n)
                ReDim Preserve P(I, J).Edges(n)

                ReDim KX(n)
                ReDim KY(n)
                ReDim VL(n)
                ReDim CR(n)
                ReDim VU(n)
                ReDim LP(n)

                P(I, J).Zone = n

                ' Neighbours are (I,J-1), (I-1,J) and (I,J+1). The kx of (I-1,J) is doubled, and
                ' no (I+1,J) neighbour is read.
                P(I, J).Nodes(0) = I
                P(I, J).Edges(0) = J - 1
                P(I, J).Nodes(1) = I - 1
                P(I, J).Edges(1) = J
                P(I, J).Nodes(2) = I
                P(I, J).Edges(2) = J + 1

                For k = 0 To n

                    'Set values
                    CR(k) = Math.Abs(P(I, J).X - P(P(I, J).Nodes(k), P(I, J).Edges(k)).X)
                    VU(k) = Math.Abs(P(I, J).Y - P(P(I, J).Nodes(k), P(I, J).Edges(k)).Y)
                    LP(k) = Math.Sqrt((Math.Pow(CR(k), 2.0#) + Math.Pow(VU(k), 2.0#)))

                    KX(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).kx
                    KY(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).ky

                Next k

                kSum = KY(0) / LP(0) + 2 * KX(1) / LP(1) + KY(2) / LP(2)

                VL(0) = KY(0) / LP(0) / kSum
                VL(1) = 2 * KX(1) / LP(1) / kSum
                VL(2) = KY(2) / LP(2) / kSum

            Case 5
                'Triangular
                n = 1
                ReDim Preserve P(I, J).Stresses(n)
                ReDim Preserve P(I, J).Nodes(n)
                ReDim Preserve P(I, J).Edges(n)

                ReDim KX(n)
                ReDim KY(n)
                ReDim VL(n)
                ReDim CR(n)
                ReDim VU(n)
                ReDim LP(n)

                P(I, J).Zone = n

                P(I, J).Nodes(0) = I + 1
                P(I, J).Edges(0) = J
                P(I, J).Nodes(1) = I
                P(I, J).Edges(1) = J - 1

                For k = 0 To n

                    'Set values
                    CR(k) = Math.Abs(P(I, J).X - P(P(I, J).Nodes(k), P(I, J).Edges(k)).X)
                    VU(k) = Math.Abs(P(I, J).Y - P(P(I, J).Nodes(k), P(I, J).Edges(k)).Y)
                    LP(k) = Math.Sqrt((Math.Pow(CR(k), 2.0#) + Math.Pow(VU(k), 2.0#)))

                    KX(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).kx
                    KY(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).ky

                Next k

                ' Only two weights are used. Example: KX(0)=2 and LP(0)=1 give 2, and KY(1)=1 and
                ' LP(1)=2 give 0.5. kSum is 2.5, so VL(0)=0.8 and VL(1)=0.2.
                kSum = KX(0) / LP(0) + KY(1) / LP(1)

                VL(0) = KX(0) / LP(0) / kSum
                VL(1) = KY(1) / LP(1) / kSum

            Case 6
                'Triangular
                n = 1
                ReDim Preserve P(I, J).Stresses(n)
                ReDim Preserve P(I, J).Nodes(n)
                ReDim Preserve P(I, J).Edges(n)

                ReDim KX(n)
                ReDim KY(n)
                ReDim VL(n)
                ReDim CR(n)
                ReDim VU(n)
                ReDim LP(n)

                P(I, J).Zone = n

                P(I, J).Nodes(0) = I
                P(I, J).Edges(0) = J - 1
                P(I, J).Nodes(1) = I - 1
                P(I, J).Edges(1) = J

                For k = 0 To n

                    'Set values
                    CR(k) = Math.Abs(P(I, J).X - P(P(I, J).Nodes(k), P(I, J).Edges(k)).X)
                    VU(k) = Math.Abs(P(I, J).Y - P(P(I, J).Nodes(k), P(I, J).Edges(k)).Y)
                    LP(k) = Math.Sqrt((Math.Pow(CR(k), 2.0#) + Math.Pow(VU(k), 2.0#)))

                    KX(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).kx
                    KY(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).ky

                Next k

                ' This has the same two-term form as case 5, but it uses ky of (I,J-1) and kx of
                ' (I-1,J).
                kSum = KY(0) / LP(0) + KX(1) / LP(1)

                VL(0) = KY(0) / LP(0) / kSum
                VL(1) = KX(1) / LP(1) / kSum

            Case 7
                'Regular, central column
                n = 3
                ReDim Preserve P(I, J).Stresses(n)
                ReDim Preserve P(I, J).Nodes(n)
                ReDim Preserve P(I, J).Edges(n)

                ReDim KX(n)
                ReDim KY(n)
                ReDim VL(n)
                ReDim CR(n)
                ReDim VU(n)
                ReDim LP(n)

                P(I, J).Zone = n

                P(I, J).Nodes(0) = I + 1
                P(I, J).Edges(0) = J
                P(I, J).Nodes(1) = I
                P(I, J).Edges(1) = J - 1
                P(I, J).Nodes(2) = I - 1
                P(I, J).Edges(2) = J
                P(I, J).Nodes(3) = I
                P(I, J).Edges(3) = J + 1

                For k = 0 To n

                    'Set values
                    CR(k) = Math.Abs(P(I, J).X - P(P(I, J).Nodes(k), P(I, J).Edges(k)).X)
                    VU(k) = Math.Abs(P(I, J).Y - P(P(I, J).Nodes(k), P(I, J).Edges(k)).Y)
                    LP(k) = Math.Sqrt((Math.Pow(CR(k), 2.0#) + Math.Pow(VU(k), 2.0#)))

                    KX(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).kx
                    KY(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).ky

                Next k

                ' The (I+1,J) and (I,J-1) terms are scaled by the same BinaryResources factor
                ' before normalising. For any nonzero kSum, the four weights still sum to 1
                ' whatever that factor is.
                kSum = BinaryResources.GetDouble(17) * KX(0) / LP(0) + BinaryResources.GetDouble(17) * KY(1) / LP(1) + KX(2) / LP(2) + KY(3) / LP(3)

                VL(0) = BinaryResources.GetDouble(17) * KX(0) / LP(0) / kSum
                VL(1) = BinaryResources.GetDouble(17) * KY(1) / LP(1) / kSum
                VL(2) = KX(2) / LP(2) / kSum
                VL(3) = KY(3) / LP(3) / kSum

            Case 8
                'Regular, central column
                n = 3
                ReDim Preserve P(I, J).Stresses(n)
                ReDim Preserve P(I, J).Nodes(n)
                ReDim Preserve P(I, J).Edges(n)

                ReDim KX(n)
                ReDim KY(n)
                ReDim VL(n)
                ReDim CR(n)
                ReDim VU(n)
                ReDim LP(n)

                P(I, J).Zone = n

                P(I, J).Nodes(0) = I + 1
                P(I, J).Edges(0) = J
                P(I, J).Nodes(1) = I
                P(I, J).Edges(1) = J - 1
                P(I, J).Nodes(2) = I - 1
                P(I, J).Edges(2) = J
                P(I, J).Nodes(3) = I
                P(I, J).Edges(3) = J + 1

                For k = 0 To n

                    'Set values
                    CR(k) = Math.Abs(P(I, J).X - P(P(I, J).Nodes(k), P(I, J).Edges(k)).X)
                    VU(k) = Math.Abs(P(I, J).Y - P(P(I, J).Nodes(k), P(I, J).Edges(k)).Y)
                    LP(k) = Math.Sqrt((Math.Pow(CR(k), 2.0#) + Math.Pow(VU(k), 2.0#)))

                    KX(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).kx
                    KY(k) = P(P(I, J).Nodes(k), P(I, J).Edges(k)).ky

                Next k

                ' This is the same as case 7, except the factor moves to the (I,J-1) and (I-1,J)
                ' terms.
                kSum = KX(0) / LP(0) + BinaryResources.GetDouble(17) * KY(1) / LP(1) + BinaryResources.GetDouble(17) * KX(2) / LP(2) + KY(3) / LP(3)

                VL(0) = KX(0) / LP(0) / kSum
                VL(1) = BinaryResources.GetDouble(17) * KY(1) / LP(1) / kSum
                VL(2) = BinaryResources.GetDouble(17) * KX(2) / LP(2) / kSum
                VL(3) = KY(3) / LP(3) / kSum

        End Select

        ' Only the weights reach the node. CR, VU, LP, KX and KY are local and are discarded on
        ' return.
        For k = 0 To n
            P(I, J).Stresses(k) = VL(k)
        Next k

    End Sub

    ''' <summary>
    ''' Performs the finite difference scheme to obtain a new estimate for the pressures in the groundwater or surface water system
    ''' </summary>
    Public Sub Perform_FiniteDifferenceFlowIterations(ByRef P(,) As FlowNode, ByVal Iter As Integer, ByRef Offset() As Integer)

        Dim K, i, Jj As Integer
        Dim K3 As Integer
        Dim K1, K0 As Double

        ' i runs over the first dimension of P and Jj over the second. J and I0 are their upper
        ' bounds.
        Dim J As Integer = P.GetUpperBound(0)
        Dim I0 As Integer = P.GetUpperBound(1)

        ' 0 To Iter runs Iter+1 full sweeps. New values go to H and are copied back only after the
        ' sweep, so every node reads its neighbours' Cohesion from the previous sweep, and update
        ' order within a sweep has no effect.
        For K = 0 To Iter
            For i = 0 To J
                ' For i = 0 and i = J, a top flag at second index I0-1 is copied to I0. Once set,
                ' it stays set in later sweeps and keeps that node from being updated.
                If (i = J Or i = 0) AndAlso P(i, I0 - 1).IsTop = True Then P(i, I0).IsTop = True 'Normal head at the blocks down the grid (I0 - 1)
                ' Entries below Offset(i) are neither updated nor copied back. Offset needs at
                ' least J+1 entries.
                For Jj = Offset(i) To I0
                    If P(i, Jj).IsActive AndAlso P(i, Jj).IsTop = False Then

                        ' K0 starts from a BinaryResources value rather than 0, and the weighted
                        ' sum is added onto it. K1 accumulates the weights, which normally total 1
                        ' when Stresses came from Set_StandardGWTboundary.
                        K0 = BinaryResources.GetDouble(8)
                        K1 = BinaryResources.GetDouble(8)

                        'For all the other grid blocks
                        For K3 = 0 To P(i, Jj).Zone
                            With P(P(i, Jj).Nodes(K3), P(i, Jj).Edges(K3))
                                ' Each term is a neighbour's previous value weighted by its share.
                                ' Example: weights 0.4, 0.2, 0.2, 0.2 with neighbour values 10, 5,
                                ' 5, 5 add 4+1+1+1=7.
                                K0 = K0 + P(P(i, Jj).Nodes(K3), P(i, Jj).Edges(K3)).Cohesion * P(i, Jj).Stresses(K3)
                                K1 = K1 + P(i, Jj).Stresses(K3)
                            End With
                        Next K3

                        If Double.IsNaN(K0) Then
                            K1 = K1
                        End If

                        ' H is the working value for this sweep. Neighbours keep seeing the old
                        ' Cohesion until the copy loop below, and a NaN stored here reaches them
                        ' in the next sweep.
                        P(i, Jj).H = K0

                        If P(i, Jj).IsSubmerged = True Then 'We have a fixed head in the boundary conditions
                            ' For submerged nodes, H is never allowed above the node's
                            ' FrictionAngle value; it can only be lowered to it.
                            P(i, Jj).H = System.Math.Min(P(i, Jj).H, P(i, Jj).FrictionAngle)
                        End If

                    End If
                Next Jj
            Next i

            'Set the solution
            For i = 0 To J
                For Jj = Offset(i) To I0
                    ' Every node from Offset(i) on is copied, including inactive and top nodes, so
                    ' their Cohesion becomes whatever H they hold.
                    P(i, Jj).Cohesion = P(i, Jj).H
                Next Jj
            Next i

        Next K
    End Sub

    ''' <summary>
    ''' Fills heads from a result set instead of iterating. It fetches the triangles for TimeStep
    ''' and sets each active, non-top node's H from its X and Y, without touching Cohesion.
    ''' </summary>
    Public Sub Perform_FiniteDifferenceFlowIterationsFEM(ByRef FEMsolution As SummaryTableBuilder.DesignSection, ByRef TimeStep As Integer, ByRef P(,) As FlowNode)

        Dim J As Integer = P.GetUpperBound(0)
        ' The Elements lookup below is a late-bound member call on ExtraData that passes the
        ' results folder, 1, TimeStep and the section itself. CType throws if the returned object
        ' is not a list of ResultTriangle.
        Dim I0 As Integer = P.GetUpperBound(1)
        'Get the triangles
        Dim Elements As List(Of HelixPile.ResultTriangle) = CType(CallByName(FEMsolution.ExtraData, TextDecoder.Decode("", 59530), CallType.Get, FEMsolution.FEMgetRegultsFolder(1), 1, TimeStep, FEMsolution), List(Of HelixPile.ResultTriangle))

        Dim i, Jj As Integer

        For i = 0 To J
            ' Unlike the iteration routine, this scans the whole second dimension from 0 and
            ' ignores Offset.
            For Jj = 0 To I0
                If P(i, Jj).IsActive AndAlso P(i, Jj).IsTop = False Then P(i, Jj).H = ImportHeadFromFEM(Elements, P(i, Jj).X, P(i, Jj).Y)
            Next Jj
        Next i

    End Sub

End Module
