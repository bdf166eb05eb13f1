' Builds and draws the settlement field for one construction stage. SetFromWallPerimeters creates
' one SettlementSegment per wall segment of the project and lays a point grid behind each segment.
' It takes ground elevations from the first topographic surface, sums every segment's settlement
' at each point, triangulates the points with settlement as height, switches off triangles inside
' excavation perimeters, and records the DV range and MaxDH. Drawing works from Points and Dtm.
' Points are coloured by settlement within the shared range, and each active triangle is cut into
' bands of width StepDV, which are cached on the first draw and filled by band value.
' ScaleOffsets.ActiveIndices picks the points drawn in selection-only mode.
Partial Module Settlements
    Public Class StageSettlement
        ''' <summary>
        ''' Cleared and rebuilt by SetFromWallPerimeters; ReadXML appends to it.
        ''' </summary>
        Public Segments As List(Of SettlementSegment) = New List(Of SettlementSegment) 'V.9.660
        Public GlobalStageNo As Integer
        ''' <summary>
        ''' getTrianglePoints and splitTriangle use triangle vertex numbers directly as indices into
        ''' this list, so it must not be reordered after triangulation.
        ''' </summary>
        Public Points As List(Of SettlementPoint) = New List(Of SettlementPoint)
        Public Dtm As ObbeNiaMark2.Dtm.sDtmLite = New ObbeNiaMark2.Dtm.sDtmLite 'v.9.690

        Public MaxDV As Double
        Public MinDV As Double
        Public MaxDH As Double
        Public MinDVshow As Double
        Public MaxDVshow As Double

        ''' <summary>
        ''' Band width in settlement units for splitTriangle; DrawTriangSettlementPolygon also
        ''' rounds the colour ratio down to a multiple of it.
        ''' </summary>
        Public StepDV As Double = 2.99 'v9.68
        ''' <summary>
        ''' Given when SettlementCollection pre-creates the stage; the worker thread passes it as
        ''' the stage number.
        ''' </summary>
        Public StageSlot As Integer 'v9.702
        ''' <summary>
        ''' Set True after the stage is built and polled by SettlementCollection as the completion
        ''' flag; placeholders start False.
        ''' </summary>
        Public NeedsUpdate As Boolean

        ''' <summary>
        ''' Built on the first draw; only reGeneratePolygonCache with forceRegenerate True rebuilds
        ''' it, so later changes to Points, Dtm or StepDV are not shown until then.
        ''' </summary>
        Private _polygonCache As List(Of SettlementPolygon)

#Region "Xml IO"
        'v8.626
        Public Shared Sub WriteXMLlist(ByRef writer As System.Xml.XmlWriter, ByRef stages As List(Of StageSettlement), Optional ByRef GENNAME As String = "StageGlobalSettlementList")
            ' Each stage is written with its list position as ID; a Nothing list still writes the
            ' empty wrapper element.
            writer.WriteStartElement(GENNAME)
            writer.WriteAttributeString("Count", "")
            Dim index As Integer = -1

            If stages IsNot Nothing Then
                For Each stage In stages
                    index += 1
                    stage.WriteToXML(writer, index, "StageGlobalSettlement") 'v.9.680
                Next
            End If


            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Appends a new stage for each StageGlobalSettlement child and keeps stages already in the
        ''' list.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As System.Xml.XmlNodeList, ByRef stages As List(Of StageSettlement))
            For Each node As System.Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case "StageGlobalSettlement"
                        Dim stage As New StageSettlement
                        stage.ReadXML(node.ChildNodes)
                        stages.Add(stage)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Segments are written as direct children without a wrapper, and ReadXML picks them up one
        ''' by one by name. The triangulation is stored as a serialized string inside a nested
        ''' element of the same name.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "StageGlobalSettlement") 'v.9.680
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("GlobalStageNo", GlobalStageNo)
            w.WriteElementString("MaxDV", MaxDV)
            w.WriteElementString("MinDV", MinDV)
            w.WriteElementString("MaxDH", MaxDH)
            w.WriteElementString("MinDVshow", MinDVshow)
            w.WriteElementString("MaxDVshow", MaxDVshow)
            w.WriteElementString("StepDV", StepDV)
            If Segments IsNot Nothing Then
                Dim index As Integer = -1
                For Each segment In Segments
                    index += 1
                    segment.WriteToXML(w, index, "SettlementSegment")
                Next
            End If
            If Points IsNot Nothing Then SettlementPoint.WriteXMLlist(w, Points, "SettlementPointList")
            If Dtm IsNot Nothing Then
                w.WriteStartElement("StageTriangulation")
                w.WriteAttributeString("ID", "StageTriangulation")
                w.WriteElementString("StageTriangulation", DeepExLink.Utilities.XML.ExportToXMLstring(Dtm, True))
                w.WriteEndElement()
            End If

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Segments are appended, Points is replaced by the new list that
        ''' SettlementPoint.ReadXMLlist assigns, and Dtm is replaced by the deserialized
        ''' triangulation; the band cache is left as it was.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)
            For Each node As System.Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case "GlobalStageNo" : GlobalStageNo = node.InnerText
                    Case "MaxDV" : MaxDV = node.InnerText
                    Case "MinDV" : MinDV = node.InnerText
                    Case "MaxDH" : MaxDH = node.InnerText
                    Case "MinDVshow" : MinDVshow = node.InnerText
                    Case "MaxDVshow" : MaxDVshow = node.InnerText
                    Case "StepDV" : StepDV = node.InnerText
                    Case "SettlementSegment"
                        Dim segment As New SettlementSegment
                        segment.ReadXML(node.ChildNodes)
                        Segments.Add(segment)
                    Case "SettlementPointList"
                        SettlementPoint.ReadXMLlist(node.ChildNodes, Points)
                    Case "StageTriangulation"
                        For Each childNode As System.Xml.XmlNode In node.ChildNodes
                            Select Case childNode.LocalName
                                Case "StageTriangulation"
                                    Dtm = DeepExLink.Utilities.XML.ImportFromXMLString(Of ObbeNiaMark2.Dtm.sDtmLite)(childNode.InnerText)
                            End Select
                        Next


                End Select
            Next
        End Sub
#End Region


        ''' <summary>
        ''' The order matters: the segments must exist before the grid is laid, elevations and
        ''' settlements need the points, the triangulation uses the computed settlements as heights,
        ''' and the range and MaxDH read the final values.
        ''' </summary>
        Public Sub SetFromWallPerimeters(ByRef stage As Integer, ByRef project As CountryLookup.ProjectModel, ByVal useCache As Boolean, Optional ByRef pointList As List(Of SettlementPoint) = Nothing)
            Segments.Clear()
            Dim stageDtm As ObbeNiaMark2.Dtm.sDtmLite 'v9.670
            ' Segments are numbered across all perimeters in order, so a list index is not the
            ' index within a perimeter; WallSegIndex keeps that one.
            For perimeterIndex As Integer = 0 To project.WallPerimeters.Count - 1
                For segmentIndex As Integer = 0 To project.WallPerimeters(perimeterIndex).SEGS.Count - 1
                    Dim segment As New SettlementSegment
                    Segments.Add(segment)
                    Dim lastIndex As Integer = Segments.Count - 1
                    Segments(lastIndex).SetFromWall3Dsegment(project.WallPerimeters(perimeterIndex).SEGS(segmentIndex), project.WallPerimeters(perimeterIndex), perimeterIndex, project.Nodes, project.DesignSections, stage, segmentIndex) 'v.9.680
                Next
            Next

            ' The density 5 × 27 = 135 divides the plan extent of the nodes to give the base grid
            ' spacing.
            generatePointGrids(5 * 27)
            SetSettlementPointElevationsFromTopoList(Points, project, stage) 'v9.670
            calculateSettlementsForPointList()
            stageDtm = StageTriangulation(stage)
            DeactivateTrianglesInsideExcavationPerimeter(project, stageDtm)
            Dtm = stageDtm

            Dim helper As New SettlementPoint
            ' MaxMinDV starts both bounds at 0, so MaxDV ≥ 0 ≥ MinDV, and MaxDVshow is then at
            ' least 1.0.
            helper.MaxMinDV(Points, MaxDV, MinDV)
            MaxDVshow = Math.Max(MaxDV, 1.0#)


            ' DXY and DIRECTION come from each point's stored displacement components before the
            ' maximum is taken.
            SettlementPoint.SetDXYandDirection(Points)
            MaxDH = SettlementPoint.MaxDXY(Points)

        End Sub




        ''' <summary>
        ''' Sums getSettlementAtPoint over all segments, so where zones overlap, as near a corner,
        ''' the contributions add: 2.0 from one segment and 0.5 from another give 2.5. A point
        ''' outside every zone gives 0.
        ''' </summary>
        Public Function ReturnSettlementAtSurfacePoint(ByRef x As Double, ByRef y As Double, Optional ByVal fullSearch As Boolean = False) As Double
            ReturnSettlementAtSurfacePoint = 0.0#
            If Segments Is Nothing Then Exit Function

            For index As Integer = 0 To Segments.Count - 1

                ReturnSettlementAtSurfacePoint += Segments(index).getSettlementAtPoint(x, y).settlement
            Next
        End Function

        ''' <summary>
        ''' v.9.660
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <returns></returns>
        Public Function ReturnSettlementValuesAtSurfacePoint(ByRef x As Double, ByRef y As Double) As List(Of SettlementSegment.SettlementResult)
            ' Keeps only segments whose zone contains the point, each tagged with its segment
            ' index and the point-to-wall angle; an empty list means no segment covers the point.
            ReturnSettlementValuesAtSurfacePoint = New List(Of SettlementSegment.SettlementResult)
            If Segments Is Nothing Then Exit Function

            For index As Integer = 0 To Segments.Count - 1
                Dim result As SettlementSegment.SettlementResult = Segments(index).getSettlementAtPoint(x, y)
                If result.IsInside Then
                    result.Index = index
                    result.Angle = Segments(index).getPointToWallAngle(x, y)
                    ReturnSettlementValuesAtSurfacePoint.Add(result)
                End If
            Next
        End Function

        ''' <summary>
        ''' v.9.660
        ''' </summary>
        ''' <returns></returns>
        Public Function calculateSettlementsForPointList()
            ' Overwrites each point's Settlement with the summed value; it must run after the
            ' segments are set and before StageTriangulation, which uses Settlement as height.
            For Each point As SettlementPoint In Points
                point.Settlement = ReturnSettlementAtSurfacePoint(point.X, point.Y, False)
            Next
        End Function

        ''' <summary>
        ''' v.9.670
        ''' </summary>
        ''' <param name="pointList">Settlement points array</param>
        ''' <param name="project"></param>
        ''' <param name="stage">Stage</param>
        Public Sub SetSettlementPointElevationsFromTopoList(ByRef pointList As List(Of SettlementPoint), ByRef project As CountryLookup.ProjectModel, ByRef stage As Integer)
            Dim topoDtm As ObbeNiaMark2.Dtm.sDtm

            'first to get the width offset
            If project.TopoSurfaces IsNot Nothing AndAlso project.TopoSurfaces(0).TopoPoints IsNot Nothing AndAlso project.TopoSurfaces(0).TopoPoints.Points IsNot Nothing Then
                Dim closestIndex As Integer
                Dim closestElevation As Double

                topoDtm = project.TopoSurfaces(0).GetDtm

                ' Clones the vertices into a separate DTM used only for the nearest-vertex
                ' fallback.
                Dim vertexCopy As New ObbeNiaMark2.Dtm.sDtm
                For Each vertex In topoDtm.vertexList
                    vertexCopy.vertexList.Add(vertex.getClone)
                Next

                For Each point In pointList
                    Dim searchVertex As New ObbeNiaMark2.Dtm.sDtmVertexL
                    searchVertex.x = point.X : searchVertex.y = point.Y

                    Dim triangles As List(Of ObbeNiaMark2.Dtm.sDtmTriangleL)
                    ' A point inside a triangle within VertexSearchRange gets the interpolated
                    ' elevation, a point outside all triangles gets the z of the nearest vertex in
                    ' plan, and a Nothing result leaves Z unchanged.
                    triangles = topoDtm.FindTriangleContainingPointInRange(searchVertex, True, topoDtm.VertexSearchRange)

                    If triangles IsNot Nothing Then
                        If triangles.Count > 0 Then
                            'interpolation
                            point.Z = topoDtm.InterpolatePointElevationInTriangle(point.X, point.Y, triangles(0).id)
                        Else
                            closestIndex = ReturnClosestPoint(vertexCopy, searchVertex, closestElevation)
                            If closestIndex >= 0 Then
                                point.Z = closestElevation 'elevation of closest topo
                            End If
                        End If
                    End If


                Next

            End If
        End Sub

        ''' <summary>
        ''' Linear scan for the vertex nearest in plan, returning its index and its z through
        ''' elevation. An empty list returns -1 and leaves elevation untouched. Ties keep the
        ''' earlier vertex because the comparison is strict.
        ''' </summary>
        Public Shared Function ReturnClosestPoint(vertices As ObbeNiaMark2.Dtm.sDtm, ByRef target As ObbeNiaMark2.Dtm.sDtmVertexL, ByRef elevation As Double) As Integer
            If vertices.vertexList.Count = 0 Then Return -1
            Dim closestDistance, distance As Double
            Dim closestIndex As Integer

            closestDistance = Node_DistancePlanLocal(vertices.vertexList(0), target) : closestIndex = 0
            elevation = vertices.vertexList(0).z
            For index As Integer = 1 To vertices.vertexList.Count - 1
                distance = Node_DistancePlanLocal(vertices.vertexList(index), target)
                If distance < closestDistance Then
                    closestDistance = distance
                    closestIndex = index
                    elevation = vertices.vertexList(index).z
                End If
            Next
            Return closestIndex
        End Function

        Public Shared Function Node_DistancePlanLocal(ByRef first As ObbeNiaMark2.Dtm.sDtmVertexL, ByRef second As ObbeNiaMark2.Dtm.sDtmVertexL) As Double
            ' Plan distance that ignores z.
            Node_DistancePlanLocal = Math.Sqrt((second.x - first.x) ^ 2 + (second.y - first.y) ^ 2)
        End Function


        ''' <summary>
        ''' returns a polyline of the perimeter, 
        ''' used to detect points outside
        ''' </summary>
        ''' <returns></returns>
        Private Function getPerimeterPolyline() As HelixPile.ObbeNia.sPolylineType
            ' Joins each segment's Node1 in list order, so the outline follows the segment starts
            ' as they are stored.
            getPerimeterPolyline = New HelixPile.ObbeNia.sPolylineType
            For index As Integer = 0 To Segments.Count - 1
                Dim vertex As New HelixPile.ObbeNia.sVertexType(Segments(index).Node1.X, Segments(index).Node1.Y, 0.0)
                getPerimeterPolyline.addVertex(vertex)
            Next
        End Function

        ''' <summary>
        ''' Clears Points, drops Nothing segments, and takes the plan extent over all Node1
        ''' positions, with spacing = extent / density (2 when the extent is zero). For each segment
        ''' with a profile, the step is that spacing, or the fallback when the spacing exceeds a
        ''' sixtieth of the segment length, and it is then capped at a fifteenth. Example: extent
        ''' 270 gives spacing 2; a segment 60 long has a limit of 1, so the fallback 85 is taken and
        ''' then capped to 4.
        ''' </summary>
        Private Sub generatePointGrids(ByVal density As Double) 'v.9.660
            Dim minX As Double, maxX As Double
            Dim minY As Double, maxY As Double
            Dim fallbackStep As Double, spacing As Double
            Dim extent As Double
            Dim segmentLength As Double

            Points.Clear()
            If Segments.Count = 0 Then Exit Sub

            ' The starting bounds are read from Segments(0) before Nothing entries are removed, so
            ' that first entry must be a segment.
            minX = Segments(0).Node1.X : maxX = Segments(0).Node1.X
            minY = Segments(0).Node1.Y : maxY = Segments(0).Node1.Y

            ' Removal runs back to front so RemoveAt does not skip the entry that slides into a
            ' freed slot.
            For index As Integer = Segments.Count - 1 To 0 Step -1
                If Segments(index) Is Nothing Then
                    Segments.RemoveAt(index)
                End If
            Next

            For index As Integer = 0 To Segments.Count - 1
                If Segments(index).Node1.X > maxX Then maxX = Segments(index).Node1.X
                If Segments(index).Node1.X < minX Then minX = Segments(index).Node1.X
                If Segments(index).Node1.Y > maxY Then maxY = Segments(index).Node1.Y
                If Segments(index).Node1.Y < minY Then minY = Segments(index).Node1.Y
            Next
            extent = Math.Max(maxX - minX, maxY - minY)
            If density <= 0.0 Then density = 5 * 27
            spacing = extent / density
            If spacing <= 0.0 Then spacing = 2

            fallbackStep = 2.5 * 34

            ' Unit systems above 1 halve the fallback to 2.5 × 17 = 42.5.
            If CountryLookup.Project3D.GeneralInfo.UnitSystem > 1 Then fallbackStep = 2.5 * 17

            For index As Integer = 0 To Segments.Count - 1
                If Segments(index) IsNot Nothing Then
                    If Segments(index).SettlXEL IsNot Nothing Then
                        Dim gridStep As Double = spacing
                        segmentLength = GeometryHelpers.Node_DistancePlan(Segments(index).Node1, Segments(index).Node2)
                        If gridStep > segmentLength / 60 Then gridStep = fallbackStep
                        gridStep = Math.Min(gridStep, segmentLength / 15)
                        ' Each grid's first row lies WWidth from the wall line.
                        Dim gridPoints As List(Of SettlementPoint) = Segments(index).generateRectangularGrid(gridStep, Segments(index).WWidth)
                        Points.AddRange(gridPoints)
                    End If
                End If

            Next

        End Sub

        ''' <summary>
        ''' Packs the points into a section generator with settlement as each vertex's z and the
        ''' point index as its name, and asks it for a simple DTM.
        ''' </summary>
        Public Function extractData() As HelixPile.ObbeNia.deepSectionGenerator
            extractData = New HelixPile.ObbeNia.deepSectionGenerator

            For index As Integer = 0 To Points.Count - 1
                Dim topoPoint As New HelixPile.ObbeNia.sTopoPointType With {
                .name = index,
                .position = New HelixPile.ObbeNia.sVertexType(Points(index).X, Points(index).Y, Points(index).Settlement)
            }
                extractData.pointArray.Add(topoPoint)
            Next
            extractData.generateSimpleDTM = True
        End Function

        Public Sub DrawSettlementPoints(ByRef g As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, Optional ByVal limitsOnly As Boolean = False)
            If Points Is Nothing Then Exit Sub

            ' limitsOnly skips points outside the graph window; otherwise every point is drawn.
            If limitsOnly Then
                For index As Integer = 0 To Points.Count - 1
                    Points(index).DrawPlanLims(g, graph, left, top)
                Next
            Else
                For index As Integer = 0 To Points.Count - 1
                    Points(index).DrawPlan(g, graph, left, top)
                Next
            End If
        End Sub

        Public Sub DrawSettlementPointsDV(ByRef g As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer,
                                          ByVal limitsOnly As Boolean, ByVal selectionOnly As Boolean)

            Dim textX As Single, textY As Single
            Dim pointColor As Color
            ' Nothing is drawn below an X scale of 15 × 6.8 = 102. Colours use (Settlement -
            ' MinDV) / (MaxDVshow - MinDVshow): with MinDV -1, MinDVshow -1 and MaxDVshow 3, a
            ' point at 1 maps to 0.5.
            If graph.XScale < 15 * 6.8 Then Exit Sub 'v9.670

            If Points Is Nothing Then Exit Sub

            If selectionOnly Then 'v.8625
                ' Only points listed in ScaleOffsets.ActiveIndices are drawn, so those must be
                ' valid indices into this stage's Points.
                If ScaleOffsets.ActiveIndices IsNot Nothing Then
                    For Each index As Integer In ScaleOffsets.ActiveIndices
                        pointColor = UnitConversions.interpolatedColor((Points(index).Settlement - MinDV) / (MaxDVshow - MinDVshow))
                        Points(index).DrawPlan(g, graph, left, top, pointColor)
                    Next
                    If UnitConversions.ShowMeshLines Then
                        If graph.XScale > 15 Then
                            For Each index As Integer In ScaleOffsets.ActiveIndices
                                textX = CSng(left + (Points(index).X - graph.Xmin) * graph.XScale)
                                textY = CSng(top + (graph.Ymax - Points(index).Y) * graph.YScale)
                                g.DrawString(CStr(Math.Round(Points(index).Settlement, 3)), UnitConversions.TitleFont, Brushes.Black, textX, textY)
                            Next
                        End If
                    End If
                End If
                Exit Sub
            End If


            If limitsOnly Then
                For index As Integer = 0 To Points.Count - 1
                    pointColor = UnitConversions.interpolatedColor((Points(index).Settlement - MinDV) / (MaxDVshow - MinDVshow))
                    Points(index).DrawPlanLimits(g, graph, left, top, pointColor)
                Next
                If UnitConversions.ShowMeshLines Then
                    For index As Integer = 0 To Points.Count - 1
                        textX = CSng(left + (Points(index).X - graph.Xmin) * graph.XScale)
                        textY = CSng(top + (graph.Ymax - Points(index).Y) * graph.YScale)
                        g.DrawString(CStr(Math.Round(Points(index).Settlement, 3)), UnitConversions.TitleFont, Brushes.Black, textX, textY)
                    Next
                End If
                Exit Sub
            End If

            'Else only full drawing

            For index As Integer = 0 To Points.Count - 1
                pointColor = UnitConversions.interpolatedColor((Points(index).Settlement - MinDV) / (MaxDVshow - MinDVshow))
                Points(index).DrawPlan(g, graph, left, top, pointColor)
            Next
            ' The full-mode labels add the point index and Z, and appear only with mesh lines on
            ' and an X scale above 42.5.
            If UnitConversions.ShowMeshLines And graph.XScale > 2.5 * 17 Then
                For index As Integer = 0 To Points.Count - 1
                    textX = CSng(left + (Points(index).X - graph.Xmin) * graph.XScale)
                    textY = CSng(top + (graph.Ymax - Points(index).Y) * graph.YScale)
                    g.DrawString(Math.Round(Points(index).Settlement, 3) & "m" & index & "," & Math.Round(Points(index).Z, 3), UnitConversions.TitleFont, Brushes.Black, textX, textY)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Arrow length in pixels is DXY × arrowBase × XScale / MaxDisplacement, and its colour is
        ''' DXY / MaxDisplacement. Example: base 92, XScale 2, MaxDisplacement 1.0 and DXY 0.5 give
        ''' 92 pixels. Every mode needs ShowMeshLines, and points with DXY of 0.28 or less get no
        ''' arrow.
        ''' </summary>
        Public Sub DrawSettlementPointsDXY_Arrow(ByRef g As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer,
                                                 ByVal limitsOnly As Boolean, ByVal selectionOnly As Boolean)


            Dim arrowBase As Double, arrowScale As Double
            Dim arrowX As Single, arrowY As Single
            Dim arrowLength As Integer
            Dim arrowColor As Color

            If Points Is Nothing Then Exit Sub

            arrowBase = 0.92 * 100
            If CountryLookup.Project3D.GeneralInfo.UnitSystem > 1 Then arrowBase = 2.5 * 17

            arrowScale = arrowBase * graph.XScale / GlobalSettlementSettings.MaxDisplacement

            ' Selection mode skips the window test and draws listed points wherever they fall.
            If selectionOnly Then 'v.8625
                If UnitConversions.ShowMeshLines Then
                    For Each index As Integer In ScaleOffsets.ActiveIndices
                        If Points(index).DXY > 0.28 Then
                            arrowX = CSng(left + (Points(index).X - graph.Xmin) * graph.XScale)
                            arrowY = CSng(top + (graph.Ymax - Points(index).Y) * graph.YScale)
                            arrowColor = UnitConversions.interpolatedColor(Points(index).DXY / GlobalSettlementSettings.MaxDisplacement)
                            arrowLength = CInt(arrowScale * Points(index).DXY) 'dxy
                            GraphDrawing2.Draw_Arrow_From(g, 5, arrowX, arrowY, arrowLength, Points(index).DIRECTION, CStr(Math.Round(Points(index).DXY, 3)), True, New Pen(arrowColor), UnitConversions.TitleFont)
                        End If
                    Next

                End If
                Exit Sub
            End If


            If limitsOnly Then
                If UnitConversions.ShowMeshLines Then
                    For index As Integer = 0 To Points.Count - 1
                        If (graph.Xmin <= Points(index).X) = True And (Points(index).X <= graph.Xmax) = True And (Points(index).Y <= graph.Ymax) = True And (Points(index).Y >= graph.Ymin) = True Then
                            If Points(index).DXY > 0.28 Then
                                arrowX = CSng(left + (Points(index).X - graph.Xmin) * graph.XScale)
                                arrowY = CSng(top + (graph.Ymax - Points(index).Y) * graph.YScale)
                                arrowColor = UnitConversions.interpolatedColor(Points(index).DXY / GlobalSettlementSettings.MaxDisplacement)
                                arrowLength = CInt(arrowScale * Points(index).DXY) 'dxy
                                GraphDrawing2.Draw_Arrow_From(g, 5, arrowX, arrowY, arrowLength, Points(index).DIRECTION, CStr(Math.Round(Points(index).DXY, 3)), True, New Pen(arrowColor), UnitConversions.TitleFont)
                            End If

                        End If
                    Next
                End If
                Exit Sub
            End If

            'Else only full drawing

            If UnitConversions.ShowMeshLines And graph.XScale > 2.5 * 17 Then
                For index As Integer = 0 To Points.Count - 1
                    If (graph.Xmin <= Points(index).X) = True And (Points(index).X <= graph.Xmax) = True And (Points(index).Y <= graph.Ymax) = True And (Points(index).Y >= graph.Ymin) = True Then
                        If Points(index).DXY > 0.28 Then
                            arrowX = CSng(left + (Points(index).X - graph.Xmin) * graph.XScale)
                            arrowY = CSng(top + (graph.Ymax - Points(index).Y) * graph.YScale)
                            arrowColor = UnitConversions.interpolatedColor(Points(index).DXY / GlobalSettlementSettings.MaxDisplacement)
                            arrowLength = CInt(arrowScale * Points(index).DXY) 'dxy
                            GraphDrawing2.Draw_Arrow_From(g, 5, arrowX, arrowY, arrowLength, Points(index).DIRECTION, CStr(Math.Round(Points(index).DXY, 3)), True, New Pen(arrowColor), UnitConversions.TitleFont)
                        End If
                    End If
                Next
            End If

        End Sub


        ''' <summary>
        ''' returns a DTM of the settlement triangles SECTION
        ''' </summary>
        ''' <param name="stage">Stage Number</param>
        ''' <returns></returns>
        Public Function StageTriangulation(ByVal stage As Integer) As ObbeNiaMark2.Dtm.sDtmLite
            ' Triangulates the points in plan with Settlement as each vertex height and names each
            ' vertex by its list index; getTrianglePoints and splitTriangle later use triangle
            ' vertex numbers as Points indices.
            Dim dtmBuilder As New ObbeNiaMark2.Dtm.sDtm
            Dim topoPoints As New List(Of ObbeNiaMark2.Entities.sTopoPoint)
            For index As Integer = 0 To Points.Count - 1
                Dim topoPoint As New ObbeNiaMark2.Entities.sTopoPoint With {
                    .Name = index
                }

                topoPoint.x = Points(index).X
                topoPoint.y = Points(index).Y
                topoPoint.z = Points(index).Settlement

                topoPoints.Add(topoPoint)
            Next

            dtmBuilder.importFromTopoPoints(topoPoints)
            dtmBuilder.Triangulate()
            StageTriangulation = dtmBuilder.generateDTMlite
        End Function

        Public Sub DrawTrianglesSettlement(ByRef g As Graphics,
                                           ByRef graph As GraphDrawing2.GraphSettings,
                                           ByRef left As Integer,
                                           ByRef top As Integer,
                                       ByVal showTriangles As Boolean, Optional ByVal limitsOnly As Boolean = False)


            ' The cache is built on the first call only and holds the triangles that were active
            ' at that time.
            reGeneratePolygonCache(False) 'v9.68

            For index As Integer = 0 To _polygonCache.Count - 1

                DrawTriangSettlementPolygon(g, graph, left, top, _polygonCache(index), MaxDVshow, MinDVshow, StepDV)
            Next


            If showTriangles Then
                ' Outlines only active triangles, so those inside excavation perimeters stay
                ' hidden.
                For index As Integer = 0 To Dtm.triangleList.Count - 1
                    If Dtm.triangleList(index).isActive Then DrawTriangSettlement(g, graph, left, top, getTrianglePoints(index), MaxDVshow, MinDVshow, StepDV)
                Next

            End If

        End Sub

        ''' <summary>
        ''' v.9.660
        ''' </summary>
        ''' <param name="g"></param>
        ''' <param name="graph"></param>
        ''' <param name="left"></param>
        ''' <param name="top"></param>
        ''' <param name="trianglePoints"></param>
        ''' <param name="maxValue"></param>
        ''' <param name="minValue"></param>
        ''' <param name="stepValue"></param>
        Public Sub DrawTriangSettlement(ByRef g As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, ByVal trianglePoints As List(Of SettlementPoint),
                                        ByRef maxValue As Double, ByRef minValue As Double, ByRef stepValue As Double)
            ' Maps plan coordinates to pixels with the graph origin and scales, flipping Y, and
            ' outlines the closed path in blue; an empty list draws nothing.
            If trianglePoints.Count = 0 Then Exit Sub
            Dim path As System.Drawing.Drawing2D.GraphicsPath
            path = New System.Drawing.Drawing2D.GraphicsPath
            Dim corners(trianglePoints.Count - 1) As Point
            For index As Integer = 0 To trianglePoints.Count - 1

                corners(index).X = CInt(left + (trianglePoints(index).X - graph.Xmin) * graph.XScale)
                corners(index).Y = CInt(top + (graph.Ymax - trianglePoints(index).Y) * graph.YScale)
            Next

            path.AddPolygon(corners)

            g.DrawPath(Pens.Blue, path)
        End Sub

        ''' <summary>
        ''' v.9.68
        ''' </summary>
        ''' <param name="g"></param>
        ''' <param name="graph"></param>
        ''' <param name="left"></param>
        ''' <param name="top"></param>
        ''' <param name="polygon"></param>
        ''' <param name="maxValue"></param>
        ''' <param name="minValue"></param>
        ''' <param name="stepValue"></param>
        Private Sub DrawTriangSettlementPolygon(ByRef g As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, ByVal polygon As SettlementPolygon,
                                        ByRef maxValue As Double, ByRef minValue As Double, ByRef stepValue As Double)
            ' Fills a band with a colour chosen from its ratio within [minValue, maxValue] and an
            ' alpha that grows with the ratio up to 45. Example: min 0, max 4 and value 2 give
            ' ratio 0.5 and alpha CInt(0.5 / 1.1 × 45) = 20.
            If polygon.Polygon Is Nothing OrElse polygon.Polygon.Count = 0 Then Exit Sub
            Dim path As System.Drawing.Drawing2D.GraphicsPath
            path = New System.Drawing.Drawing2D.GraphicsPath
            Dim corners(polygon.Polygon.Count - 1) As Point
            For index As Integer = 0 To polygon.Polygon.Count - 1

                corners(index).X = CInt(left + (polygon.Polygon(index)(0) - graph.Xmin) * graph.XScale)
                corners(index).Y = CInt(top + (graph.Ymax - polygon.Polygon(index)(1)) * graph.YScale)
            Next

            path.AddPolygon(corners)

            Dim value, ratio As Double
            Dim maxAlpha, alpha As Integer
            Dim bandColor As Color

            value = polygon.Settlement

            ratio = (value - minValue) / (maxValue - minValue)
            ' Rounds the ratio down to a multiple of stepValue: with the default 2.99, a ratio of
            ' 0.5 becomes 0.5 - 0.5 = 0 as the colour input.
            bandColor = UnitConversions.interpolatedColor(ratio - ratio Mod stepValue)

            maxAlpha = 45
            alpha = maxAlpha
            ' Ratios of 1.1 and above get the full alpha of 45.
            If ratio < 1.1 Then
                alpha = CInt(ratio / 1.1 * maxAlpha)
            End If

            Dim fillColor As System.Drawing.Color

            fillColor = System.Drawing.Color.FromArgb(alpha, bandColor.R, bandColor.G, bandColor.B)
            Dim fillBrush As System.Drawing.SolidBrush

            fillBrush = New System.Drawing.SolidBrush(fillColor)
            ' Bands valued at 0 or below are outlined in the path but never filled.
            If value > 0.0 Then g.FillPath(fillBrush, path)
        End Sub

        ''' <summary>
        ''' Activates only the triangles which have their centroid inside the grid perimeter of a settlement segment
        ''' </summary>
        ''' <param name="dtmLite"></param>
        Public Sub checkTrianglesPerimeter(ByRef dtmLite As HelixPile.ObbeNia.sDtmLite)
            ' Deactivates every triangle, then reactivates those whose centroid lies in any
            ' segment's grid band from getGridPerimeter with WWidth; the work grows with segments
            ' × triangles.
            Dim perimeter As HelixPile.ObbeNia.sPolylineType
            Dim centroid As HelixPile.ObbeNia.sVertexType

            For Each triangle In dtmLite.triangleList
                triangle.isActive = False
            Next

            For Each segment In Segments
                perimeter = segment.getGridPerimeter(segment.WWidth)
                For Each triangle In dtmLite.triangleList
                    centroid = triangle.getCentroid(dtmLite.vertexList)
                    If perimeter.containsVertex(centroid) Then triangle.isActive = True
                Next
            Next
        End Sub

        ''' <summary>
        ''' Deactivates triangles which have their centroid INSIDE the perimeter of the excavation
        ''' </summary>
        ''' <param name="project"></param>
        ''' <param name="dtmLite"></param>
        Public Sub DeactivateTrianglesInsideExcavationPerimeter(ByRef project As CountryLookup.ProjectModel, ByRef dtmLite As ObbeNiaMark2.Dtm.sDtmLite) 'v9.670
            ' Starts with every triangle active, then for each topographic surface that uses a
            ' perimeter and has Type 1, switches off triangles whose 2D centroid lies within that
            ' perimeter. A failure, such as a bad perimeter index, ends only that surface's pass.
            Dim perimeter As Perimeters2.Perimeter
            Dim centroid As ObbeNiaMark2.Dtm.sDtmVertexL

            'set all triangles to active

            For Each triangle In dtmLite.triangleList
                triangle.isActive = True
            Next

            For Each surface In project.TopoSurfaces
                If surface.UsePerimeter And surface.Type = 1 Then

                    Try
                        perimeter = project.Perimeters(surface.PerimeterIndex)

                        For Each triangle In dtmLite.triangleList
                            centroid = triangle.GetCentroid2D(dtmLite.vertexList)
                            If centroid IsNot Nothing Then
                                If perimeter.PointIsWithinPerimeter(project.Nodes, project.Connectors, centroid.x, centroid.y) Then triangle.isActive = False
                            End If
                        Next

                    Catch ex As Exception
                        'just continue next perimeter
                    End Try
                End If
            Next
        End Sub

        ''' <summary>
        ''' returns the three settlement points of a triangle
        ''' </summary>
        ''' <param name="triangleIndex"></param>
        ''' <returns>
        ''' </returns>
        Public Function getTrianglePoints(ByVal triangleIndex As Integer) As List(Of SettlementPoint)
            ' Triangle vertex numbers are used directly as indices into Points.
            Return New List(Of SettlementPoint) From {
                Points(Dtm.triangleList(triangleIndex).v0),
                Points(Dtm.triangleList(triangleIndex).v1),
                Points(Dtm.triangleList(triangleIndex).v2)
                }
        End Function

        ''' <summary>
        ''' Sorts a triangle's point index array by ascending settlement value
        ''' array(0)=min 
        ''' array(1)=middle
        ''' array(2)=max
        ''' </summary>
        ''' <param name="indices"></param>
        Private Sub sortListByDV(ByRef indices() As Integer)

            ' Three compare-and-swap steps sort any three values: the first two put the smallest
            ' in slot 0, and the third orders slots 1 and 2. Example: settlements 5, 1, 3 become
            ' 3, 1, 5, then 1, 3, 5. Ties keep their order.
            If Points(indices(0)).Settlement > Points(indices(2)).Settlement Then swap(indices(0), indices(2)) '---<1st check
            If Points(indices(0)).Settlement > Points(indices(1)).Settlement Then swap(indices(0), indices(1)) '---<2nd check
            If Points(indices(1)).Settlement > Points(indices(2)).Settlement Then swap(indices(1), indices(2)) '---<3rd check
        End Sub

        ''' <summary>
        ''' Works on ByRef elements, so array slots passed in are exchanged in place.
        ''' </summary>
        Private Sub swap(Of T)(ByRef first As T, ByRef second As T)
            Dim temp As T

            temp = second
            second = first
            first = temp
        End Sub

        ''' <summary>
        ''' Rebuilds the cached settlement band polygons from the active triangles
        ''' </summary>
        ''' <param name="forceRegenerate">v.9.660</param>
        Private Sub reGeneratePolygonCache(forceRegenerate As Boolean) 'v9.68

            ' Every active triangle is cut with base 0 and spacing StepDV, so band edges sit on
            ' multiples of StepDV.
            Dim polygons As List(Of SettlementPolygon)

            If _polygonCache IsNot Nothing And forceRegenerate = False Then Exit Sub

            polygons = New List(Of SettlementPolygon)
            For triangleIndex As Integer = 0 To Dtm.triangleList.Count - 1
                If Dtm.triangleList(triangleIndex).isActive Then
                    Dim parts As List(Of SettlementPolygon) = splitTriangle(triangleIndex, 0.0, StepDV)
                    For Each part In parts
                        polygons.Add(part)
                    Next
                End If
            Next

            _polygonCache = polygons
        End Sub

#Region "Geometry Conversions"

        ''' <summary>
        ''' Splits a Triangle into a SERIES of 
        ''' polygons along the settlement value axis
        ''' </summary>
        ''' <param name="triangleIndex"></param>
        ''' <param name="baseValue"></param>
        ''' <param name="stepValue"></param>
        ''' <returns></returns>
        Private Function splitTriangle(ByVal triangleIndex As Integer, ByVal baseValue As Double, ByVal stepValue As Double) As List(Of SettlementPolygon)

            ' Sorts the vertices into low, mid and high, then places levels from the first one
            ' above low up to high in stepValue steps. Each level gives a pair: pA on the low–mid
            ' or mid–high edge and pB on the low–high edge, each at the level's linear fraction
            ' along its edge. Consecutive pairs bound the bands. The first band starts at the low
            ' vertex, the last ends at the high vertex, and the mid vertex is added to the band
            ' that spans midValue.
            Dim vertexIndices As Integer() = {Dtm.triangleList(triangleIndex).v0, Dtm.triangleList(triangleIndex).v1, Dtm.triangleList(triangleIndex).v2}
            Dim lastLine As Integer

            sortListByDV(vertexIndices)

            '----all in ascending settlement

            Dim lowValue, midValue, highValue As Double
            Dim x, y As Double, x2, y2 As Double, x3, y3 As Double

            lowValue = Points(vertexIndices(0)).Settlement
            midValue = Points(vertexIndices(1)).Settlement
            highValue = Points(vertexIndices(2)).Settlement

            x = Points(vertexIndices(0)).X
            y = Points(vertexIndices(0)).Y

            x2 = Points(vertexIndices(1)).X
            y2 = Points(vertexIndices(1)).Y

            x3 = Points(vertexIndices(2)).X
            y3 = Points(vertexIndices(2)).Y


            Dim dz, dz2, dzTOT As Double
            dz = midValue - lowValue
            dz2 = highValue - midValue
            dzTOT = highValue - lowValue

            Dim zCeil As Double
            Dim zRem As Double

            zRem = baseValue Mod stepValue
            ' Example: low 1.2, step 1, base 0 give zRem 0 and zCeil = 1.2 - 0.2 + 1 = 2. A low
            ' lying exactly on a level, such as 2, starts at 3 instead.
            zCeil = lowValue - lowValue Mod stepValue + stepValue + zRem

            Dim l1 As New HelixPile.ObbeNia.slineType(x, y, x2, y2, "Settlements", "Settlements")
            Dim l2 As New HelixPile.ObbeNia.slineType(x2, y2, x3, y3, "Settlements", "Settlements")
            Dim l3 As New HelixPile.ObbeNia.slineType(x, y, x3, y3, "Settlements", "Settlements")

            Dim zListLines As New List(Of HelixPile.ObbeNia.sVertexType())
            Dim vertexArray As HelixPile.ObbeNia.sVertexType()
            'CONSTRUCT an array of z-axis paired points which define the polygon envelopes

            While zCeil <= highValue
                Dim pA, pB As HelixPile.ObbeNia.sVertexType

                ' Levels below midValue cut the low–mid edge and the others cut the mid–high edge;
                ' a level equal to midValue lands on the mid vertex at fraction 0.
                If zCeil < midValue Then
                    pA = l1.getPointAtDistanceFraction((zCeil - lowValue) / dz)
                Else
                    pA = l2.getPointAtDistanceFraction((zCeil - midValue) / dz2)
                End If

                ' The low–high edge spans the whole range, so every level cuts it.
                pB = l3.getPointAtDistanceFraction((zCeil - lowValue) / dzTOT)

                pA.Z = zCeil
                pB.Z = zCeil
                vertexArray = {pA, pB}
                zListLines.Add(vertexArray)

                zCeil += stepValue
            End While

            'fill dummy last one
            splitTriangle = New List(Of SettlementPolygon)
            ' When no level falls in (low, high], the whole triangle becomes one band valued at
            ' lowValue.
            If zListLines.Count = 0 Then
                Dim zL As New List(Of Single())
                zL.Add(New Single() {x, y})
                zL.Add(New Single() {x2, y2})
                zL.Add(New Single() {x3, y3})
                Dim band As New SettlementPolygon With {
                    .Polygon = zL,
                    .Settlement = lowValue
                }
                splitTriangle.Add(band)

            End If

            lastLine = zListLines.Count - 1

            ' Example: settlements 0.5, 1.5, 2.5 with step 1 give levels 1 and 2 and three bands
            ' valued 0, 1 and 2; the middle band includes the mid vertex because it spans 1.5.
            For lineIndex As Integer = 0 To lastLine

                'Max and Min
                '-----first line
                Dim zD As Single = zListLines(lineIndex)(0).Z
                If lineIndex = 0 Then
                    'handle single angle
                    Dim zL As New List(Of Single())
                    zL.Add(New Single() {x, y}) '--first
                    ' The mid vertex joins the first band only when the first level is already
                    ' above midValue.
                    If zListLines(lineIndex)(0).Z > midValue Then
                        zL.Add(New Single() {x2, y2})
                    End If
                    zL.Add(New Single() {zListLines(lineIndex)(0).X, zListLines(lineIndex)(0).Y})
                    zL.Add(New Single() {zListLines(lineIndex)(1).X, zListLines(lineIndex)(1).Y})
                    Dim band As New SettlementPolygon With {
                        .Polygon = zL,
                        .Settlement = CSng(zListLines(lineIndex)(0).Z - stepValue)
                    }
                    splitTriangle.Add(band)
                End If


                ' With a single level, the same pair is both first and last, giving two bands.
                If lineIndex = zListLines.Count - 1 Then
                    Dim zL As New List(Of Single())
                    zL.Add(New Single() {zListLines(lineIndex)(1).X, zListLines(lineIndex)(1).Y}) '---first
                    zL.Add(New Single() {zListLines(lineIndex)(0).X, zListLines(lineIndex)(0).Y})
                    If zListLines(lineIndex)(0).Z < midValue Then
                        zL.Add(New Single() {x2, y2})
                    End If
                    zL.Add(New Single() {x3, y3})
                    Dim band As New SettlementPolygon With {
                        .Polygon = zL,
                        .Settlement = zD
                    }

                    splitTriangle.Add(band)
                Else



                    Dim zL As New List(Of Single())
                    ' The mid vertex is added only when the two bounding levels fall on either
                    ' side of midValue.
                    If zListLines(lineIndex)(0).Z < midValue And zListLines(lineIndex + 1)(0).Z > midValue Then
                        zL.Add(New Single() {x2, y2})
                    End If

                    zL.Add(New Single() {zListLines(lineIndex + 1)(0).X, zListLines(lineIndex + 1)(0).Y})
                    zL.Add(New Single() {zListLines(lineIndex + 1)(1).X, zListLines(lineIndex + 1)(1).Y})
                    zL.Add(New Single() {zListLines(lineIndex)(1).X, zListLines(lineIndex)(1).Y})
                    zL.Add(New Single() {zListLines(lineIndex)(0).X, zListLines(lineIndex)(0).Y})
                    Dim band As New SettlementPolygon With {
                        .Polygon = zL,
                        .Settlement = zD
                    }

                    splitTriangle.Add(band)

                End If
            Next

        End Function

#End Region

#Region "Settlement Point Removal by perimeter envelope and proximity to FE nodes"

        ''' <summary>
        ''' Removes settlement points which are inside the perimeters
        ''' Read from 3D Model data
        ''' </summary>
        ''' <param name="project"></param>
        ''' <param name="pointList"></param>
        Public Shared Sub RemoveSettlementPointsWithinExcavationAreas(ByRef project As CountryLookup.ProjectModel, ByRef pointList As List(Of SettlementPoint))
            ' For each wall perimeter flagged UsePerimeterOnly, collects the indices of points
            ' inside its perimeter, then removes them. An exception during the scan removes
            ' nothing, while one during removal keeps the points already removed.
            Dim removeIndices As List(Of Integer)
            Dim perimeter As Perimeters2.Perimeter

            If pointList Is Nothing OrElse pointList.Count = 0 Then Exit Sub

            removeIndices = New List(Of Integer)
            Try

                For Each wallPerimeter In project.WallPerimeters

                    If wallPerimeter.UsePerimeterOnly Then

                        For index As Integer = pointList.Count - 1 To 0 Step -1

                            perimeter = project.Perimeters(wallPerimeter.PER_Index)
                            If perimeter.PointIsWithinPerimeter(project.Nodes, project.Connectors, pointList(index).X, pointList(index).Y) Then
                                removeIndices.Add(index)
                            End If
                        Next


                    End If
                Next

                ' Distinct drops indices found by several perimeters, and descending order keeps
                ' each remaining index valid during RemoveAt: hits 2, 7, 2 become 7, 2.
                removeIndices = removeIndices.Distinct().OrderByDescending(Function(i) i).ToList()

                If removeIndices.Count > 0 Then
                    For index As Integer = 0 To removeIndices.Count - 1
                        pointList.RemoveAt(removeIndices(index))
                    Next
                End If

            Catch ex As Exception

            End Try

        End Sub

#End Region

        Public Function ReturnDTM() As ObbeNiaMark2.Dtm.sDtm
            Dim result As New ObbeNiaMark2.Dtm.sDtm
            result.importFromDTMlite(Dtm)
            Return result
        End Function

        ''' <summary>
        ''' One band: plan vertices as {x, y} Single pairs, and the band value that drives its
        ''' colour and whether it is filled.
        ''' </summary>
        Public Class SettlementPolygon
            Public Polygon As List(Of Single())
            Public Settlement As Single
        End Class

    End Class
End Module
