Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports System.Drawing.Drawing2D

Partial Module BuildingDamageAnalysis

#Region "ProjectSubClass_Collector"
    Partial Public Class Building

        ''' <summary>
        ''' Named building-type codes, written as plain literals unlike the resource-read values
        ''' used elsewhere in this class.
        ''' </summary>
        Public Const BuildingTypeSecond As Integer = 1, BuildingTypeThird As Integer = 2, BuildingTypeFourth As Integer = 3

        ''' <summary>
        ''' Draws the building's walls in plan. Footings are drawn first, above one zoom threshold.
        ''' A line width is then chosen by zoom band, and above a second threshold each wall is
        ''' stroked as a straight line between its start and end nodes.
        ''' </summary>
        Public Sub DrawExtrudedWallPlan(ByRef g As Graphics, ByRef PC As GraphDrawing2.GraphSettings, ByRef cx As Integer, ByRef cy As Integer, ByRef PROJECTVIEW As CountryLookup.ProjectModel)
            Dim x1, y1, x2, y2 As Integer
            ' The model-to-screen factor starts at one resource value and is replaced by another
            ' when the project's unit system matches the tested code, so the zoom thresholds below
            ' compare the same physical scale in either unit system.
            Dim scale As Double = BinaryResources.GetDouble(15) 'SCALE TO M
            Dim lwt As Integer = BinaryResources.GetInt(15)
            If PROJECTVIEW.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then scale = BinaryResources.GetDouble(95) 'SCALE TO INCHES

            ' DISPLACEMENT is screen pixels per model length unit. Every later choice in this
            ' method, whether footings are drawn, the line width and whether walls are drawn, is
            ' keyed off this single number.
            Dim DISPLACEMENT As Double = PC.XScale * scale 'SCREEN PIXELS PER MODEL
            If DISPLACEMENT > BinaryResources.GetDouble(288) Then
                For Each w As Wall2 In Me.Walls
                    If w.Foot IsNot Nothing Then
                        Dim f As FootingModule.Footing = w.Foot
                        ' Each footing is drawn with LightGray at a resource-supplied alpha, so
                        ' the wall lines drawn afterwards stay visible over it.
                        f.DrawPlan(g, Color.FromArgb(BinaryResources.GetInt(45), Color.LightGray), BinaryResources.GetInt(1), PC, cx, cy, PC.XScale, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, PROJECTVIEW.GeneralInfo, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), PROJECTVIEW.DesignSections(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                    End If
                Next
            End If

            'WALL LOADS
            If DISPLACEMENT < BinaryResources.GetDouble(96) Then
                ' The bands are tested in order and the first true branch wins. When none matches,
                ' lwt keeps the default read before the unit check.
                lwt = BinaryResources.GetInt(2)
            ElseIf DISPLACEMENT <= BinaryResources.GetDouble(85) Then
                lwt = BinaryResources.GetInt(3)
            ElseIf DISPLACEMENT <= BinaryResources.GetDouble(60) Then
                lwt = BinaryResources.GetInt(0)
            End If

            ' Walls are stroked only at or above this zoom, so at small scales nothing is drawn
            ' for them here.
            If DISPLACEMENT >= BinaryResources.GetDouble(11) Then
                Dim c As System.Drawing.Color = Color.Violet
                Dim myPen As System.Drawing.Pen = New System.Drawing.Pen(c)
                myPen.Width = lwt
                For Each w As Wall2 In Walls
                    ' The model-to-screen mapping is x = cx + (X - Xmin) * XScale. For example, cx
                    ' = 10, Xmin = 100, XScale = 2 and X = 105 give x1 = 20. Assigning the Double
                    ' to an Integer rounds to the nearest pixel.
                    x1 = cx + (w.StartNode.X - PC.Xmin) * PC.XScale
                    x2 = cx + (w.EndNode.X - PC.Xmin) * PC.XScale
                    ' Y is flipped as cy + (Ymax - Y) * YScale, so larger model Y draws higher on
                    ' screen, matching screen coordinates that grow downward.
                    y1 = cy + (PC.Ymax - w.StartNode.Y) * PC.YScale
                    y2 = cy + (PC.Ymax - w.EndNode.Y) * PC.YScale
                    g.DrawLine(myPen, x1, y1, x2, y2)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Draws the area surcharge of every triangle listed in Indices. Drawing.Path and
        ''' ClipRegion are reset first, so each surcharge is drawn with a null clip region.
        ''' </summary>
        Public Sub DrawMeshTriangleLoads(ByRef g As Graphics, ByRef PC As GraphDrawing2.GraphSettings, ByRef cx As Integer, ByRef cy As Integer, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2)
            Me.Drawing.Path = Nothing
            Me.Drawing.ClipRegion = Nothing
            ' Indices is built only while it is empty. Once filled, it keeps the triangles that
            ' had TYPE 0 at that moment until something empties it, even if triangle types change
            ' later.
            If Me.Indices.Count = 0 Then
                For MAI As Integer = BinaryResources.GetInt(1) To Me.Triangles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If Me.Triangles(MAI).TYPE = 0 Then
                        Indices.Add(MAI)
                    End If
                Next
            End If
            For Each index In Indices
                Me.Triangles(index).Surcharge.DrawPlan(g, BinaryResources.GetInt(1), PC, cx, cy, GeneralInfo, Me.Drawing.ClipRegion)
            Next
        End Sub
        ''' <remarks>special wrapping for plot printing purposes with do_draw control</remarks>
        Public Sub DrawMeshTriangleLoads(ByRef g As Graphics, ByRef PC As GraphDrawing2.GraphSettings, ByRef cx As Integer, ByRef cy As Integer, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef cc As Color, Optional do_draw As Boolean = True)
            ' Matches the shorter overload but passes the colour cc and the do_draw flag through
            ' to each surcharge's DrawPlan.
            Me.Drawing.Path = Nothing
            Me.Drawing.ClipRegion = Nothing
            If Me.Indices.Count = 0 Then
                For MAI As Integer = BinaryResources.GetInt(1) To Me.Triangles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If Me.Triangles(MAI).TYPE = 0 Then
                        Indices.Add(MAI)
                    End If
                Next
            End If

            For Each index In Indices
                Me.Triangles(index).Surcharge.DrawPlan(g, BinaryResources.GetInt(1), PC, cx, cy, GeneralInfo, Me.Drawing.ClipRegion, cc, do_draw)
            Next
        End Sub

        ''' <summary>
        ''' With LATITUDE_TYPE = -1 every triangle is drawn on the map. Otherwise only triangles of
        ''' that TYPE are drawn, each labelled with a decoded prefix followed by a running counter.
        ''' </summary>
        Public Sub DrawTriangleLatitude(ByRef GMAP As GMapControl, ByRef pp As Pen, ByRef g As Graphics, Optional ByRef fillBrush As Brush = Nothing, Optional LATITUDE_TYPE As Integer = -1)
            Dim TITLE As String
            If LATITUDE_TYPE = -1 Then
                For Each tt As Triangle In Me.Triangles
                    DrawTriangleLatitude(GMAP, tt, pp, g, Me.Drawing.Path, fillBrush)
                Next
            Else
                Dim MAI As Integer = -1
                For Each tt As Triangle In Me.Triangles
                    ' The counter advances for every triangle, whether it matches or not, so each
                    ' label reflects the triangle's position in Triangles rather than a count of
                    ' the drawn ones.
                    MAI = MAI + BinaryResources.GetInt(0)
                    TITLE = TextDecoder.Decode("", 58626) & MAI
                    If tt.TYPE = LATITUDE_TYPE Then
                        DrawTriangleLatitude(GMAP, tt, pp, g, Me.Drawing.Path, fillBrush, TITLE)
                    End If
                Next
            End If


        End Sub
        ''' <summary>
        ''' Projects the triangle's three nodes onto the map control, using node Y as latitude and X
        ''' as longitude, through GMap's FromLatLngToLocal. It builds a closed path, fills it when a
        ''' brush is given, outlines it, and appends it to gpat, so repeated calls accumulate every
        ''' drawn triangle in the caller's path.
        ''' </summary>
        Public Sub DrawTriangleLatitude(ByRef GMAP As GMapControl, ByRef tt As Triangle, ByRef pp As Pen, ByRef g As Graphics, ByRef gpat As GraphicsPath, Optional ByRef fillBrush As Brush = Nothing, Optional TITLE As String = "")
            Try
                Dim gp As New System.Drawing.Drawing2D.GraphicsPath
                Dim pts(BinaryResources.GetInt(2) - 1) As PointF
                Dim RR As GPoint = GMAP.FromLatLngToLocal(New PointLatLng(Me.Nodes(tt.N1).Y, Me.Nodes(tt.N1).X))
                pts(BinaryResources.GetInt(1)).X = RR.X
                pts(BinaryResources.GetInt(1)).Y = RR.Y
                Dim SS As GPoint = GMAP.FromLatLngToLocal(New PointLatLng(Me.Nodes(tt.N2).Y, Me.Nodes(tt.N2).X))
                pts(BinaryResources.GetInt(0)).X = SS.X
                pts(BinaryResources.GetInt(0)).Y = SS.Y
                Dim tt3 As GPoint = GMAP.FromLatLngToLocal(New PointLatLng(Me.Nodes(tt.N3).Y, Me.Nodes(tt.N3).X))
                pts(BinaryResources.GetInt(3)).X = tt3.X
                pts(BinaryResources.GetInt(3)).Y = tt3.Y
                gp.AddLines(pts)
                gp.CloseFigure()
                If fillBrush IsNot Nothing Then g.FillPath(fillBrush, gp)
                g.DrawPath(pp, gp)
                ' The path is appended only after both drawing calls succeed, so a triangle that
                ' throws earlier is never added to gpat.
                gpat.AddPath(gp, BinaryResources.GetInt(1) <> 0)

                If TITLE <> "" Then
                    Dim pt As PointF
                    ' The label is placed at the summed vertex coordinates divided by a resource
                    ' float, and it is drawn in red with the shared label font.
                    pt.X = (pts(BinaryResources.GetInt(1)).X + pts(BinaryResources.GetInt(0)).X + pts(BinaryResources.GetInt(3)).X) / BinaryResources.GetFloat(1)
                    pt.Y = (pts(BinaryResources.GetInt(1)).Y + pts(BinaryResources.GetInt(0)).Y + pts(BinaryResources.GetInt(3)).Y) / BinaryResources.GetFloat(1)
                    g.DrawString(TITLE, UnitConversions.LabelFont, Brushes.Red, pt)
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Stores the result computed from each triangle's three ElevationPoints in the triangle's
        ''' Centroid field. GenerateTriangleClearHeights later reads Centroid.Z from it, so this
        ''' must run first.
        ''' </summary>
        Public Sub CalculateNormals()
            For Each tt As Triangle In Me.Triangles
                tt.Centroid = GeometryHelpers.CalculateNormalFromTriangle(ElevationPoints(tt.N1), ElevationPoints(tt.N2), ElevationPoints(tt.N3))
            Next
        End Sub

        ''' <summary>
        ''' Converts longitude/latitude nodes into local lengths relative to the origin (getLon,
        ''' getLat). X is the longitude difference converted at the node's own latitude, Y is the
        ''' node's latitude length minus the origin's, and Z is copied unchanged. A new list is
        ''' returned and the input nodes are not modified.
        ''' </summary>
        Public Shared Function GenerateProjectVertices(ByRef PROJECTNODES As List(Of NodeTools.Node), ByRef getLat As Double, ByRef getLon As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As List(Of NodeTools.Node)
            Dim GlobalDEMNodes As New List(Of NodeTools.Node)
            Dim DBASE As Double = MapDataHelpers.MapData.LongitudeToLength(getLon, GeneralInfo, getLat)
            Dim DY As Double = MapDataHelpers.MapData.LatitudeToLength(getLat, GeneralInfo)
            For Each NODE As NodeTools.Node In PROJECTNODES
                Dim UN1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                With UN1
                    .X = MapDataHelpers.MapData.LongitudeToLength(NODE.X - getLon, GeneralInfo, NODE.Y)
                    .Y = MapDataHelpers.MapData.LatitudeToLength(NODE.Y, GeneralInfo) - DY
                    .Z = NODE.Z
                End With
                GlobalDEMNodes.Add(UN1)
            Next
            Return GlobalDEMNodes
        End Function
        ''' <summary>
        ''' Reuses Width, Height and Depth to hold the heights of corners N1, N2 and N3 above
        ''' BaseEL. For example, BaseEL = 100 and N1.Z = 103 give Width = 3.
        ''' </summary>
        Public Sub GenerateTriangleClearHeights()
            For Each tt As Triangle In Me.Triangles
                tt.Width = Me.Nodes(tt.N1).Z - BaseEL
                tt.Height = Me.Nodes(tt.N2).Z - BaseEL
                tt.Depth = Me.Nodes(tt.N3).Z - BaseEL
                ' Triangles whose Centroid.Z lies within a resource tolerance of zero receive the
                ' TYPE value that GenerateExtudedWalls collects as wall triangles. Other triangles
                ' keep their existing TYPE.
                If Math.Abs(tt.Centroid.Z) <= BinaryResources.GetDouble(69) Then
                    tt.TYPE = BinaryResources.GetInt(0)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Each corner stress is the dead-plus-live pressure for that corner's height plus the
        ''' basement height, plus the uniform slab term QsSLAB.
        ''' </summary>
        Public Sub SetVerticalPressuresOnTriangles(ByRef QsSLAB As Double)
            Dim HBASE As Double = BasementH
            For Each tt As Triangle In Me.Triangles
                tt.Stress1 = VerticalPressureDeadLoadPlusLive(tt.Width + HBASE) + QsSLAB
                tt.Stress2 = VerticalPressureDeadLoadPlusLive(tt.Height + HBASE) + QsSLAB
                tt.Stress3 = VerticalPressureDeadLoadPlusLive(tt.Depth + HBASE) + QsSLAB
            Next
        End Sub
        ''' <summary>
        ''' The pressure is linear in DZ: (LiveLoad + DeadLoad) * DZ / Hfloor. For example, live 2,
        ''' dead 3, Hfloor 10 and DZ 20 give 10. With Hfloor = 0 the Double division yields Infinity
        ''' or NaN instead of throwing.
        ''' </summary>
        Public Function VerticalPressureDeadLoadPlusLive(ByRef DZ As Double) As Double
            Return (LiveLoad + DeadLoad) * DZ / Hfloor
        End Function
        Private Sub SetNodeZ(ByRef n As NodeTools.Node, ByRef DZ As Double)
            n.Z = DZ
        End Sub
        ''' <summary>
        ''' Groups wall-type triangles into Wall2 objects. Connected triangles whose vertical edges
        ''' run along the same line share one wall. Each wall then gets its elevations, nodes, line
        ''' loads and footing.
        ''' </summary>
        Public Sub GenerateExtudedWalls(ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2)
            Walls.Clear()
            Dim WALLTRIANGLEINDICES As New List(Of Integer)
            For MAI As Integer = BinaryResources.GetInt(1) To Me.Triangles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If Triangles(MAI).TYPE = BinaryResources.GetInt(0) Then
                    WALLTRIANGLEINDICES.Add(MAI)
                End If
            Next
            Walls.Clear()
            For MAI As Integer = BinaryResources.GetInt(1) To WALLTRIANGLEINDICES.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim w As Wall2 = Nothing
                ' Looks up by triangle index, whereas ReturnListOfMatchingWallTriangles below
                ' takes MAI, the position inside WALLTRIANGLEINDICES.
                w = MatchExistingExtrudedWall(WALLTRIANGLEINDICES(MAI), Walls)
                Dim matchingWalls As New List(Of Integer)
                matchingWalls = ReturnListOfMatchingWallTriangles(MAI, WALLTRIANGLEINDICES)
                Dim DOADD As Boolean = BinaryResources.GetInt(1) <> 0
                If w Is Nothing Then
                    ' When a matching neighbour already belongs to a wall, the jump to gba reuses
                    ' that wall and leaves DOADD at its initial value. Otherwise DOADD takes the
                    ' other resource value, and when it is true a new wall seeded with this
                    ' triangle is created.
                    If matchingWalls.Count > BinaryResources.GetInt(1) Then
                        For Each p As Integer In matchingWalls
                            Dim w2 As Wall2 = MatchExistingExtrudedWall(p, Walls)
                            If w2 IsNot Nothing Then
                                w = w2
                                GoTo gba
                            End If
                        Next
                        DOADD = BinaryResources.GetInt(0) <> 0
                    Else
                        DOADD = BinaryResources.GetInt(0) <> 0
                    End If
gba:
                    If DOADD Then
                        w = New Wall2
                        ' The name comes from the total number of wall triangles, not from the
                        ' number of walls made so far.
                        w.Name = WALLTRIANGLEINDICES.Count + BinaryResources.GetInt(0)
                        w.TLIST.Add(WALLTRIANGLEINDICES(MAI))
                    End If
                End If

                ' Matching triangles not yet in the wall's TLIST are merged in, so later
                ' iterations find this wall through MatchExistingExtrudedWall.
                If matchingWalls IsNot Nothing Then
                    For Each np As Integer In matchingWalls
                        If Not w.TLIST.Contains(np) Then
                            w.TLIST.Add(np)
                        End If
                    Next
                End If
                If DOADD Then
                    Walls.Add(w)
                End If
            Next

            'Set walls base and top elevations
            For Each w As Wall2 In Walls
                ' These steps run per wall in this order. The footing level passed is the
                ' building's BaseEL lowered by BasementH.
                w.SetBaseAndTopEL(Me.ElevationPoints, Me.Triangles)
                w.SetNodes(Me.ElevationPoints, Me.Triangles)
                w.SetLineLoads(Me)
                w.SetFooting(GeneralInfo, Me.BaseEL - Me.BasementH)
            Next
        End Sub

        ''' <summary>
        ''' Refreshes wall line loads and footings, recomputes triangle stresses including the slab
        ''' self-weight, and applies user-specified footing or slab pressures when those flags are
        ''' set.
        ''' </summary>
        Public Sub RecalculateWallLoadsAndElevations(ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2)
            For Each w As Wall2 In Me.Walls
                ' A wall's BaseEL is replaced by the building's BaseEL only when the wall's value
                ' equals the resource value and the inline If flag on the building's BaseEL passes
                ' the same comparison.
                If w.BaseEL = BinaryResources.GetDouble(8) And If(Me.BaseEL = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                    w.BaseEL = Me.BaseEL
                End If
                w.SetLineLoads(Me)
                w.SetFooting(GeneralInfo, Me.BaseEL - Me.BasementH)
            Next

            If UseUserSpecifiedFootingPressure Then
                For Each w As Wall2 In Walls
                    If w.Foot IsNot Nothing Then
                        ' Overrides the first pressure entry with qFOOT times the footing plan
                        ' area. For example, qFOOT = 2 with widths 3 and 4 gives 24.
                        w.Foot.Pressures(BinaryResources.GetInt(1)) = qFOOT * w.Foot.BaseWidthX * w.Foot.BaseWidthY 'psi
                    End If
                Next
            End If

            ' The slab term is the concrete unit weight g times the slab thickness Tslab, and it
            ' is added to every corner stress by SetVerticalPressuresOnTriangles.
            Dim QZs As Double = CountryLookup.Project3D.Concrete(BinaryResources.GetInt(1)).g * Tslab
            SetVerticalPressuresOnTriangles(QZs)
            For Each tt As Triangle In Me.Triangles
                If tt.TYPE = 0 AndAlso tt.Surcharge IsNot Nothing Then
                    ' Only TYPE 0 triangles that already have a surcharge are updated. The
                    ' surcharge elevation is set to the foundation level, BaseEL minus BasementH.
                    tt.SetUniformAreaSurcharge(Me.ElevationPoints, Me.BaseEL)
                    tt.Surcharge.Z(BinaryResources.GetInt(1)) = Me.BaseEL - Me.BasementH
                End If
            Next


            If UseUserSpecifiedSlabPressure Then
                For Each tt As Triangle In Me.Triangles
                    If tt.TYPE = 0 AndAlso tt.Surcharge IsNot Nothing Then
                        ' Applied after SetUniformAreaSurcharge, so the user value qSLAB replaces
                        ' the computed load, and the colour is then recomputed against the maximum
                        ' limit.
                        tt.Surcharge.LoadValues(BinaryResources.GetInt(1)) = qSLAB
                        tt.SetUniformAreaSurchargeColorFromMaxLimit(GeneralInfo)
                    End If
                Next

            End If
        End Sub
        ''' <summary>
        ''' Linear search that returns the first wall whose TLIST contains the triangle index, or
        ''' Nothing when no wall contains it.
        ''' </summary>
        Public Function MatchExistingExtrudedWall(ByRef extrudeTproto As Integer, ByRef EXISTING_Walls As List(Of Wall2)) As Wall2
            For Each WALL As Wall2 In EXISTING_Walls
                If WALL.TLIST.Contains(extrudeTproto) Then
                    Return WALL
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' basePlanTriangle is a position in EXISTING_Walls, but the returned list holds triangle
        ''' indices. A triangle qualifies when it is connected to the base triangle, matches its
        ''' orientation within Zmin, and has a vertical edge whose in-plan direction matches the
        ''' base triangle's.
        ''' </summary>
        Public Function ReturnListOfMatchingWallTriangles(ByRef basePlanTriangle As Integer, ByRef EXISTING_Walls As List(Of Integer)) As List(Of Integer)
            Dim Zmin As Double = BinaryResources.GetDouble(16)
            Dim WALLList As New List(Of Integer)
            Dim DontAddTriangle As Integer = -1
            ' v1 is the lower node of the base triangle's vertical edge, and DontAddTriangle
            ' receives the node not on that edge. Both feed the direction angle below.
            Dim v1 As Integer = TriangeVerticalNodeIndexBase(Triangles(EXISTING_Walls(basePlanTriangle)), DontAddTriangle)
            If If(v1 < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(DontAddTriangle < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                Dim VERT1 As Double = GeometryHelpers.FindAnglefromX(ElevationPoints(v1), ElevationPoints(DontAddTriangle))
                ' Negative angles are shifted up by a resource offset, so both angles are compared
                ' in the same range.
                If VERT1 < BinaryResources.GetDouble(8) Then VERT1 = VERT1 + BinaryResources.GetDouble(397)

                For MAI As Integer = BinaryResources.GetInt(1) To EXISTING_Walls.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If MAI <> basePlanTriangle Then

                        If Me.Triangles(EXISTING_Walls(basePlanTriangle)).IsConnectedTo(Me.Triangles(EXISTING_Walls(MAI))) Then
                            If Me.Triangles(EXISTING_Walls(basePlanTriangle)).OrientationMatchesXY(Me.Triangles(EXISTING_Walls(MAI)), Zmin) Then
                                'Connected and matching orientation, common vertical; chack if vertical node matches in XY, common (if lower or higher does not matter)
                                Dim DontAddTriangle2 As Integer = -1
                                Dim v2 As Integer = TriangeVerticalNodeIndexBase(Triangles(EXISTING_Walls(MAI)), DontAddTriangle2)
                                If DontAddTriangle2 >= BinaryResources.GetInt(1) Then

                                    Dim VERT2 As Double = GeometryHelpers.FindAnglefromX(ElevationPoints(v2), ElevationPoints(DontAddTriangle2))
                                    If VERT2 < BinaryResources.GetDouble(8) Then VERT2 = VERT2 + BinaryResources.GetDouble(397)
                                    Dim Vmax As Double = Math.Max(VERT2, VERT1)
                                    Dim Vmin As Double = Math.Min(VERT2, VERT1)
                                    If Vmax - Vmin <= Zmin Then
                                        WALLList.Add(EXISTING_Walls(MAI))

                                    ElseIf Math.Abs(Vmax - BinaryResources.GetDouble(10) - Vmin) <= Zmin Then
                                        WALLList.Add(EXISTING_Walls(MAI))
                                    End If
                                End If


                            End If
                        End If
                    End If
                Next
            End If
            Return WALLList
        End Function
        ''' <summary>
        ''' Finds the pair of corners that coincide in plan (the vertical edge) and returns the
        ''' lower of the two, writing the remaining corner to DontAddTriangle. The pairs are checked
        ''' in the order N1-N2, N1-N3, N2-N3, and the first match wins. Example: N1 at Z 2 and N2 at
        ''' Z 5 in the same plan position return N1 and set DontAddTriangle to N3. On equal Z the
        ''' first-listed node is returned. With no match it returns -1 and leaves DontAddTriangle at
        ''' -1.
        ''' </summary>
        Public Function TriangeVerticalNodeIndexBase(ByRef tt As Triangle, ByRef DontAddTriangle As Integer) As Integer
            DontAddTriangle = -1
            If GeometryHelpers.NodesMatchPlan(ElevationPoints(tt.N1), ElevationPoints(tt.N2), BinaryResources.GetInt(1) <> 0) Then
                DontAddTriangle = tt.N3
                If ElevationPoints(tt.N1).Z > ElevationPoints(tt.N2).Z Then
                    Return tt.N2
                Else
                    Return tt.N1
                End If
            ElseIf GeometryHelpers.NodesMatchPlan(ElevationPoints(tt.N1), ElevationPoints(tt.N3), BinaryResources.GetInt(1) <> 0) Then
                DontAddTriangle = tt.N2
                If ElevationPoints(tt.N1).Z > ElevationPoints(tt.N3).Z Then
                    Return tt.N3
                Else
                    Return tt.N1
                End If
            ElseIf GeometryHelpers.NodesMatchPlan(ElevationPoints(tt.N2), ElevationPoints(tt.N3), BinaryResources.GetInt(1) <> 0) Then
                DontAddTriangle = tt.N1
                If ElevationPoints(tt.N2).Z > ElevationPoints(tt.N3).Z Then
                    Return tt.N3
                Else
                    Return tt.N2
                End If
            Else
                Return -1
            End If
        End Function
        ''' <summary>
        ''' ProjectNodes and GlobalProjectNodes must be parallel lists, because one kept index
        ''' selects from both. SourceTriangles must not be Triangles itself, since Triangles is
        ''' cleared before SourceTriangles is read.
        ''' </summary>
        Public Sub ConsolidateMesh(ByRef ProjectNodes As List(Of NodeTools.Node), ByRef GlobalProjectNodes As List(Of NodeTools.Node), ByRef SourceTriangles As List(Of Triangle))
            'MERGE DUPLICATE VERTICES ************************************
            Dim Vertices As List(Of ObbeNiaMark2.sVector3) = GenerateVertexList(ProjectNodes)

            Dim NewVertexIndex(Vertices.Count - 1) As Integer
            For MAI As Integer = BinaryResources.GetInt(1) To Vertices.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' A zero entry means not yet visited. The visited vertex becomes a representative
                ' (-1), and every other vertex within the tolerance on x, y and z points to it, so
                ' it is skipped later. similarVert always contains MAI itself, hence the vp <> MAI
                ' check.
                If NewVertexIndex(MAI) = 0 Then
                    NewVertexIndex(MAI) = -1
                    Dim V As ObbeNiaMark2.sVector3 = Vertices(MAI)
                    Dim similarVert As New List(Of Integer)
                    For MAI2 As Integer = BinaryResources.GetInt(1) To Vertices.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        If Math.Abs(CType(Vertices(MAI2), ObbeNiaMark2.sVector2).x - CType(V, ObbeNiaMark2.sVector2).x) <= BinaryResources.GetDouble(677) Then
                            If Math.Abs(CType(Vertices(MAI2), ObbeNiaMark2.sVector2).y - CType(V, ObbeNiaMark2.sVector2).y) <= BinaryResources.GetDouble(677) Then
                                If Math.Abs(Vertices(MAI2).z - V.z) <= BinaryResources.GetDouble(677) Then
                                    similarVert.Add(MAI2)
                                End If
                            End If
                        End If
                    Next
                    If similarVert.Count > BinaryResources.GetInt(1) Then
                        For Each vp As Integer In similarVert
                            If vp <> MAI Then
                                NewVertexIndex(vp) = MAI
                            End If
                        Next
                    End If
                End If
            Next
            Dim TempVertexNumbers(Vertices.Count - 1) As Integer
            Dim TempVertices As Integer = BinaryResources.GetInt(1)

            Dim TempVertexList As New List(Of Integer)
            Dim Temp_GlobalV(Vertices.Count - 1) As Integer
            For MAI As Integer = BinaryResources.GetInt(1) To Vertices.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' Every slot starts at a resource sentinel before real numbers are assigned.
                TempVertexNumbers(MAI) = BinaryResources.GetInt(176)
                Temp_GlobalV(MAI) = BinaryResources.GetInt(176)
            Next

            'Compress vertex list
            For MAI As Integer = BinaryResources.GetInt(1) To Vertices.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If NewVertexIndex(MAI) = -1 Then
                    TempVertexList.Add(MAI)
                    ' Representatives receive consecutive new numbers in their original order, and
                    ' TempVertexList records which old vertex each new number came from.
                    TempVertexNumbers(MAI) = TempVertices
                    TempVertices = TempVertices + BinaryResources.GetInt(0)
                End If
            Next
            For MAI As Integer = BinaryResources.GetInt(1) To Vertices.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If NewVertexIndex(MAI) = -1 Then
                    Temp_GlobalV(MAI) = TempVertexNumbers(MAI) 'VertexNumbers is old index with new index
                Else
                    ' A merged vertex takes its representative's new number. If old vertices a and
                    ' c are kept and b is merged into a, b maps to a's new number.
                    Temp_GlobalV(MAI) = TempVertexNumbers(NewVertexIndex(MAI))
                End If
            Next
            '*************************************************************************************

            Nodes.Clear()
            ElevationPoints.Clear()
            For MAI As Integer = BinaryResources.GetInt(1) To TempVertexList.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Nodes.Add(GlobalProjectNodes(TempVertexList(MAI)))
                ElevationPoints.Add(ProjectNodes(TempVertexList(MAI)))
            Next

            'Clean triangles and remove redundant triagles resulting from vertices matching
            Triangles.Clear()
            For MAI As Integer = BinaryResources.GetInt(1) To SourceTriangles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim tt As Triangle = SourceTriangles(MAI)
                ' CloneTriangle copies only material, height, node and stress fields, so Surcharge
                ' and Centroid are not carried over to the rebuilt triangles.
                Dim ntri As Triangle = CloneTriangle(tt)
                ntri.N1 = Temp_GlobalV(tt.N1)
                ntri.N2 = Temp_GlobalV(tt.N2)
                ntri.N3 = Temp_GlobalV(tt.N3)
                ' Triangles reported degenerate after remapping are dropped, so positions in
                ' Triangles can differ from those in SourceTriangles.
                If Not ntri.IsDegenerate Then
                    Triangles.Add(ntri)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Returns one entry per triangle. A triangle that has later duplicates gets -1, each later
        ''' duplicate gets the index of its first occurrence, and a triangle without duplicates
        ''' keeps the default 0. Node order is ignored because each triple is sorted first.
        ''' </summary>
        Public Function MarkDuplicateTriangles(ByRef TRI As List(Of Triangle)) As Integer()
            Dim SortedTriangles As List(Of Integer()) = New List(Of Integer())
            For Each tt As Triangle In TRI
                Dim V(BinaryResources.GetInt(2) - 1) As Integer
                V(BinaryResources.GetInt(1)) = tt.N1
                V(BinaryResources.GetInt(0)) = tt.N2
                V(BinaryResources.GetInt(3)) = tt.N3
                ' Sorting makes (5,2,9) and (9,5,2) compare as the same triangle, so winding
                ' differences do not hide duplicates.
                Array.Sort(V)
                SortedTriangles.Add(V)
            Next
            Dim DontAdd(TRI.Count - 1) As Boolean
            Dim XX(TRI.Count - 1) As Integer
            For MAI As Integer = BinaryResources.GetInt(1) To SortedTriangles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim V As Integer() = SortedTriangles(MAI)
                If Not DontAdd(MAI) Then
                    For MAI2 As Integer = MAI + BinaryResources.GetInt(0) To TRI.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Dim V2 As Integer() = SortedTriangles(MAI2)
                        If Not DontAdd(MAI2) Then
                            If V(BinaryResources.GetInt(1)) = V2(BinaryResources.GetInt(1)) And V(BinaryResources.GetInt(0)) = V2(BinaryResources.GetInt(0)) And V(BinaryResources.GetInt(3)) = V2(BinaryResources.GetInt(3)) Then
                                XX(MAI) = -1
                                XX(MAI2) = MAI
                                DontAdd(MAI2) = BinaryResources.GetInt(0) <> 0
                            End If
                        End If
                    Next
                    ' The current triangle is marked as processed after its scan, and triangles
                    ' already claimed as duplicates are never used as a new first occurrence.
                    DontAdd(MAI) = BinaryResources.GetInt(0) <> 0
                End If
            Next

            Return XX
        End Function
        Public Function CloneTriangle(ByRef tt As Triangle) As Triangle
            Dim nuTRI As New Triangle
            With nuTRI
                .Weight = tt.Weight
                .Cohesion = tt.Cohesion
                .Friction = tt.Friction
                .Width = tt.Width
                .Height = tt.Height
                .Depth = tt.Depth
                .N1 = tt.N1
                .N2 = tt.N2
                .N3 = tt.N3
                .Stress1 = tt.Stress1
                .Stress2 = tt.Stress2
                .Stress3 = tt.Stress3
                .TYPE = tt.TYPE
            End With
            Return nuTRI
        End Function
        ''' <summary>
        ''' Copies the node's X, Y and Z into a new vector, which GenerateVertexList uses in the
        ''' same order as the input nodes.
        ''' </summary>
        Public Function NodeToVertex(ByRef n As NodeTools.Node) As ObbeNiaMark2.sVector3
            Dim v As New ObbeNiaMark2.sVector3
            CType(v, ObbeNiaMark2.sVector2).x = n.X
            CType(v, ObbeNiaMark2.sVector2).y = n.Y
            v.z = n.Z
            Return v
        End Function
        Public Function GenerateVertexList(ByRef PROJECTNODES As List(Of NodeTools.Node)) As List(Of ObbeNiaMark2.sVector3)
            Dim Vertices As New List(Of ObbeNiaMark2.sVector3)
            For Each n As NodeTools.Node In PROJECTNODES
                Dim V As ObbeNiaMark2.sVector3 = NodeToVertex(n)
                Vertices.Add(V)
            Next
            Return Vertices
        End Function

        ''' <summary>
        ''' Hit-tests the point through Drawing and stores the result as the new enabled state. BURN
        ''' is written only when the result differs from the previous state, so otherwise the
        ''' caller's value is left as it was.
        ''' </summary>
        Public Function IsDetected(ByRef X As Integer, ByRef Y As Integer, ByRef BURN As Boolean) As Boolean
            Dim DET As Boolean = Me.Drawing.IsEnabled
            Dim b As Boolean = Me.Drawing.IsDetected(X, Y)
            If b <> DET Then BURN = BinaryResources.GetInt(0) <> 0
            Me.Drawing.IsEnabled = b
            Return b
        End Function
    End Class
#End Region

End Module
