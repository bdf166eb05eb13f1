''' <summary>
''' Represents a line load on the edge of the model.
''' The load is in the x-z plane and it is assumed constant along the y axis.
''' </summary>
Friend Class LineLoadStage
    Public HasStartCheck As Boolean = False
    Public HasEndCheck As Boolean = False
    Public HasYCheck As Boolean = False
    Public Width As Double
    ''' <summary>
    ''' Magnitudes, StartX, EndX and Y are arrays of lists indexed first by stage and then by
    ''' segment; the four stay parallel, so entry (n1)(n2) of each describes the same load segment.
    ''' </summary>
    Public Magnitudes As List(Of Double)()
    Public StartX, EndX, Y As List(Of Double)()
    ''' <summary>
    ''' Sizes every array to a+1 stages (indices 0 to a) and gives each stage an empty list; it must
    ''' run before any method indexes a stage, and calling it again discards all stored segments.
    ''' </summary>
    Public Sub redimStgs(a As Integer)
        ReDim Magnitudes(a), StartX(a), EndX(a), Y(a)
        For index = 0 To a
            Magnitudes(index) = New List(Of Double)
            StartX(index) = New List(Of Double)
            Y(index) = New List(Of Double)
            EndX(index) = New List(Of Double)
        Next
    End Sub
    ''' <summary>
    ''' The line load should break at the point it crosses the FE mesh in 2d.
    ''' </summary>
    ''' <param name="MESH">The meshGMSH instance of the project mesh.</param>
    ''' <param name="ycoord">The coordinate along y</param>
    ''' <param name="fesurfaces">The mesh in 2d (."FEsurfaces")</param>
    Public Sub AddinMesh(ByRef MESH As meshGMSH, ByRef ycoord As Double, ByRef fesurfaces As List(Of FEsurfaces))
        ' For every stage and segment, both ends are snapped to an existing mesh point or added as
        ' a new one and then joined by a segment, so the mesh gets edges along the load; Y is
        ' passed as the second coordinate and ycoord as the third.
        For n1 = 0 To Magnitudes.GetUpperBound(0)
            For n2 = 0 To Magnitudes(n1).Count - 1
                Dim nm1 As Integer = MESH.CheckIfExistingElseNewPoint(StartX(n1)(n2), Y(n1)(n2), ycoord, True)
                Dim nm2 As Integer = MESH.CheckIfExistingElseNewPoint(EndX(n1)(n2), Y(n1)(n2), ycoord, True)
                MESH.addSegment(New MeshSegment(MESH.points(nm1), MESH.points(nm2)))
            Next
        Next
    End Sub
    Public Sub addMeshField(ByRef MESH As meshGMSH, ycoord As Double)

    End Sub
    Public Sub recordStage(loadfactor, ByRef MESH, sw, k)
        activateLoad(loadfactor, MESH, sw, k)
    End Sub
    Public Sub activateLoad(loadfactor, ByRef MESH, sw, k)
        ' Each segment of stage k is matched against element edges; ie and se are compared with an
        ' edge's slope a1 and intercept b1, and since ie is zero over the x span, se reduces to Y,
        ' so only horizontal edges at height Y match, while a zero-length segment yields NaN and
        ' matches nothing.
        For kk = 0 To Magnitudes(k).Count - 1
            ' nsnap pairs each corner kp with another corner (0 with 2, 1 with 0, 2 with 1), so kp
            ' from 0 to 2 visits the three edges of a triangular element.
            Dim nsnap() As Integer = {2, 0, 1}
            Dim length = Math.Sqrt((EndX(k)(kk) - StartX(k)(kk)) ^ 2)
            Dim ie = 0 / (EndX(k)(kk) - StartX(k)(kk))
            Dim se = Y(k)(kk) - 0 / (EndX(k)(kk) - StartX(k)(kk)) * StartX(k)(kk)
            Dim xuns = New List(Of MeshSegment)
            For eu As Integer = 0 To MESH.maxNodesPerElement - 1
                For kp = 0 To 2
                    Dim ja2x1 As Double = MESH(eu).elp(kp).x
                    Dim ja2x2 As Double = MESH(eu).elp(nsnap(kp)).x
                    Dim ja2y1 As Double = MESH(eu).elp(kp).y
                    Dim ja2y2 As Double = MESH(eu).elp(nsnap(kp)).y
                    Dim a1 As Double = 0
                    Dim b1 As Double = 0
                    a1 = (ja2y2 - ja2y1) / (ja2x2 - ja2x1)
                    b1 = ja2y1 - (ja2y2 - ja2y1) / (ja2x2 - ja2x1) * ja2x1
                    ' An edge qualifies when its line equals the load line within 0.0001, its x
                    ' range lies inside the segment's span, its y range sits at Y, and it was not
                    ' already written for this segment; for example, a segment from x 0 to 2 at Y
                    ' 5 matches the edge (0.5,5)-(1,5), where a1 is 0 and b1 is 5.
                    If (Math.Abs(a1 - ie) <= 0.0001 And Math.Abs(b1 - se) <= 0.0001) _
                        AndAlso (Math.Min(ja2x1, ja2x2) - Math.Min(StartX(k)(kk), EndX(k)(kk)) >= -0.0001 _
                        And Math.Max(ja2x1, ja2x2) - Math.Max(StartX(k)(kk), EndX(k)(kk)) <= 0.0001) _
                        AndAlso (Math.Min(ja2y1, ja2y2) - Y(k)(kk) >= -0.0001 And Math.Max(ja2y1, ja2y2) - Y(k)(kk) <= 0.0001) _
                        AndAlso CBool(checkreoccurance(ja2x1, ja2y1, ja2x2, ja2y2, xuns)) Then

                        Dim length1 = Math.Sqrt((ja2x1 - StartX(k)(kk)) ^ 2 + (ja2y1 - Y(k)(kk)) ^ 2)
                        Dim length2 = Math.Sqrt((ja2x2 - StartX(k)(kk)) ^ 2 + (ja2y2 - Y(k)(kk)) ^ 2)
                        ' Both ends receive the same scaled magnitude, so the load is uniform
                        ' along each edge, and the horizontal components are zero.
                        Dim loadZ1 As Double = loadfactor * Magnitudes(k)(kk)
                        Dim loadZ2 As Double = loadfactor * Magnitudes(k)(kk)
                        Dim loadX1 As Double = loadfactor * 0
                        Dim loadX2 As Double = loadfactor * 0

                        ' For kp 0 the first-end values are written first, while for kp 1 and 2
                        ' the ends are swapped; the element number is written one-based as eu+1.
                        If kp = 0 Then
                            sw.WriteLine("" & (eu + 1) & "" & loadX1 & "" & loadX2 & "" & -loadZ1 & "" & -loadZ2 & "")
                        ElseIf kp = 1 Then
                            sw.WriteLine("" & (eu + 1) & "" & loadX2 & "" & loadX1 & "" & -loadZ2 & "" & -loadZ1 & "")
                        Else
                            sw.WriteLine("" & (eu + 1) & "" & loadX2 & "" & loadX1 & "" & -loadZ2 & "" & -loadZ1)
                        End If

                        ' Recording the edge stops a neighbouring element that shares it from
                        ' being loaded again, and Exit For lets each element contribute at most
                        ' one edge per segment; xuns starts empty for every segment.
                        xuns.Add(New MeshSegment(New MeshNode(0, ja2x1, ja2y1, 0), New MeshNode(0, ja2x2, ja2y2, 0)))
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns True when no recorded segment has the same x and y extents as the edge (a,b)-(c,d)
    ''' in either direction, and True for an empty list; exact equality means coordinates must come
    ''' from the same mesh nodes.
    ''' </summary>
    Public Function checkreoccurance(a As Double, b As Double, c As Double, d As Double, ByRef xunstable As List(Of MeshSegment))
        Dim i As Boolean = True
        For xun = 0 To xunstable.Count - 1
            If (Math.Min(a, c) = Math.Min(xunstable(xun).StartNode.x, xunstable(xun).EndNode.x) And Math.Max(a, c) = Math.Max(xunstable(xun).StartNode.x, xunstable(xun).EndNode.x)) _
                    AndAlso (Math.Min(b, d) = Math.Min(xunstable(xun).StartNode.y, xunstable(xun).EndNode.y) And Math.Max(b, d) = Math.Max(xunstable(xun).StartNode.y, xunstable(xun).EndNode.y)) Then
                i = False
                Exit For
            End If
        Next
        Return i
    End Function
End Class
''' <summary>
''' Represents a point load on the edge of the model.
''' The load is in the x-z plane.
''' </summary>
Friend Class NodeLoadStage
    Public IsLoaded As Boolean = True
    Public IsLocked As Boolean = False
    Public IsEnabled As Boolean = False
    Public Scale As Double
    Public load As LineLoads.LineLoad
    Public Sub New(ByRef p As Object)
        load = p
    End Sub
    ''' <summary>
    ''' After p.Copy fills load, each stage's Px and Pz are scaled by the multiplier at the same
    ''' index, capped at the last multiplier, so with three multipliers and five stages, stages 2 to
    ''' 4 all use multiplier 2.
    ''' </summary>
    Public Sub New(ByRef p As LineLoads.LineLoad, ByRef listofForceMult As List(Of Double))
        p.Copy(load, False)
        Dim maxMult = Math.Min(listofForceMult.Count - 1, p.IsActive.GetUpperBound(0))
        For stageIndex = 0 To load.IsActive.GetUpperBound(0)
            Dim multIndex = Math.Min(maxMult, stageIndex)
            load.PxLoads(stageIndex) *= listofForceMult(multIndex)
            load.PzLoads(stageIndex) *= listofForceMult(multIndex)
        Next
    End Sub
    ''' <summary>
    ''' Adds one node per stage z position at load.XPosition, reusing existing points, so every
    ''' stage's load point is a mesh node.
    ''' </summary>
    Public Sub AddinMesh(ByRef MESH As meshGMSH, ByRef ycoord As Double, ByRef fesurfaces As List(Of FEsurfaces))
        For zIndex = 0 To load.ZPositions.GetUpperBound(0)
            Dim nd1 As Integer
            nd1 = MESH.CheckIfExistingElseNewPoint(load.XPosition, load.ZPositions(zIndex), ycoord, True)
            MESH.addSoleNode(nd1)
        Next
    End Sub
    Public Sub addMeshField(ByRef MESH As meshGMSH, ycoord As Double)

    End Sub
    Public Sub recordStage(loadfactor, ByRef MESH, sw, k)
        ' Writes nothing unless IsEnabled, which starts False, has been set and the load is active
        ' in stage k.
        If IsEnabled And load.IsActive(k) Then activateLoad(loadfactor, MESH, sw, k)
    End Sub
    Public Sub activateLoad(loadfactor, ByRef MESH, sw, k)
        ' Takes the first node whose X and Z equal the stage position after rounding to 4
        ' decimals, writes a *LOAD line with its Na, the scaled Px and the negated scaled Pz, then
        ' returns.
        For kk As Integer = 0 To MESH.Count - 1
            If Math.Round(MESH(kk).X, 4) = Math.Round(load.XPosition, 4) And Math.Round(MESH(kk).Z, 4) = Math.Round(load.ZPositions(k), 4) Then
                sw.WriteLine("*LOAD," & MESH(kk).Na & "," & loadfactor * load.PxLoads(k) & "," & -loadfactor * load.PzLoads(k))
                Return
            End If
        Next
        MsgBox("")
    End Sub
End Class
