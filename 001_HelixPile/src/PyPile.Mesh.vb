Partial Module MOD_PyPile
    Partial Public Class PyPile

        ''' <summary>
        ''' Builds this pile's OpenSees mesh from the stress points of stage ist, as ModelTclPilegroup,
        ''' TCLloads and the recorders then write it: one pile node per stress point, each with a fixed
        ''' soil node; beam elements between consecutive pile nodes on the section of their segment
        ''' (Lid); at every node a lateral p-y element and an axial t-z element (the point's
        ''' AxialSpring in compression and AxialSpringTension in tension); a bearing element at the toe
        ''' (TipPlate) and, unless the helices act as one cylinder (UseCylinderModeB), one at the node
        ''' nearest each helix; the stress-point soils for the p-y materials; and the pile's point and
        ''' distributed loads on its nodes and elements. Ids follow nodeid and elemid, which are
        ''' advanced past this pile; material ids follow the layout ModelTclPilegroup reserves after
        ''' matid (two p-y materials per node, then one t-z material per node, then the bearing
        ''' elements), and section ids follow sectionid; both are advanced by ModelTclPilegroup.
        ''' </summary>
        Public Sub ParseMeshPilegroup(ByRef nodeid As Integer, ByRef matid As Integer, ByRef elemid As Integer, ByRef sectionid As Integer, ByRef Mesh As MOD_HelicalPileResults.StressPoint, ByVal ist As Integer, ByRef TipPlate As HelicPlateResults, ByRef Plates() As HelicPlateResults, ByRef UseCylinderModeB As Boolean)
            clearMesh()
            PZElements.Clear()
            PZPlateElements.Clear()
            SoilLayersBySTP.Clear()

            Dim n As Integer = Mesh.Z.GetUpperBound(0)

            ' pile nodes and their fixed soil nodes, with the distance from the head
            Dim lTop As Double = 0
            For i As Integer = 0 To n
                Dim node As New meshNodePY(nodeid + i + 1, Mesh.X(i), Mesh.Y(i), Mesh.Z(i))
                Dim dPile As Double = Mesh.D_Shaft(i)
                If Mesh.D_FINS IsNot Nothing Then dPile = Math.Max(dPile, Mesh.D_FINS(i))
                node.D = dPile
                node.Dx = dPile
                node.Dy = dPile
                If i > 0 Then lTop += node.DistanceFromNode(PileNodes(i - 1))
                node.LfromTOP = lTop
                PileNodes.Add(node)
                restrictedNodes.Add(New meshNodePY(nodeid + n + i + 2, Mesh.X(i), Mesh.Y(i), Mesh.Z(i)))
            Next
            ' each node's springs act over half of each segment beside it
            For i As Integer = 0 To n
                Dim l As Double = 0
                If i > 0 Then l += 0.5 * PileNodes(i).DistanceFromNode(PileNodes(i - 1))
                If i < n Then l += 0.5 * PileNodes(i).DistanceFromNode(PileNodes(i + 1))
                PileNodes(i).ProjectionLength = l
            Next

            ' beam elements on the section of their segment
            For i As Integer = 1 To n
                Dim beam As New meshElement
                beam.id = elemid + i
                beam.Nodei = PileNodes(i - 1).id
                beam.Nodej = PileNodes(i).id
                Dim iSec As Integer = 0
                If Mesh.Lid IsNot Nothing Then iSec = Mesh.Lid(i - 1)
                beam.sectionId = sectionid + Math.Max(0, Math.Min(iSec, PileSections.Count - 1))
                PileElements.Add(beam)
            Next

            ' lateral p-y and axial t-z springs at every node
            For i As Integer = 0 To n
                Dim py As New meshElement
                py.id = elemid + n + i + 1
                py.Nodei = PileNodes(i).id
                py.Nodej = restrictedNodes(i).id
                PYElements.Add(py)
            Next
            For i As Integer = 0 To n
                Dim tz As New meshElement
                tz.id = elemid + 2 * n + i + 2
                tz.Nodei = PileNodes(i).id
                tz.Nodej = restrictedNodes(i).id
                tz.matId = matid + 2 * (n + 1) + i + 1
                If Mesh.AxialSpring IsNot Nothing Then tz.PYresponsep = Mesh.AxialSpring(i)
                If Mesh.AxialSpringTension IsNot Nothing Then tz.PYresponsen = Mesh.AxialSpringTension(i)
                PZElements.Add(tz)
            Next

            ' bearing at the toe and, when the helices bear one by one, at each helix
            AddBearingElement(TipPlate, n, ist, nodeid, matid, elemid, n)
            If Not UseCylinderModeB AndAlso Plates IsNot Nothing Then
                For Each plate As HelicPlateResults In Plates
                    If plate Is Nothing Then Continue For
                    AddBearingElement(plate, NearestPileNode(plate.X, plate.Y, plate.Z), ist, nodeid, matid, elemid, n)
                Next
            End If

            ' the soil of each stress point, for p-y materials taken from the stress points
            For i As Integer = 0 To n
                SoilLayersBySTP.Add(getSPTlayer(CSng(Mesh.SVtot(i)), Mesh.SL(i), CSng(Mesh.Z(i) - Depth0)))
            Next

            ' point loads on the nearest node, distributed loads on the elements they cover
            For Each load As NodeLoad In PointLoads
                Dim node As meshNodePY = PileNodes(NearestPileNode(load.CoordX, load.CoordY, load.CoordZ))
                node.LoadX += load.ForceX
                node.LoadY += load.ForceY
                node.LoadZ += load.ForceZ
                node.MomentX += load.MomentXX
                node.MomentY += load.MomentYY
            Next
            For Each load As trapezoidload In TrapezoidalLoads
                If load.FinishLength = load.StartLength Then Continue For
                For i As Integer = 1 To n
                    Dim a As Double = Math.Max(PileNodes(i - 1).LfromTOP, load.StartLength)
                    Dim b As Double = Math.Min(PileNodes(i).LfromTOP, load.FinishLength)
                    Dim elementLength As Double = PileNodes(i).LfromTOP - PileNodes(i - 1).LfromTOP
                    If b <= a OrElse elementLength <= 0 Then Continue For
                    Dim mid As Double = 0.5 * (a + b)
                    Dim r As Double = (mid - load.StartLength) / (load.FinishLength - load.StartLength)
                    Dim beam As meshElement = PileElements(i - 1)
                    beam.Px.Add(CSng((load.QXStart + r * (load.QXFinish - load.QXStart)) * (b - a)))
                    beam.Py.Add(CSng((load.QZStart + r * (load.QZFinish - load.QZStart)) * (b - a)))
                    beam.Pz.Add(CSng((load.QYStart + r * (load.QYFinish - load.QYStart)) * (b - a)))
                    beam.xl.Add(CSng((mid - PileNodes(i - 1).LfromTOP) / elementLength))
                Next
            Next

            nodeid += 2 * (n + 1)
            elemid += 3 * (n + 1) + PZPlateElements.Count
        End Sub

        ' A bearing (q-z) element at pile node iNode: the plate's compression and uplift curves of
        ' stage ist, numbered after the t-z springs.
        Private Sub AddBearingElement(ByRef plate As HelicPlateResults, ByVal iNode As Integer, ByVal ist As Integer, ByVal nodeid As Integer, ByVal matid As Integer, ByVal elemid As Integer, ByVal n As Integer)
            If plate Is Nothing OrElse plate.MyPY Is Nothing OrElse plate.MyPYtension Is Nothing Then Exit Sub
            If ist > plate.MyPY.GetUpperBound(0) OrElse ist > plate.MyPYtension.GetUpperBound(0) Then Exit Sub
            If plate.MyPY(ist).P Is Nothing OrElse plate.MyPYtension(ist).P Is Nothing Then Exit Sub
            Dim k As Integer = PZPlateElements.Count
            Dim qz As New meshElement
            qz.id = elemid + 3 * (n + 1) + k + 1
            qz.Nodei = PileNodes(iNode).id
            qz.Nodej = restrictedNodes(iNode).id
            qz.matId = matid + 3 * (n + 1) + k + 1
            qz.PYresponsep = plate.MyPY(ist)
            qz.PYresponsen = plate.MyPYtension(ist)
            PZPlateElements.Add(qz)
        End Sub

        ' The index of the pile node closest to the point (x, y, z).
        Private Function NearestPileNode(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Integer
            Dim best As Integer = 0
            Dim bestDistance As Double = Double.MaxValue
            For i As Integer = 0 To PileNodes.Count - 1
                Dim d As Double = (PileNodes(i).x - x) ^ 2 + (PileNodes(i).y - y) ^ 2 + (PileNodes(i).z - z) ^ 2
                If d < bestDistance Then
                    bestDistance = d
                    best = i
                End If
            Next
            Return best
        End Function

    End Class
End Module
