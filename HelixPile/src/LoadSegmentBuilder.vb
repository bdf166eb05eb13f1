''' <summary>
''' Turns one surcharge, held in Context, into mesh geometry and into per-stage load lines for a
''' stage file. A constructor copies the surcharge and may scale each stage's loads. AddinMesh adds
''' either the load line or the surface points between its x ends to a meshGMSH, and addMeshField
''' adds one edge field per stage for non-surface loads. activateLoad, called directly or through
''' recordStage, finds element edges lying on a stage's load line and writes interpolated stresses
''' for them. For surface loads AddinMesh must run first, because it fills SurfaceXs and SurfaceYs,
''' which activateLoad and activateLoadSurface read.
''' </summary>
Friend Class LoadSegmentBuilder
    Public IsFirstPass As Boolean = False
    Public IsSecondPass As Boolean = False
    ''' <summary>
    ''' Gate checked by recordStage. While it is False, recordStage writes nothing, though
    ''' activateLoad can still be called directly.
    ''' </summary>
    Public IsRecording As Boolean = False
    Public Offset As Double
    ''' <summary>
    ''' Filled by acs.Copy in both constructors. The second constructor then scales the loads on
    ''' Context, not on acs.
    ''' </summary>
    Public Context As SurchargeCalculations.Surcharge

    ''' <summary>
    ''' Per-stage surface point lists, indexed by stage. They are allocated only for surface loads,
    ''' with one slot per stage, and filled by AddinMesh, so they stay Nothing for non-surface loads
    ''' and until AddinMesh has run.
    ''' </summary>
    Public SurfaceXs() As List(Of Double)
    Public SurfaceYs() As List(Of Double)

    ''' <summary>
    ''' Leaves the surcharge's loads unscaled; only the surface arrays are sized here.
    ''' </summary>
    Public Sub New(ByRef acs As SurchargeCalculations.Surcharge)
        acs.Copy(Context)
        If Context.IsSurface Then
            Dim ks As Integer = Context.Stages.Count - 1
            ReDim SurfaceXs(ks), SurfaceYs(ks)
        End If
    End Sub

    Public Sub New(ByRef acs As SurchargeCalculations.Surcharge, ByRef slid As List(Of Double))
        acs.Copy(Context)
        ' Stage i is scaled by slid(min(i, kL)), so stages past the end of slid reuse its last
        ' value. Example: slid = {1.0, 1.5} with four stages gives kL = 1 and factors 1.0, 1.5,
        ' 1.5, 1.5. slid needs at least one value, since kL = -1 would index slid(-1).
        Dim kL As Integer = Math.Min(slid.Count - 1, Context.Stages.Count - 1)
        For i As Integer = 0 To Context.Stages.Count - 1
            Dim kk As Integer = Math.Min(kL, i)
            Context.MultiplyLoads(slid(kk), i)
        Next
        If Context.IsSurface Then
            Dim ks As Integer = Context.Stages.Count - 1
            ReDim SurfaceXs(ks), SurfaceYs(ks)
        End If
    End Sub

    ''' <summary>
    ''' Each stage's surface points are stored even when the stage is inactive, so
    ''' activateLoadSurface can still read them; only active stages add mesh segments. Each segment
    ''' end is the point whose index CheckIfExistingElseNewPoint returns for that coordinate.
    ''' </summary>
    Public Sub AddinMesh(ByRef mm As meshGMSH, ByRef xR As Double, ByRef surfaces As List(Of FEsurfaces))
        If Context.IsSurface Then
            For j As Integer = 0 To Context.Stages.Count - 1
                Dim px As New List(Of Double), py As New List(Of Double)
                surfaces(j).getSurfaceSegment(Context.GetX(0), Context.GetX(1), px, py)

                If Context.IsActive(j) Then
                    ' Consecutive point pairs give px.Count - 1 segments, so a list with fewer
                    ' than two points adds none.
                    For i As Integer = 0 To px.Count - 2
                        Dim nd1 As Integer = mm.CheckIfExistingElseNewPoint(px(i), py(i), xR, True)
                        Dim nd2 As Integer = mm.CheckIfExistingElseNewPoint(px(i + 1), py(i + 1), xR, True)
                        mm.addsegment(New MeshSegment(mm.points(nd1), mm.points(nd2)))
                    Next
                End If
                SurfaceXs(j) = px
                SurfaceYs(j) = py
            Next
        Else
            ' Non-surface loads add one segment per stage from (X0, Z(0,i)) to (X1, Z(1,i)),
            ' whatever the stage's active state.
            For i As Integer = 0 To Context.Stages.Count - 1
                Dim pob1 As Integer = mm.CheckIfExistingElseNewPoint(Context.GetX(0), Context.GetZ(0, i), xR, True)
                Dim pob2 As Integer = mm.CheckIfExistingElseNewPoint(Context.GetX(1), Context.GetZ(1, i), xR, True)

                mm.addsegment(New MeshSegment(mm.points(pob1), mm.points(pob2)))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only non-surface loads get edge fields. For each stage, the field gathers the ids of active
    ''' mesh segments whose two end nodes both pass NodeInSegment against that stage's load line.
    ''' The segment length is passed once as it is and once scaled by a stored factor.
    ''' </summary>
    Public Sub addMeshField(ByRef mm As meshGMSH, ByVal xR As Double)
        If Not Context.IsSurface Then
            For j As Integer = 0 To Context.Stages.Count - 1
                Dim segnsA As New List(Of Integer)
                Dim x1 As Double = Context.GetX(0)
                Dim x2 As Double = Context.GetX(1)
                Dim y1 As Double = Context.GetZ(0, j)
                Dim y2 As Double = Context.GetZ(1, j)
                Dim segmentLength As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
                For k As Integer = 0 To mm.segments.Count - 1
                    If mm.segments(k).Active Then
                        If mm.NodeInSegment(mm.segments(k).StartNode.x, mm.segments(k).StartNode.y, x1, y1, x2, y2) AndAlso mm.NodeInSegment(mm.segments(k).EndNode.x, mm.segments(k).EndNode.y, x1, y1, x2, y2) Then
                            segnsA.Add(mm.segments(k).id)
                        End If
                    End If
                Next
                ' Field ids are Count + 1, so they run 1, 2, 3 in the order added and stay
                ' sequential while fields are only appended.
                mm.meshEdgeFields.Add(New MeshFieldedge(mm.meshEdgeFields.Count + 1, segnsA, segmentLength, xR, BinaryResources.GetDouble(17) * segmentLength, xR))
            Next
        End If
    End Sub

    Public Sub recordStage(ByVal topography As Object, ByRef allstagenodes As Object, ByVal stageFile As Object, ByVal StageName As Object)
        ' VB's And does not short-circuit, so Context.IsActive(StageName) is evaluated even when
        ' IsRecording is False.
        If IsRecording And Context.IsActive(StageName) Then
            activateLoad(topography, allstagenodes, stageFile, StageName)
        End If
    End Sub

    ''' <summary>
    ''' StageName serves as a stage index, both into SurfaceXs and in the Context getters. The
    ''' Object parameters are resolved late: allstagenodes must expose Count and per-element
    ''' Item(0..2) nodes with x and y, and stageFile must have an add method.
    ''' </summary>
    Public Sub activateLoad(ByVal topography As Object, ByRef allstagenodes As Object, ByVal stageFile As Object, ByVal StageName As Object)
        If Context.IsSurface Then
            ' Surface loads are handled piece by piece: each pair of consecutive stored points is
            ' matched as its own straight line.
            For i As Integer = 0 To SurfaceYs(StageName).Count - 2
                activateLoadSurface(i, i + 1, topography, allstagenodes, stageFile, StageName)
            Next
        Else
            ' P0 pairs node k with node P0(k), giving the three edges 0–2, 1–0 and 2–1 of a
            ' three-node element.
            Dim P0() As Integer = {2, 0, 1}
            Dim segmentLength As Double = Math.Sqrt((Context.GetX(1) - Context.GetX(0)) ^ 2 + (Context.GetZ(1, StageName) - Context.GetZ(0, StageName)) ^ 2)
            Dim theta, theta0 As Double
            ' The load line is written as z = theta * x + theta0. An edge matches when its own
            ' slope and intercept are both within the GetDouble(480) tolerance. Example: a load
            ' from (0, 2) to (4, 4) gives theta = 0.5 and theta0 = 2.
            theta = (Context.GetZ(1, StageName) - Context.GetZ(0, StageName)) / (Context.GetX(1) - Context.GetX(0))
            theta0 = Context.GetZ(0, StageName) - (Context.GetZ(1, StageName) - Context.GetZ(0, StageName)) / (Context.GetX(1) - Context.GetX(0)) * Context.GetX(0)
            Dim segnsA As New List(Of MeshSegment)
            Dim iL As Integer = allstagenodes.Count - 1
            For j As Integer = 0 To iL
                For k As Integer = 0 To 2
                    Dim x3 As Double = allstagenodes(j).Item(k).x
                    Dim x4 As Double = allstagenodes(j).Item(P0(k)).x
                    Dim z3 As Double = allstagenodes(j).Item(k).y
                    Dim z4 As Double = allstagenodes(j).Item(P0(k)).y
                    ' A vertical edge (x3 = x4) divides by zero. In Double arithmetic this yields
                    ' infinity or NaN, not an exception, so such an edge never passes the slope
                    ' test.
                    Dim thetatest As Double = (z4 - z3) / (x4 - x3)
                    Dim theta0test As Double = z3 - (z4 - z3) / (x4 - x3) * x3
                    If Math.Abs(thetatest - theta) <= BinaryResources.GetDouble(480) And Math.Abs(theta0test - theta0) <= BinaryResources.GetDouble(480) Then
                        ' Extent test: in x, and again in z, the edge's lower end minus the load's
                        ' lower end must be at least GetDouble(2835), and its upper end minus the
                        ' load's upper end at most GetDouble(480).
                        If Math.Min(x3, x4) - Math.Min(Context.GetX(0), Context.GetX(1)) >= BinaryResources.GetDouble(2835) And Math.Max(x3, x4) - Math.Max(Context.GetX(0), Context.GetX(1)) <= BinaryResources.GetDouble(480) Then
                            If Math.Min(z3, z4) - Math.Min(Context.GetZ(0, StageName), Context.GetZ(1, StageName)) >= BinaryResources.GetDouble(2835) And Math.Max(z3, z4) - Math.Max(Context.GetZ(0, StageName), Context.GetZ(1, StageName)) <= BinaryResources.GetDouble(480) Then
                                ' checkreoccurance skips an edge already written in this call. The
                                ' list is local, so repeats are filtered only within one stage,
                                ' and for surfaces only within one surface piece.
                                If checkreoccurance(x3, z3, x4, z4, segnsA) Then
                                    ' xA and xB are distances from the load's start point, so each
                                    ' edge end gets stage values interpolated linearly along the
                                    ' load and multiplied by topography. Example: segmentLength =
                                    ' 10, xA = 2.5 and GetStageZ values 4 and 8 give stress11 =
                                    ' topography * (0.25 * 4 + 4) = topography * 5.
                                    Dim xA As Double = Math.Sqrt((x3 - Context.GetX(0)) ^ 2 + (z3 - Context.GetZ(0, StageName)) ^ 2)
                                    Dim xB As Double = Math.Sqrt((x4 - Context.GetX(0)) ^ 2 + (z4 - Context.GetZ(0, StageName)) ^ 2)
                                    Dim stress11 As Double = topography * (xA / segmentLength * (Context.GetStageZ(1, StageName) - Context.GetStageZ(0, StageName)) + Context.GetStageZ(0, StageName))
                                    Dim stress22 As Double = topography * (xB / segmentLength * (Context.GetStageZ(1, StageName) - Context.GetStageZ(0, StageName)) + Context.GetStageZ(0, StageName))
                                    Dim stress12 As Double = topography * (xA / segmentLength * (Context.GetStageX(1, StageName) - Context.GetStageX(0, StageName)) + Context.GetStageX(0, StageName))
                                    Dim stress21 As Double = topography * (xB / segmentLength * (Context.GetStageX(1, StageName) - Context.GetStageX(0, StageName)) + Context.GetStageX(0, StageName))
                                    ' Each record starts with the 1-based element number j + 1.
                                    ' Where the values sit among the zero fields depends on which
                                    ' edge k matched, and the Z components are written negated.
                                    If k = 0 Then
                                        stageFile.add((j + 1) & " 0.," & stress12 & " ,0.," & stress21 & " , 0., 0.," & -stress11 & " ,0.," & -stress22 & " 0.,")
                                    ElseIf k = 1 Then
                                        stageFile.add((j + 1) & " ,0.," & stress21 & " ,0.," & stress12 & "," & -stress22 & " ,0.," & -stress11 & ",")
                                    Else
                                        stageFile.add((j + 1) & "," & stress21 & " ,0.," & stress12 & "," & -stress22 & " ,0.," & -stress11)
                                    End If
                                    segnsA.Add(New MeshSegment(New MeshNode(0, x3, z3, 0), New MeshNode(0, x4, z4, 0)))
                                    ' Exit For leaves the k loop, so at most one edge per element
                                    ' is written per call.
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Matches and writes edges the same way as the non-surface branch of activateLoad. Here the
    ''' line is the piece between stored points startIndex and endIndex, and distances are measured
    ''' from that piece's start. Because each piece uses its own length, every piece ramps over the
    ''' full range from the stage's first GetStageZ and GetStageX values to its second.
    ''' </summary>
    Public Sub activateLoadSurface(ByVal startIndex As Object, ByVal endIndex As Object, ByVal topography As Object, ByRef allstagenodes As Object, ByVal stageFile As Object, ByVal StageName As Object)
        Dim P0() As Integer = {2, 0, 1}
        Dim x1 As Double = SurfaceXs(StageName)(startIndex)
        Dim x2 As Double = SurfaceXs(StageName)(endIndex)
        Dim y1 As Double = SurfaceYs(StageName)(startIndex)
        Dim y2 As Double = SurfaceYs(StageName)(endIndex)
        Dim segmentLength As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        Dim theta, theta0 As Double
        theta = (y2 - y1) / (x2 - x1)
        theta0 = y1 - (y2 - y1) / (x2 - x1) * x1
        Dim segnsA As New List(Of MeshSegment)
        For j As Integer = 0 To allstagenodes.Count - 1
            For k As Integer = 0 To 2
                Dim x3 As Double = allstagenodes(j).Item(k).x
                Dim x4 As Double = allstagenodes(j).Item(P0(k)).x
                Dim z3 As Double = allstagenodes(j).Item(k).y
                Dim z4 As Double = allstagenodes(j).Item(P0(k)).y
                Dim thetatest As Double = (z4 - z3) / (x4 - x3)
                Dim theta0test As Double = z3 - (z4 - z3) / (x4 - x3) * x3
                If Math.Abs(thetatest - theta) <= BinaryResources.GetDouble(480) And Math.Abs(theta0test - theta0) <= BinaryResources.GetDouble(480) Then
                    If Math.Min(x3, x4) - Math.Min(x1, x2) >= BinaryResources.GetDouble(2835) And Math.Max(x3, x4) - Math.Max(x1, x2) <= BinaryResources.GetDouble(480) Then
                        If Math.Min(z3, z4) - Math.Min(y1, y2) >= BinaryResources.GetDouble(2835) And Math.Max(z3, z4) - Math.Max(y1, y2) <= BinaryResources.GetDouble(480) Then
                            If checkreoccurance(x3, z3, x4, z4, segnsA) Then
                                Dim xA As Double = Math.Sqrt((x3 - x1) ^ 2 + (z3 - y1) ^ 2)
                                Dim xB As Double = Math.Sqrt((x4 - x1) ^ 2 + (z4 - y1) ^ 2)
                                Dim stress11 As Double = topography * (xA / segmentLength * (Context.GetStageZ(1, StageName) - Context.GetStageZ(0, StageName)) + Context.GetStageZ(0, StageName))
                                Dim stress22 As Double = topography * (xB / segmentLength * (Context.GetStageZ(1, StageName) - Context.GetStageZ(0, StageName)) + Context.GetStageZ(0, StageName))
                                Dim stress12 As Double = topography * (xA / segmentLength * (Context.GetStageX(1, StageName) - Context.GetStageX(0, StageName)) + Context.GetStageX(0, StageName))
                                Dim stress21 As Double = topography * (xB / segmentLength * (Context.GetStageX(1, StageName) - Context.GetStageX(0, StageName)) + Context.GetStageX(0, StageName))
                                If k = 0 Then
                                    stageFile.add((j + 1) & " 0.," & stress12 & " ,0.," & stress21 & " , 0., 0.," & -stress11 & " ,0.," & -stress22 & " 0.,")
                                ElseIf k = 1 Then
                                    stageFile.add((j + 1) & " ,0.," & stress21 & " ,0.," & stress12 & "," & -stress22 & " ,0.," & -stress11 & ",")
                                Else
                                    stageFile.add((j + 1) & "," & stress21 & " ,0.," & stress12 & "," & -stress22 & " ,0.," & -stress11)
                                End If
                                segnsA.Add(New MeshSegment(New MeshNode(0, x3, z3, 0), New MeshNode(0, x4, z4, 0)))
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns True when no stored segment has both the same x range and the same y range, compared
    ''' exactly. Direction is ignored, so (0,0)-(1,2) matches a stored (1,2)-(0,0), and so does
    ''' (0,2)-(1,0), which spans the same box. An empty list gives True. The Boolean result is
    ''' returned as Object.
    ''' </summary>
    Public Function checkreoccurance(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef segments As List(Of MeshSegment)) As Object
        Dim isNew As Boolean = True
        For i As Integer = 0 To segments.Count - 1
            If (Math.Min(x1, x2) = Math.Min(segments(i).StartNode.x, segments(i).EndNode.x) And Math.Max(x1, x2) = Math.Max(segments(i).StartNode.x, segments(i).EndNode.x)) AndAlso (Math.Min(y1, y2) = Math.Min(segments(i).StartNode.y, segments(i).EndNode.y) And Math.Max(y1, y2) = Math.Max(segments(i).StartNode.y, segments(i).EndNode.y)) Then
                isNew = False
                Exit For
            End If
        Next
        Return isNew
    End Function
End Class
