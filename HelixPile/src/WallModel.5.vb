Partial Module WallModel
    Partial Public Class WallSegment

        ''' <summary>
        ''' Draws each item of this segment into the plan view. It resolves both end nodes and
        ''' rebuilds the hit-test strip through SetDetectionPath. Then, for each item of the model
        ''' umq, it shifts the item's anchor by wall type, converts it from segment-local to world
        ''' coordinates and then to pixels, and passes it to DrawPlan_WallSingle. vd is ByRef, so
        ''' the value left after the last item goes back to the caller. Any exception, including the
        ''' one for a zero-length segment, lands in the empty Catch and stops drawing silently.
        ''' </summary>
        Public Sub DrawPlan_FromItems(ByRef ddg As Graphics, ByRef opl As List(Of NodeTools.Node), ByRef cls As List(Of GeometryHelpers.NodeWithLayers), ByRef amv As GraphDrawing2.GraphSettings, ByRef bwq As ProjectInfoHelper.ProjectInfo2, ByRef os As Integer, ByRef ot As Integer, ByRef qv As Double, ByRef qw As Double, ByRef aad As Double, ByRef aae As Double, ByRef yq As Double, ByRef vd As Boolean, ByRef yg As Boolean, ByRef yp As Boolean, ByRef bsh As Drawing2D.GraphicsPath, ByRef aam As Drawing2D.GraphicsPath, Optional ByRef njk As Integer = 0, Optional ByRef umq As CountryLookup.ProjectModel = Nothing)

            Dim py1 As Double
            Dim qy1 As Double
            Dim ry1 As Double
            Dim sy1 As Double
            Dim ox As Integer
            Dim oy As Integer
            Dim kl As Color = Color.Empty

            Try


                ' IsVar1 and IsVar2 choose which list each end index reads: False reads opl, True
                ' reads cls. The index is used unchecked, so it must be valid for the chosen list.
                If Me.IsVar1 = False Then
                    py1 = opl(Me.StartNodeId).X
                    qy1 = opl(Me.StartNodeId).Y
                Else
                    py1 = cls(Me.StartNodeId).X
                    qy1 = cls(Me.StartNodeId).Y
                End If

                If Me.IsVar2 = False Then
                    ry1 = opl(Me.EndNodeId).X
                    sy1 = opl(Me.EndNodeId).Y
                Else
                    ry1 = cls(Me.EndNodeId).X
                    sy1 = cls(Me.EndNodeId).Y
                End If

                ' Coincident ends give no direction. Throwing here jumps to the empty Catch, so
                ' such a segment draws nothing and its DetectionPath is not rebuilt.
                If py1 = ry1 And qy1 = sy1 Then
                    Throw New Exception()
                End If


                Dim ph = Math.Sqrt((ry1 - py1) ^ 2 + (sy1 - qy1) ^ 2)

                Dim nj As Double

                ' The end point is passed first here, while ResetItemsFromDSwall passes the start
                ' first. nj is in radians and is reused as the offset direction in
                ' SetDetectionPath.
                nj = GeometryHelpers.FindAnglefromX(ry1, sy1, py1, qy1)

                ' Dividing by about π/2 and multiplying by 90 turns radians into degrees, then 270
                ' is added. Example: nj = π/2 gives 90 + 270 = 360, and nj = 0 gives 270.
                Dim aok As Double = nj * 90 / 1.570796 + 3 * 90

                Dim segEx As DeepExLink.WallSegmentDx

                ' The detection strip is twice yq wide, in model units before scaling.
                Dim my As Double = yq * 2
                SetDetectionPath(py1, qy1, ry1, sy1, nj, my, amv, qv, qw)

                Dim br As List(Of DeepExLink.WallItemDx) = Me.GetItemList(umq)
                segEx = Me.GetSegmentDx(umq)

                For i = 0 To br.Count - 1
                    Dim sTag As String = br(i).GetSectionTag
                    Dim rox As DeepExLink.Vertex = br(i).Transform.Position

                    ' The item position plus its wall section's reference point gives the anchor
                    ' in segment-local coordinates. The += works on a clone of the item's
                    ' position.
                    Dim wp As DeepExLink.Vertex = br(i).GetWallSection.GetReferencePoint()
                    Dim wPoint As DeepExLink.Vertex = rox.Clone
                    wPoint += wp

                    ' umq is dereferenced here, so a call that leaves umq at its default Nothing
                    ' ends in the Catch. A tag with no match gives a negative index, which the
                    ' next line clamps to 0, so the first wall section is used.
                    Dim wsInd As Integer = WallDesign.GetWallSectionIndexByTag(umq.Walls, sTag)
                    wsInd = Math.Max(wsInd, 0)


                    Dim wss = umq.Walls(wsInd)

                    Dim w1 As Double

                    ' The wall type sets the anchor and vd. Type 0 forces vd True. Type 1 takes vd
                    ' from isAlternate and shifts X by the item's full X dimension. Type 4 centres
                    ' the anchor in X and Y. Type 5 forces vd False and centres Y. Types 2 and 4
                    ' leave vd alone, so they keep the value from the previous item or from the
                    ' caller.
                    Select Case wss.WallType
                        Case 0
                            vd = True
                        Case 1
                            vd = br(i).isAlternate
                            w1 = wss.Sheet.FlangeWidth * aae / aad
                            wPoint.x += br(i).Dimension.x
                        Case 2
                            w1 = wss.S / 2
                        Case 3
                            w1 = 0 * wss.S / 2
                        Case 4
                            wPoint.x += br(i).Dimension.X / 2
                            wPoint.y += br(i).Dimension.Y / 2
                        Case 5
                            vd = False
                            wPoint.y += br(i).Dimension.Y / 2
                    End Select

                    ' The type-specific shifts above are applied before this conversion, so they
                    ' run along the segment's own axes.
                    wPoint = segEx.TransformLocalCoordsToWorld(wPoint)

                    ' World to pixels: X counts from Xmin, and Y is flipped by measuring down from
                    ' Ymax, both offset by qv and qw. Assigning to an Integer rounds. Example:
                    ' XScale 2, Xmin 0, qv 10 and x 5 give ox 20.
                    ox = qv + amv.XScale * (wPoint.x - amv.Xmin)
                    oy = qw + amv.YScale * (amv.Ymax - wPoint.y)

                    ' Type 3 items take vd from their template: an index above 0 draws with vd
                    ' False, and 0 or below with vd True.
                    If wss.WallType <> 3 Then
                        PlanDrawing.PlanRenderer.DrawPlan_WallSingle(ddg, wss, aok, ox, oy, vd, aae, aad, kl, yg, yp, bsh, aam, umq, amv)
                    Else
                        If br(i).GetTemplateIndex > 0 Then
                            vd = False
                        Else
                            vd = True
                        End If
                        PlanDrawing.PlanRenderer.DrawPlan_WallSingle(ddg, wss, aok, ox, oy, vd, aae, aad, kl, yg, yp, bsh, aam, umq, amv)
                    End If


                Next

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Rebuilds DetectionPath as a closed pixel-space quadrilateral. It is made of the segment
        ''' from (aoj, aok) to (aol, aom) and a parallel edge shifted by aoo along (sin aon, cos
        ''' aon). The shape is created on first use and its Path is replaced on each call, so it
        ''' matches the last settings passed in.
        ''' </summary>
        Public Sub SetDetectionPath(ByRef aoj As Double, ByRef aok As Double, ByRef aol As Double, ByRef aom As Double, ByRef aon As Double, ByRef aoo As Double, ByRef axb As GraphDrawing2.GraphSettings, ByRef ery As Integer, ByRef erz As Integer)
            If Me.DetectionPath Is Nothing Then Me.DetectionPath = New PathDetection.PathShape(0, 0, 0, 0)
            ' Uses the same world-to-pixel mapping as DrawPlan_FromItems: ery and erz are the
            ' pixel origin, Y is flipped through Ymax, and each result is rounded to Integer.
            Dim eb As Integer = ery + axb.XScale * (aoj - axb.Xmin)
            Dim ec As Integer = erz + axb.YScale * (axb.Ymax - aok)
            Dim ed As Integer = ery + axb.XScale * (aol - axb.Xmin)
            Dim ee As Integer = erz + axb.YScale * (axb.Ymax - aom)

            Dim msx, msy As Integer

            Dim msx1, msy1 As Integer

            ' The offset is added to model X before scaling, but to the already flipped Y term.
            ' Example: aon = 0 leaves X unchanged and moves both offset corners by aoo * YScale
            ' pixels in Y.
            msx = ery + axb.XScale * (aoj + aoo * Math.Sin(aon) - axb.Xmin)
            msy = erz + axb.YScale * (axb.Ymax - aok + aoo * Math.Cos(aon))
            msx1 = ery + axb.XScale * (aol + aoo * Math.Sin(aon) - axb.Xmin)
            msy1 = erz + axb.YScale * (axb.Ymax - aom + aoo * Math.Cos(aon))

            ' The corners go start, end, offset end, offset start, and CloseFigure returns to the
            ' start, so the outline runs around the strip instead of across it.
            Me.DetectionPath.Path = New Drawing2D.GraphicsPath
            Me.DetectionPath.Path.AddLine(eb, ec, ed, ee)
            Me.DetectionPath.Path.AddLine(ed, ee, msx1, msy1)
            Me.DetectionPath.Path.AddLine(msx1, msy1, msx, msy)
            Me.DetectionPath.Path.CloseFigure()
        End Sub

        ''' <summary>
        ''' Returns True when either end refers to idx in the list that isVar selects. If no end
        ''' matches, the Boolean default False is returned.
        ''' </summary>
        Public Function IsConnectedToNodeIndex(ByRef idx As Integer, ByRef isVar As Boolean) As Boolean
            If Me.IsVar1 = isVar Then
                If Me.StartNodeId = idx Then Return True
            End If

            If Me.IsVar2 = isVar Then
                If Me.EndNodeId = idx Then Return True
            End If
        End Function

        ''' <summary>
        ''' Call this after the node at idx has been removed from the list that isVar selects. Each
        ''' end whose index lies above idx drops by one so it still names the same node. Example:
        ''' idx 3 turns an end index of 5 into 4. An end equal to idx is left unchanged, so segments
        ''' on the deleted node need IsConnectedToNodeIndex handling first.
        ''' </summary>
        Public Sub ResetNodesForDeletedNode(ByRef idx As Integer, ByRef isVar As Boolean)
            If Me.IsVar1 = isVar Then
                If Me.StartNodeId > idx Then
                    Me.StartPT.NodeIndex -= 1
                End If
            End If

            If Me.IsVar2 = isVar Then
                If Me.EndNodeId > idx Then
                    Me.EndPT.NodeIndex -= 1
                End If
            End If
        End Sub


        ''' <summary>
        ''' Rebuilds Items for a wall section. The plan length is split into wi equal bays no longer
        ''' than the spacing. Items.Transform is set to the start point and direction, and one item
        ''' is placed per bay boundary at local X = i * length / wi. The method returns unchanged
        ''' when both ends coincide in plan. The tag comes from
        ''' CountryLookup.Project3D.Walls(indWSec), not from Wall.
        ''' </summary>
        Public Sub ResetItemsFromDSwall(ByRef Wall As WallDesign.Wall, ByRef nodes As List(Of NodeTools.Node), ByRef varNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef ecs As ProjectInfoHelper.ProjectInfo2, ByVal DoNotResetElevation As Boolean, ByRef DoNotResetLast As Boolean, ByRef indWSec As Integer)

            Dim px, py, pz As Double
            Dim px1, py1, pz1 As Double

            If Me.IsVar1 = False Then
                px = nodes(Me.StartNodeId).X
                py = nodes(Me.StartNodeId).Y
                pz = nodes(Me.StartNodeId).Z
            Else
                px = varNodes(Me.StartNodeId).X
                py = varNodes(Me.StartNodeId).Y
                pz = varNodes(Me.StartNodeId).Z(0)
            End If

            If Me.IsVar2 = False Then
                px1 = nodes(Me.EndNodeId).X
                py1 = nodes(Me.EndNodeId).Y
                pz1 = nodes(Me.EndNodeId).Z
            Else
                px1 = varNodes(Me.EndNodeId).X
                py1 = varNodes(Me.EndNodeId).Y
                pz1 = varNodes(Me.StartNodeId).Z(0)
            End If

            If px = px1 And py = py1 Then Exit Sub

            Dim wi As Integer

            Dim pt As Double = Math.Sqrt((px1 - px) ^ 2 + (py1 - py) ^ 2)
            ' The spacing is Wall.S, except for type 1 walls, which use the sheet flange width
            ' times the project span.
            Dim pp As Double = Wall.S

            If Wall.WallType = 1 Then
                pp = Wall.Sheet.FlangeWidth * ecs.Span
            End If

            ' Assigning the quotient to an Integer rounds it, with halves going to even, so wi can
            ' end up one below the exact count.
            wi = pt / pp

            ' If rounding left the bays longer than the spacing, one bay is added. Example: length
            ' 10 and spacing 3 give wi = 3, but 3.33 > 3, so wi becomes 4 with items every 2.5.
            ' When the length is under half the spacing, wi is 0, 10 / 0 is infinite, and wi
            ' becomes 1.
            If Math.Round(pt / wi, 2) > Math.Round(pp, 2) Then
                wi += 1
                Dim namss As Double = pt / wi
            End If

            Dim ang As Double = GeometryHelpers.FindAnglefromX(px, py, px1, py1)
            ang = ang * 180 / Math.PI

            Items.Transform.Position.x = px
            Items.Transform.Position.y = py
            Items.Transform.Position.z = pz
            Items.Transform.Rotation.z = ang

            ' FirstIndex is 1 unless DoNotResetElevation is True, in which case it is 0. fd is wi
            ' - 1 unless DoNotResetLast is True, in which case it is wi. Example: wi = 4 and
            ' length 10 with both False gives items at 2.5, 5 and 7.5, and with both True it also
            ' adds items at 0 and 10.
            Dim fd As Integer = wi
            Dim FirstIndex As Integer

            If DoNotResetElevation = False Then FirstIndex = 1

            If DoNotResetLast = False Then fd = wi - 1

            ' The existing items are discarded, so any per-item settings are lost, and each new
            ' item gets only a name, a section tag and a local X.
            Items.ItemList.Clear()

            For i = FirstIndex To fd
                Dim item1 As New DeepExLink.WallItemDx
                item1.Name = Me.Name & " Item " & i
                item1.SectionTag = CountryLookup.Project3D.Walls(indWSec).Tag

                item1.Transform.Position.x = i * pt / wi

                Items.ItemList.Add(item1)
            Next
        End Sub

        ''' <summary>
        ''' Returns a new node copied from the start end's source list, with a connector's Z taken
        ''' from its first entry. A custom start elevation replaces Z.
        ''' </summary>
        Public Function GetStartVertexDX(ByRef nodeList As List(Of NodeTools.Node), ByRef connectorList As List(Of GeometryHelpers.NodeWithLayers)) As NodeTools.Node
            Dim kk As New NodeTools.Node(False)
            If Me.IsVar1 = False Then
                kk.X = nodeList(Me.StartNodeId).X
                kk.Y = nodeList(Me.StartNodeId).Y
                kk.Z = nodeList(Me.StartNodeId).Z
                kk.TAG = nodeList(Me.StartNodeId).TAG
            Else
                kk.X = connectorList(Me.StartNodeId).X
                kk.Y = connectorList(Me.StartNodeId).Y
                kk.Z = connectorList(Me.StartNodeId).Z(0)
                kk.TAG = connectorList(Me.StartNodeId).TAG
            End If

            If Me.UseCustomElevationStart Then kk.Z = Me.StartElevation
            Return kk
        End Function

        Public Function GetStartVertexNode3D(ByRef nodeList As List(Of NodeTools.Node), ByRef connectorList As List(Of GeometryHelpers.NodeWithLayers)) As SlabReinforcement.SlabPoint
            Dim kk As New SlabReinforcement.SlabPoint
            If Me.IsVar1 = False Then
                kk.X = nodeList(Me.StartNodeId).X
                kk.Y = nodeList(Me.StartNodeId).Y
                kk.Z = nodeList(Me.StartNodeId).Z
                kk.TAG = nodeList(Me.StartNodeId).TAG
            Else
                kk.X = connectorList(Me.StartNodeId).X
                kk.Y = connectorList(Me.StartNodeId).Y
                kk.Z = connectorList(Me.StartNodeId).Z(0)
                kk.TAG = connectorList(Me.StartNodeId).TAG
            End If

            If Me.UseCustomElevationStart Then kk.Z = Me.StartElevation
            Return kk
        End Function


        ''' <summary>
        ''' Returns the start vertex as the two-argument overload does. When AddItemsZ is set, the Z
        ''' of the first item in Items is added, provided there is one.
        ''' </summary>
        Public Function GetStartVertexDX(ByRef nodeList As List(Of NodeTools.Node), ByRef connectorList As List(Of GeometryHelpers.NodeWithLayers), ByVal AddItemsZ As Boolean, ByRef umq As CountryLookup.ProjectModel) As NodeTools.Node
            Dim kk As New NodeTools.Node(False)

            If Me.IsVar1 = False Then
                kk.X = nodeList(Me.StartNodeId).X
                kk.Y = nodeList(Me.StartNodeId).Y
                kk.Z = nodeList(Me.StartNodeId).Z
                kk.TAG = nodeList(Me.StartNodeId).TAG
            Else
                kk.X = connectorList(Me.StartNodeId).X
                kk.Y = connectorList(Me.StartNodeId).Y
                kk.Z = connectorList(Me.StartNodeId).Z(0)
                kk.TAG = connectorList(Me.StartNodeId).TAG
            End If

            If Me.UseCustomElevationStart Then kk.Z = Me.StartElevation

            If AddItemsZ Then
                If Items IsNot Nothing AndAlso Items.ItemList IsNot Nothing AndAlso Items.ItemList.Count > 0 Then
                    kk.Z += Items.ItemList.Item(0).Transform.Position.z
                End If

            End If

            Return kk
        End Function


        ''' <summary>
        ''' When AdditemsZ is set, this also adds the first item's Z, so both ends shift by the same
        ''' amount as in GetStartVertexDX.
        ''' </summary>
        Public Function GetEndVertexDX(ByRef nodeList As List(Of NodeTools.Node), ByRef connectorList As List(Of GeometryHelpers.NodeWithLayers), ByVal AdditemsZ As Boolean) As NodeTools.Node
            Dim kk As New NodeTools.Node(False)

            If Me.IsVar2 = False Then
                kk.X = nodeList(Me.EndNodeId).X
                kk.Y = nodeList(Me.EndNodeId).Y
                kk.Z = nodeList(Me.EndNodeId).Z
                kk.TAG = nodeList(Me.EndNodeId).TAG
            Else
                kk.X = connectorList(Me.EndNodeId).X
                kk.Y = connectorList(Me.EndNodeId).Y
                kk.Z = connectorList(Me.EndNodeId).Z(0)
                kk.TAG = connectorList(Me.EndNodeId).TAG
            End If

            If Me.UseCustomElevationStart Then kk.Z = Me.EndElevation

            If AdditemsZ Then
                If Items IsNot Nothing AndAlso Items.ItemList IsNot Nothing AndAlso Items.ItemList.Count > 0 Then
                    kk.Z += Items.ItemList.Item(0).Transform.Position.z
                End If

            End If

            Return kk
        End Function

        Public Function GetEndVertexDX(ByRef nodeList As List(Of NodeTools.Node), ByRef connectorList As List(Of GeometryHelpers.NodeWithLayers)) As NodeTools.Node
            Dim kk As New NodeTools.Node(False)

            If Me.IsVar2 = False Then
                kk.X = nodeList(Me.EndNodeId).X
                kk.Y = nodeList(Me.EndNodeId).Y
                kk.Z = nodeList(Me.EndNodeId).Z
                kk.TAG = nodeList(Me.EndNodeId).TAG
            Else
                kk.X = connectorList(Me.EndNodeId).X
                kk.Y = connectorList(Me.EndNodeId).Y
                kk.Z = connectorList(Me.EndNodeId).Z(0)
                kk.TAG = connectorList(Me.EndNodeId).TAG
            End If

            If Me.UseCustomElevationStart Then kk.Z = Me.EndElevation

            Return kk
        End Function
        Public Function GetEndVertexNode3D(ByRef nodeList As List(Of NodeTools.Node), ByRef connectorList As List(Of GeometryHelpers.NodeWithLayers)) As SlabReinforcement.SlabPoint
            Dim kk As New SlabReinforcement.SlabPoint

            If Me.IsVar2 = False Then
                kk.X = nodeList(Me.EndNodeId).X
                kk.Y = nodeList(Me.EndNodeId).Y
                kk.Z = nodeList(Me.EndNodeId).Z
                kk.TAG = nodeList(Me.EndNodeId).TAG
            Else
                kk.X = connectorList(Me.EndNodeId).X
                kk.Y = connectorList(Me.EndNodeId).Y
                kk.Z = connectorList(Me.EndNodeId).Z(0)
                kk.TAG = connectorList(Me.EndNodeId).TAG
            End If

            If Me.UseCustomElevationStart Then kk.Z = Me.EndElevation

            Return kk
        End Function

        ''' <summary>
        ''' Projects (a, b) onto the infinite plan line through both vertices and returns the plan
        ''' distance from the start vertex to that point, with kk receiving the projected
        ''' coordinates. The result is never negative, so points beyond either end also give
        ''' positive values.
        ''' </summary>
        Public Function DistanceFromStartAtProjection(ByRef a As Double, ByRef b As Double, ByRef TR As List(Of NodeTools.Node), ByRef tri As List(Of GeometryHelpers.NodeWithLayers)) As Double
            Dim kk As New NodeTools.Node(False)
            Dim ik As NodeTools.Node = Me.GetStartVertexDX(TR, tri)
            Dim em As NodeTools.Node = Me.GetEndVertexDX(TR, tri)
            GeometryHelpers.Projection_PointToLine(ik.X, ik.Y, em.X, em.Y, a, b, kk.X, kk.Y)
            Return Math.Sqrt((kk.X - ik.X) ^ 2 + (kk.Y - ik.Y) ^ 2)
        End Function

        ''' <summary>
        ''' Linked segments read DA(DS_Index).MyWallIndex(W_Index) from the perimeter sd, or
        ''' DA(DSindex).MyWallIndex(WallIndex) when UseCustomDS is set. Unlinked segments return
        ''' WallSectionIndex. The perimeter lookup runs before the override, so sd's indices must be
        ''' in range even with UseCustomDS.
        ''' </summary>
        Public Function ReturnWallSegmentWallSectionIndex(ByRef sd As WallModel.WallPerimeter, ByRef DA() As SummaryTableBuilder.DesignSection) As Integer
            Dim ar As Integer

            If Me.DoNotLinkToDesignSection = False Then
                Dim iiu As Integer = DA(sd.DS_Index).MyWallIndex(sd.W_Index)
                If Me.UseCustomDS = True Then
                    iiu = DA(Me.DSindex).MyWallIndex(Me.WallIndex)
                End If
                ar = iiu
            Else
                ar = Me.WallSectionIndex
            End If
            Return ar
        End Function
        ''' <summary>
        ''' Unlinked segments return Length1, and linked ones return the design wall's L.
        ''' ReturnBaseWallLengthEND differs only in using Length2, so start and end depths can
        ''' differ only for unlinked segments.
        ''' </summary>
        Public Function ReturnBaseWallLength(ByRef sd As WallModel.WallPerimeter, ByRef DA() As SummaryTableBuilder.DesignSection) As Double
            Dim ar As Double

            If Me.DoNotLinkToDesignSection = True Then
                Return Me.Length1
            Else
                Dim iiu As Double
                If Me.UseCustomDS = True Then
                    iiu = DA(Me.DSindex).Walls(Me.WallIndex).MyWall.L
                Else
                    iiu = DA(sd.DS_Index).MyWall(sd.W_Index).L
                End If
                ar = iiu
            End If
            Return ar
        End Function
        Public Function ReturnBaseWallLengthEND(ByRef sd As WallModel.WallPerimeter, ByRef DA() As SummaryTableBuilder.DesignSection) As Double
            Dim ar As Double

            If Me.DoNotLinkToDesignSection = True Then
                Return Me.Length2
            Else
                Dim iiu As Double
                If Me.UseCustomDS = True Then
                    iiu = DA(Me.DSindex).Walls(Me.WallIndex).MyWall.L
                Else
                    iiu = DA(sd.DS_Index).MyWall(sd.W_Index).L
                End If
                ar = iiu
            End If
            Return ar
        End Function
        ''' <summary>
        ''' Unlinked segments read the width of section WallSectionIndex in CountryLookup.Project3D,
        ''' and linked ones read the design wall's WallWidth.
        ''' </summary>
        Public Function ReturnBaseWallWidth(ByRef sd As WallModel.WallPerimeter, ByRef DA() As SummaryTableBuilder.DesignSection) As Double
            Dim ar As Double

            If Me.DoNotLinkToDesignSection = True Then
                Return CountryLookup.Project3D.Walls(Me.WallSectionIndex).Width
            Else
                Dim iiu As Double
                If Me.UseCustomDS = True Then
                    iiu = DA(Me.DSindex).Walls(Me.WallIndex).MyWall.WallWidth
                Else
                    ' sd is ByRef, so clamping a negative W_Index to 0 also changes the caller's
                    ' perimeter.
                    If sd.W_Index < 0 Then sd.W_Index = 0

                    iiu = DA(sd.DS_Index).MyWall(sd.W_Index).WallWidth
                End If
                ar = iiu
            End If
            Return ar
        End Function

        Public Function ReturnSegmentPlanLength(ByRef nodeList As List(Of NodeTools.Node), ByRef connectorList As List(Of GeometryHelpers.NodeWithLayers)) As Double
            Dim kA As NodeTools.Node = GetStartVertexDX(nodeList, connectorList)
            Dim kE As NodeTools.Node = GetEndVertexDX(nodeList, connectorList)
            Return Math.Sqrt((kA.X - kE.X) ^ 2 + (kA.Y - kE.Y) ^ 2)
        End Function

        Public Function GetAngleFromXrad(ByRef nodeList As List(Of NodeTools.Node), ByRef connectorList As List(Of GeometryHelpers.NodeWithLayers)) As Double
            Dim kA As NodeTools.Node = GetStartVertexDX(nodeList, connectorList)
            Dim kE As NodeTools.Node = GetEndVertexDX(nodeList, connectorList)
            GetAngleFromXrad = GeometryHelpers.FindAnglefromX(kA, kE)
        End Function

        ''' <summary>
        ''' Adds 90 degrees to the start-to-end angle and returns that unit vector in plan with Z 0.
        ''' Example: an angle of 0 gives (cos 90°, sin 90°, 0) = (0, 1, 0).
        ''' </summary>
        Public Function GetNormalVector(ByRef nodeList As List(Of NodeTools.Node), ByRef connectorList As List(Of GeometryHelpers.NodeWithLayers)) As SlabReinforcement.SlabPoint
            Dim ang As Double
            Dim kA As NodeTools.Node = GetStartVertexDX(nodeList, connectorList)
            Dim kE As NodeTools.Node = GetEndVertexDX(nodeList, connectorList)

            ang = GeometryHelpers.FindAnglefromX(kA, kE)

            ang += Math.PI / 2

            Return New SlabReinforcement.SlabPoint With {
                .X = Math.Cos(ang),
                .Y = Math.Sin(ang),
                .Z = 0
            }

        End Function

        ''' <summary>
        ''' Both arguments go through CStr and CInt, so values that do not convert throw here.
        ''' </summary>
        Public Sub SetTag(ByVal Wpui As Object, ByVal WSind As Object)
            Me.Tag = CStr(LegacyProjectImporter.ProjectHelpers.GetWallSegmentTagByIndex(CStr(Wpui), CInt(WSind)))
        End Sub

        ''' <summary>
        ''' Collects the X of each reference point DxLink returns for Tag, with no cache, the flag
        ''' False and 0. It returns an empty list when DxLink returns Nothing. The overloads below
        ''' differ only in passing hw with the flag True and a ParenCache.
        ''' </summary>
        Public Function GetPositionOfSingleWallItems(ByRef umq As CountryLookup.ProjectModel) As List(Of Double)

            Dim lst As New List(Of Double)
            Dim er As List(Of DeepExLink.Vertex) = umq.DxLink.GetSegmentReferencePoints(Tag, Nothing, False, 0, False)

            If er IsNot Nothing Then
                For Each ee As DeepExLink.Vertex In er
                    lst.Add(ee.x)
                Next
            End If

            Return lst

        End Function

        Public Function GetPositionOfSingleWallItems(ByRef hw As Double, ByRef umq As CountryLookup.ProjectModel) As List(Of Double)

            Dim lst As New List(Of Double)
            Dim er As List(Of DeepExLink.Vertex) = umq.DxLink.GetSegmentReferencePoints(Tag, Nothing, True, hw, False)

            If er IsNot Nothing Then
                For Each ee As DeepExLink.Vertex In er
                    lst.Add(ee.x)
                Next
            End If

            Return lst

        End Function


        Public Function GetPositionOfSingleWallItems(ByVal hw As Double, ByRef ParenCache As System.Collections.Generic.List(Of Integer), ByRef umq As CountryLookup.ProjectModel) As List(Of Double)

            Dim lst As New List(Of Double)
            Dim er As List(Of DeepExLink.Vertex) = umq.DxLink.GetSegmentReferencePoints(Tag, ParenCache, True, hw, False)
            If er IsNot Nothing Then
                For Each ee As DeepExLink.Vertex In er
                    lst.Add(ee.x)
                Next
            End If

            Return lst

        End Function


        ''' <summary>
        ''' Turns the item reference points into world nodes. Local X runs along the wall and Z is
        ''' added to the start Z, then the list is rotated by the wall angle and moved to the start
        ''' vertex. With WallSection, the vertices are added when no point already sits on them.
        ''' </summary>
        Public Function GetWallItemPositionTop(ByRef umq As CountryLookup.ProjectModel, ByVal WallSection As Boolean, Optional ZTopoNeeded As Boolean = False) As List(Of NodeTools.Node)
            Dim VStart, VEnd As NodeTools.Node
            VStart = Me.GetStartVertexDX(umq.Nodes, umq.Connectors, True, umq)
            VEnd = Me.GetEndVertexDX(umq.Nodes, umq.Connectors, True)
            ' lh is the start Z including the first item's Z. It is passed to DxLink and also
            ' added to every point's Z.
            Dim lh As Double = VStart.Z

            Dim parentCache As List(Of Integer) = Nothing
            Dim er As List(Of DeepExLink.Vertex) = umq.DxLink.GetSegmentReferencePoints(Tag, parentCache, False, lh, False)

            ' If DxLink returns no points, the model is reinitialised from the project and asked
            ' once more.
            If er Is Nothing Then
                umq.InitializeFromProject()
                er = umq.DxLink.GetSegmentReferencePoints(Tag, parentCache, False, lh, False)
            End If

            ' ZTopoNeeded subtracts each item's wall-section draw offset from the point with the
            ' same index. Only indices present in both lists are shifted, and items whose tag
            ' matches no wall are skipped.
            If ZTopoNeeded Then
                If er IsNot Nothing Then
                    Dim ths = Me.GetSegmentDx(umq)
                    Dim kik = ths.GetItemList()
                    Dim idr As Integer

                    Dim phz As Integer


                    idr = er.Count - 1

                    If kik IsNot Nothing Then
                        phz = kik.Count - 1
                        For dfx = 0 To phz
                            If dfx <= idr Then
                                Dim a1 = kik(dfx)
                                Dim aewSTr = a1.GetWallSection.getTag
                                Dim re = WallDesign.Wall.ReturnIndexFromTag(umq.Walls, aewSTr)
                                If re >= 0 Then
                                    er(dfx).x -= umq.Walls(re).GetDrawOffset(umq.GeneralInfo).X
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            Dim lst As New List(Of NodeTools.Node)

            Dim ang As Double = GeometryHelpers.FindAnglefromX(VStart, VEnd)

            ' From here on, er must be non-empty, because this loop and er(0) below read it.
            For Each v1 In er
                lst.Add(New NodeTools.Node(False) With {.X = v1.x, .Y = 0, .Z = v1.z + lh})
            Next

            Dim fStart, fEnd As Boolean

            fStart = False
            fEnd = False

            Dim PlanLength As Double = GeometryHelpers.Node_DistancePlan(VStart, VEnd)

            ' fStart needs an exact 0, while fEnd compares values rounded to two decimals.
            ' Example: a plan length of 7.996 and a last X of 8.0 both round to 8.00, so VEnd is
            ' not added again.
            If er(0).x = 0 Then fStart = True
            If Math.Round(er(er.Count - 1).x, 2) = Math.Round(PlanLength, 2) Then fEnd = True

            If Not ang = 0 Then
                GeometryHelpers.Rotate_CoordinatesMult(lst, 0, 0, ang)
            End If

            For Each v1 In lst
                v1.X += VStart.X
                v1.Y += VStart.Y
            Next

            If WallSection = True Then
                If fStart = False Then
                    lst.Insert(0, VStart)
                End If

                If fEnd = False Then
                    lst.Add(VEnd)
                End If

            End If

            ' If the first and last nodes share X exactly, every node takes that X, and the same
            ' is done for Y. Example: on a wall from (5, 0) to (5, 10), middle points rotated to
            ' 5.0000000001 are set back to 5.
            If lst.Count > 1 Then
                If lst(0).X = lst(lst.Count - 1).X Then
                    For i = 1 To lst.Count - 1
                        lst(i).X = lst(0).X
                    Next
                End If

                If lst(0).Y = lst(lst.Count - 1).Y Then
                    For i = 1 To lst.Count - 1
                        lst(i).Y = lst(0).Y
                    Next
                End If
            End If

            Return lst
        End Function


    End Class

End Module
