' Builds ground-line profiles for design-section walls from the project's first topographic
' surface, and sets wall item elevations from that same surface or from a given level. For each
' section side, a plan line is laid out from the wall position along AngleFromY.
' GenerateTopoSectionPointElevationList cuts the DTM along that line and returns nodes carrying
' elevations. Those nodes become chart DataPoints, with X measured along the section and Y as
' elevation; they are padded, sorted and de-duplicated, then written into stage surface arrays
' through SetSurfaceArrayFromList. Every lookup reads project.TopoSurfaces(0).GetDtm(), so the DTM
' must already exist; only GetInitialSurfaceElevationAtPoint rebuilds it when it is missing.
Imports Newtonsoft
Imports Newtonsoft.Json
Imports ObbeNiaMark2.Dtm

Partial Module CountryLookup
    Partial Public Class ProjectModel

        ''' <summary>
        ''' Rebuilds the right-hand ground line of every stage of a section from topo, or from
        ''' fixedElevation when useFixedElevation is set. Stage 0 receives the raw profile. Each
        ''' later stage receives the same profile, clipped so it never rises above that stage's
        ''' existing first elevation.
        ''' </summary>
        Public Shared Sub GenerateSurfacePointsDSfromTopoRight(ByRef section As SummaryTableBuilder.DesignSection, ByRef project As ProjectModel, Optional ByVal wallIndex As Integer = 0, Optional ByVal useFixedElevation As Boolean = False, Optional ByVal fixedElevation As Double = 0.0)
            Dim startNode As NodeTools.Node = New NodeTools.Node(False) With {
                .X = section.Walls(0).MyWall.X,
                .Y = section.Walls(0).MyWall.Y
            }
            Dim angle As Double = section.AngleFromY
            Dim startOffset As Double = section.Walls(wallIndex).Stages(0).RightSurface(0).X - section.Walls(wallIndex).MyWall.X
            Dim startX As Double = section.Walls(0).Stages(wallIndex).RightSurface(0).X
            Dim endNode As NodeTools.Node = New NodeTools.Node(False)
            Dim sectionLength As Double = section.Walls(wallIndex).Stages(0).GetRightXLimit() - section.Walls(0).Stages(0).RightSurface(0).X
            Dim offsetFactor As Double = 8.0
            GeometryHelpers.OffSetNode(startNode, startOffset, angle, offsetFactor)
            GeometryHelpers.Copy_Node3D(startNode, endNode)
            offsetFactor = 8.0
            GeometryHelpers.OffSetNode(endNode, sectionLength, angle, offsetFactor)
            Dim baseLevel As Double = project.BaseElevation
            ' Returns Nothing when no topo or DTM is available, and an empty list when the cut
            ' finds nothing; both cases are handled below.
            Dim topoNodes As List(Of NodeTools.Node) = ProjectModel.GenerateTopoSectionPointElevationList(startNode, endNode, project, baseLevel)
            ' With a fixed elevation the method still works without topo: a two-node line from
            ' startNode to endNode is made, and every node is then flattened to fixedElevation.
            If useFixedElevation Then
                If topoNodes Is Nothing Then
                    topoNodes = New List(Of NodeTools.Node)
                    Call topoNodes.Add(startNode.Clone(False))
                    Call topoNodes.Add(endNode.Clone(False))
                End If

                For Each topoNode As NodeTools.Node In topoNodes
                    topoNode.Z = fixedElevation
                Next

            End If

            If Not (topoNodes Is Nothing) AndAlso topoNodes.Count <> 0 Then
                Dim points As New List(Of GraphDrawing2.DataPoint)
                Dim lastNode As Integer = topoNodes.Count - 1
                For index As Integer = 0 To lastNode
                    ' Chart X is the plan distance from startNode added to startX. For example, a
                    ' node 3.2 from the start with startX 10.5 gives X 13.7. Y is rounded to 2
                    ' decimals.
                    Dim distance As Double = GeometryHelpers.Node_DistancePlan(topoNodes(index), startNode)
                    Dim pointX As Double = distance + startX
                    Dim point As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint With {
                        .X = pointX,
                        .Y = Math.Round(topoNodes(index).Z, 2)
                    }
                    Call points.Add(point)
                Next

                If points(0).X <= startX Then
                    Dim firstPoint As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint()
                    firstPoint.X = startX
                    firstPoint.Y = Math.Round(points(0).Y, 2)
                    Call points.Insert(0, firstPoint)
                End If

                ' Pairwise exchange sort into ascending X. SwapDpoints works on local copies, so
                ' both values are written back into the list.
                If points.Count > 1 Then
                    For i As Integer = 0 To topoNodes.Count - 2
                        For j As Integer = i + 1 To topoNodes.Count - 1
                            If points(j).X < points(i).X Then
                                Dim first As GraphDrawing2.DataPoint = points(j)
                                Dim second As GraphDrawing2.DataPoint = points(i)
                                Call GeometryHelpers.SwapDpoints(first, second)
                                points(j) = first
                                points(i) = second
                            End If
                        Next

                    Next

                    ' Runs backwards so that RemoveAt does not shift indices not yet visited. Of
                    ' several equal X values, the first is kept; for example, X 10.5, 10.5, 12
                    ' drops the second 10.5.
                    For i As Integer = points.Count - 1 To 1 Step -1
                        If points(i).X = points(i - 1).X Then
                            Call points.RemoveAt(i)
                        End If
                    Next

                End If

                ' A single point cannot go through SetSurfaceArrayFromList, which would leave the
                ' array as Nothing. Instead, every existing right-surface point of every stage is
                ' flattened to that elevation.
                If points.Count = 1 Then
                    Dim lastIndex As Integer = section.Walls(wallIndex).Stages(0).RightSurface.GetUpperBound(0)
                    For k As Integer = 0 To lastIndex
                        section.Walls(wallIndex).Stages(0).RightSurface(k).Y = points(0).Y
                    Next

                    Dim lastStage As Integer = section.GetNumberOfStages()
                    For stageIndex As Integer = 1 To lastStage
                        For k As Integer = 0 To section.Walls(wallIndex).Stages(stageIndex).RightSurface.GetUpperBound(0)
                            section.Walls(wallIndex).Stages(stageIndex).RightSurface(k).Y = points(0).Y
                        Next
                    Next

                Else
                    Call ProjectModel.SetSurfaceArrayFromList(section.Walls(wallIndex).Stages(0).RightSurface, points)

                    For stageIndex As Integer = 1 To section.GetNumberOfStages()
                        Dim stagePoints As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
                        ' Read before this stage's array is replaced. Each profile Y is capped at
                        ' it: with stageTop 95, a topo Y of 98 becomes 95 while a Y of 93 stays
                        ' 93.
                        Dim stageTop As Double = section.Walls(0).Stages(stageIndex).RightSurface(0).Y

                        For k As Integer = 0 To points.Count - 1
                            Call stagePoints.Add(New GraphDrawing2.DataPoint() With {
                                .X = points(k).X,
                                .Y = Math.Min(points(k).Y, stageTop)
                            })
                        Next

                        Call ProjectModel.SetSurfaceArrayFromList(section.Walls(0).Stages(stageIndex).RightSurface, stagePoints)
                    Next

                End If

                ' The first right point is forced to the left ground level so both sides meet at
                ' the wall. Later stages are capped at that level so they cannot start above it.
                Dim surfaceLevel As Double = section.Walls(0).Stages(0).GetSurfaceELleft()
                section.Walls(0).Stages(0).RightSurface(0).Y = surfaceLevel

                For stageIndex As Integer = 1 To section.GetNumberOfStages()
                    section.Walls(0).Stages(stageIndex).RightSurface(0).Y = Math.Min(section.Walls(0).Stages(stageIndex).RightSurface(0).Y, surfaceLevel)
                Next

            End If
        End Sub

        ''' <summary>
        ''' Variant of the right-side build that keeps topo elevations unrounded and does not clip
        ''' later stages. With stage &lt; 0 every stage gets the same profile; otherwise only the
        ''' given stage is rewritten. The result is copied onto the left surface of the next wall.
        ''' </summary>
        Public Shared Sub GenerateSurfacePointsDSfromTopoRightNoExcavation(ByRef section As SummaryTableBuilder.DesignSection, ByRef project As ProjectModel, ByRef stage As Integer, Optional ByVal wallIndex As Integer = 0)
            Dim startNode As NodeTools.Node = New NodeTools.Node(False) With {
                .X = section.Walls(0).MyWall.X,
                .Y = section.Walls(0).MyWall.Y
            }
            Dim angle As Double = section.AngleFromY
            Dim startOffset As Double = section.Walls(wallIndex).Stages(0).RightSurface(0).X - section.Walls(wallIndex).MyWall.X
            Dim startX As Double = section.Walls(0).Stages(wallIndex).RightSurface(0).X
            Dim endNode As NodeTools.Node = New NodeTools.Node(False)
            Dim sectionLength As Double = section.Walls(wallIndex).Stages(0).GetRightXLimit() - section.Walls(0).Stages(0).RightSurface(0).X
            Dim offsetFactor As Double = 8.0
            GeometryHelpers.OffSetNode(startNode, startOffset, angle, offsetFactor)
            GeometryHelpers.Copy_Node3D(startNode, endNode)
            offsetFactor = 8.0
            GeometryHelpers.OffSetNode(endNode, sectionLength, angle, offsetFactor)
            Dim baseLevel As Double = project.BaseElevation
            Dim topoNodes As List(Of NodeTools.Node) = ProjectModel.GenerateTopoSectionPointElevationList(startNode, endNode, project, baseLevel)
            If Not (topoNodes Is Nothing) AndAlso topoNodes.Count <> 0 Then
                Dim points As New List(Of GraphDrawing2.DataPoint)
                Dim lastNode As Integer = topoNodes.Count - 1
                For index As Integer = 0 To lastNode
                    Dim distance As Double = GeometryHelpers.Node_DistancePlan(topoNodes(index), startNode)
                    Dim pointX As Double = distance + startX
                    Dim point As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint With {
                        .X = pointX,
                        .Y = topoNodes(index).Z
                    }
                    Call points.Add(point)
                Next

                ' Same startX anchoring as the right-side build, except that only one duplicate is
                ' dropped, at index 1. No sort is applied, so the order from the topo cut is
                ' relied on.
                If points(0).X <= startX Then
                    Dim firstPoint As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint()
                    firstPoint.X = startX
                    firstPoint.Y = points(0).Y
                    Call points.Insert(0, firstPoint)
                End If

                If points.Count > 1 AndAlso points(0).X = points(1).X Then
                    Call points.RemoveAt(1)
                End If

                If stage < 0 Then
                    ProjectModel.SetSurfaceArrayFromList(section.Walls(wallIndex).Stages(0).RightSurface, points)

                    ' Each stage gets its own new list of copied points, so no list is shared
                    ' between stages.
                    For stageIndex As Integer = 1 To section.GetNumberOfStages()
                        Dim stagePoints As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
                        Dim lastPoint As Integer = points.Count - 1
                        For k As Integer = 0 To lastPoint
                            Call stagePoints.Add(New GraphDrawing2.DataPoint() With {
                                .X = points(k).X,
                                .Y = points(k).Y
                            })
                        Next

                        Call ProjectModel.SetSurfaceArrayFromList(section.Walls(wallIndex).Stages(stageIndex).RightSurface, stagePoints)
                    Next

                    ' Stage 0 starts at the left ground level. Every other stage is limited to
                    ' that level.
                    Dim surfaceLevel As Double = section.Walls(0).Stages(0).GetSurfaceELleft()
                    section.Walls(wallIndex).Stages(0).RightSurface(0).Y = surfaceLevel

                    For stageIndex As Integer = 1 To section.GetNumberOfStages()
                        section.Walls(wallIndex).Stages(stageIndex).RightSurface(0).Y = Math.Min(section.Walls(wallIndex).Stages(stageIndex).RightSurface(0).Y, surfaceLevel)
                    Next

                    ' Gives the next wall a left surface that matches this wall's right surface,
                    ' for stages 0 to GetNumberOfStages.
                    If wallIndex < section.GetNumberOfWalls() Then
                        For stageIndex As Integer = 0 To section.GetNumberOfStages()
                            StageArrayUtils.Copy_Surface(section.Walls(wallIndex).Stages(stageIndex).RightSurface, section.Walls(wallIndex + 1).Stages(stageIndex).LeftSurface)
                        Next

                    End If

                Else
                    ProjectModel.SetSurfaceArrayFromList(section.Walls(wallIndex).Stages(stage).RightSurface, points)
                    Dim stageIndex As Integer = stage
                    Dim stagePoints As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
                    Dim lastPoint As Integer = points.Count - 1

                    For k As Integer = 0 To lastPoint
                        Call stagePoints.Add(New GraphDrawing2.DataPoint() With {
                            .X = points(k).X,
                            .Y = points(k).Y
                        })
                    Next

                    Call ProjectModel.SetSurfaceArrayFromList(section.Walls(wallIndex).Stages(stageIndex).RightSurface, stagePoints)

                    Dim surfaceLevel As Double = section.Walls(0).Stages(0).GetSurfaceELleft()
                    section.Walls(wallIndex).Stages(0).RightSurface(0).Y = surfaceLevel
                    section.Walls(wallIndex).Stages(stageIndex).RightSurface(0).Y = Math.Min(section.Walls(wallIndex).Stages(stageIndex).RightSurface(0).Y, surfaceLevel)
                    If wallIndex < section.GetNumberOfWalls() Then
                        Call StageArrayUtils.Copy_Surface(section.Walls(wallIndex).Stages(stageIndex).RightSurface, section.Walls(wallIndex + 1).Stages(stageIndex).LeftSurface)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the left-hand ground line between ProjectInfo.Left and wall 0 from topo, or
        ''' from fixedElevation. With stage &lt; 0 all stages are written; otherwise only the given
        ''' stage is written, clamped to the last stage index.
        ''' </summary>
        Public Shared Sub GenerateSurfacePointsDSfromTopoLeft(ByRef section As SummaryTableBuilder.DesignSection, ByRef project As ProjectModel, Optional ByVal stage As Integer = -1, Optional ByVal useFixedElevation As Boolean = False, Optional ByVal fixedElevation As Double = 0.0)
            Dim startNode As NodeTools.Node = New NodeTools.Node(False)
            Dim wallNode As NodeTools.Node = New NodeTools.Node(False) With {
                .X = section.Walls(0).MyWall.X,
                .Y = section.Walls(0).MyWall.Y
            }
            ' The topo line runs from a point set back from the wall by the distance to the
            ' section's left edge, at 90 degrees plus AngleFromY, to the wall itself.
            Dim offsetDistance As Double = section.Walls(0).MyWall.X - section.ProjectInfo.Left
            Dim offsetAngle As Double = 90 + section.AngleFromY
            Call GeometryHelpers.Copy_Node3D(wallNode, startNode)
            Dim offsetFactor As Double = 8.0
            Call GeometryHelpers.OffSetNode(startNode, offsetDistance, offsetAngle, offsetFactor)
            Dim baseLevel As Double = project.BaseElevation
            Dim topoNodes As List(Of NodeTools.Node) = ProjectModel.GenerateTopoSectionPointElevationList(startNode, wallNode, project, baseLevel)
            If useFixedElevation Then
                If topoNodes Is Nothing Then
                    topoNodes = New List(Of NodeTools.Node)
                    Call topoNodes.Add(startNode.Clone(False))
                    Call topoNodes.Add(wallNode.Clone(False))
                End If

                For Each topoNode As NodeTools.Node In topoNodes
                    topoNode.Z = fixedElevation
                Next

            End If

            If Not (topoNodes Is Nothing) AndAlso topoNodes.Count <> 0 Then
                Dim points As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
                Dim lastNode As Integer = topoNodes.Count - 1

                For index As Integer = 0 To lastNode
                    ' X is measured back from the wall and rounded to 2 decimals. For example,
                    ' wall X 20 and a plan distance of 4.25 give 15.75.
                    Dim distance As Double = GeometryHelpers.Node_DistancePlan(topoNodes(index), wallNode)
                    Dim pointX As Double = wallNode.X - distance
                    Dim roundedX As Double = Math.Round(pointX, 2)
                    Call points.Add(New GraphDrawing2.DataPoint() With {
                        .X = roundedX,
                        .Y = Math.Round(topoNodes(index).Z, 2)
                    })
                Next

                ' Extends the profile flat to the section's left edge when topo stops short of it.
                If points(0).X > section.ProjectInfo.Left Then
                    Dim firstPoint As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint()
                    firstPoint.X = section.ProjectInfo.Left
                    firstPoint.Y = Math.Round(points(0).Y, 2)
                    Call points.Insert(0, firstPoint)
                End If

                Dim lastPoint As Integer = points.Count - 1
                ' Likewise extends the profile flat to the wall when topo stops before it.
                If points(lastPoint).X < wallNode.X Then
                    Dim endPoint As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint()
                    endPoint.X = wallNode.X
                    endPoint.Y = Math.Round(points(lastPoint).Y, 2)
                    Call points.Add(endPoint)
                End If

                If points.Count > 1 Then
                    For i As Integer = 0 To topoNodes.Count - 2
                        For j As Integer = i + 1 To topoNodes.Count - 1
                            If points(j).X < points(i).X Then
                                Dim first As GraphDrawing2.DataPoint = points(j)
                                Dim second As GraphDrawing2.DataPoint = points(i)
                                Call GeometryHelpers.SwapDpoints(first, second)
                                points(j) = first
                                points(i) = second
                            End If
                        Next

                    Next

                    For i As Integer = points.Count - 1 To 1 Step -1
                        If points(i).X = points(i - 1).X Then
                            Call points.RemoveAt(i)
                        End If
                    Next

                End If

                ' The branch is chosen on the number of topo nodes, not on the padded point count.
                ' A single topo node flattens the existing left surfaces to its elevation instead
                ' of replacing them.
                If topoNodes.Count > 1 Then
                    If stage < 0 Then
                        Dim lastStage As Integer = section.GetNumberOfStages()

                        For stageIndex As Integer = 0 To lastStage
                            ProjectModel.SetSurfaceArrayFromList(section.Walls(0).Stages(stageIndex).LeftSurface, points)
                        Next

                    Else
                        ' Clamps an out-of-range stage: stage 7 on a section with 4 stages writes
                        ' stage 4.
                        Dim stageIndex As Integer = Math.Min(stage, section.GetNumberOfStages())
                        ProjectModel.SetSurfaceArrayFromList(section.Walls(0).Stages(stageIndex).LeftSurface, points)
                    End If

                ElseIf stage < 0 Then
                    Dim lastStage As Integer = section.GetNumberOfStages()

                    For stageIndex As Integer = 0 To lastStage
                        Dim lastIndex As Integer = section.Walls(0).Stages(stageIndex).LeftSurface.GetUpperBound(0)

                        For k As Integer = 0 To lastIndex
                            section.Walls(0).Stages(stageIndex).LeftSurface(k).Y = points(0).Y
                        Next

                    Next

                Else
                    Dim stageIndex As Integer = Math.Min(stage, section.GetNumberOfStages())
                    Dim lastIndex As Integer = section.Walls(0).Stages(stageIndex).LeftSurface.GetUpperBound(0)

                    For k As Integer = 0 To lastIndex
                        section.Walls(0).Stages(stageIndex).LeftSurface(k).Y = points(0).Y
                    Next

                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the topo elevation at a plan point, interpolated inside the DTM triangle that
        ''' contains it. When there is no topo or the point lies in no triangle, it returns the left
        ''' ground level of wall 0, stage 0, in the first design section.
        ''' </summary>
        Public Shared Function GetInitialSurfaceElevationAtPoint(ByRef pointX As Double, ByRef pointY As Double, ByRef project As ProjectModel) As Double
            If project.TopoSurfaces IsNot Nothing AndAlso project.TopoSurfaces(0).TopoPoints IsNot Nothing AndAlso project.TopoSurfaces(0).TopoPoints.Points IsNot Nothing Then
                Dim dtm As sDtm = New sDtm()
                dtm = project.TopoSurfaces(0).GetDtm()
                ' A missing DTM is rebuilt by refreshing topo points and surfaces through DxLink,
                ' then re-running InitialSurface, before the DTM is fetched again.
                If dtm Is Nothing Then
                    Call project.DxLink.UpdateTopoPoints(project)
                    Call project.DxLink.UpdateSurfaces(project)
                    Call project.InitialSurface()
                    dtm = project.TopoSurfaces(0).GetDtm()
                End If

                Dim point As New sDtmVertexL With {
                    .x = pointX,
                    .y = pointY
                }
                Dim triangles As List(Of sDtmTriangleL) = dtm.FindTriangleContainingPointInRange(point, True, dtm.VertexSearchRange)
                If Not (triangles Is Nothing) AndAlso triangles.Count > 0 Then
                    Dim elevation As Double = dtm.InterpolatePointElevationInTriangle(point.x, point.y, triangles(0).id)
                    Return elevation
                End If
            End If

            Return project.DesignSections(0).Walls(0).Stages(0).GetSurfaceELleft()
        End Function

        ''' <summary>
        ''' Sets the elevation of each item in a wall segment to the ground level at that item's
        ''' world position. The value is stored relative to the segment's own Z. Items that fall
        ''' outside every DTM triangle keep their current elevation.
        ''' </summary>
        Public Shared Sub AdjustWallSegmentElevationsForTopo(ByRef segment As WallModel.WallSegment, ByRef project As ProjectModel)
            If project.TopoSurfaces IsNot Nothing AndAlso project.TopoSurfaces(0).TopoPoints IsNot Nothing AndAlso project.TopoSurfaces(0).TopoPoints.Points IsNot Nothing Then
                Dim dtm As sDtm = New sDtm()
                dtm = project.TopoSurfaces(0).GetDtm()
                If dtm Is Nothing Then Return
                Dim segmentDx As DeepExLink.WallSegmentDx = segment.GetSegmentDx(project)
                If Not (segmentDx Is Nothing) Then
                    For Each item As DeepExLink.WallItemDx In segmentDx.ItemList
                        Dim segmentZ As Double = segmentDx.Transform.Position.z
                        ' Item positions are local to the segment, so they are transformed to
                        ' world X/Y before the DTM lookup.
                        Dim world As DeepExLink.Vertex = segmentDx.TransformLocalCoordsToWorld(New DeepExLink.Vertex() With {
                            .x = item.Transform.Position.x,
                            .y = item.Transform.Position.y
                        })
                        Dim point As sDtmVertexL = New sDtmVertexL With {
                            .x = world.x,
                            .y = world.y
                        }
                        Dim triangles As List(Of sDtmTriangleL) = dtm.FindTriangleContainingPointInRange(point, True, dtm.VertexSearchRange)
                        If Not (triangles Is Nothing) AndAlso triangles.Count > 0 Then
                            item.useAbsoluteElevation = False
                            ' Stored as an offset from the segment base and rounded. For example,
                            ' ground 102.456 with segment Z 100 gives 2.46.
                            item.Transform.Position.z = dtm.InterpolatePointElevationInTriangle(point.x, point.y, triangles(0).id) - segmentZ
                            item.Transform.Position.z = Math.Round(item.Transform.Position.z, 2)
                        End If
                    Next

                End If

            End If
        End Sub

        ''' <summary>
        ''' Puts every item of every segment in the perimeter at one absolute elevation, stored
        ''' relative to each segment's Z. Unless skipModelUpdate is set, it then pushes each segment
        ''' into the model one at a time.
        ''' </summary>
        Public Shared Sub AdjustWallPerimeterElevationsToSpecifiedEL(ByRef perimeter As WallModel.WallPerimeter, ByRef project As ProjectModel, ByRef elevation As Double, Optional ByVal skipModelUpdate As Boolean = False)
            For Each segment As WallModel.WallSegment In perimeter.SEGS
                segment.UseIndividualElements = True
                Dim segmentDx As DeepExLink.WallSegmentDx = segment.GetSegmentDx(project)
                If Not (segmentDx Is Nothing) Then
                    For Each item As DeepExLink.WallItemDx In segmentDx.ItemList
                        Dim segmentZ As Double = segmentDx.Transform.Position.z
                        item.useAbsoluteElevation = False
                        ' For example, elevation 50 with segment Z 47.333 gives 2.667, which
                        ' rounds to 2.67.
                        item.Transform.Position.z = elevation - segmentZ
                        item.Transform.Position.z = Math.Round(item.Transform.Position.z, 2)
                    Next

                Else
                    ' A segment without a link skips the cloning and model-update steps below.
                    Continue For
                End If

                ' The edited items are stored on the segment as a serialization clone, so the
                ' segment holds its own list rather than the DX list.
                segment.Items.ItemList = DeepExLink.Utilities.XML.CloneThroughSerialization(Of List(Of DeepExLink.WallItemDx))(segmentDx.ItemList)
                ' When the model update is skipped for a single-section segment, the level is
                ' recorded on the segment's start and end elevations instead. The start values are
                ' set only when a start vertex is found, and the end value again only when an end
                ' vertex is found.
                If skipModelUpdate AndAlso segmentDx.useSingleSection Then
                    Dim startVertex As NodeTools.Node = segment.GetStartVertexDX(project.Nodes, project.Connectors)
                    Dim endVertex As NodeTools.Node = segment.GetEndVertexDX(project.Nodes, project.Connectors)
                    If Not (startVertex Is Nothing) Then
                        segment.UseCustomElevationStart = True
                        segment.StartElevation = elevation
                        segment.EndElevation = elevation
                    End If

                    If Not (endVertex Is Nothing) Then
                        segment.EndElevation = elevation
                    End If

                End If

                If Not skipModelUpdate Then
                    Dim segments As List(Of WallModel.WallSegment) = New List(Of WallModel.WallSegment)
                    Call segments.Add(segment)
                    Call project.UpdateWallSegmentsInModel(segments, perimeter, project)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Writes the interpolated DTM elevation at the plan point into elevation and returns True.
        ''' When the point lies in no triangle it returns False and leaves elevation unchanged.
        ''' </summary>
        Public Shared Function FindElevationAtNTDM(ByRef elevation As Double, ByRef pointX As Double, ByRef pointY As Double, ByRef dtm As sDtm) As Boolean
            Dim point As New sDtmVertexL With {
                .x = pointX,
                .y = pointY
            }
            Dim triangles As List(Of sDtmTriangleL) = dtm.FindTriangleContainingPointInRange(point, True, dtm.VertexSearchRange)
            If Not (triangles Is Nothing) AndAlso triangles.Count > 0 Then
                elevation = dtm.InterpolatePointElevationInTriangle(point.x, point.y, triangles(0).id)
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Copies a point list into a surface array whose upper bound is Count - 1; for example, 3
        ''' points give indices 0 to 2. A Nothing list, or one with fewer than 2 points, leaves the
        ''' surface as Nothing, which is why callers handle single points themselves.
        ''' </summary>
        Public Shared Sub SetSurfaceArrayFromList(ByRef surface() As GraphDrawing2.DataPoint, ByRef points As List(Of GraphDrawing2.DataPoint))
            surface = Nothing
            If Not (points Is Nothing) Then
                Dim upper As Integer = points.Count - 1
                If upper > 0 Then
                    surface = New GraphDrawing2.DataPoint(upper) {}
                    For index As Integer = 0 To upper
                        surface(index).X = points(index).X
                        surface(index).Y = points(index).Y
                    Next

                End If

            End If
        End Sub

        ''' <summary>
        ''' Cuts the project's first DTM along the plan line from startNode to endNode and returns
        ''' the cut vertices as nodes with elevations. The result is Nothing when no topo or DTM
        ''' exists, and an empty list when the cut yields nothing.
        ''' </summary>
        Public Shared Function GenerateTopoSectionPointElevationList(ByRef startNode As NodeTools.Node, ByRef endNode As NodeTools.Node, ByRef project As ProjectModel, ByRef baseLevel As Double) As List(Of NodeTools.Node)
            If project.TopoSurfaces Is Nothing Then Return Nothing
            If project.TopoSurfaces(0).TopoPoints Is Nothing Then Return Nothing
            If project.TopoSurfaces(0).TopoPoints.Points Is Nothing Then Return Nothing
            Dim dtm As sDtm = New sDtm()
            dtm = project.TopoSurfaces(0).GetDtm()
            If dtm Is Nothing Then Return Nothing
            Dim lineStart As sDtmVertexL = New sDtmVertexL With {
                .x = startNode.X,
                .y = startNode.Y,
                .z = startNode.Z
            }
            Dim lineEnd As sDtmVertexL = New sDtmVertexL With {
                .x = endNode.X,
                .y = endNode.Y,
                .z = endNode.Z
            }
            Dim splitVertices As List(Of sDtmVertexL) = dtm.SplitByLine(lineStart, lineEnd, True, True, False)
            Dim sectionNodes As New List(Of NodeTools.Node)
            If Not (splitVertices Is Nothing) Then
                For Each vertex As sDtmVertexL In splitVertices
                    Call sectionNodes.Add(New NodeTools.Node(False) With {
                        .X = vertex.x,
                        .Y = vertex.y,
                        .Z = vertex.z
                    })
                Next
            End If

            ' When the cut does not begin exactly at startNode, an interpolated node is prepended
            ' there so the profile reaches the line start. This is skipped if startNode lies in no
            ' triangle.
            If sectionNodes.Count > 1 AndAlso (sectionNodes(0).X <> startNode.X Or sectionNodes(0).Y <> startNode.Y) Then
                Dim point As sDtmVertexL = New sDtmVertexL With {
                    .x = startNode.X,
                    .y = startNode.Y
                }
                Dim triangles As List(Of sDtmTriangleL) = dtm.FindTriangleContainingPointInRange(point, True, dtm.VertexSearchRange)
                If Not (triangles Is Nothing) AndAlso triangles.Count > 0 Then
                    Dim elevation As Double = dtm.InterpolatePointElevationInTriangle(point.x, point.y, triangles(0).id)
                    Dim node As NodeTools.Node = New NodeTools.Node(False)
                    node.X = startNode.X
                    node.Y = startNode.Y
                    node.Z = elevation
                    Call sectionNodes.Insert(0, node)
                End If
            End If

            ' The same completion is applied at the end: an interpolated node is appended at
            ' endNode when the last cut vertex is elsewhere and endNode lies on the DTM.
            If sectionNodes.Count > 1 AndAlso (sectionNodes(sectionNodes.Count - 1).X <> endNode.X Or sectionNodes(sectionNodes.Count - 1).Y <> endNode.Y) Then
                Dim point As sDtmVertexL = New sDtmVertexL With {
                    .x = endNode.X,
                    .y = endNode.Y
                }
                Dim triangles As List(Of sDtmTriangleL) = dtm.FindTriangleContainingPointInRange(point, True, dtm.VertexSearchRange)
                If Not (triangles Is Nothing) AndAlso triangles.Count > 0 Then
                    Dim elevation As Double = dtm.InterpolatePointElevationInTriangle(point.x, point.y, triangles(0).id)
                    Dim node As NodeTools.Node = New NodeTools.Node(False)
                    node.X = endNode.X
                    node.Y = endNode.Y
                    node.Z = elevation
                    Call sectionNodes.Add(node)
                End If
            End If

            Return sectionNodes
        End Function
    End Class
End Module
