Imports System.Drawing.Drawing2D

Partial Friend Module WallModel

    ''' <summary>
    ''' Every detection path is first disabled, then only the segments whose path reports a hit for
    ''' DS and Wllind are re-enabled. The IsEnabled flags therefore end up matching the returned
    ''' index list. Returns Nothing, not an empty list, when nothing is detected, including for a
    ''' Nothing or empty Seg3Ds. DrawingBuffer is only ever raised to True, when some segment's
    ''' enabled state changed, so the caller must reset it.
    ''' </summary>
    Public Function DetectWallSegments3D(ByRef Seg3Ds As List(Of WallSegment), ByRef DS As Integer, ByRef Wllind As Integer, ByRef DrawingBuffer As Boolean) As List(Of Integer)
        Dim Detected As New List(Of Integer)
        If Seg3Ds Is Nothing Then
        Else

            Dim NSEGS As Integer = Seg3Ds.Count - 1

            ' For an empty list NSEGS is -1 and this declares a zero-length array, so the loops
            ' below do not run.
            Dim OldActiveState(NSEGS) As Boolean

            If NSEGS >= 0 Then

                For K = 0 To NSEGS
                    If (Seg3Ds(K).DetectionPath Is Nothing) Then
                        ' A segment without a detection path gets a zero-sized one, so the next
                        ' passes can read and write IsEnabled without a null check.
                        Seg3Ds(K).DetectionPath = New PathDetection.PathShape(0, 0, 0, 0)
                    End If
                    OldActiveState(K) = Seg3Ds(K).DetectionPath.IsEnabled
                    Seg3Ds(K).DetectionPath.IsEnabled = False
                Next
                For K = 0 To NSEGS
                    ' A segment whose IsDetected throws counts as not detected and stays disabled;
                    ' the loop goes on with the next one.
                    Try
                        If Seg3Ds(K).DetectionPath.IsDetected(DS, Wllind) Then
                            Detected.Add(K)
                            Seg3Ds(K).DetectionPath.IsEnabled = True
                        End If
                    Catch ex As Exception

                    End Try
                Next
                For K = 0 To NSEGS
                    ' Compares each flag with its saved state; the first difference is enough to
                    ' request a redraw.
                    If OldActiveState(K) <> Seg3Ds(K).DetectionPath.IsEnabled Then
                        DrawingBuffer = True
                        Exit For
                    End If
                Next


            End If
        End If

        If Detected.Count = 0 Then
            Return Nothing
        Else
            Return Detected
        End If
    End Function

    ''' <summary>
    ''' GP2_Internal is appended to GP1_Buffered, which changes the caller's path. The result
    ''' becomes a Region, is clipped to GP1, and the region's scan rectangles become the returned
    ''' path. The identity Matrix keeps the scans in the path's own coordinates. Depending on
    ''' GP1_Buffered's fill mode, the appended inner figure can cut out the area it overlaps.
    ''' </summary>
    Public Function ReturnIntersectedGraphicsPath(ByRef GP1 As System.Drawing.Drawing2D.GraphicsPath, ByRef GP1_Buffered As System.Drawing.Drawing2D.GraphicsPath, ByRef GP2_Internal As System.Drawing.Drawing2D.GraphicsPath) As System.Drawing.Drawing2D.GraphicsPath
        Dim IntersectedGP As New System.Drawing.Drawing2D.GraphicsPath

        ' Early exit: when every point of GP1 lies inside GP2_Internal, an empty path is returned
        ' and GP1_Buffered is left untouched.
        If GraphicsPathIsInternalToGraphicsPath(GP1, GP2_Internal) = True Then
            'the filling area is totally within the buffer and I do not
            'need to draw anything
            Return IntersectedGP
        End If

        GP1_Buffered.AddPath(GP2_Internal, False)
        Dim R1 As New Region(GP1_Buffered)
        R1.Intersect(GP1)
        IntersectedGP.AddRectangles(R1.GetRegionScans(New System.Drawing.Drawing2D.Matrix))
        IntersectedGP.CloseAllFigures()

        Return IntersectedGP
    End Function

    ''' <summary>
    ''' Only the path's points are tested with IsVisible, not its edges, so all vertices inside GP2
    ''' is enough. An empty GP1 (PointCount 0) returns True.
    ''' </summary>
    Public Function GraphicsPathIsInternalToGraphicsPath(ByRef GP1 As System.Drawing.Drawing2D.GraphicsPath, ByRef GP2 As System.Drawing.Drawing2D.GraphicsPath) As Boolean
        GraphicsPathIsInternalToGraphicsPath = False
        If GP1.PointCount <> 0 Then
            For J = 0 To GP1.PathPoints.GetUpperBound(0)
                If GP2.IsVisible(GP1.PathPoints(J).X, GP1.PathPoints(J).Y) = False Then
                    Exit Function
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Inserts the new perimeter point at position IndexNode_After, so the point now at that index
    ''' and all after it move up by one. With points A, B, C and index 1, the list becomes A, new,
    ''' B, C. The index must lie from 0 to Points.Count.
    ''' </summary>
    Public Sub Perimeter3D_InsertNode(ByRef WP As Perimeters2.Perimeter, ByRef IndexNode_After As Integer, ByRef NewNodeIndexOfINVARRAPE_3D_POLY3D As Integer, ByVal IsVAR As Boolean, ByRef Offset As Double, ByRef WallPerimeterTag As String)
        Dim V1 As New Perimeters2.PerimeterPoint
        V1.NodeIndex = NewNodeIndexOfINVARRAPE_3D_POLY3D
        V1.IsVAR = IsVAR
        V1.OFF = Offset
        V1.NodeTag = WallPerimeterTag

        WP.Points.Insert(IndexNode_After, V1)
    End Sub


    Partial Public Class WallPerimeter
        ' Ends a group in the string of a perimeter: ToString writes it and StringToWallPerimeter finds it with IndexOf and
        ' steps over it with "+ 2" (two characters), like the project's other two-character separator (My.Resources.SDokanAlt).
        Private Const SSEP As String = vbCrLf
        Public Tag As String = ""
        Public SEGS As New List(Of WallSegment)


        Public PerimeterTag As String = ""
        ''' <summary>
        ''' Next number handed out by GetNextAvailableSegmentIndex. It is saved and restored with
        ''' the perimeter (version 9.01 and later) so segment tags keep counting from where they
        ''' stopped.
        ''' </summary>
        Public CounterNextSegmentIndex As Integer = 0

        ''' <summary>
        ''' P is read only when GenerateInitialTag is True, so passing Nothing together with False
        ''' works, as CopyTo does.
        ''' </summary>
        Public Sub New(ByVal GenerateInitialTag As Boolean, ByRef P As CountryLookup.ProjectModel)
            Name = ""
            Tag = ""

            If GenerateInitialTag Then
                Tag = CStr(LegacyProjectImporter.ProjectHelpers.GetWallPerimeterTagByIndex(P.GetNextAvailablePerimeterIndex))
            End If
        End Sub
        ''' <summary>
        ''' Post-increment: with the counter at 3, this returns 3 and leaves 4.
        ''' </summary>
        Public Function GetNextAvailableSegmentIndex() As Integer
            GetNextAvailableSegmentIndex = CounterNextSegmentIndex
            CounterNextSegmentIndex += 1
        End Function
        Public Function GetNextAvailableSegmentTag() As String
            ' Each call uses up one index, so successive calls never repeat an index for this
            ' perimeter's Tag.
            Return CStr(LegacyProjectImporter.ProjectHelpers.GetWallSegmentTagByIndex(Tag, GetNextAvailableSegmentIndex()))
        End Function
        Public Sub SetFromNextAvailableTag(ByRef P As CountryLookup.ProjectModel)
            Tag = CStr(LegacyProjectImporter.ProjectHelpers.GetWallPerimeterTagByIndex(P.GetNextAvailablePerimeterIndex))
        End Sub
        Public Function AddNewSegment() As WallSegment
            Dim Seg As New WallSegment(GetNextAvailableSegmentTag())
            SEGS.Add(Seg)
            Return Seg
        End Function

        ''' <summary>
        ''' Draws every segment of the perimeter in plan. Active segments get their section width
        ''' and offset, plus a perimeter outline offset by 0.43 times that width, and they are drawn
        ''' only if they touch the visible grid box. Inactive segments are drawn through
        ''' DrawPlan_Inactive. Errors while drawing one segment are caught, so one bad segment does
        ''' not stop the others.
        ''' </summary>
        Public Sub Draw(ByRef G As Graphics, ByRef Wall As WallDesign.Wall, ByRef D3Ds As List(Of NodeTools.Node), ByRef VarArr3DS As List(Of GeometryHelpers.NodeWithLayers), ByRef GridBoun As GraphDrawing2.GraphSettings, ByRef View2D As ProjectInfoHelper.ProjectInfo2, ByRef _W As Integer, ByRef _H As Integer, ByRef x00 As Integer, ByRef y00 As Integer, ByRef xL As Double, ByRef yL As Double, ByRef k As Double, ByRef l As Double, ByRef DrawSoil As Boolean, ByRef p As CountryLookup.ProjectModel, ByRef CombinationNumber As Integer)
            Dim RedundantNodeFound As Boolean

            Dim p1 As New System.Drawing.Pen(System.Drawing.Color.LightGray)

            p1.DashStyle = DashStyle.Solid
            p1.Width = 2
            Dim J As Integer
            Dim N As Integer = SEGS.Count - 1

            Dim xI, yI, xJ, yJ As Double
            Dim XI_ As Integer
            Dim YI_, XJ_, YJ_ As Integer

            Dim v1 As New GraphDrawing2.SeriesStyle()
            v1.LineWidth = 4
            v1.MarkerSize = 5
            v1.LineColor = Color.Red
            v1.BackColor = Color.White

            Dim Tm As Double, xm As Double, ym As Double
            Dim Intersection1 As Boolean
            Intersection1 = False

            Dim gp_SecBase As New System.Drawing.Drawing2D.GraphicsPath
            Dim gp2 As New System.Drawing.Drawing2D.GraphicsPath

            Dim WallW As Double = Wall.Width

            ' When this perimeter uses index 0 and the first topographic surface also uses
            ' perimeter 0, the second surface's perimeter index is taken if it is above 0. This
            ' changes PER_Index on the object itself, so the change persists after drawing.
            If Me.PER_Index = 0 Then
                If p.TopoSurfaces IsNot Nothing Then

                    If p.TopoSurfaces.Count > 0 Then
                        If p.TopoSurfaces(0).UsePerimeter Then

                            If p.TopoSurfaces(0).PerimeterIndex = 0 Then
                                If p.TopoSurfaces.Count > 1 Then
                                    If p.TopoSurfaces(1).UsePerimeter Then
                                        If p.TopoSurfaces(1).PerimeterIndex > 0 Then
                                            Me.PER_Index = p.TopoSurfaces(1).PerimeterIndex
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If
            End If


            ' gp2 is the perimeter outline without offset; it is passed to every segment's
            ' DrawPlan together with the offset path.
            p.Perimeters(Me.PER_Index).GenerateGraphicsPath(p.Nodes, p.Connectors, GridBoun, View2D, x00, y00, k, gp2, 0)

            ' Keeps its value between loop iterations. Every branch that later passes
            ' p.Walls(WallSectionIndex) to DrawPlan sets it first.
            Dim WallSectionIndex As Integer

            For J = 0 To N
                Intersection1 = False

                If SEGS(J).StageManager.IsActive(CombinationNumber) Then


                    'STEP 1: check if the segment is active and if yes draw it.
                    'otherwise special drawing needs to be applied

                    If SEGS(J).IsVar1 = False Then
                        xI = D3Ds(SEGS(J).StartNodeId).X
                        yI = D3Ds(SEGS(J).StartNodeId).Y
                    Else
                        xI = VarArr3DS(SEGS(J).StartNodeId).X
                        yI = VarArr3DS(SEGS(J).StartNodeId).Y
                    End If

                    If SEGS(J).IsVar2 = False Then
                        xJ = D3Ds(SEGS(J).EndNodeId).X
                        yJ = D3Ds(SEGS(J).EndNodeId).Y
                    Else
                        xJ = VarArr3DS(SEGS(J).EndNodeId).X
                        yJ = VarArr3DS(SEGS(J).EndNodeId).Y
                    End If

                    xm = 0.5 * (xI + xJ)
                    ym = 0.5 * (yI + yJ)

                    ' Default drawing offset: a wall width of 40 gives -0.2.
                    Tm = -Wall.Width / 200

                    If SEGS(J).UseCustomDS Then

                        gp_SecBase = New System.Drawing.Drawing2D.GraphicsPath
                        Dim DSi As Integer = SEGS(J).WallIndex

                        If SEGS(J).DoNotLinkToDesignSection Then
                            DSi = 0
                            WallSectionIndex = SEGS(J).WallSectionIndex
                            WallW = p.Walls(WallSectionIndex).Width

                        Else
                            ' The wall index is capped at the value GetNumberOfWalls returns;
                            ' WallIndex 5 with a result of 3 gives DSi 3.
                            DSi = Math.Min(DSi, p.DesignSections(SEGS(J).DSindex).GetNumberOfWalls())
                            WallSectionIndex = p.DesignSections(SEGS(J).DSindex).MyWallIndex(DSi)
                            WallW = p.DesignSections(SEGS(J).DSindex).Walls(DSi).MyWall.WallWidth()
                        End If

                        Tm = SEGS(J).ReturnOffSetForDrawing(p.Walls(WallSectionIndex).Width)

                        ' The section outline is offset by 0.43 of the wall width; a width of 50
                        ' gives an offset of 21.5.
                        p.Perimeters(Me.PER_Index).GenerateGraphicsPath(p.Nodes, p.Connectors, GridBoun, View2D, x00, y00, k, gp_SecBase, 0.43 * WallW)

                    Else
                        gp_SecBase = New System.Drawing.Drawing2D.GraphicsPath

                        'wall section from wall section
                        If SEGS(J).DoNotLinkToDesignSection Then
                            WallSectionIndex = SEGS(J).WallSectionIndex
                            WallW = p.Walls(WallSectionIndex).Width
                            Tm = SEGS(J).ReturnOffSetForDrawing(p.Walls(WallSectionIndex).Width)
                        Else
                            WallW = Wall.Width
                        End If

                        p.Perimeters(Me.PER_Index).GenerateGraphicsPath(p.Nodes, p.Connectors, GridBoun, View2D, x00, y00, k, gp_SecBase, 0.43 * WallW)

                    End If

                    ' Once a segment does not start where the previous one ended,
                    ' RedundantNodeFound stays True for all later segments of this call, since
                    ' nothing resets it.
                    If J >= 1 Then
                        If SEGS(J).StartNodeId <> SEGS(J - 1).EndNodeId Then
                            RedundantNodeFound = True
                        End If

                    End If

                    Dim Vertex1 As New NodeTools.Node(False)
                    Dim Vertex2 As New NodeTools.Node(False)


                    ' The segment counts as visible if its midpoint or either end lies inside the
                    ' grid bounds, borders included. And binds tighter than AndAlso, so each test
                    ' reads (x in range) AndAlso (y in range).
                    If (xm < GridBoun.Xmin) = False And (xm > GridBoun.Xmax) = False AndAlso (ym < GridBoun.Ymin) = False And (ym > GridBoun.Ymax) = False Then
                        Intersection1 = True
                    End If

                    If (xI < GridBoun.Xmin) = False And (xI > GridBoun.Xmax) = False AndAlso (yI < GridBoun.Ymin) = False And (yI > GridBoun.Ymax) = False Then
                        Intersection1 = True
                    End If

                    If (xJ < GridBoun.Xmin) = False And (xJ > GridBoun.Xmax) = False AndAlso (yJ < GridBoun.Ymin) = False And (yJ > GridBoun.Ymax) = False Then
                        Intersection1 = True
                    End If

                    ' If no tested point is inside, the segment may still cross the view. It is
                    ' intersected in turn with the top, bottom, left and right borders, stopping
                    ' at the first hit. These tests use the vertices from GetStartVertexDX and
                    ' GetEndVertexDX, not xI..yJ.
                    If Intersection1 = False Then

                        Vertex1 = SEGS(J).GetStartVertexDX(p.Nodes, p.Connectors)
                        Vertex2 = SEGS(J).GetEndVertexDX(p.Nodes, p.Connectors)
                        Dim Vert_Border_U As New NodeTools.Node(False)
                        Dim Vert_Border_U2 As New NodeTools.Node(False)


                        Vert_Border_U.X = GridBoun.Xmin
                        Vert_Border_U.Y = GridBoun.Ymax
                        Vert_Border_U2.X = GridBoun.Xmax
                        Vert_Border_U2.Y = GridBoun.Ymax

                        Dim InterPoint As New NodeTools.Node(False)

                        Intersection1 = GeometryHelpers.LineSegmentsIntesect(Vertex1, Vertex2, Vert_Border_U, Vert_Border_U2, InterPoint)

                        If Intersection1 = False Then
                            Vert_Border_U.X = GridBoun.Xmin
                            Vert_Border_U.Y = GridBoun.Ymin
                            Vert_Border_U2.X = GridBoun.Xmax
                            Vert_Border_U2.Y = GridBoun.Ymin

                            Intersection1 = GeometryHelpers.LineSegmentsIntesect(Vertex1, Vertex2, Vert_Border_U, Vert_Border_U2, InterPoint)

                            If Intersection1 = False Then
                                Vert_Border_U.X = GridBoun.Xmin
                                Vert_Border_U.Y = GridBoun.Ymin
                                Vert_Border_U2.X = GridBoun.Xmin
                                Vert_Border_U2.Y = GridBoun.Ymax

                                Intersection1 = GeometryHelpers.LineSegmentsIntesect(Vertex1, Vertex2, Vert_Border_U, Vert_Border_U2, InterPoint)

                                If Intersection1 = False Then
                                    Vert_Border_U.X = GridBoun.Xmax
                                    Vert_Border_U.Y = GridBoun.Ymin
                                    Vert_Border_U2.X = GridBoun.Xmax
                                    Vert_Border_U2.Y = GridBoun.Ymax

                                    Intersection1 = GeometryHelpers.LineSegmentsIntesect(Vertex1, Vertex2, Vert_Border_U, Vert_Border_U2, InterPoint)
                                End If
                            End If
                        End If
                    End If
                    ' True by default. It becomes False only when the segment does not join its
                    ' neighbour: for a middle segment, its start against the previous end; for the
                    ' last segment, its end against the first segment's start. The first segment
                    ' always keeps True.
                    Dim DoNotConnectIntermediateSegment As Boolean = True

                    Try
                        If Intersection1 Then

                            If J > 0 Then

                                If J < N Then
                                    If SEGS(J).StartNodeId <> SEGS(J - 1).EndNodeId Then
                                        DoNotConnectIntermediateSegment = False
                                    End If
                                Else
                                    If SEGS(J).EndNodeId <> SEGS(0).StartNodeId Then
                                        DoNotConnectIntermediateSegment = False
                                    End If
                                End If

                            End If

                            'draw segment
                            If SEGS(J).UseCustomDS Or SEGS(J).DoNotLinkToDesignSection Then
                                ' Segments with their own section or a direct wall-section link
                                ' draw with p.Walls(WallSectionIndex); the rest use the Wall
                                ' passed in.
                                SEGS(J).DrawPlan(G, p.Walls(WallSectionIndex), D3Ds, VarArr3DS, GridBoun, View2D, _W, _H, x00, y00, k, l, Tm, RedundantNodeFound, DrawSoil, DoNotConnectIntermediateSegment, gp_SecBase, gp2, J, p)
                            Else
                                SEGS(J).DrawPlan(G, Wall, D3Ds, VarArr3DS, GridBoun, View2D, _W, _H, x00, y00, k, l, Tm, RedundantNodeFound, DrawSoil, DoNotConnectIntermediateSegment, gp_SecBase, gp2, J, p)
                            End If

                        End If
                    Catch ex As Exception

                    End Try

                    If Intersection1 Then

                        'chiode cerchiata rossa
                        XI_ = CInt(x00 + (xI - GridBoun.Xmin) * GridBoun.XScale)
                        ' World-to-pixel mapping with y flipped, so screen y grows as world y
                        ' falls below Ymax. For x, with Xmin 0, XScale 10 and x00 50, a world x of
                        ' 3 maps to pixel 80.
                        YI_ = CInt(y00 + (GridBoun.Ymax - yI) * GridBoun.YScale)
                        XJ_ = CInt(x00 + (xJ - GridBoun.Xmin) * GridBoun.XScale)
                        YJ_ = CInt(y00 + (GridBoun.Ymax - yJ) * GridBoun.YScale)

                        ' The light gray line and red markers are drawn over whatever DrawPlan
                        ' produced, at the segment's raw end nodes.
                        G.DrawLine(p1, XI_, YI_, XJ_, YJ_)
                        GraphDrawing2.DrawMark(G, XI_, YI_, v1)
                        GraphDrawing2.DrawMark(G, XJ_, YJ_, v1)

                    End If
                Else
                    'special drawing
                    Try
                        ' Inactive segments take their wall from GetWallindex. Tm and gp_SecBase
                        ' here still hold what the latest active segment set, or their initial
                        ' values if no active segment came before.
                        Dim WallIndex As Integer = SEGS(J).GetWallindex(Me)
                        SEGS(J).DrawPlan_Inactive(G, p.Walls(WallIndex), D3Ds, VarArr3DS, GridBoun, View2D, _W, _H, x00, y00, k, l, Tm, RedundantNodeFound, DrawSoil, False, gp_SecBase, gp2, p)
                    Catch ex2 As Exception

                    End Try

                End If

            Next


        End Sub

        ''' <summary>
        ''' Reads a perimeter from S starting at IND0 and leaves IND0 just after its data, so the
        ''' caller can continue with the next item. Fields inside a group are split by SEG, and the
        ''' index skips one character past it. Groups end with SSEP, and the index skips two. The
        ''' layout must match ToString field for field; a missing separator makes IndexOf return -1
        ''' and Substring throw.
        ''' </summary>
        Public Sub StringToWallPerimeter(ByRef S As String, ByRef IND0 As Integer, ByRef SEG As String, ByRef FileVersion As Double, ByRef P As CountryLookup.ProjectModel)
            Dim IND2 As Integer
            Dim Temp As String
            IND2 = S.IndexOf(SEG, IND0)
            ' With S = "Wall A|3|True|2" followed by SSEP, SEG "|" and IND0 0, this gives Name
            ' "Wall A" and moves IND0 to 7, the start of "3".
            Temp = S.Substring(IND0, IND2 - IND0)
            Name = Temp
            IND0 = IND0 + Temp.Length + 1

            IND2 = S.IndexOf(SEG, IND0)
            Temp = S.Substring(IND0, IND2 - IND0)
            DS_Index = CInt(Temp)
            IND0 = IND0 + Temp.Length + 1

            IND2 = S.IndexOf(SEG, IND0)
            Temp = S.Substring(IND0, IND2 - IND0)
            UserActive = CBool(Temp)
            IND0 = IND0 + Temp.Length + 1


            'INDEX OF SECTION
            IND2 = S.IndexOf(SSEP, IND0)
            Temp = S.Substring(IND0, IND2 - IND0)
            W_Index = CInt(Temp)
            IND0 = IND0 + Temp.Length + 2


            ' Data before 8.16 has no UsePerimeterOnly/PER_Index group, so defaults are used and
            ' IND0 does not move.
            If FileVersion >= 8.16 Then
                IND2 = S.IndexOf(SEG, IND0)
                Temp = S.Substring(IND0, IND2 - IND0)
                UsePerimeterOnly = CBool(Temp)
                IND0 = IND0 + Temp.Length + 1

                'PERIMETER INDEX
                IND2 = S.IndexOf(SSEP, IND0)
                Temp = S.Substring(IND0, IND2 - IND0)
                PER_Index = CInt(Temp)
                IND0 = IND0 + Temp.Length + 2
            Else

                UsePerimeterOnly = False
                PER_Index = 0

            End If

            IND2 = S.IndexOf(SSEP, IND0)
            Temp = S.Substring(IND0, IND2 - IND0)
            ' The stored number is the upper index, not the count: 2 means three segments and -1
            ' means none.
            Dim NSeg As Integer = CInt(Temp)
            IND0 = IND0 + Temp.Length + 2

            SEGS.Clear()
            Dim K As Integer
            If NSeg >= 0 Then
                For K = 0 To NSeg
                    ' AddNewSegment raises CounterNextSegmentIndex once per segment; for 9.01 and
                    ' later the stored counter read below overwrites it.
                    Me.AddNewSegment()
                    SEGS(K).StringToWallSegment(S, IND0, SEG, FileVersion, P)
                Next
            End If

            ' Skips the empty group that ToString writes after the segment list.
            IND2 = S.IndexOf(SSEP, IND0)
            Temp = S.Substring(IND0, IND2 - IND0)
            IND0 = IND0 + Temp.Length + 2

            IND2 = S.IndexOf(SSEP, IND0)
            Temp = S.Substring(IND0, IND2 - IND0)
            NSeg = CInt(Temp)
            IND0 = IND0 + Temp.Length + 2

            If NSeg >= 0 Then
                ReDim IsActive(NSeg)
                For K = 0 To NSeg
                    IND2 = S.IndexOf(SSEP, IND0)
                    Temp = S.Substring(IND0, IND2 - IND0)
                    IsActive(K) = CBool(Temp)
                    IND0 = IND0 + Temp.Length + 2
                Next
            Else
                ' A stored upper index of -1 (no array when saved) becomes a single True entry.
                ReDim IsActive(0)
                IsActive(0) = True
            End If

            If FileVersion >= 9.01 Then
                IND2 = S.IndexOf(SSEP, IND0) : Me.Tag = S.Substring(IND0, IND2 - IND0) : IND0 = IND2 + 2
                IND2 = S.IndexOf(SSEP, IND0) : Me.CounterNextSegmentIndex = CInt(S.Substring(IND0, IND2 - IND0)) : IND0 = IND2 + 2
            End If

            ' A Tag of "0", which CopyTo gives perimeters that had none, is replaced by a fresh
            ' project tag. Every segment is then re-tagged with its list position.
            If Tag = "0" Then
                SetFromNextAvailableTag(P)

                For K = 0 To SEGS.Count - 1
                    SEGS(K).SetTag(Tag, K)
                Next
            End If


        End Sub
        ''' <summary>
        ''' Writes the layout StringToWallPerimeter reads: the header group, then the
        ''' UsePerimeterOnly/PER_Index group, then the segment upper index and each segment's own
        ''' text. After that come an empty group, the IsActive upper index and values, and, for VRSI
        ''' 9.01 or later, Tag and counter. Booleans are written as text that CBool reads back. No
        ''' return type is declared, so the String comes back as Object.
        ''' </summary>
        Public Shadows Function ToString(ByVal SBs As String, ByRef VRSI As Double, ByRef P As CountryLookup.ProjectModel)
            Dim S As String = Name & SBs & DS_Index & SBs & UserActive & SBs & W_Index & SSEP

            Dim [CSTR] As String
            Dim NSeg, K As Integer

            S = S & UsePerimeterOnly & SBs & PER_Index & SSEP

            Try
                NSeg = SEGS.Count - 1
            Catch ex As Exception
                NSeg = -1
            End Try


            S = S & NSeg & SSEP


            If NSeg >= 0 Then
                For K = 0 To NSeg
                    [CSTR] = SEGS(K).ToString(SBs, VRSI, P)
                    S &= [CSTR]
                Next
            End If

            S &= SSEP

            Try
                ' A Nothing IsActive makes GetUpperBound throw, and -1 is written; reading that
                ' back gives an array with one True.
                NSeg = IsActive.GetUpperBound(0)
            Catch ex As Exception
                NSeg = -1
            End Try


            S = S & NSeg & SSEP

            If NSeg >= 0 Then
                For K = 0 To NSeg
                    S = S & IsActive(K) & SSEP
                Next
            End If

            If VRSI >= 9.01 Then
                S = S & Tag & SSEP
                S = S & CounterNextSegmentIndex & SSEP
            End If


            Return S
        End Function

        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If Me.SEGS IsNot Nothing Then

                Dim K As Integer
                For K = 0 To SEGS.Count - 1
                    SEGS(K).ModifyUnits(U, DoRound)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Copies this perimeter's settings into WP2. With OptionCopyTag, a new instance replaces
        ''' the ByRef WP2 and takes this Tag; an empty Tag is first set to "0" on this object too,
        ''' so the next read regenerates it. Otherwise an existing WP2 is kept, and only a Nothing
        ''' one gets a freshly generated tag. DS_Index is capped at nDSMAX. Any exception ends the
        ''' copy quietly, keeping the fields copied so far.
        ''' </summary>
        Public Sub CopyTo(ByRef WP2 As WallPerimeter, ByVal OptionCopyTag As Boolean, ByRef nDSMAX As Integer, ByRef P3 As CountryLookup.ProjectModel)

            If OptionCopyTag Then
                WP2 = New WallPerimeter(False, Nothing)
                If Tag = "" Then
                    Tag = "0"
                End If
                WP2.Tag = Tag
            Else
                If WP2 Is Nothing Then
                    WP2 = New WallPerimeter(True, P3)
                End If
            End If
            WP2.PerimeterTag = PerimeterTag


            Dim m, K As Integer
            Try
                WP2.Name = Name
                If DS_Index < nDSMAX Then
                    WP2.DS_Index = DS_Index
                Else
                    WP2.DS_Index = nDSMAX
                End If
                WP2.W_Index = W_Index
                WP2.UserActive = UserActive
                WP2.PER_Index = Me.PER_Index
                WP2.UsePerimeterOnly = Me.UsePerimeterOnly
                WP2.SEGS.Clear()
                ' The elements of SEGS are added as they are, without a per-segment copy.
                WP2.SEGS.AddRange(SEGS)
                Try
                    ' If IsActive is Nothing, the exception is swallowed and WP2 keeps its own
                    ' array.
                    m = Me.IsActive.GetUpperBound(0)
                    ReDim Preserve WP2.IsActive(m)
                    For K = 0 To m
                        WP2.IsActive(K) = IsActive(K)
                    Next
                Catch ex As Exception

                End Try
                WP2.CounterNextSegmentIndex = Me.CounterNextSegmentIndex
            Catch ex2 As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds a new list with one copy per perimeter, in the same order. nDSMAX is the upper
        ''' index of DesignSections and caps each DS_Index. Because CopyTo runs with OptionCopyTag
        ''' True, it assigns a new instance to yy, replacing the one built on the line before.
        ''' </summary>
        Public Shared Function CloneList(ByRef WP As List(Of WallPerimeter), ByRef p As CountryLookup.ProjectModel) As List(Of WallPerimeter)
            Dim WP2 As New List(Of WallPerimeter)


            Dim nDSMAX As Integer = p.DesignSections.GetUpperBound(0)

            For Each pp In WP


                Dim yy As New WallPerimeter(False, p)
                pp.CopyTo(yy, True, nDSMAX, p)
                WP2.Add(yy)
            Next


            Return WP2

        End Function
    End Class

End Module
