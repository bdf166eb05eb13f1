''' <summary>
''' Places footing or base-slab base lines into a 2D mesh, then turns each load case's bearing
''' pressure into load entries on the mesh elements lying along those lines. The constructor fixes a
''' Y band around Model.Y0 and copies the per-case load factors. AddinMesh then adds one horizontal
''' segment per footing centred in that band, or a single segment across the base slab when
''' Model.UseBaseSlab is set. For each load case, recordStage checks RecordStages and
''' Model.IsActive, and activateLoad works out each footing's x span, elevation and scaled load.
''' activateLoadFooting then scans every element edge for ones lying on that span and appends an
''' entry to stageimportinfo, with checkreoccurance keeping one call from loading the same edge
''' twice. Meshing and load activation both branch on Model.UseBaseSlab, so it has to hold the same
''' value for both.
''' </summary>
Friend Class FootingLoadMesher

    Public IncludeBaseLoads As Boolean = False
    Public IncludeFootingLoads As Boolean = False
    Public MinYLimit As Double
    Public MaxYLimit As Double
    Public RecordStages As Boolean = False
    Public LoadFactor As Double

    Public Model As BuildingModel.Building
    ''' <summary>
    ''' Indexed by load case number in activateLoad, so it needs an entry for every case that gets
    ''' activated.
    ''' </summary>
    Public LoadFactors As List(Of Double) = New List(Of Double)
    ''' <summary>
    ''' Holds indices into the element list given to LocateElements; activateLoad takes an empty
    ''' list as the signal to run LocateElements.
    ''' </summary>
    Public ElementIndices As List(Of Integer) = New List(Of Integer)

    Public Sub New(ByRef r As BuildingModel.Building, ByRef mnmn As Double, ByRef mxmx As Double, ByRef hh As List(Of Double))
        Model = r
        ' The band is symmetric about Model.Y0: each limit lies Ywidth divided by the resource
        ' constant away from it. AddinMesh keeps only footings whose CenterY falls inside the
        ' band, ends included.
        MinYLimit = Model.Y0 - Model.Ywidth / BinaryResources.GetDouble(11)
        MaxYLimit = Model.Y0 + Model.Ywidth / BinaryResources.GetDouble(11)
        ' AddRange copies the doubles out of hh, so later changes to the caller's list are not
        ' seen here.
        Me.LoadFactors.AddRange(hh)

    End Sub
    ''' <summary>
    ''' Add mesh
    ''' </summary>
    ''' <param name="MyMesh"></param>
    ''' <param name="meshsize"></param>
    ''' <param name="surfaces"></param>
    ''' <remarks></remarks>
    Public Sub AddinMesh(ByRef MyMesh As meshGMSH, ByRef meshsize As Double, ByRef surfaces As List(Of FEsurfaces))

        ' With a base slab, the slab's full x extent at its first Z value becomes one segment. The
        ' early Exit Sub is what keeps the footings from being meshed in that case.
        If Model.UseBaseSlab Then
            Dim mnx As Double = GeometryHelpers.Array_FindMin(Model.BaseArea.X)
            Dim mxx As Double = GeometryHelpers.Array_FindMax(Model.BaseArea.X)
            Dim z0 As Double = Model.BaseArea.Z(0)
            ' CheckIfExistingElseNewPoint returns an index into MyMesh.points, which is then used
            ' to fetch the point objects for the segment.
            Dim pnt11 As Integer = MyMesh.CheckIfExistingElseNewPoint(mnx, z0, meshsize, True)
            Dim pnt12 As Integer = MyMesh.CheckIfExistingElseNewPoint(mxx, z0, meshsize, True)

            MyMesh.addsegment(New MeshSegment(MyMesh.points(pnt11), MyMesh.points(pnt12)))
            Exit Sub
        End If


        ' Every cell of the two-dimensional Foot array is visited, and only the Y band test
        ' decides which ones get a segment.
        For i = 0 To Model.Foot.GetUpperBound(0)
            For j = 0 To Model.Foot.GetUpperBound(1)

                Dim cond1 As Boolean = (Model.Foot(i, j).CenterY <= MaxYLimit)
                Dim cond2 As Boolean = (Model.Foot(i, j).CenterY >= MinYLimit)
                ' And (not AndAlso) evaluates both comparisons; the footing passes when MinYLimit
                ' <= CenterY <= MaxYLimit.
                If cond1 And cond2 Then
                    'rect


                    Dim mnx As Double = Model.Foot(i, j).CenterX - Model.Foot(i, j).BaseWidthX / BinaryResources.GetDouble(11)
                    ' The segment runs from CenterX minus to CenterX plus BaseWidthX divided by
                    ' the resource constant, at the footing's BaseElevation, so it is always
                    ' horizontal.
                    Dim mxx As Double = Model.Foot(i, j).CenterX + Model.Foot(i, j).BaseWidthX / BinaryResources.GetDouble(11)
                    Dim z0 As Double = Model.Foot(i, j).BaseElevation

                    Dim pnt11 As Integer = MyMesh.CheckIfExistingElseNewPoint(mnx, Model.Foot(i, j).BaseElevation, meshsize, True)
                    Dim pnt12 As Integer = MyMesh.CheckIfExistingElseNewPoint(mxx, Model.Foot(i, j).BaseElevation, meshsize, True)

                    MyMesh.addsegment(New MeshSegment(MyMesh.points(pnt11), MyMesh.points(pnt12)))
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Add mesh field
    ''' </summary>
    ''' <param name="MyMesh"></param>
    ''' <param name="meshsize"></param>
    ''' <remarks></remarks>
    Public Sub addMeshField(ByRef MyMesh As meshGMSH, ByVal meshsize As Double)



    End Sub

    ''' <summary>
    ''' Locate elements
    ''' </summary>
    ''' <param name="quadtriangles"></param>
    ''' <remarks></remarks>
    Public Sub LocateElements(ByRef quadtriangles As List(Of FEquadTriangle))
        ' Clearing first makes each call rebuild the list from scratch instead of appending to
        ' earlier results.
        ElementIndices.Clear()
        ' maxx and minn start from resource constants and are then widened by Math.Max and
        ' Math.Min until the range covers every footing's x span.
        Dim maxx As Double = BinaryResources.GetDouble(1734)

        Dim minn As Double = BinaryResources.GetDouble(308)

        If Model.UseBaseSlab = False Then

            ' Unlike AddinMesh, no Y band filter applies here, so every footing in Foot widens the
            ' x range.
            For i = 0 To Model.Foot.GetUpperBound(0)
                For j = 0 To Model.Foot.GetUpperBound(1)
                    maxx = Math.Max(maxx, Model.Foot(i, j).CenterX + Model.Foot(i, j).BaseWidthX / BinaryResources.GetDouble(11))
                    minn = Math.Min(minn, Model.Foot(i, j).CenterX - Model.Foot(i, j).BaseWidthX / BinaryResources.GetDouble(11))
                Next
            Next
            ' The search level is GradeEL - BasementHeight - FootT rather than each footing's
            ' BaseElevation. The y match is exact, so a node counts only if it sits at exactly
            ' this value.
            Dim z0 As Double = Model.GradeEL - Model.BasementHeight - Model.FootT
            For i = 0 To quadtriangles.Count - 1
                ' Only the first node, in the order Node1, Node2, Node3, whose y equals z0 is
                ' tested against the x range. For example, if Node1 is at z0 but outside [minn,
                ' maxx], the element is skipped even when Node2 would pass.
                If quadtriangles(i).Node1.y = z0 Then
                    Dim cond1 As Boolean = (quadtriangles(i).Node1.x <= maxx)
                    Dim cond2 As Boolean = (quadtriangles(i).Node1.x >= minn)
                    If cond1 And cond2 Then
                        ElementIndices.Add(i)
                    End If
                ElseIf quadtriangles(i).Node2.y = z0 Then
                    Dim cond1 As Boolean = (quadtriangles(i).Node2.x <= maxx)
                    Dim cond2 As Boolean = (quadtriangles(i).Node2.x >= minn)
                    If cond1 And cond2 Then
                        ElementIndices.Add(i)
                    End If
                ElseIf quadtriangles(i).Node3.y = z0 Then
                    Dim cond1 As Boolean = (quadtriangles(i).Node3.x <= maxx)
                    Dim cond2 As Boolean = (quadtriangles(i).Node3.x >= minn)
                    If cond1 And cond2 Then
                        ElementIndices.Add(i)
                    End If
                End If

            Next
            Exit Sub
        End If

        ' In slab mode the x range is the base area's X extent and the level is its first Z entry;
        ' the same first-matching-node test then applies.
        minn = GeometryHelpers.Array_FindMin(Model.BaseArea.X)
        maxx = GeometryHelpers.Array_FindMax(Model.BaseArea.X)
        Dim z00 As Double = Model.BaseArea.Z(0)
        For i = 0 To quadtriangles.Count - 1
            If quadtriangles(i).Node1.y = z00 Then
                Dim cond1 As Boolean = (quadtriangles(i).Node1.x <= maxx)
                Dim cond2 As Boolean = (quadtriangles(i).Node1.x >= minn)
                If cond1 And cond2 Then
                    ElementIndices.Add(i)
                End If
            ElseIf quadtriangles(i).Node2.y = z00 Then
                Dim cond1 As Boolean = (quadtriangles(i).Node2.x <= maxx)
                Dim cond2 As Boolean = (quadtriangles(i).Node2.x >= minn)
                If cond1 And cond2 Then
                    ElementIndices.Add(i)
                End If
            ElseIf quadtriangles(i).Node3.y = z00 Then
                Dim cond1 As Boolean = (quadtriangles(i).Node3.x <= maxx)
                Dim cond2 As Boolean = (quadtriangles(i).Node3.x >= minn)
                If cond1 And cond2 Then
                    ElementIndices.Add(i)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Record current stage
    ''' </summary>
    ''' <param name="xls"></param>
    ''' <param name="quads"></param>
    ''' <param name="stageimportinfo"></param>
    ''' <param name="loadcasenumber"></param>
    ''' <remarks></remarks>
    Public Sub recordStage(ByVal xls, ByRef quads, ByVal stageimportinfo, ByVal loadcasenumber)




        ' A load case number above IsActive's upper bound returns quietly, which also keeps the
        ' IsActive lookup below in range.
        If loadcasenumber > Model.IsActive.GetUpperBound(0) Then Exit Sub
        ' Entries are written only when recording is on and the case is marked active; otherwise
        ' stageimportinfo is left unchanged.
        If RecordStages = True And Model.IsActive(loadcasenumber) Then
            activateLoad(xls, quads, stageimportinfo, loadcasenumber)

        End If

    End Sub
    ''' <summary>
    ''' Activate load
    ''' </summary>
    ''' <param name="xls"></param>
    ''' <param name="quads"></param>
    ''' <param name="stageimportinfo"></param>
    ''' <param name="loadcasenumber"></param>
    ''' <remarks></remarks>
    Public Sub activateLoad(ByVal xls, ByRef quads, ByVal stageimportinfo, ByVal loadcasenumber)


        ' LocateElements runs only while ElementIndices is empty, so once it has found elements,
        ' later load cases skip the search.
        If ElementIndices.Count = 0 Then

            LocateElements(quads)

        End If

        ' Each footing gets its own activateLoadFooting call with a flat line, because both z
        ' arguments are its BaseElevation.
        If Model.UseBaseSlab = False Then
            For i = 0 To Model.Foot.GetUpperBound(0)
                For j = 0 To Model.Foot.GetUpperBound(1)

                    Dim xn As Double = Model.Foot(i, j).CenterX - Model.Foot(i, j).BaseWidthX / BinaryResources.GetDouble(11)
                    Dim xp As Double = Model.Foot(i, j).CenterX + Model.Foot(i, j).BaseWidthX / BinaryResources.GetDouble(11)
                    Dim z0 As Double = Model.Foot(i, j).BaseElevation
                    ' BaseWidthY cancels, leaving the resource constant divided by BaseWidthX
                    ' times the band width MaxYLimit - MinYLimit. For example, BaseWidthX = 2 with
                    ' a band width of 4 gives the constant divided by 8. A zero width or a zero
                    ' band width gives a non-finite value.
                    Dim subdivi As Double = BinaryResources.GetDouble(9) / Model.Foot(i, j).BaseWidthX / Model.Foot(i, j).BaseWidthY * (Model.Foot(i, j).BaseWidthY / (MaxYLimit - MinYLimit))
                    ' The footing's pressure for this case is scaled by the case's LoadFactors
                    ' entry and by subdivi, so Pressures and LoadFactors both need an index for
                    ' loadcasenumber.
                    activateLoadFooting(xls, quads, stageimportinfo, loadcasenumber, xn, xp, z0, z0, Model.Foot(i, j).Pressures(loadcasenumber) * LoadFactors(loadcasenumber) * subdivi)

                Next j
            Next i

            Exit Sub


        End If

        Dim minn As Double = GeometryHelpers.Array_FindMin(Model.BaseArea.X)
        Dim maxx As Double = GeometryHelpers.Array_FindMax(Model.BaseArea.X)
        Dim z0t As Double = Model.BaseArea.Z(0)

        ' In slab mode a single call covers the whole base area, and the stored LoadValues entry
        ' is passed as it is, without the LoadFactors or subdivi scaling that footings get.
        activateLoadFooting(xls, quads, stageimportinfo, loadcasenumber, minn, maxx, z0t, z0t, Model.BaseArea.LoadValues(loadcasenumber))


    End Sub

    ''' <summary>
    ''' Activate load footing
    ''' </summary>
    ''' <param name="xls"></param>
    ''' <param name="quads"></param>
    ''' <param name="stageimportinfo"></param>
    ''' <param name="loadcasenumber"></param>
    ''' <param name="xn"></param>
    ''' <param name="xp"></param>
    ''' <param name="z0"></param>
    ''' <param name="zp"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Public Sub activateLoadFooting(ByVal xls, ByRef quads, ByVal stageimportinfo, ByVal loadcasenumber, xn, xp, z0, zp, y)
        ' cols pairs each node index with its edge partner; cols(1) keeps its default 0, so the
        ' edges checked are 0-2, 1-0 and 2-1. The untyped parameters are Object, so quads(k).nodes
        ' and stageimportinfo.Add are resolved at run time.
        Dim cols(2) As Integer
        cols(0) = 2
        cols(2) = 1

        Dim lnth As Double = Math.Sqrt((xp - xn) ^ 2 + (zp - z0) ^ 2)
        ' radius is the slope and intercept the z intercept of the target line through (xn, z0)
        ' and (xp, zp). Both calls from activateLoad pass z0 = zp, which gives slope 0 and
        ' intercept z0.
        Dim radius As Double = (zp - z0) / (xp - xn)
        Dim intercept As Double = z0 - (zp - z0) / (xp - xn) * xn
        Dim segmentss As New List(Of MeshSegment)
        For k As Integer = 0 To quads.Count - 1
            For l = 0 To 2
                Dim xc As Double = quads(k).nodes(l).x
                Dim xd As Double = quads(k).nodes(cols(l)).x
                Dim tp As Double = quads(k).nodes(l).y
                Dim td As Double = quads(k).nodes(cols(l)).y
                ' For a vertical edge xd = xc, so this divides by zero and gives an infinite or
                ' NaN slope that fails the tolerance test against a flat target line.
                Dim rp As Double = (td - tp) / (xd - xc)
                Dim b1 As Double = tp - (td - tp) / (xd - xc) * xc

                ' An edge matches when both its slope and its intercept agree with the target line
                ' within the resource tolerance, meaning it lies on that line.
                If (Math.Abs(rp - radius) <= BinaryResources.GetDouble(480)) And (Math.Abs(b1 - intercept) <= BinaryResources.GetDouble(480)) Then
                    ' The edge's low x minus the span's low x must be at least one resource value,
                    ' and its high x minus the span's high x at most another. This keeps the edge
                    ' inside the span up to those margins, and the next test applies the same
                    ' bounds to z.
                    If Math.Min(xc, xd) - Math.Min(xn, xp) >= BinaryResources.GetDouble(2835) And Math.Max(xc, xd) - Math.Max(xn, xp) <= BinaryResources.GetDouble(480) Then
                        If Math.Min(tp, td) - Math.Min(z0, zp) >= BinaryResources.GetDouble(2835) And Math.Max(tp, td) - Math.Max(z0, zp) <= BinaryResources.GetDouble(480) Then
                            ' An edge already loaded in this call is rejected, for example a side
                            ' shared by two neighbouring elements. segmentss is local to the call,
                            ' so edges are not tracked across footings.
                            If checkreoccurance(xc, tp, xd, td, segmentss) Then

                                Math.Sqrt((xc - xn) ^ 2 + (tp - z0) ^ 2)
                                Math.Sqrt((xd - xn) ^ 2 + (td - z0) ^ 2)
                                ' Both end values equal xls times the load y, and the other pair
                                ' is zero, so the entry carries the same value at each end,
                                ' negated when written.
                                Dim k3 As Double = xls * y
                                Dim k4 As Double = xls * y
                                Dim k1 As Double = xls * 0
                                Dim k2 As Double = xls * 0

                                ' There is one branch per edge index l; the branches differ in
                                ' text layout and in the order within each value pair. Element
                                ' numbers in the text are k + 1, that is, one-based.
                                If l = 0 Then
                                    stageimportinfo.Add(".placeholder:'[TYPE" & (k + 1) & "]'=" & k1 & "," & k2 & TextDecoder.Decode("", 60077) & -k3 & "," & -k4 & "]'=")

                                ElseIf l = 1 Then
                                    stageimportinfo.Add(".placeholder:'[TYPE" & (k + 1) & "," & k2 & "," & k1 & TextDecoder.Decode("", 60250) & -k4 & "," & -k3 & TextDecoder.Decode("", 60250))

                                Else
                                    stageimportinfo.Add(".placeholder:'[TYPE" & (k + 1) & TextDecoder.Decode("", 60250) & k2 & "," & k1 & TextDecoder.Decode("", 60250) & -k4 & "," & -k3)

                                End If

                                ' The matched edge is kept for the duplicate check. Exit For then
                                ' leaves the edge loop, so each element gets at most one entry per
                                ' call.
                                segmentss.Add(New MeshSegment(New MeshNode(0, xc, tp, 0), New MeshNode(0, xd, td, 0)))
                                Exit For
                            End If

                        End If

                    End If

                End If

            Next l
        Next
    End Sub

    ''' <summary>
    ''' Returns True when no stored segment has the same x bounds and y bounds as the given one, and
    ''' False otherwise. The return type is undeclared, so callers receive the Boolean as Object.
    ''' </summary>
    Public Function checkreoccurance(x1 As Double, y1 As Double, x2 As Double, y2 As Double, ByRef segments As List(Of MeshSegment))
        Dim ans As Boolean = True
        For i = 0 To segments.Count - 1
            ' Direction is ignored because minimums and maximums are compared: (3,0)-(1,0) matches
            ' a stored (1,0)-(3,0). Matching is exact, and since x and y bounds are checked
            ' separately, the two diagonals of one box also match.
            If Math.Min(x1, x2) = Math.Min(segments(i).StartNode.x, segments(i).EndNode.x) And Math.Max(x1, x2) = Math.Max(segments(i).StartNode.x, segments(i).EndNode.x) Then
                If Math.Min(y1, y2) = Math.Min(segments(i).StartNode.y, segments(i).EndNode.y) And Math.Max(y1, y2) = Math.Max(segments(i).StartNode.y, segments(i).EndNode.y) Then
                    ans = False
                    Exit For
                End If
            End If
        Next
        Return ans
    End Function


End Class
