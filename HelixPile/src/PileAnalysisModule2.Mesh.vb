Partial Module PileAnalysisModule2
    Partial Public Class PileModel

        ''' <summary>
        ''' Builds this pile's OpenSees mesh from the stress points of stage ist, as ModelTclPilegroup,
        ''' TCLloads and the recorders then write it: one pile node per stress point, each with a fixed
        ''' soil node; beam elements between consecutive pile nodes on the section of their segment
        ''' (Lid); at every node a lateral p-y element and an axial t-z element (the point's
        ''' AxialSpring in compression and AxialSpringTension in tension); a bearing element at the toe
        ''' (TipPlate) and, when the helices bear one by one (helicalToe, as the slab model's callers set
        ''' it: True unless the cylinder capacity governs), one at the node nearest each helix; the stress-point soils for the p-y materials; and the pile's point and
        ''' distributed loads on its nodes and elements. Ids follow nodeid and elemid, which are
        ''' advanced past this pile; material ids follow the layout ModelTclPilegroup reserves after
        ''' matid (two p-y materials per node, then one t-z material per node, then the bearing
        ''' elements), and section ids follow sectionid; both are advanced by ModelTclPilegroup.
        ''' </summary>
        Public Sub ParseMeshPilegroup(ByRef nodeid As Integer, ByRef matid As Integer, ByRef elemid As Integer, ByRef sectionid As Integer, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByVal ist As Integer, ByRef TipPlate As MOD_Helical.HelicPlateResults, ByRef Plates() As MOD_Helical.HelicPlateResults, ByRef helicalToe As Boolean)
            clearMesh()
            SoilElements.Clear()
            BeamElements.Clear()
            NodeLayers.Clear()

            Dim n As Integer = stressPoint.Z.GetUpperBound(0)

            ' pile nodes and their fixed soil nodes, with the distance from the head
            Dim lTop As Double = 0
            For i As Integer = 0 To n
                Dim node As New meshNodePY(nodeid + i + 1, stressPoint.X(i), stressPoint.Y(i), stressPoint.Z(i))
                Dim dPile As Double = stressPoint.D_Shaft(i)
                If stressPoint.D_FINS IsNot Nothing Then dPile = Math.Max(dPile, stressPoint.D_FINS(i))
                node.D = dPile
                node.DeflectionX = dPile
                node.DeflectionY = dPile
                If i > 0 Then lTop += node.DistanceFromNode(Nodes(i - 1))
                node.LfromTOP = lTop
                Nodes.Add(node)
                FixedNodes.Add(New meshNodePY(nodeid + n + i + 2, stressPoint.X(i), stressPoint.Y(i), stressPoint.Z(i)))
            Next
            ' each node's springs act over half of each segment beside it
            For i As Integer = 0 To n
                Dim l As Double = 0
                If i > 0 Then l += 0.5 * Nodes(i).DistanceFromNode(Nodes(i - 1))
                If i < n Then l += 0.5 * Nodes(i).DistanceFromNode(Nodes(i + 1))
                Nodes(i).ProjectionLength = l
            Next

            ' beam elements on the section of their segment
            For i As Integer = 1 To n
                Dim beam As New ElementRecord
                beam.id = elemid + i
                beam.LocalY = Nodes(i - 1).id
                beam.LocalZ = Nodes(i).id
                Dim iSec As Integer = 0
                If stressPoint.Lid IsNot Nothing Then iSec = stressPoint.Lid(i - 1)
                beam.Kind = sectionid + Math.Max(0, Math.Min(iSec, _sections.Count - 1))
                Elements.Add(beam)
            Next

            ' lateral p-y and axial t-z springs at every node
            For i As Integer = 0 To n
                Dim py As New ElementRecord
                py.id = elemid + n + i + 1
                py.LocalY = Nodes(i).id
                py.LocalZ = FixedNodes(i).id
                SecondaryItems.Add(py)
            Next
            For i As Integer = 0 To n
                Dim tz As New ElementRecord
                tz.id = elemid + 2 * n + i + 2
                tz.LocalY = Nodes(i).id
                tz.LocalZ = FixedNodes(i).id
                tz.matId = matid + 2 * (n + 1) + i + 1
                If stressPoint.AxialSpring IsNot Nothing Then tz.Profile = stressPoint.AxialSpring(i)
                If stressPoint.AxialSpringTension IsNot Nothing Then tz.Counterpart = stressPoint.AxialSpringTension(i)
                SoilElements.Add(tz)
            Next

            ' bearing at the toe and, when the helices bear one by one, at each helix
            AddBearingElement(TipPlate, n, ist, nodeid, matid, elemid, n)
            If helicalToe AndAlso Plates IsNot Nothing Then
                For Each plate As MOD_Helical.HelicPlateResults In Plates
                    If plate Is Nothing Then Continue For
                    AddBearingElement(plate, NearestPileNode(plate.X, plate.Y, plate.Z), ist, nodeid, matid, elemid, n)
                Next
            End If

            ' the soil of each stress point, for p-y materials taken from the stress points
            For i As Integer = 0 To n
                NodeLayers.Add(getSPTlayer(CSng(stressPoint.SVtot(i)), stressPoint.SL(i), CSng(stressPoint.Z(i) - GroundLevel)))
            Next

            ' point loads on the nearest node, distributed loads on the elements they cover
            For Each load As NodeLoad In PointLoads
                Dim node As meshNodePY = Nodes(NearestPileNode(load.CoordX, load.CoordY, load.CoordZ))
                node.LoadX += load.ForceX
                node.LoadY += load.ForceY
                node.LoadZ += load.ForceZ
                node.MomentX += load.MomentXX
                node.MomentY += load.MomentYY
            Next
            For Each load As trapezoidload In _trapezoidLoads
                If load.FinishLength = load.StartLength Then Continue For
                For i As Integer = 1 To n
                    Dim a As Double = Math.Max(Nodes(i - 1).LfromTOP, load.StartLength)
                    Dim b As Double = Math.Min(Nodes(i).LfromTOP, load.FinishLength)
                    Dim elementLength As Double = Nodes(i).LfromTOP - Nodes(i - 1).LfromTOP
                    If b <= a OrElse elementLength <= 0 Then Continue For
                    Dim mid As Double = 0.5 * (a + b)
                    Dim r As Double = (mid - load.StartLength) / (load.FinishLength - load.StartLength)
                    Dim beam As ElementRecord = Elements(i - 1)
                    beam.Px.Add(CSng((load.QXStart + r * (load.QXFinish - load.QXStart)) * (b - a)))
                    beam.LoadsY.Add(CSng((load.QZStart + r * (load.QZFinish - load.QZStart)) * (b - a)))
                    beam.Pz.Add(CSng((load.QYStart + r * (load.QYFinish - load.QYStart)) * (b - a)))
                    beam.LoadsZ.Add(CSng((mid - Nodes(i - 1).LfromTOP) / elementLength))
                Next
            Next

            nodeid += 2 * (n + 1)
            elemid += 3 * (n + 1) + BeamElements.Count
        End Sub

        ' A bearing (q-z) element at pile node iNode: the plate's compression and uplift curves of
        ' stage ist, numbered after the t-z springs.
        Private Sub AddBearingElement(ByRef plate As MOD_Helical.HelicPlateResults, ByVal iNode As Integer, ByVal ist As Integer, ByVal nodeid As Integer, ByVal matid As Integer, ByVal elemid As Integer, ByVal n As Integer)
            If plate Is Nothing OrElse plate.MyPY Is Nothing OrElse plate.MyPYtension Is Nothing Then Exit Sub
            If ist > plate.MyPY.GetUpperBound(0) OrElse ist > plate.MyPYtension.GetUpperBound(0) Then Exit Sub
            If plate.MyPY(ist).P Is Nothing OrElse plate.MyPYtension(ist).P Is Nothing Then Exit Sub
            Dim k As Integer = BeamElements.Count
            Dim qz As New ElementRecord
            qz.id = elemid + 3 * (n + 1) + k + 1
            qz.LocalY = Nodes(iNode).id
            qz.LocalZ = FixedNodes(iNode).id
            qz.matId = matid + 3 * (n + 1) + k + 1
            qz.Profile = plate.MyPY(ist)
            qz.Counterpart = plate.MyPYtension(ist)
            BeamElements.Add(qz)
        End Sub

        ' The index of the pile node closest to the point (x, y, z).
        Private Function NearestPileNode(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Integer
            Dim best As Integer = 0
            Dim bestDistance As Double = Double.MaxValue
            For i As Integer = 0 To Nodes.Count - 1
                Dim d As Double = (Nodes(i).x - x) ^ 2 + (Nodes(i).y - y) ^ 2 + (Nodes(i).z - z) ^ 2
                If d < bestDistance Then
                    bestDistance = d
                    best = i
                End If
            Next
            Return best
        End Function

        ''' <summary>
        ''' Hands this pile's soil springs (from ParseMeshPilegroup) to the DeepFEM model: at every pile node
        ''' below the ground, a fixed six-way spring on the pile segment through the node, whose two lateral
        ''' materials are the node's p-y curves (its stress-point soil, else the soil layer at its depth, over
        ''' the node's width and tributary length) and whose axial material is its t-z curve; each curve
        ''' becomes a multilinear elastic material of the model, and the rotations take material 1 (the
        ''' model's unit elastic material). Node coordinates are rounded to digits, as the segments are;
        ''' a node within tolerance of a segment's line counts as on it.
        ''' </summary>
        Public Sub recordUniaxialMatsDeepFEM(ByRef model As FeModelImporter, ByRef pile3D As FEpile3D, ByRef pile As MOD_Helical.Helical_Pile, ByVal digits As Integer, ByVal tolerance As Double)
            Dim nextMat As Integer = 1
            For Each m As FEuniaxialmaterial In model.UniaxialMaterials
                nextMat = Math.Max(nextMat, m.MatID + 1)
            Next
            For i As Integer = 0 To Nodes.Count - 1
                If Nodes(i).z > GroundLevel Then Continue For
                Dim x As Double = Math.Round(Nodes(i).x, digits), y As Double = Math.Round(Nodes(i).y, digits), z As Double = Math.Round(Nodes(i).z, digits)
                Dim segment As FEgenericBeam3D = Nothing
                For Each seg As FEgenericBeam3D In pile3D.pileSegments
                    Dim along As Double = Math.Sqrt((x - seg.xs) ^ 2 + (y - seg.ys) ^ 2 + (z - seg.zs) ^ 2) + Math.Sqrt((x - seg.xf) ^ 2 + (y - seg.yf) ^ 2 + (z - seg.zf) ^ 2)
                    Dim length As Double = Math.Sqrt((seg.xf - seg.xs) ^ 2 + (seg.yf - seg.ys) ^ 2 + (seg.zf - seg.zs) ^ 2)
                    If along - length <= Math.Max(tolerance, 10 ^ -digits) Then
                        segment = seg
                        Exit For
                    End If
                Next
                If segment Is Nothing Then Continue For

                Dim soil As Layer = Nothing
                If i < NodeLayers.Count Then soil = NodeLayers(i)
                If soil Is Nothing Then
                    For Each l As Layer In _layers
                        If l.StartDepth >= Nodes(i).z And Nodes(i).z > l.EndDepth Then
                            soil = l
                            Exit For
                        End If
                    Next
                End If

                Dim mats() As Integer = {1, 1, 1, 1, 1, 1}
                If soil IsNot Nothing Then
                    Dim widths() As Double = {Nodes(i).DeflectionX, Nodes(i).DeflectionY}
                    For d As Integer = 0 To 1
                        Dim pFem() As Object = Nothing, uFem() As Object = Nothing
                        soil.MaterialRecorderDeepFEM(pFem, uFem, nextMat, Nodes(i).z, widths(d), Nodes(i).ProjectionLength, theta)
                        If pFem Is Nothing OrElse uFem Is Nothing Then Continue For
                        Dim stress(pFem.GetUpperBound(0)) As Double, strain(uFem.GetUpperBound(0)) As Double
                        For k As Integer = 0 To stress.GetUpperBound(0)
                            stress(k) = CDbl(pFem(k))
                        Next
                        For k As Integer = 0 To strain.GetUpperBound(0)
                            strain(k) = CDbl(uFem(k))
                        Next
                        model.UniaxialMaterials.Add(New FEUniaxialMultiLinearElastic(nextMat, strain, stress))
                        mats(d) = nextMat
                        nextMat += 1
                    Next
                End If
                If i < SoilElements.Count AndAlso SoilElements(i).Profile.P IsNot Nothing AndAlso SoilElements(i).Counterpart.P IsNot Nothing Then
                    Dim force() As Double = Nothing, disp() As Double = Nothing
                    If SoilElements(i).recordUniaxialMaterialsDeepFEM(force, disp) Then
                        model.UniaxialMaterials.Add(New FEUniaxialMultiLinearElastic(nextMat, disp, force))
                        mats(2) = nextMat
                        nextMat += 1
                    End If
                End If
                segment.addBeamToFixedSpringConnection(x, y, z, pile3D.isActive, mats)
            Next
        End Sub

    End Class
End Module
