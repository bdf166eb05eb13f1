' Models one wall segment's settlement zone in plan. SetFromWall3Dsegment copies the segment's end
' nodes and wall width, and SetFromStage copies a profile of distances (SettlXEL) with values (DV)
' from the wall's stage results. getSettlementAtPoint turns a plan point into local coordinates,
' with Y running along the wall from Node1 and X as the signed distance from the wall line. It
' then interpolates the profile at that distance and tapers the result near both ends with trim
' and edge factors. Grid, envelope and perimeter polygons are built from the same wall line and
' the largest profile distance. The vertices, the wall line and that maximum are cached on first
' use and are not refreshed when the nodes or profile change later, so set those before any query.
Partial Module Settlements
    Public Class SettlementSegment

        ''' <summary>
        ''' Perimeter index; with WallIndex, WallSegIndex and StageNo it is filled by
        ''' SetFromWall3Dsegment.
        ''' </summary>
        Public WallPerimeter As Integer
        Public WallSegIndex As Integer 'v9.530
        Public Node1 As New NodeTools.Node(False)
        Public Node2 As New NodeTools.Node(False)

        Public OptionTriangulateStart As Boolean = True
        Public OptionTriangulateEnd As Boolean = True
        ''' <summary>
        ''' Trim factors are fractions of getMaxX, while edge factors are fractions of the wall
        ''' length; each sets the length of a linear ramp at one end of the segment.
        ''' </summary>
        Public TrimDistanceFactorStart As Double = 0.15 'v9.523
        Public TrimDistanceFactorEnd As Double = 0.15 'v9.523
        Public EdgeDistanceFactorStart As Double = 0.01 'v9.523
        Public EdgeDistanceFactorEnd As Double = 0.01 'v9.523

        Public StageNo As Integer
        Public WallIndex As Integer
        Public DSindex As Integer
        ''' <summary>
        ''' Wall width from the design section; StageSettlement uses it as the first grid row offset
        ''' and as the inner offset of the grid perimeter.
        ''' </summary>
        Public WWidth As Double 'v9.614

        ''' <summary>
        ''' getSettlementAtPoint reads DV at the same indices as SettlXEL, so DV must be at least as
        ''' long as the profile.
        ''' </summary>
        Public DV() As Double
        Public DH() As Double
        ''' <summary>
        ''' After SetFromStage, X is the scaled horizontal distance from the first profile point,
        ''' which sits at 0.
        ''' </summary>
        Public SettlXEL As GraphDrawing2.DataPoint()

        'calculation cache
        Private cacheWallLength As Double = -1.0#
        Private cacheMaxX As Double = -1.0#
        Private cacheN1 As HelixPile.ObbeNia.sVertexType
        Private cacheN2 As HelixPile.ObbeNia.sVertexType
        Private cacheWallLine As HelixPile.ObbeNia.slineType

#Region "Xml IO"
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SettlementSegment")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("WallPerimeter", WallPerimeter)
            w.WriteElementString("WallSegIndex", WallSegIndex)

            w.WriteElementString("OptionTriangulateStart", OptionTriangulateStart)
            w.WriteElementString("OptionTriangulateEnd", OptionTriangulateEnd)
            w.WriteElementString("TrimDistanceFactorStart", TrimDistanceFactorStart)

            w.WriteElementString("EdgeDistanceFactorStart", EdgeDistanceFactorStart)
            w.WriteElementString("EdgeDistanceFactorEnd", EdgeDistanceFactorEnd)
            w.WriteElementString("StageNo", StageNo)

            w.WriteElementString("WallIndex", WallIndex)
            w.WriteElementString("WWidth", WWidth)
            XmlStore.WriteNode3ToXML(w, Node1, "Node1", "ID")
            XmlStore.WriteNode3ToXML(w, Node2, "Node2", "ID")

            ' Arrays are written only when present; on read, a missing element leaves the field as
            ' it was.
            If DV IsNot Nothing Then
                XmlStore.WriteDoubleArrayToXM(w, "SettlementValuesDV", DV, "ID")
            End If

            If DH IsNot Nothing Then
                XmlStore.WriteDoubleArrayToXM(w, "DXYvalues", DH, "ID")
            End If

            If SettlXEL IsNot Nothing Then
                XmlStore.WriteDpointArrayToXML(w, SettlXEL, "SettlementPointArray", "ID")
            End If

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Element text is converted implicitly to each field's type; unknown elements are skipped
        ''' and absent ones keep their defaults.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)
            For Each node As System.Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case "WallPerimeter" : WallPerimeter = node.InnerText
                    Case "WallSegIndex" : WallSegIndex = node.InnerText
                    Case "OptionTriangulateStart" : OptionTriangulateStart = node.InnerText
                    Case "OptionTriangulateEnd" : OptionTriangulateEnd = node.InnerText
                    Case "TrimDistanceFactorStart" : TrimDistanceFactorStart = node.InnerText
                    Case "EdgeDistanceFactorStart" : EdgeDistanceFactorStart = node.InnerText
                    Case "EdgeDistanceFactorEnd" : EdgeDistanceFactorEnd = node.InnerText
                    Case "StageNo" : StageNo = node.InnerText
                    Case "WallIndex" : WallIndex = node.InnerText
                    Case "WWidth" : WWidth = node.InnerText
                    Case "Node1" : XmlStore.ReadNodeFromXML(node, Node1)
                    Case "Node2" : XmlStore.ReadNodeFromXML(node, Node2)
                    Case "SettlementValuesDV" : XmlStore.ReadDoubleArrayFromXML(node, DV)
                    Case "DXYvalues" : XmlStore.ReadDoubleArrayFromXML(node, DH)
                    Case "SettlementPointArray" : XmlStore.ReadDpointArrayFromXML(node, SettlXEL)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns every cache to its unset state so the next query rebuilds it from the current
        ''' nodes and profile.
        ''' </summary>
        Private Sub resetCache()
            cacheWallLength = -1.0#
            cacheMaxX = -1.0#
            cacheN1 = Nothing
            cacheN2 = Nothing
            cacheWallLine = Nothing
        End Sub

#End Region

        Public Function WallWidth(ByRef wall As WallDesign.Wall) As Double
            Return wall.Width
        End Function

        'v.9.660.2
        Public Sub SetFromStage(ByRef stage As StageListHelpers.StageSettings, ByRef stageNumber As Integer, ByRef wallNumber As Integer, ByRef sectionNumber As Integer, ByRef perimeterNumber As Integer)
            Dim upperBound As Integer, activeHeight As Double, scale As Double
            'copy surrogate surface
            'pScaleX = wall active height / horizontal distance N1N2

            If stage.WallPoints Is Nothing Then Exit Sub
            ' Needs at least two wall points; otherwise the profile is left unchanged.
            upperBound = stage.WallPoints.GetUpperBound(0)
            If upperBound <= 0 Then Exit Sub
            ' scale = min(plan length N1N2 / activeHeight, 1), where activeHeight is at least 60.
            ' Example: a segment 30 long with active height 100 gives scale 0.3, so a point 50
            ' from the first is stored at X 15 and DV is multiplied by 0.3. A segment longer than
            ' the height keeps scale 1.
            activeHeight = Math.Max(stage.WallTopActive - stage.WallBottomActive, 60) : scale = Math.Min(GeometryHelpers.Node_DistancePlan(Node1, Node2) / activeHeight, 1.0#)
            StageArrayUtils.Copy_Surface(stage.WallPoints, SettlXEL)

            For pointIndex As Integer = 1 To upperBound
                SettlXEL(pointIndex).X = Math.Abs(SettlXEL(0).X - SettlXEL(pointIndex).X) * scale
            Next
            ' Zeroed only after the loop, because the loop reads the original first X for every
            ' distance.
            SettlXEL(0).X = 0.0#

            GeometryHelpers.Array_Copy(stage.WallXValues, DV, -1.0#)
            If scale < 1.0# Then GeometryHelpers.Array_Multiply(DV, scale)

        End Sub

        ''' <summary>
        ''' Takes the design section and wall from the segment when UseCustomDS is set and from its
        ''' perimeter otherwise. It follows one link hop, copies both end nodes, clamps the stage
        ''' and fills the profile through SetFromStage. Example: stage 9 on a section reporting 6
        ''' stages reads Stages(6).
        ''' </summary>
        Public Sub SetFromWall3Dsegment(ByRef segment As WallModel.WallSegment,
                                        ByRef perimeter As WallModel.WallPerimeter,
                                        ByRef perimeterIndex As Integer, ByRef nodes As List(Of NodeTools.Node), ByRef designSections() As SummaryTableBuilder.DesignSection,
                                        ByRef stage As Integer, ByRef segmentIndex As Integer)
            Dim sectionIndex As Integer, wallNumber As Integer
            If segment.UseCustomDS Then
                sectionIndex = segment.DSindex : wallNumber = segment.WallIndex
            Else
                sectionIndex = perimeter.DS_Index : wallNumber = perimeter.W_Index
            End If
            ' Only one hop is followed; a linked section that links again is used as found.
            If designSections(sectionIndex).LinkToDesignSection Then sectionIndex = designSections(sectionIndex).LinkIndex
            WWidth = designSections(sectionIndex).Walls(wallNumber).MyWall.WallWidth
            GeometryHelpers.Copy_Node3D(nodes(segment.StartNodeId), Node1)
            GeometryHelpers.Copy_Node3D(nodes(segment.EndNodeId), Node2)
            Dim stageNumber As Integer
            stageNumber = Math.Min(stage, designSections(sectionIndex).GetNumberOfStages)
            SetFromStage(designSections(sectionIndex).Walls(wallNumber).Stages(stageNumber), stageNumber, wallNumber, sectionIndex, perimeterIndex)
            WallPerimeter = perimeterIndex
            WallIndex = wallNumber
            WallSegIndex = segmentIndex 'v9.530
            StageNo = stageNumber

        End Sub


#Region "calculation of settlement at point"

        ''' <summary>
        ''' Returns IsInside False and 0 for points on the positive-X side, beyond either end, where
        ''' the trim factor is 0, or farther than the profile reaches. Otherwise zx = |X| / trim
        ''' factor, and the profile is interpolated at zx and scaled by the edge factor. Example:
        ''' profile X 0, 5, 10 with DV 0, 4, 2 and both factors 1 gives 4 + 2.5/5 × (2 - 4) = 3 for
        ''' a point 7.5 from the wall.
        ''' </summary>
        Public Function getSettlementAtPoint(ByVal x As Double, ByVal y As Double) As SettlementResult
            Dim result As SettlementResult

            result.IsInside = False
            result.settlement = 0.0#
            If SettlXEL Is Nothing Then Return result


            Dim localPoint As HelixPile.ObbeNia.sVertexType = getLocalCoordinates(x, y)
            Dim dy, dx As Double
            dy = localPoint.Y : dx = localPoint.X

            ' Only the side where local X is zero or negative gets a value; getLocalCoordinates
            ' signs X by which side of the wall line the point lies on.
            If dx > 0.0# Then Return result
            If dy > getWallLength() Or dy < 0.0# Then Return result

            Dim zAlongTrim As Double = getTrimFactor(dy)
            If zAlongTrim = 0.0# Then Return result


            Dim zAlongEdgeFactor As Double = getEdgeDistanceFactor(dy)

            ' Dividing by the trim factor stretches distances near the ends: with trim 0.5, a
            ' point 4 from the wall is read at profile distance 8, and it falls outside once it
            ' passes getMaxX.
            Dim zx As Double = Math.Abs(dx / zAlongTrim)
            If zx > getMaxX() Then Return result
            Dim row As Integer = getInterpolationIndex(zx)
            If row < 0 Then Return result

            Dim value As Double
            If row = SettlXEL.Length - 1 Then
                value = DV(row)
            Else
                Dim p1, p2 As GraphDrawing2.DataPoint
                p1 = SettlXEL(row) : p2 = SettlXEL(row + 1)
                value = zAlongEdgeFactor * interpolateValue(zx, p1.X, p2.X, DV(row), DV(row + 1))
            End If

            result.settlement = value
            result.LocalY = dy
            result.LocalX = dx
            result.TrimFactor = zAlongTrim
            result.EdgeFactor = zAlongEdgeFactor
            result.IsInside = True
            ' Index stays -1 here; ReturnSettlementValuesAtSurfacePoint in StageSettlement
            ' replaces it with the segment's list position and fills in Angle.
            result.Index = -1

            Return result
        End Function

        Public Function getSide(ByVal x As Double, ByVal y As Double) As Integer
            ' Uses the cached wall line with zero tolerance, so the result reflects the nodes as
            ' they were on first use.
            Dim zFaceLine As HelixPile.ObbeNia.slineType = getWallLine()
            Return zFaceLine.pointOnWhichSide(New HelixPile.ObbeNia.sVertexType(x, y, 0.0), 0.0)

        End Function

        ''' <summary>
        ''' Projects the point onto the wall line. Local X is the perpendicular distance signed by
        ''' pointOnWhichSide, and local Y is the distance from Node1 to the projection, negated when
        ''' d2 - d1 equals the wall length within 0.001, which happens when the projection lies past
        ''' Node1. Example: length 10 and a projection 3 before Node1 give d1 3, d2 13, so Y is -3.
        ''' </summary>
        Public Function getLocalCoordinates(ByRef point As HelixPile.ObbeNia.sVertexType) As HelixPile.ObbeNia.sVertexType
            Dim n1, n2 As HelixPile.ObbeNia.sVertexType
            Dim myFaceLine As HelixPile.ObbeNia.slineType
            Dim myProjection As HelixPile.ObbeNia.sVertexType
            Dim dy, d1, d2 As Double
            Dim sidey, dx As Integer
            n1 = getN1vertex()
            n2 = getN2vertex()

            myFaceLine = getWallLine()
            myProjection = point.projectOnLine(myFaceLine)

            'set segment local symmetry around the x-axis
            dy = point.distanceToVertex(myProjection)

            d1 = n1.distanceToVertex(myProjection)
            d2 = n2.distanceToVertex(myProjection)


            sidey = 1 'left

            If Math.Abs(d2 - d1 - getWallLength()) < 0.001 Then sidey = -1

            dx = myFaceLine.pointOnWhichSide(point, 0.0)

            getLocalCoordinates = New HelixPile.ObbeNia.sVertexType(dx * dy, sidey * d1, 0.0)
        End Function


        Public Function getLocalCoordinates(ByRef node As NodeTools.Node) As HelixPile.ObbeNia.sVertexType
            Dim vertex As HelixPile.ObbeNia.sVertexType
            vertex = New HelixPile.ObbeNia.sVertexType(node.X, node.Y, 0.0)
            Return getLocalCoordinates(vertex)
        End Function

        Public Function getLocalCoordinates(ByVal x As Double, ByVal y As Double) As HelixPile.ObbeNia.sVertexType
            Dim vertex As HelixPile.ObbeNia.sVertexType
            vertex = New HelixPile.ObbeNia.sVertexType(x, y, 0.0)
            Return getLocalCoordinates(vertex)
        End Function

        Public Function getEnvelopePolyline() As HelixPile.ObbeNia.sPolylineType
            Dim wallLine As HelixPile.ObbeNia.slineType
            wallLine = getWallLine()
            Dim dOff As Double
            Dim offsetLine As HelixPile.ObbeNia.slineType

            ' The envelope is 0.2 × getMaxX deep: a profile reaching 50 gives 10. Without a
            ' profile getMaxX is -1, so the offset is -0.2.
            dOff = 0.2 * getMaxX() : offsetLine = wallLine.calcOffset(dOff)

            getEnvelopePolyline = New HelixPile.ObbeNia.sPolylineType With {
                .closed = True
            }

            Dim vertex As HelixPile.ObbeNia.sVertexType
            ' The vertex order wall start, offset start, offset end, wall end keeps the closed
            ' outline from crossing itself.
            vertex = wallLine.Vertices(0).clone : getEnvelopePolyline.addVertex(vertex)


            vertex = offsetLine.Vertices(0).clone : getEnvelopePolyline.addVertex(vertex)
            vertex = offsetLine.Vertices(1).clone : getEnvelopePolyline.addVertex(vertex)
            vertex = wallLine.Vertices(1).clone : getEnvelopePolyline.addVertex(vertex)
        End Function

        ''' <summary>
        ''' Takes the polar angle from the point to its foot on the wall line and maps it with (90 -
        ''' angle + 360) Mod 360. Example: 30 gives 60, and 180 gives 270.
        ''' </summary>
        Public Function getPointToWallAngle(ByRef x As Double, ByRef y As Double) As Double 'v9.680
            Dim point As HelixPile.ObbeNia.sVertexType
            Dim projection As HelixPile.ObbeNia.sVertexType
            point = New HelixPile.ObbeNia.sVertexType(x, y, 0.0)
            Dim wallLine As HelixPile.ObbeNia.slineType
            wallLine = getWallLine()
            projection = point.projectOnLine(wallLine)
            Dim angle As Double
            angle = point.ThemBproper(projection).getAngleDeg
            Return ((-(angle - 90)) + 360) Mod 360

        End Function

        ''' <summary>
        ''' returns a polyline defining the geometry of the excavation faces
        ''' </summary>
        ''' <param name="offset">offset of the inner edge from the wall line</param>
        ''' <returns>
        ''' </returns>
        ''' <remarks></remarks>
        Public Function getGridPerimeter(ByVal offset As Double) As HelixPile.ObbeNia.sPolylineType

            ' Closed band between two parallels offset by negative distances: the inner one at
            ' offset and the outer one at 0.2 × getMaxX. checkTrianglesPerimeter passes WWidth as
            ' the offset, so WWidth 1 and a profile reaching 50 give a band from 1 to 10.
            Dim wallLine, innerLine, outerLine As HelixPile.ObbeNia.slineType
            wallLine = getWallLine()
            Dim dOff As Double

            dOff = 0.2 * getMaxX() : innerLine = wallLine.calcOffset(-offset) : outerLine = wallLine.calcOffset(-dOff)

            getGridPerimeter = New HelixPile.ObbeNia.sPolylineType
            getGridPerimeter.addVertex(innerLine.Vertices(0))
            getGridPerimeter.addVertex(outerLine.Vertices(0))
            getGridPerimeter.addVertex(outerLine.Vertices(1))
            getGridPerimeter.addVertex(innerLine.Vertices(1))
            getGridPerimeter.closed = True
        End Function

        ''' <summary>
        ''' generates a grid of settlement points behind the wall
        ''' </summary>
        ''' <param name="gridStep">grid spacing</param>
        ''' <param name="startOffset">offset of the first row from the wall line</param>
        ''' <returns></returns>
        Public Function generateRectangularGrid(ByVal gridStep As Double, ByVal startOffset As Double) As Object
            ' Walks along the wall from its first vertex in gridStep steps up to the plan length.
            ' At each station it lays points toward bearing - 90, from startOffset until 0.2 ×
            ' getMaxX is reached. Both loops test at the end, so at least one point is always
            ' produced. Example: length 10, step 4, offset 1, limit 8 give stations 0, 4, 8 and
            ' rows 1, 5, for six points.
            Dim bearing, perpendicular As Double, alongWall, acrossWall As Double


            ' A step of zero or less is replaced by 0.05 × 340 = 17, since such a step would never
            ' advance the loops.
            If gridStep <= 0.0# Then gridStep = 0.05 * 340

            Dim gridPoints As New List(Of SettlementPoint)

            Dim wallLine As HelixPile.ObbeNia.slineType
            Dim zP1 As HelixPile.ObbeNia.sVertexType, zA, zL As Double

            'set grid settings

            wallLine = getWallLine()
            zA = 0.2 * getMaxX() : zP1 = wallLine.Vertices(0)


            Dim startVertex, endVertex As HelixPile.ObbeNia.sVertexType
            Dim polar As HelixPile.ObbeNia.sPolar

            startVertex = New HelixPile.ObbeNia.sVertexType(Node1.X, Node1.Y, 0.0)

            endVertex = New HelixPile.ObbeNia.sVertexType(Node2.X, Node2.Y, 0.0)
            polar = startVertex.ThemBproper(endVertex)

            bearing = polar.getAngleDeg : perpendicular = bearing - 90 : zL = polar.distance : alongWall = 0.0 : acrossWall = startOffset
            Do
                'bearing = wall direction, perpendicular = bearing of the grid rows
                Dim zC As HelixPile.ObbeNia.sVertexType
                zC = zP1.themA_deg(bearing, alongWall)
                Do
                    Dim zC1 As HelixPile.ObbeNia.sVertexType
                    zC1 = zC.themA_deg(perpendicular, acrossWall)

                    Dim gridPoint = New SettlementPoint With {
                        .X = zC1.X,
                        .Y = zC1.Y
                    }
                    gridPoints.Add(gridPoint)
                    acrossWall += gridStep
                Loop Until acrossWall >= zA

                alongWall += gridStep : acrossWall = startOffset
            Loop Until alongWall >= zL

            Return gridPoints

        End Function

        'linear interpolator
        Private Function interpolateValue(ByVal x As Double, ByVal x1 As Double, ByVal x2 As Double,
                                          ByVal v1 As Double, ByVal v2 As Double) As Double
            ' Straight-line interpolation that also extrapolates outside [x1, x2]; when x1 equals
            ' x2 it returns the mean of v1 and v2 instead of dividing by zero. Example: x 3
            ' between 2 and 6 with values 10 and 30 gives 15.
            Dim offset, dX2X1, dV2V1 As Double
            dX2X1 = x2 - x1
            dV2V1 = v2 - v1

            'support of vertical segments
            offset = x - x1
            If dX2X1 = 0.0# Then
                interpolateValue = (v2 + v1) / 2
            Else
                interpolateValue = v1 + offset / dX2X1 * dV2V1
            End If
        End Function

        ''' <summary>
        ''' Ramps 0 to 1 over the first TrimDistanceFactorStart × getMaxX along the wall and 1 to 0
        ''' over the last TrimDistanceFactorEnd × getMaxX, is 1 between, and is 0 outside [0,
        ''' length]. Example: profile reaching 40 with factor 0.15 gives a ramp of 6, so y 3 yields
        ''' 0.5. When the ramps overlap on a short wall, the start ramp wins because it is tested
        ''' first.
        ''' </summary>
        Private Function getTrimFactor(ByVal y As Double) As Double
            Dim l1, w1 As Double

            l1 = getWallLength() : w1 = getMaxX()

            Dim l1Start, l1End As Double

            l1Start = w1 * TrimDistanceFactorStart
            l1End = w1 * TrimDistanceFactorEnd

            If y < 0.0# Or y > l1 Then
                Return 0.0#
            ElseIf y < l1Start Then
                Return interpolateValue(y, 0.0#, l1Start, 0.0#, 1.0#)
            ElseIf y > l1 - l1End Then
                Return interpolateValue(y, l1 - l1End, l1, 1.0#, 0.0#)
            Else
                Return 1.0#
            End If

        End Function

        ''' <summary>
        ''' Same ramp shape, but the ramp lengths are fractions of the wall length. Example: length
        ''' 50 with factor 0.01 gives ramps of 0.5, so y 0.25 scales the value by 0.5.
        ''' </summary>
        Private Function getEdgeDistanceFactor(ByVal y As Double) As Double
            Dim l1 As Double

            l1 = getWallLength()

            Dim l1Start, l1End As Double

            l1Start = l1 * EdgeDistanceFactorStart
            l1End = l1 * EdgeDistanceFactorEnd

            If y < 0.0# Or y > l1 Then
                Return 0.0#
            ElseIf y < l1Start Then
                Return interpolateValue(y, 0.0#, l1Start, 0.0#, 1.0#)
            ElseIf y > l1 - l1End Then
                Return interpolateValue(y, l1 - l1End, l1, 1.0#, 0.0#)
            Else
                Return 1.0#
            End If

        End Function

#End Region

#Region "cache/Geometry Initialization"

        ''' <summary>
        ''' Recomputed from the current nodes on every call, unlike the other cached geometry.
        ''' </summary>
        Private Function getWallLength() As Double
            cacheWallLength = Math.Sqrt((Node1.X - Node2.X) ^ 2 + (Node1.Y - Node2.Y) ^ 2)
            Return cacheWallLength
        End Function

        ''' <summary>
        ''' Largest profile X, or -1 without a profile. The scan starts at 0, so the result is never
        ''' negative and stays cached after the first call.
        ''' </summary>
        Public Function getMaxX() As Double
            If SettlXEL Is Nothing Then
                getMaxX = -1.0#
            Else

                If cacheMaxX < 0.0# Then
                    Dim maxX As Double = 0.0#
                    For Each point As GraphDrawing2.DataPoint In SettlXEL
                        maxX = Math.Max(maxX, point.X)
                    Next
                    cacheMaxX = maxX
                End If
                getMaxX = cacheMaxX
            End If
        End Function

        ''' <summary>
        ''' Built once from Node1, as getN2vertex is from Node2; later node edits are not seen until
        ''' resetCache runs.
        ''' </summary>
        Private Function getN1vertex() As HelixPile.ObbeNia.sVertexType
            If cacheN1 Is Nothing Then
                cacheN1 = New HelixPile.ObbeNia.sVertexType(Node1.X, Node1.Y, 0.0)
            End If
            Return cacheN1
        End Function

        Private Function getN2vertex() As HelixPile.ObbeNia.sVertexType
            If cacheN2 Is Nothing Then
                cacheN2 = New HelixPile.ObbeNia.sVertexType(Node2.X, Node2.Y, 0.0)
            End If
            Return cacheN2
        End Function

        ''' <summary>
        ''' returns the x-y original line of the wall
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getWallLine() As HelixPile.ObbeNia.slineType
            ' Built once from Node1 and Node2 and shared by every geometric query in this class.
            If cacheWallLine Is Nothing Then
                cacheWallLine = New HelixPile.ObbeNia.slineType(Node1.X, Node1.Y, Node2.X, Node2.Y, "Settlement segs", "Settlement")
            End If
            getWallLine = cacheWallLine
        End Function


        ''' <summary>
        ''' returns the lower index of the segment containing the point's x-value
        ''' </summary>
        ''' <param name="x">distance from the wall, the minimum index returned is 0</param>
        ''' <returns>
        ''' </returns>
        ''' <remarks></remarks>
        Private Function getInterpolationIndex(ByVal x As Double)
            ' Finds the first profile point whose X exceeds x and returns its index minus one (0
            ' if it is the first point), so x lies between that row and the next. Returns -1 for
            ' negative x or when no X exceeds x, which includes x exactly at the last X. Example:
            ' X 0, 5, 10 gives row 1 for x 7. Profile X values are taken to ascend.
            If x < 0.0# Then
                Return -1
            Else
                For index As Integer = 0 To SettlXEL.Length - 1
                    If x < SettlXEL(index).X Then
                        If index > 0 Then
                            Return index - 1
                        Else
                            Return 0
                        End If
                    End If
                Next
            End If


            Return -1
        End Function

#End Region

        ''' <summary>
        ''' getSettlementAtPoint leaves Angle, SideIndex and Tag at their defaults; StageSettlement
        ''' fills Angle when it collects results.
        ''' </summary>
        Public Structure SettlementResult
            Public settlement As Double
            Public LocalX As Double
            Public LocalY As Double
            Public TrimFactor As Double
            Public EdgeFactor As Double
            Public IsInside As Boolean
            Public Index As Integer
            Public Angle As Double
            Public SideIndex As Integer
            Public Tag As Integer

        End Structure

    End Class
End Module
