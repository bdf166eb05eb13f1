' Draws plan-view struts for a Strut onto a page Graphics. DrawPlan_3DStrutFromPerimeter follows
' each strut end from its wale, to a wall perimeter in wps, to a 3D perimeter in PER3Ds. It turns
' the chosen path into evenly spaced points with Find_PathIntervalPoints and draws a steel or
' concrete member for each point, or for each pair of points. It reads the instance's indexes,
' flags, offsets and shared Geometry, and accumulates every drawn shape into Geometry.Path.
' DrawPlan_FlangeBraces works only from its arguments and draws a zig-zag of brace lines between
' two edges in page pixels.
Partial Module StrutHelpers
    Partial Public Class Strut


        ''' <summary>
        ''' Returns DOITAGAIN boxed as Object, so callers must convert it back to Boolean. Rotation
        ''' is ByRef and is overwritten for each drawn member, so the caller sees the value used for
        ''' the last member drawn. SX0 and SY0 are passed to every draw call without being set here.
        ''' </summary>
        Public Function DrawPlan_3DStrutFromPerimeter(ByRef PageIndex As Integer, ByRef PAGE_GRAPH As System.Drawing.Graphics, ByRef Ns As List(Of NodeTools.Node), ByRef Ps As GraphDrawing2.GraphSettings, ByRef Ds As ProjectInfoHelper.ProjectInfo2, ByRef MinDrawingPageN As Integer, ByRef MaxDrawingPageN As Integer, ByRef DRAW_LEFT_PAGE As Double, ByRef DRAW_CENTER_PAGEx As Double, ByRef DRAW_CENTER_PAGEy As Double, ByRef scale2 As Double, ByRef Rotation As Double, ByRef Ystart As Double, ByRef WinOfficeMode As Boolean, ByRef Wales As List(Of WalerAnalysis.Waler), ByRef wps As List(Of WallModel.WallPerimeter), ByRef PER3Ds As List(Of Perimeters2.Perimeter), ByRef LayerNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef STRUTs As CountryLookup.ProjectModel) As Object
            Dim SX0 As Double
            Dim SY0 As Double
            Dim pxs(), pys(), pzs() As Double
            Dim pxs2(), pys2(), pzs2() As Double
            Dim S1x_astelio As Double()
            Dim S1y_astelio As Double()
            Dim S1z_astelio As Double()
            Dim S1x_astelio2 As Double()
            Dim S1y_astelio2 As Double()
            Dim S1z_astelio2 As Double()
            ' Starts from a resource flag and is returned unchanged if no branch reassigns it,
            ' including when a GoTo y1 or an exception leaves early. Each branch that reaches its
            ' drawing code sets it from a different resource flag.
            Dim DOITAGAIN As Boolean = BinaryResources.GetInt(1) <> 0
            Dim i As Integer
            Dim SP_Index As Integer
            Dim oppNode As Integer
            ' These node objects are placeholders; the Try below replaces the end nodes with
            ' clones, and the wale branches replace ToBeam and ToPer with nodes from Ns.
            Dim Gravity_Node1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim Gravity_Node2 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim ToBeam As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim ToPer As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim StrutBeam As SteelBeamXml.SteelBeamSection
            Dim pers_index1 As Integer
            Dim pers_index2 As Integer
            Dim WP_Index1 As Integer
            Dim WP_Index2 As Integer
            Dim PER_index1 As Integer
            Dim PER_index2 As Integer
            Dim found2 As Boolean
            Try
                ' Geometry is created only when it is still Nothing, so shapes from repeated calls
                ' collect in the same Path. A failure here is swallowed, and every later use of
                ' Geometry.Path then throws into the outer Catch.
                If Geometry Is Nothing Then Geometry = New PathDetection.PathShape(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            Catch ex As Exception

            End Try

            Try
                SP_Index = Me.SP_Index
                ' The drawing loops overwrite X, Y and Z on these end nodes, so they are taken
                ' through Clone rather than used directly from Ns.
                Gravity_Node1 = Ns(StartNodeIndex).Clone(BinaryResources.GetInt(1) <> 0)
                Gravity_Node2 = Ns(EndNodeIndex).Clone(BinaryResources.GetInt(1) <> 0)
                ' -1 means "this end is not on a perimeter-only wall". The branch tests further
                ' down compare these indexes against resource thresholds to choose a layout.
                pers_index1 = -1
                pers_index2 = -1
                PER_index1 = -1
                PER_index2 = -1
                WP_Index1 = -1
                WP_Index2 = -1
                ' The resource default is immediately replaced by Spacing, which is the distance
                ' requested between consecutive strut points along a path.
                Dim SL As Double = BinaryResources.GetDouble(8)
                SL = Spacing
                ' End 1 resolves through wale WL1_Index, then wall perimeter WP_Index1, then
                ' PER_Index into PER3Ds. pers_index1 keeps the wps index because later lookups use
                ' wps(pers_index1).DS_Index. VB's And evaluates both sides, so Wales(WL1_Index) is
                ' read even when UseWaleN1 is False. A bad index therefore lands in the outer
                ' Catch.
                If UseWaleN1 And Wales(WL1_Index).UseWallSegment Then
                    WP_Index1 = Wales(WL1_Index).WP_Index
                    If wps(WP_Index1).UsePerimeterOnly = True Then
                        pers_index1 = WP_Index1
                        PER_index1 = wps(pers_index1).PER_Index
                    End If
                End If
                ' Only GENERALTYPE 0 resolves a perimeter for end 2. Types 1 and 2 leave
                ' pers_index2 and PER_index2 at -1, so only the end-1 branch can draw for them.
                Select Case Me.GENERALTYPE
                    Case 0
                        If UseWaleN2 And Wales(WL2_Index).UseWallSegment Then
                            WP_Index2 = Wales(WL2_Index).WP_Index
                            If wps(WP_Index2).UsePerimeterOnly = True Then
                                pers_index2 = WP_Index2
                                PER_index2 = wps(pers_index2).PER_Index
                            End If
                        End If
                    Case 1

                    Case 2

                End Select

                ' This first branch lays struts out along end 1's perimeter and decides from the
                ' opposite end what each strut connects to.
                If If(pers_index1 < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And pers_index2 < BinaryResources.GetInt(1) Then

                    ' Fills pxs, pys and pzs with the perimeter's points for this page. Only X and
                    ' Y are passed on to the interval search.
                    PlanRenderer2.PassPerimeter3D_ToPoints(PageIndex, PER3Ds(PER_index1), Ns, LayerNodes, pxs, pys, pzs)

                    ' Places points along the polyline starting OFFset1 in and spaced SL apart.
                    ' The third output array carries the path direction at each point, which type
                    ' 1 uses as an azimuth. If no points are produced, the method jumps to y1
                    ' without drawing.
                    If GeometryHelpers.Find_PathIntervalPoints(pxs, pys, OFFset1, SL, S1x_astelio, S1y_astelio, S1z_astelio, BinaryResources.GetInt(1) <> 0) = False Then
                        GoTo y1
                    End If

                    Select Case Me.GENERALTYPE
                        ' For type 1, each strut projects from its perimeter point by a fixed
                        ' length and angle rather than running to a second computed point.
                        Case 1
                            DOITAGAIN = BinaryResources.GetInt(0) <> 0
                            Dim ANTO_stanok As Double
                            Dim Lstrut As Double
                            Try
                                ' The strut length comes from the support entry of this wall's
                                ' design section when the wale's SP_Index passes the threshold;
                                ' otherwise Luser is used. Any lookup failure falls back to a
                                ' resource default length.
                                Dim STRUtINDEX As Integer = Wales(WL1_Index).SP_Index
                                If STRUtINDEX >= BinaryResources.GetInt(1) Then
                                    Lstrut = STRUTs.DesignSections(wps(pers_index1).DS_Index).Supports2(STRUtINDEX).Lfree
                                Else
                                    Lstrut = Luser
                                End If
                            Catch ex As Exception
                                Lstrut = BinaryResources.GetDouble(8)
                            End Try
                            ' A custom length takes precedence over both the design-section length
                            ' and the fallback.
                            If UseCustomL = True Then
                                Lstrut = Luser
                            End If

                            Dim ANTO_stanok_XY As Double

                            ' AngleZ and AngleXY are rescaled by the same ratio of two resource
                            ' constants before they are used as polar angles.
                            ANTO_stanok = AngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            ANTO_stanok_XY = AngleXY * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

                            SP_Index = Me.SP_Index
                            If IsConcrete = False Then
                                ' The steel section is filled once, before the loop, from the
                                ' corner entry at SP_Index. Concrete members use STRUTs.Slabs
                                ' instead and need no section.
                                StrutFunctions.Pass_Strut_To_Beam(STRUTs.Corners(SP_Index), StrutBeam)
                            End If
                            ' Each interval point starts one strut. Gravity_Node1 is reused, so
                            ' each pass overwrites its coordinates and takes Z from wale 1's
                            ' elevation.
                            For i = BinaryResources.GetInt(1) To S1x_astelio.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                Gravity_Node1.X = S1x_astelio(i)
                                Gravity_Node1.Y = S1y_astelio(i)
                                Gravity_Node1.Z = Wales(WL1_Index).Elevation
                                Dim azimouth As Double

                                ' The azimuth is the path direction at this point, shifted by a
                                ' resource constant plus the XY angle.
                                ' Return_NodeFromPolarRotation then builds the far end Lstrut
                                ' away, at elevation angle ANTO_stanok.
                                azimouth = S1z_astelio(i) - BinaryResources.GetDouble(12) + ANTO_stanok_XY
                                Gravity_Node2 = GeometryHelpers.Return_NodeFromPolarRotation(Gravity_Node1, Lstrut, azimouth, ANTO_stanok, BinaryResources.GetInt(0) <> 0)
                                ' Steel members are drawn crimson with the corner's stored beam
                                ' rotation. The concrete path runs only when IsConcrete, as an
                                ' integer, matches the resource value; it forces rotation to a
                                ' resource default and draws the slab outline in light gray.
                                If IsConcrete = False Then
                                    Rotation = STRUTs.Corners(SP_Index).BeamData.Rotation
                                    PlanRenderer2.DrawPlan_Beam(PAGE_GRAPH, StrutBeam, CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.Crimson, BinaryResources.GetInt(0) <> 0)
                                ElseIf If(IsConcrete, 1, 0) = BinaryResources.GetInt(0) Then
                                    Rotation = BinaryResources.GetDouble(8)
                                    PlanRenderer2.DrawPlan_ConcreteBeam(PAGE_GRAPH, STRUTs.Slabs(SP_Index), CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.LightGray)
                                End If
                            Next

                        Case 0
                            ' With no wale at end 2, every strut runs from a perimeter point to
                            ' the single fixed end node. The plan therefore shows a fan converging
                            ' on EndNodeIndex.
                            If UseWaleN2 = False Then

                                DOITAGAIN = BinaryResources.GetInt(0) <> 0

                                Gravity_Node2 = Ns(EndNodeIndex).Clone(BinaryResources.GetInt(1) <> 0)

                                SP_Index = Me.SP_Index
                                If IsConcrete = False Then
                                    StrutFunctions.Pass_Strut_To_Beam(STRUTs.Corners(SP_Index), StrutBeam)
                                End If

                                For i = BinaryResources.GetInt(1) To S1x_astelio.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                                    Gravity_Node1.X = S1x_astelio(i)
                                    Gravity_Node1.Y = S1y_astelio(i)
                                    Gravity_Node1.Z = Wales(WL1_Index).Elevation

                                    If IsConcrete = False Then
                                        Rotation = STRUTs.Corners(SP_Index).BeamData.Rotation
                                        PlanRenderer2.DrawPlan_Beam(PAGE_GRAPH, StrutBeam, CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.Crimson, BinaryResources.GetInt(0) <> 0)
                                    ElseIf If(IsConcrete, 1, 0) = BinaryResources.GetInt(0) Then
                                        Rotation = BinaryResources.GetDouble(8)
                                        PlanRenderer2.DrawPlan_ConcreteBeam(PAGE_GRAPH, STRUTs.Slabs(SP_Index), CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.LightGray)
                                    End If
                                Next

                            Else
                                ' When end 2 has a wale that is not perimeter-only, the wale line
                                ' itself becomes a two-point path. Points are spaced along it with
                                ' OFFset2 and the same SL, so they pair with the perimeter points.
                                DOITAGAIN = BinaryResources.GetInt(0) <> 0
                                pxs2 = New Double(BinaryResources.GetInt(3) - 1) {}
                                pys2 = New Double(BinaryResources.GetInt(3) - 1) {}
                                pzs2 = New Double(BinaryResources.GetInt(3) - 1) {}
                                ' oppNode is the wale's start node when the strut's end node is
                                ' that start node, and otherwise the wale's end node. A strut end
                                ' matching neither wale node therefore falls to the end-node case.
                                If EndNodeIndex = Wales(WL2_Index).StartNodeId() Then
                                    oppNode = Wales(WL2_Index).StartNodeId()
                                Else
                                    oppNode = Wales(WL2_Index).EndNodeId()
                                End If

                                ' ToBeam is the wale node chosen above and ToPer is the other one.
                                ' These are read directly from Ns and only their coordinates are
                                ' copied out.
                                If oppNode = Wales(WL2_Index).StartNodeId() Then
                                    ToBeam = Ns(Wales(WL2_Index).StartNodeId())
                                    ToPer = Ns(Wales(WL2_Index).EndNodeId())
                                Else
                                    ToBeam = Ns(Wales(WL2_Index).EndNodeId())
                                    ToPer = Ns(Wales(WL2_Index).StartNodeId())
                                End If

                                ' The slot each node takes sets the direction of the two-point
                                ' path, and so the end from which OFFset2 is measured. Both points
                                ' take wale 2's elevation.
                                pxs2(BinaryResources.GetInt(1)) = ToBeam.X
                                pys2(BinaryResources.GetInt(1)) = ToBeam.Y
                                pzs2(BinaryResources.GetInt(1)) = Wales(WL2_Index).Elevation

                                pxs2(BinaryResources.GetInt(0)) = ToPer.X
                                pys2(BinaryResources.GetInt(0)) = ToPer.Y
                                pzs2(BinaryResources.GetInt(0)) = Wales(WL2_Index).Elevation

                                ' If no points fit on the wale segment, nothing is drawn for this
                                ' case, but DOITAGAIN is still reassigned below.
                                found2 = GeometryHelpers.Find_PathIntervalPoints(pxs2, pys2, OFFset2, SL, S1x_astelio2, S1y_astelio2, S1z_astelio2, BinaryResources.GetInt(1) <> 0)
                                If found2 = True Then
                                    SP_Index = Me.SP_Index

                                    If IsConcrete = False Then
                                        StrutFunctions.Pass_Strut_To_Beam(STRUTs.Corners(SP_Index), StrutBeam)
                                    End If
                                    ' Pairs the i-th perimeter point with the i-th wale point and
                                    ' stops at the shorter list. For example, 5 perimeter points
                                    ' (upper bound 4) and 3 wale points (upper bound 2) give
                                    ' struts only for indexes up to 2. The extra perimeter points
                                    ' get no strut.
                                    For i = BinaryResources.GetInt(1) To Math.Min(S1x_astelio2.GetUpperBound(BinaryResources.GetInt(1)), S1x_astelio.GetUpperBound(BinaryResources.GetInt(1))) Step BinaryResources.GetInt(0)
                                        Gravity_Node1.X = S1x_astelio(i)
                                        Gravity_Node1.Y = S1y_astelio(i)
                                        Gravity_Node1.Z = Wales(WL1_Index).Elevation

                                        Gravity_Node2.X = S1x_astelio2(i)
                                        Gravity_Node2.Y = S1y_astelio2(i)
                                        Gravity_Node2.Z = Wales(WL2_Index).Elevation
                                        If IsConcrete = False Then
                                            Rotation = STRUTs.Corners(SP_Index).BeamData.Rotation
                                            PlanRenderer2.DrawPlan_Beam(PAGE_GRAPH, StrutBeam, CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.Crimson, BinaryResources.GetInt(0) <> 0)
                                        ElseIf If(IsConcrete, 1, 0) = BinaryResources.GetInt(0) Then
                                            Rotation = BinaryResources.GetDouble(8)
                                            PlanRenderer2.DrawPlan_ConcreteBeam(PAGE_GRAPH, STRUTs.Slabs(SP_Index), CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.LightGray)
                                        End If
                                    Next
                                End If
                                ' This is reached whether or not points were found, so the return
                                ' value does not show whether anything was drawn.
                                DOITAGAIN = BinaryResources.GetInt(0) <> 0
                            End If

                        Case Else
                            DOITAGAIN = BinaryResources.GetInt(0) <> 0
                    End Select

                ElseIf If(pers_index2 < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And pers_index1 < BinaryResources.GetInt(1) Then

                    ' This mirror branch applies when end 2 is on a perimeter and end 1 is not. It
                    ' lays points along PER_index2 with OFFset2.
                    PlanRenderer2.PassPerimeter3D_ToPoints(PageIndex, PER3Ds(PER_index2), Ns, LayerNodes, pxs2, pys2, pzs2)

                    found2 = GeometryHelpers.Find_PathIntervalPoints(pxs2, pys2, OFFset2, SL, S1x_astelio2, S1y_astelio2, S1z_astelio2, BinaryResources.GetInt(1) <> 0)
                    If found2 = False Then
                        GoTo y1
                    End If

                    ' With no wale at end 1, struts fan from each end-2 perimeter point to the
                    ' strut's start node. Here Gravity_Node1 is the perimeter point and takes wale
                    ' 2's elevation.
                    If UseWaleN1 = False Then
                        DOITAGAIN = BinaryResources.GetInt(0) <> 0

                        Gravity_Node2 = Ns(StartNodeIndex).Clone(BinaryResources.GetInt(1) <> 0)

                        SP_Index = Me.SP_Index
                        If IsConcrete = False Then
                            StrutFunctions.Pass_Strut_To_Beam(STRUTs.Corners(SP_Index), StrutBeam)
                        End If

                        For i = BinaryResources.GetInt(1) To S1x_astelio2.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                            Gravity_Node1.X = S1x_astelio2(i)
                            Gravity_Node1.Y = S1y_astelio2(i)
                            Gravity_Node1.Z = Wales(WL2_Index).Elevation

                            If IsConcrete = False Then
                                Rotation = STRUTs.Corners(SP_Index).BeamData.Rotation
                                PlanRenderer2.DrawPlan_Beam(PAGE_GRAPH, StrutBeam, CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.Crimson, BinaryResources.GetInt(0) <> 0)
                            ElseIf If(IsConcrete, 1, 0) = BinaryResources.GetInt(0) Then
                                Rotation = BinaryResources.GetDouble(8)
                                PlanRenderer2.DrawPlan_ConcreteBeam(PAGE_GRAPH, STRUTs.Slabs(SP_Index), CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.LightGray)
                            End If
                        Next
                    Else
                        ' Only type 0 builds the wale-1 path. Other types assign DOITAGAIN without
                        ' drawing.
                        Select Case Me.GENERALTYPE
                            Case 0
                                DOITAGAIN = BinaryResources.GetInt(0) <> 0
                                pxs = New Double(BinaryResources.GetInt(3) - 1) {}
                                pys = New Double(BinaryResources.GetInt(3) - 1) {}
                                pzs = New Double(BinaryResources.GetInt(3) - 1) {}
                                ' The node choice mirrors the end-2 case but tests StartNodeIndex
                                ' against wale 1's nodes.
                                If StartNodeIndex = Wales(WL1_Index).StartNodeId() Then
                                    oppNode = Wales(WL1_Index).StartNodeId()
                                Else
                                    oppNode = Wales(WL1_Index).EndNodeId()
                                End If

                                If oppNode = Wales(WL1_Index).StartNodeId() Then
                                    ToBeam = Ns(Wales(WL1_Index).StartNodeId())
                                    ToPer = Ns(Wales(WL1_Index).EndNodeId())
                                Else
                                    ToBeam = Ns(Wales(WL1_Index).EndNodeId())
                                    ToPer = Ns(Wales(WL1_Index).StartNodeId())
                                End If

                                pxs(BinaryResources.GetInt(1)) = ToBeam.X
                                pys(BinaryResources.GetInt(1)) = ToBeam.Y
                                pzs(BinaryResources.GetInt(1)) = Wales(WL1_Index).Elevation

                                pxs(BinaryResources.GetInt(0)) = ToPer.X
                                pys(BinaryResources.GetInt(0)) = ToPer.Y
                                pzs(BinaryResources.GetInt(0)) = Wales(WL1_Index).Elevation

                                ' Reuses the end-1 arrays for the wale path, spaced with OFFset1
                                ' and SL.
                                found2 = GeometryHelpers.Find_PathIntervalPoints(pxs, pys, OFFset1, SL, S1x_astelio, S1y_astelio, S1z_astelio, BinaryResources.GetInt(1) <> 0)
                                If found2 = True Then
                                    SP_Index = Me.SP_Index

                                    If IsConcrete = False Then
                                        StrutFunctions.Pass_Strut_To_Beam(STRUTs.Corners(SP_Index), StrutBeam)
                                    End If
                                    ' Node order is reversed compared with the first branch. Node
                                    ' 1 is the perimeter point at wale 2's elevation and node 2 is
                                    ' the wale-1 point, and pairing again stops at the shorter
                                    ' list.
                                    For i = BinaryResources.GetInt(1) To Math.Min(S1x_astelio2.GetUpperBound(BinaryResources.GetInt(1)), S1x_astelio.GetUpperBound(BinaryResources.GetInt(1))) Step BinaryResources.GetInt(0)
                                        Gravity_Node1.X = S1x_astelio2(i)
                                        Gravity_Node1.Y = S1y_astelio2(i)
                                        Gravity_Node1.Z = Wales(WL2_Index).Elevation

                                        Gravity_Node2.X = S1x_astelio(i)
                                        Gravity_Node2.Y = S1y_astelio(i)
                                        Gravity_Node2.Z = Wales(WL1_Index).Elevation
                                        If IsConcrete = False Then
                                            Rotation = STRUTs.Corners(SP_Index).BeamData.Rotation
                                            PlanRenderer2.DrawPlan_Beam(PAGE_GRAPH, StrutBeam, CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.Crimson, BinaryResources.GetInt(0) <> 0)
                                        ElseIf If(IsConcrete, 1, 0) = BinaryResources.GetInt(0) Then
                                            Rotation = BinaryResources.GetDouble(8)
                                            PlanRenderer2.DrawPlan_ConcreteBeam(PAGE_GRAPH, STRUTs.Slabs(SP_Index), CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.LightGray)
                                        End If
                                    Next
                                End If
                                DOITAGAIN = BinaryResources.GetInt(0) <> 0

                            Case Else
                                DOITAGAIN = BinaryResources.GetInt(0) <> 0
                        End Select
                    End If

                ElseIf If(pers_index1 < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(pers_index2 < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(pers_index1 = pers_index2, 1, 0) = BinaryResources.GetInt(1) Then

                    ' This branch applies when both ends resolve to the same wall perimeter entry.
                    ' The perimeter is read twice into separate arrays so each end can use its own
                    ' offset.
                    PlanRenderer2.PassPerimeter3D_ToPoints(PageIndex, PER3Ds(PER_index1), Ns, LayerNodes, pxs, pys, pzs)
                    PlanRenderer2.PassPerimeter3D_ToPoints(PageIndex, PER3Ds(PER_index2), Ns, LayerNodes, pxs2, pys2, pzs2)

                    ' Both point searches run before the test below. Each uses its own offset with
                    ' the shared spacing.
                    Dim found1 As Boolean = GeometryHelpers.Find_PathIntervalPoints(pxs, pys, OFFset1, SL, S1x_astelio, S1y_astelio, S1z_astelio, BinaryResources.GetInt(1) <> 0)
                    found2 = GeometryHelpers.Find_PathIntervalPoints(pxs2, pys2, OFFset2, SL, S1x_astelio2, S1y_astelio2, S1z_astelio2, BinaryResources.GetInt(1) <> 0)
                    ' Jumps to y1 without drawing when either search's flag, taken as an integer,
                    ' matches the resource value.
                    If If(found1, 1, 0) = BinaryResources.GetInt(1) Or If(found2, 1, 0) = BinaryResources.GetInt(1) Then
                        GoTo y1
                    End If

                    SP_Index = Me.SP_Index
                    If IsConcrete = False Then
                        StrutFunctions.Pass_Strut_To_Beam(STRUTs.Corners(SP_Index), StrutBeam)
                    End If

                    ' Pairs point i of the first list with point i of the second, up to the
                    ' shorter list. The two ends sit at wale 1 and wale 2 elevations respectively.
                    For i = BinaryResources.GetInt(1) To Math.Min(S1x_astelio2.GetUpperBound(BinaryResources.GetInt(1)), S1x_astelio.GetUpperBound(BinaryResources.GetInt(1))) Step BinaryResources.GetInt(0)
                        Gravity_Node1.X = S1x_astelio(i)
                        Gravity_Node1.Y = S1y_astelio(i)
                        Gravity_Node1.Z = Wales(WL1_Index).Elevation

                        Gravity_Node2.X = S1x_astelio2(i)
                        Gravity_Node2.Y = S1y_astelio2(i)
                        Gravity_Node2.Z = Wales(WL2_Index).Elevation

                        If IsConcrete = False Then
                            Rotation = STRUTs.Corners(SP_Index).BeamData.Rotation
                            PlanRenderer2.DrawPlan_Beam(PAGE_GRAPH, StrutBeam, CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.Crimson, BinaryResources.GetInt(0) <> 0)
                        ElseIf If(IsConcrete, 1, 0) = BinaryResources.GetInt(0) Then
                            Rotation = BinaryResources.GetDouble(8)
                            PlanRenderer2.DrawPlan_ConcreteBeam(PAGE_GRAPH, STRUTs.Slabs(SP_Index), CInt(DRAW_LEFT_PAGE), CInt(DRAW_CENTER_PAGEx), Ps, DRAW_CENTER_PAGEy, scale2, Gravity_Node1, Gravity_Node2, Rotation, Ystart, WinOfficeMode, SX0, SY0, Geometry.Path, Brushes.LightGray)
                        End If
                    Next
                    DOITAGAIN = BinaryResources.GetInt(0) <> 0

                End If

            Catch ex As Exception

            End Try
' This is the common exit for both early jumps and normal completion. Exceptions caught above also
' fall through to here.
y1:
            Return DOITAGAIN
        End Function

        ''' <summary>
        ''' Divides edges N1→N3 and N2→N4 into the same number of steps, measured in world units. At
        ''' each step along the shorter edge it draws an offset tick and then a diagonal back to the
        ''' previous step's base point. The result is a zig-zag drawn in page pixels.
        ''' </summary>
        Public Sub DrawPlan_FlangeBraces(ByRef PAGE_GRAPH As System.Drawing.Graphics, ByRef N1 As NodeTools.Node, ByRef N2 As NodeTools.Node, ByRef N3 As NodeTools.Node, ByRef N4 As NodeTools.Node, ByRef MainRange As GraphDrawing2.GraphSettings, ByRef curBeam As StrutFunctions.StrutSection, ByRef Thekos As Double, ByRef START_X As Integer, ByRef START_Y As Integer, ByRef OpSys As ProjectInfoHelper.ProjectInfo2)
            ' The unbraced length sets how many panels each edge gets.
            Dim TeLL As Double = curBeam.UnbracedLength
            Dim i As Integer
            Dim anon As Double = GeometryHelpers.Node_Distance(N1, N3)
            Dim anon2 As Double = GeometryHelpers.Node_Distance(N2, N4)
            ' If either edge length fails the check against a resource threshold, the method jumps
            ' to y4 before any pen is created, so nothing is left to dispose.
            If If(Not (anon <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) Or If(Not (anon2 <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) Then GoTo y4
            ' Int truncates before the resource constant is added. For example, an edge of 10 with
            ' TeLL 3 gives Int(3.33) = 3 first. A zero UnbracedLength makes the division
            ' non-finite, and CInt then throws OverflowException to the caller, because this
            ' method has no Try.
            Dim count1 As Integer = CInt(Int(anon / TeLL) + BinaryResources.GetDouble(9))
            Dim count2 As Integer = CInt(Int(anon2 / TeLL) + BinaryResources.GetDouble(9))
            ' The larger count is used for both edges, so dx1 and dx2 split each edge into the
            ' same n steps and the two sides stay in step.
            Dim n As Integer = Math.Max(count1, count2)
            TeLL = Math.Min(anon / count1, anon2 / count2)
            Dim wb As Double = BinaryResources.GetDouble(9)

            ' Pen width is at least the resource base width, scaled by Thekos with a factor that
            ' depends on the unit system.
            If OpSys.UnitSystem = BinaryResources.GetInt(0) Then
                wb = Math.Max(wb, BinaryResources.GetDouble(22) * Thekos)
            Else
                wb = Math.Max(wb, BinaryResources.GetDouble(1) * Thekos)
            End If
            ' Tick length in pixels is the section's Hspace scaled by the same Thekos factor as
            ' the pen.
            Dim xapost As Double = curBeam.Hspace * Thekos
            ' The edge direction from N1 to N3 is rotated by a resource constant below, giving the
            ' direction in which ticks are drawn.
            Dim phi As Double = GeometryHelpers.FindAnglefromX(N1, N3)
            Dim myPen As Pen
            myPen = New System.Drawing.Pen(Color.DarkRed, CSng(wb))
            Dim dx1 As Double
            Dim dy1 As Double
            Dim dx2 As Double
            Dim dy2 As Double
            dx1 = (N3.X - N1.X) / n
            dy1 = (N3.Y - N1.Y) / n
            dx2 = (N4.X - N2.X) / n
            dy2 = (N4.Y - N2.Y) / n
            Dim x1 As Integer
            Dim y1 As Integer
            Dim x2 As Integer
            Dim y2 As Integer
            Dim lastx As Integer
            Dim lasty As Integer
            phi = phi + BinaryResources.GetDouble(12)
            ' Walks the shorter edge. When walking the N2 edge, the signs of the tick offset are
            ' flipped so the ticks point the opposite way.
            If anon <= anon2 Then
                For i = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
                    ' Converts world to page coordinates: x is offset from Xmin and y is measured
                    ' down from Ymax, both using XScale, so the axes share one scale.
                    x1 = CInt(START_X + (N1.X + dx1 * i - MainRange.Xmin) * MainRange.XScale)
                    y1 = CInt(START_Y + (MainRange.Ymax - (N1.Y + dy1 * i)) * MainRange.XScale)
                    x2 = CInt(x1 + xapost * Math.Cos(phi))
                    ' The sine term is subtracted because page Y grows downward while world Y
                    ' grows upward.
                    y2 = CInt(y1 - xapost * Math.Sin(phi))
                    PAGE_GRAPH.DrawLine(myPen, x1, y1, x2, y2)
                    ' From the second step on, this connects the current tick's tip to the
                    ' previous base point, forming the diagonal of each panel.
                    If i > BinaryResources.GetInt(1) Then PAGE_GRAPH.DrawLine(myPen, x2, y2, lastx, lasty)
                    lastx = x1
                    lasty = y1
                Next

            Else
                For i = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
                    x1 = CInt(START_X + (N2.X + dx2 * i - MainRange.Xmin) * MainRange.XScale)
                    y1 = CInt(START_Y + (MainRange.Ymax - (N2.Y + dy2 * i)) * MainRange.XScale)
                    x2 = CInt(x1 - xapost * Math.Cos(phi))
                    y2 = CInt(y1 + xapost * Math.Sin(phi))
                    PAGE_GRAPH.DrawLine(myPen, x1, y1, x2, y2)
                    If i > BinaryResources.GetInt(1) Then PAGE_GRAPH.DrawLine(myPen, x2, y2, lastx, lasty)
                    lastx = x1
                    lasty = y1
                Next
            End If
            ' The pen is created only on the drawing path, so disposing it before y4 covers every
            ' pen that exists.
            myPen.Dispose()
y4:
        End Sub
    End Class
End Module
