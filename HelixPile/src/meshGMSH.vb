' Builds a two-dimensional meshing geometry from a rectangular outer boundary and an inner
' polygonal perimeter. It splits overlapping, touching and crossing segments into pieces, writes
' points, boundary, lines, arcs and size fields as script lines for an external mesher, and reads
' the generated mesh back. Points sit in one list whose positions equal their ids. Segments are
' not removed but switched off through Active, and replacement pieces are appended. The usual
' order is construction, then addSoleNode and adjustSoleNodes, then EliminateDegenerates, then an
' outMesh variant whose writers share the id counter; ReadMesh and AdjustMesh then keep the full
' soil mesh and a renumbered copy restricted to the perimeter.
Option Explicit On
Imports System.IO

Partial Public Class meshGMSH
    ''' <summary>
    ''' Outer rectangle, kept as four side lists (top, right, bottom, left); AddsegmentIds and
    ''' outExternalLoop number and write the sides in that order.
    ''' </summary>
    Public externalLoop As New MultiMeshSegment
    ''' <summary>
    ''' Every geometry node. Other code indexes this list by node id, so each node's id must equal
    ''' its position; addPoint and CheckIfExistingElseNewPoint keep that rule.
    ''' </summary>
    Public points As New List(Of MeshNode)
    ''' <summary>
    ''' Internal line segments. Splitting routines clear Active on a segment and append its pieces,
    ''' so inactive entries stay in the list and only active ones are numbered and written.
    ''' </summary>
    Public segments As New List(Of MeshSegment)
    Public arcsegments As New List(Of meshArcSegment)
    ''' <summary>
    ''' Ordered vertices of the inner polygon; consecutive vertices, plus the last back to the
    ''' first, form its edges for isinperimeter.
    ''' </summary>
    Public perimeter As New List(Of MeshNode)

    ''' <summary>
    ''' Nodes and elements read back from the mesher that lie inside the perimeter; AdjustMesh
    ''' appends to these lists without clearing them.
    ''' </summary>
    Public meshpoints As New List(Of MeshNode)
    Public meshtriangles As New List(Of meshTriangle)
    Public meshQuads As New List(Of MeshQuad)
    ''' <summary>
    ''' Full read-back node list and an unrenumbered copy of every quad, filled by AdjustMesh and
    ''' AdjustMeshSingle.
    ''' </summary>
    Public meshpointsSoil As New List(Of MeshNode)
    Public meshQuadsSoil As New List(Of MeshQuad)
    ''' <summary>
    ''' Node ids added through addSoleNode; SoleNodesActivity holds one flag per entry at the same
    ''' index, filled by adjustSoleNodes.
    ''' </summary>
    Public SoleNodes As New List(Of Integer)
    ''' <summary>
    ''' True where the sole node at the same index split no segment, which is when outSolePoints
    ''' writes it.
    ''' </summary>
    Public SoleNodesActivity As New List(Of Boolean)

    Private meshDsoil, meshdpileGroup As Double
    ''' <summary>
    ''' Running number shared by AddsegmentIds and the writers; outExternalLoop resets it to 1, and
    ''' outSegments and outarcSegments continue from where it stops.
    ''' </summary>
    Private id As Integer
    ''' <summary>
    ''' left and top give the reference corner for SortBydistanceWithId and the far end of the ray
    ''' in isinperimeter.
    ''' </summary>
    Private left As Double
    Public top As Double

    ''' <summary>
    ''' Size fields written by outMesh and outMeshFinerMeshFEM through each entry's recordField.
    ''' </summary>
    Public meshEdgeFields As New List(Of MeshFieldedge)
    ''' <summary>
    ''' Sets up the rectangle corners with the soil size and the perimeter polygon with the
    ''' pile-group size.
    ''' </summary>
    Sub New(ByRef left As Double, ByVal bottom As Double, ByVal right As Double, ByVal top As Double, ByVal meshDsoil As Double, ByVal meshdpilegroup As Double, ByVal perimeter As List(Of MeshNode))
        Me.meshDsoil = meshDsoil
        Me.meshdpileGroup = meshdpilegroup
        Me.perimeter = perimeter


        Me.left = left
        Me.top = top

        ' Corners get ids 0 to 3 clockwise from the top-left, (left, top), (right, top), (right,
        ' bottom), (left, bottom), so the sides below can take them by index.
        addPoint(0, left, top, meshDsoil)
        addPoint(1, right, top, meshDsoil)
        addPoint(2, right, bottom, meshDsoil)
        addPoint(3, left, bottom, meshDsoil)
        externalLoop.AddTopSegment(New MeshSegment(points(0), points(1)))
        externalLoop.AddrightSegment(New MeshSegment(points(1), points(2)))
        externalLoop.AddbottomSegment(New MeshSegment(points(2), points(3)))
        externalLoop.AddleftSegment(New MeshSegment(points(3), points(0)))

        ' Perimeter nodes continue at id 4 so their id matches their position right after the four
        ' corners.
        For i = 0 To perimeter.Count() - 1
            addPoint(4 + i, perimeter(i).x, perimeter(i).y, meshdpilegroup)

        Next
        ' Joins consecutive perimeter nodes; the closing edge from the last node back to node 4 is
        ' added after the loop. With three perimeter points, ids 4, 5, 6 give edges 4-5 and 5-6
        ' here and 6-4 below.
        For i = 0 To perimeter.Count() - 2
            addsegment(New MeshSegment(points(4 + i), points(5 + i)))
            Dim outersegment As New List(Of Integer)

        Next
        addsegment(New MeshSegment(points(4 + perimeter.Count() - 1), points(4)))
    End Sub

    ''' <summary>
    ''' Rectangle only, with no perimeter segments; every corner gets the soil size.
    ''' </summary>
    Sub New(ByRef left As Double, ByVal bottom As Double, ByVal right As Double, ByVal top As Double, ByVal meshDsoil As Double)
        Me.meshDsoil = meshDsoil
        Me.meshdpileGroup = Me.meshdpileGroup


        Me.left = left
        Me.top = top

        addPoint(0, left, top, meshDsoil)
        addPoint(1, right, top, meshDsoil)
        addPoint(2, right, bottom, meshDsoil)
        addPoint(3, left, bottom, meshDsoil)
        externalLoop.AddTopSegment(New MeshSegment(points(0), points(1)))
        externalLoop.AddrightSegment(New MeshSegment(points(1), points(2)))
        externalLoop.AddbottomSegment(New MeshSegment(points(2), points(3)))
        externalLoop.AddleftSegment(New MeshSegment(points(3), points(0)))


    End Sub


    ''' <summary>
    ''' Same perimeter setup as the first constructor, except that perimeter nodes take the soil
    ''' size meshDsoil.
    ''' </summary>
    Sub New(ByRef left As Double, ByVal top As Double, ByVal meshDsoil As Double, ByVal perimeter As List(Of MeshNode))

        Me.meshDsoil = meshDsoil

        Me.perimeter = perimeter


        Me.left = left

        Me.top = top


        externalLoop.AddTopSegment(New MeshSegment(points(0), points(1)))
        externalLoop.AddrightSegment(New MeshSegment(points(1), points(2)))
        externalLoop.AddbottomSegment(New MeshSegment(points(2), points(3)))
        externalLoop.AddleftSegment(New MeshSegment(points(3), points(0)))

        For i = 0 To perimeter.Count() - 1
            addPoint(4 + i, perimeter(i).x, perimeter(i).y, meshDsoil)
        Next
        For i = 0 To perimeter.Count() - 2
            addsegment(New MeshSegment(points(4 + i), points(5 + i)))

        Next
        addsegment(New MeshSegment(points(4 + perimeter.Count() - 1), points(4)))


    End Sub

    ''' <summary>
    ''' Hands the new segment to externalLoop.EliminateDegeneracies, then appends it unless an equal
    ''' segment, in either direction, is already in the list.
    ''' </summary>
    Sub addsegment(ByVal seg As MeshSegment)
        Dim noIntersections As New List(Of MeshSegment)


        noIntersections.Add(seg)
        externalLoop.EliminateDegeneracies(seg)
        For i = 0 To segments.Count() - 1
            ' The jump skips the Add, so a duplicate adds nothing to segments.
            If segmentsTheSame(seg, segments(i)) = True Then
                GoTo 789
            End If
        Next
        segments.Add(seg)
789:

    End Sub

    Sub addPoint(ByVal id, ByVal x, ByVal y, ByVal meshD)
        points.Add(New MeshNode(id, x, y, meshD))
    End Sub
    ''' <summary>
    ''' Returns the id of the point at (x, y), matching coordinates rounded to 7 decimals, or
    ''' appends a new point with id equal to the list count so ids keep matching positions. For a
    ''' match with correctMeshD set, the stored size is lowered to meshD when meshD is smaller and
    ''' never raised. With a stored x of 1.00000001 and a query of 1.0, both round to 1.0000000 and
    ''' the existing id comes back.
    ''' </summary>
    Function CheckIfExistingElseNewPoint(ByVal x, ByVal y, ByVal meshD, Optional ByVal correctMeshD = True)
        For i = 0 To points.Count() - 1
            If Math.Round(points(i).x, 7) = Math.Round(x, 7) And Math.Round(points(i).y, 7) = Math.Round(y, 7) Then
                If correctMeshD AndAlso points(i).meshD > meshD Then points(i).meshD = meshD
                Return points(i).id
            End If
        Next
        points.Add(New MeshNode(points.Count, x, y, meshD))
        Return points(points.Count() - 1).id
    End Function

    ''' <summary>
    ''' Adds the id once; a repeated id is ignored.
    ''' </summary>
    Sub addSoleNode(ByVal id)
        Dim SoleAdd As Boolean = True
        For i = 0 To SoleNodes.Count() - 1
            If SoleNodes(i) = id Then
                SoleAdd = False
            End If
        Next
        If SoleAdd Then SoleNodes.Add(id)
    End Sub

    ''' <summary>
    ''' Call once, after the sole nodes are added and before outSolePoints, because each call
    ''' appends one flag per sole node and the flags are read by index.
    ''' </summary>
    Sub adjustSoleNodes()
        For i = 0 To SoleNodes.Count() - 1
            SoleNodesActivity.Add(AdjustSegmentsDuetoSoleNode(SoleNodes(i)))
        Next
    End Sub
    ''' <summary>
    ''' Splits every active segment whose interior holds the node into two pieces through it.
    ''' Returns True only when no segment was split. The loop bound is fixed at entry, so pieces
    ''' appended during the loop are not tested again.
    ''' </summary>
    Function AdjustSegmentsDuetoSoleNode(ByVal id)
        Dim noNewSegments As Boolean = True
        For i = 0 To segments.Count - 1

            ' The And does not short-circuit, so the geometric test also runs for inactive
            ' segments; only active ones are split.
            If AdjustSegmentsDuetoSoleNode(points(id).x, points(id).y, segments(i)) And segments(i).Active Then
                segments(i).Active = False
                addNewsegment(segments(i).StartNode, points(id))
                addNewsegment(points(id), segments(i).EndNode)
                noNewSegments = False
            End If
        Next
        Return noNewSegments
    End Function

    ''' <summary>
    ''' Returns True when (x1, y1) is collinear with the segment and lies strictly between its ends
    ''' in x or in y. The collinearity test is twice the signed triangle area rounded to 7 decimals.
    ''' For the point (1, 0) and the segment (0, 0)-(2, 0) the area is 0 and 1 lies between 0 and 2,
    ''' so the result is True; the endpoint (0, 0) gives False because it is strictly inside neither
    ''' range.
    ''' </summary>
    Function AdjustSegmentsDuetoSoleNode(ByVal x1 As Double, ByVal y1 As Double, ByVal seg As MeshSegment)
        Dim noNewSegment As Boolean
        Dim x2, y2, x3, y3 As Double
        x2 = seg.StartNode.x
        y2 = seg.StartNode.y
        x3 = seg.EndNode.x
        y3 = seg.EndNode.y
        If Math.Round(x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2), 7) = 0 And
            ((x1 < Math.Max(x2, x3) And x1 > Math.Min(x2, x3)) Or (y1 < Math.Max(y2, y3) And y1 > Math.Min(y2, y3))) Then
            noNewSegment = True
        Else

            noNewSegment = False
        End If
        Return noNewSegment
    End Function
    ''' <summary>
    ''' Writes each active segment's 1-based node ids to User/Debug.txt using file number 1, which
    ''' must not already be open.
    ''' </summary>
    Sub printSegments()
        FileOpen(1, "User/Debug.txt", OpenMode.Output)
        For i = 0 To segments.Count - 1
            If segments(i).Active Then
                PrintLine(1, segments(i).StartNode.id + 1 & "und" & segments(i).EndNode.id + 1)
            End If
        Next
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Compares every ordered pair of active segments and replaces duplicates, collinear overlaps,
    ''' endpoint contacts and crossings with split pieces. AddsegmentIds numbers the result
    ''' afterwards.
    ''' </summary>
    Sub EliminateDegenerates()

        Dim intersec
        Dim i As Integer
        ' Any exception ends the pass with no report; segment ids are still assigned afterwards
        ' from whatever state the list is in.
        Try
            ' The counts are read again on each iteration, so pieces appended during the pass are
            ' also compared with everything else.
            While i < segments.Count
                Dim j As Integer = 0
                While j < segments.Count
                    If segments(j).Active And segments(i).Active And (i = j) = False Then
                        ' Equal node ids in the same or the reverse direction: both are switched
                        ' off and one fresh copy of segment i replaces them.
                        If segments(j).StartNode.id = segments(i).StartNode.id And segments(j).EndNode.id = segments(i).EndNode.id Then
                            segments(i).Active = False
                            segments(j).Active = False
                            addNewsegment(segments(i).StartNode, segments(i).EndNode)
                        ElseIf segments(j).StartNode.id = segments(i).EndNode.id And segments(j).EndNode.id = segments(i).StartNode.id Then
                            segments(i).Active = False
                            segments(j).Active = False
                            addNewsegment(segments(i).StartNode, segments(i).EndNode)
                        Else

                            ' Result codes used here: 0 no contact, 1 collinear overlap, 2 an
                            ' endpoint of one segment touching the other, with elements 1 and 2
                            ' selecting the ends, 3 a crossing at (intersec(1), intersec(2)).
                            intersec = SegmentsIntersecting(segments(i), segments(j))

                            If intersec(0) = 0 Then
                            ElseIf intersec(0) = 1 Then
                                EliminateCollinearSegments(intersec, i, j)
                            ElseIf intersec(0) = 2 Then
                                EliminateEndpoints(intersec, i, j)

                            ElseIf intersec(0) = 3 Then
                                EliminateIntersection(intersec(1), intersec(2), i, j)

                            End If
                        End If


                    End If

                    j = j + 1
                End While
                i = i + 1
            End While
        Catch ex As Exception
        End Try
        AddsegmentIds()

    End Sub


    ''' <summary>
    ''' Splits two collinear segments at the endpoints that lie within both, so the shared stretch
    ''' appears once. Segments whose ranges do not meet are left as they are.
    ''' </summary>
    Sub EliminateCollinearSegments(ByVal intersec, ByVal i, ByVal z)

        Dim xMax, xmin, ymax, ymin As Double
        Dim allnodes As List(Of MeshNode)

        ' When both segments have equal start x and equal end x, the ranges are compared on y;
        ' otherwise they are compared on x. ymin and ymax hold segment i's range and xmin and xMax
        ' hold segment z's.
        If segments(i).StartNode.x = segments(z).StartNode.x And segments(i).EndNode.x = segments(z).EndNode.x Then


            ymax = Math.Max(segments(i).StartNode.y, segments(i).EndNode.y)
            ymin = Math.Min(segments(i).StartNode.y, segments(i).EndNode.y)

            xMax = Math.Max(segments(z).StartNode.y, segments(z).EndNode.y)
            xmin = Math.Min(segments(z).StartNode.y, segments(z).EndNode.y)
            If ymin > xMax Or xmin > ymax Then
                GoTo 2131
            End If
        Else

            ymax = Math.Max(segments(i).StartNode.x, segments(i).EndNode.x)
            ymin = Math.Min(segments(i).StartNode.x, segments(i).EndNode.x)

            xMax = Math.Max(segments(z).StartNode.x, segments(z).EndNode.x)
            xmin = Math.Min(segments(z).StartNode.x, segments(z).EndNode.x)
            If ymin > xMax Or xmin > ymax Then
                GoTo 2131

            End If
        End If


        allnodes = New List(Of MeshNode)
        allnodes.Add(segments(i).StartNode)
        allnodes.Add(segments(i).EndNode)
        allnodes.Add(segments(z).StartNode)
        allnodes.Add(segments(z).EndNode)
        ' Orders the four endpoints by distance from (left, top); the sorted list holds copies, so
        ' the pieces below take the stored nodes through points(id).
        allnodes = SortBydistanceWithId(left, top, allnodes)


        ' The middle two coincide: the segments only meet end to end, so nothing changes.
        If allnodes(1).x = allnodes(2).x And allnodes(1).y = allnodes(2).y Then
            GoTo 2131
        End If
        ' A shared first end leaves two pieces, 1-2 and 2-3.
        If allnodes(0).x = allnodes(1).x And allnodes(0).y = allnodes(1).y Then

            segments(z).Active = False
            segments(i).Active = False
            addNewsegment(points(allnodes(1).id), points(allnodes(2).id))
            addNewsegment(points(allnodes(2).id), points(allnodes(3).id))

        ElseIf allnodes(2).x = allnodes(3).x And allnodes(2).y = allnodes(3).y Then

            ' A shared last end leaves two pieces, 0-1 and 1-2.
            segments(z).Active = False
            segments(i).Active = False
            addNewsegment(points(allnodes(0).id), points(allnodes(1).id))
            addNewsegment(points(allnodes(1).id), points(allnodes(2).id))
        Else

            ' No shared end gives three pieces. For sorted ends at x = 0, 2, 4 and 6 on one line,
            ' the pieces are 0-2, 2-4 and 4-6, and the overlap 2-4 is kept once.
            segments(z).Active = False
            segments(i).Active = False
            addNewsegment(points(allnodes(0).id), points(allnodes(1).id))
            addNewsegment(points(allnodes(1).id), points(allnodes(2).id))
            addNewsegment(points(allnodes(2).id), points(allnodes(3).id))
        End If


2131:
    End Sub
    ''' <summary>
    ''' Insertion sort by increasing Euclidean distance from (xo, yo), working on copies of the
    ''' nodes so the caller's nodes keep their fields. Equal distances keep their input order
    ''' because the shift needs a strictly greater distance.
    ''' </summary>
    Function SortBydistanceWithId(ByRef xo As Double, ByRef yo As Double, ByRef nodelist As List(Of MeshNode))
        Dim x, y, dist As Double
        Dim id As Integer
        Dim j As Integer
        Dim ld As List(Of MeshNode)
        ld = New List(Of MeshNode)
        For i = 0 To nodelist.Count() - 1

            ' Only x, y and id move during the sort; meshD stays with its slot, so after sorting,
            ' a size is read correctly only through points(id).
            ld.Add(New MeshNode(nodelist(i).id, nodelist(i).x, nodelist(i).y, nodelist(i).meshD))
        Next
        For i = 1 To ld.Count() - 1
            dist = Math.Sqrt((ld(i).y - yo) ^ 2 + (ld(i).x - xo) ^ 2)
            id = ld(i).id
            x = ld(i).x
            y = ld(i).y
            ' When no earlier entry is nearer, the loop runs out with j at -1 and the value lands
            ' at index 0; after Exit For, j is the nearer entry and the value goes just after it.
            For j = i - 1 To 0 Step -1
                If Math.Sqrt((ld(j).y - yo) ^ 2 + (ld(j).x - xo) ^ 2) > dist Then

                    ld(j + 1).y = ld(j).y
                    ld(j + 1).id = ld(j).id
                    ld(j + 1).x = ld(j).x
                Else

                    Exit For
                End If
            Next
            ld(j + 1).y = y
            ld(j + 1).x = x
            ld(j + 1).id = id
        Next
        Return ld
    End Function

    ''' <summary>
    ''' Appends without a duplicate check and without passing the segment to externalLoop, unlike
    ''' addsegment. A zero-length segment is refused after a message box.
    ''' </summary>
    Sub addNewsegment(ByRef node1, ByRef node2)
        If node1.x = node2.x And node1.y = node2.y Then
            MsgBox("Same Node")
            Exit Sub
        End If
        segments.Add(New MeshSegment(node1, node2))
    End Sub

    ''' <summary>
    ''' Splits one segment at the endpoint of the other that touches it. intersec(1) = 1 cuts
    ''' segment i at an end of z, and 2 cuts z at an end of i; intersec(2) = 1 picks that segment's
    ''' start, and 2 picks its end. The touching segment stays active. The point is looked up with
    ''' correctMeshD off, so an existing node keeps its size.
    ''' </summary>
    Sub EliminateEndpoints(ByVal intersec, ByVal i, ByVal z)


        Dim pt As Double
        If intersec(1) = 1 And intersec(2) = 1 Then
            segments(i).Active = False

            pt = CheckIfExistingElseNewPoint(segments(z).StartNode.x, segments(z).StartNode.y, 0, False)
            addNewsegment(segments(i).StartNode, points(pt))
            addNewsegment(points(pt), segments(i).EndNode)
        ElseIf intersec(1) = 1 And intersec(2) = 2 Then
            segments(i).Active = False
            pt = CheckIfExistingElseNewPoint(segments(z).EndNode.x, segments(z).EndNode.y, 0, False)
            addNewsegment(segments(i).StartNode, points(pt))
            addNewsegment(points(pt), segments(i).EndNode)
        ElseIf intersec(1) = 2 And intersec(2) = 1 Then
            segments(z).Active = False
            pt = CheckIfExistingElseNewPoint(segments(i).StartNode.x, segments(i).StartNode.y, 0, False)
            addNewsegment(segments(z).StartNode, points(pt))
            addNewsegment(points(pt), segments(z).EndNode)
        ElseIf intersec(1) = 2 And intersec(2) = 2 Then
            segments(z).Active = False
            pt = CheckIfExistingElseNewPoint(segments(i).EndNode.x, segments(i).EndNode.y, 0, False)
            addNewsegment(segments(z).StartNode, points(pt))
            addNewsegment(points(pt), segments(z).EndNode)
        End If

    End Sub

    ''' <summary>
    ''' Switches off both crossing segments and joins each of their four ends to the crossing point.
    ''' That point takes the smallest size among the four ends; with ends of size 2, 2, 0.5 and 0.5
    ''' it gets 0.5. A node already at that spot is reused, with its size lowered when the new size
    ''' is smaller.
    ''' </summary>
    Sub EliminateIntersection(ByVal x As Object, ByVal y As Object, ByVal i As Object, ByVal z As Object)
        Dim pid As Double
        segments(z).Active = False
        segments(i).Active = False
        Dim meshid As Double
        meshid = Math.Min(Math.Min(segments(i).StartNode.meshD, segments(i).EndNode.meshD), Math.Min(segments(z).StartNode.meshD, segments(z).EndNode.meshD))
        pid = CheckIfExistingElseNewPoint(x, y, meshid, True)
        addNewsegment(segments(i).StartNode, points(pid))
        addNewsegment(points(pid), segments(i).EndNode)
        addNewsegment(segments(z).StartNode, points(pid))
        addNewsegment(points(pid), segments(z).EndNode)


    End Sub
    ''' <summary>
    ''' Exact coordinate comparison, with no rounding, in either direction; unlike the id test in
    ''' EliminateDegenerates, this also matches distinct nodes that sit at the same spot.
    ''' </summary>
    Function segmentsTheSame(ByVal seg1 As MeshSegment, ByVal seg2 As MeshSegment)
        Dim n1, n2, n3, n4 As MeshNode
        Dim returnvalue As Object
        n1 = seg1.StartNode
        n2 = seg1.EndNode
        n3 = seg2.StartNode
        n4 = seg2.EndNode

        If n1.x = n4.x And n1.y = n4.y And n2.x = n3.x And n2.y = n3.y Then
            returnvalue = True
        ElseIf n1.x = n3.x And n1.y = n3.y And n2.x = n4.x And n2.y = n4.y Then
            returnvalue = True
        Else

            returnvalue = False
        End If
        Return returnvalue
    End Function
    Function dotProduct(ByVal u, ByVal v)
        Return u.x * v.x + u.y * v.y
    End Function
    ''' <summary>
    ''' z-component of the 2-D cross product; for u = (1, 0) and v = (0, 1) it is 1, positive when v
    ''' turns counter-clockwise from u.
    ''' </summary>
    Function cross2D(ByVal u, ByVal v)

        Return u.x * v.y - u.y * v.x
    End Function

    ''' <summary>
    ''' Numbers active items from 1 in the order top, right, bottom and left sides, then internal
    ''' segments, then arcs, which is the same order and numbering the output writers use.
    ''' </summary>
    Sub AddsegmentIds()
        id = 1


        For i = 0 To externalLoop.Topsegments.Count() - 1

            If externalLoop.Topsegments(i).Active Then


                externalLoop.Topsegments(i).id = id
                id = id + 1

            End If
        Next

        For i = 0 To externalLoop.rightsegments.Count() - 1
            If externalLoop.rightsegments(i).Active Then


                externalLoop.rightsegments(i).id = id
                id = id + 1

            End If
        Next

        For i = 0 To externalLoop.Bottomsegments.Count() - 1
            If externalLoop.Bottomsegments(i).Active Then


                externalLoop.Bottomsegments(i).id = id
                id = id + 1

            End If
        Next
        For i = 0 To externalLoop.leftsegments.Count() - 1
            If externalLoop.leftsegments(i).Active Then


                externalLoop.leftsegments(i).id = id
                id = id + 1

            End If
        Next
        ' Skips one number, matching the loop and surface entry that outExternalLoop writes after
        ' the sides. With four active sides, they get 1 to 4, 5 is reserved and internal segments
        ' start at 6.
        id = id + 1
        For i = 0 To segments.Count() - 1
            If segments(i).Active Then
                segments(i).id = id
                id = id + 1
            End If
        Next

        For i = 0 To arcsegments.Count() - 1
            If arcsegments(i).Active Then

                arcsegments(i).id = id
                id = id + 1

            End If
        Next


    End Sub
    ''' <summary>
    ''' Scales every point size in place, so a second call compounds it; a factor of 0.5 turns a
    ''' size of 2 into 1 and then 0.5. It writes points, boundary, segments and sole points, but no
    ''' arcs or size fields.
    ''' </summary>
    Sub outMeshFinerMesh(ByVal outputfile, ByVal meshfactor)
        For i = 0 To points.Count() - 1
            points(i).meshD = meshfactor * points(i).meshD
        Next
        outPoints(outputfile)
        outExternalLoop(outputfile)
        outSegments(outputfile)

        outSolePoints(outputfile)

        outputfile.writeline("$ENDMSH")
        outputfile.writeline("$View")
        outputfile.writeline("$EndView")
    End Sub
    ''' <summary>
    ''' Same scaling and output as outMeshFinerMesh, plus arcs and size fields. The fields are
    ''' combined with max, while outMesh combines them with min.
    ''' </summary>
    Sub outMeshFinerMeshFEM(ByVal outputfile, ByVal meshfactor, Optional ByVal recombAlgo = -1, Optional ByVal meshalgo = -1)
        For i = 0 To points.Count() - 1
            points(i).meshD = meshfactor * points(i).meshD
        Next
        outPoints(outputfile)
        outExternalLoop(outputfile)
        outSegments(outputfile)
        outarcSegments(outputfile)
        outSolePoints(outputfile)
        If meshEdgeFields.Count > 0 Then
            Dim stringfield As String
            ' Lists field numbers 2, 4, 6 and so on, taking 2k + 2 as the number of field k
            ' counted from 0. With three fields the list is "2,4,6" and the combined field is
            ' number 7.
            stringfield = 2
            meshEdgeFields(0).recordField(outputfile)
            For i = 1 To meshEdgeFields.Count - 1
                meshEdgeFields(i).recordField(outputfile)
                stringfield = stringfield & "," & 2 * i + 2
            Next
            outputfile.writeline("#" & (2 * meshEdgeFields.Count + 1) & "=")
            outputfile.writeline("#" & 2 * meshEdgeFields.Count + 1 & " max(" _
                                 & stringfield _
                                 & ")")
            outputfile.writeline("Background Field =" & 2 * meshEdgeFields.Count + 1 & "")
            outputfile.writeline("$EndGMSH")
            outputfile.writeline("$EndView")
            outputfile.writeline("")

        End If
        outputfile.writeline("$ENDMSH")
        outputfile.writeline("$View")
        If recombAlgo > -1 Then outputfile.writeline("Recombination Algorithm=" & recombAlgo & "")
        If meshalgo > -1 Then outputfile.writeline("Mesh.Algorithm =" & 5 & "")
        outputfile.writeline("$ENDMSH")
        outputfile.writeline("$View")
        outputfile.writeline("$EndView")
    End Sub

    ''' <summary>
    ''' Writes the geometry without scaling sizes; when size fields exist they are combined with min
    ''' and the result is set as the background field.
    ''' </summary>
    Sub outMesh(ByVal outputfile)

        outPoints(outputfile)
        outExternalLoop(outputfile)
        outSegments(outputfile)
        outarcSegments(outputfile)
        outSolePoints(outputfile)
        If meshEdgeFields.Count > 0 Then
            Dim stringfield As String
            ' With two fields, stringfield becomes "2,4" and the combined field and background
            ' field are number 5.
            stringfield = 2
            meshEdgeFields(0).recordField(outputfile)
            For i = 1 To meshEdgeFields.Count - 1
                meshEdgeFields(i).recordField(outputfile)
                stringfield = stringfield & "," & 2 * i + 2
            Next
            outputfile.writeline("#" & (2 * meshEdgeFields.Count + 1) & "=")
            outputfile.writeline("#" & 2 * meshEdgeFields.Count + 1 & " min(" _
                                 & stringfield _
                                 & ")")
            outputfile.writeline("Background Field =" & 2 * meshEdgeFields.Count + 1 & "")
            outputfile.writeline("$EndGMSH")
            outputfile.writeline("$EndView")
            outputfile.writeline("")
        End If
        outputfile.writeline("$ENDMSH")
        outputfile.writeline("$View")
        outputfile.writeline("$EndView")

    End Sub


    ''' <summary>
    ''' Writes each active side as a line of 1-based node ids, then one loop listing all side
    ''' numbers, and one surface entry with that same number. It resets id to 1 and leaves it one
    ''' past the loop number, so it must run before outSegments and outarcSegments.
    ''' </summary>
    Sub outExternalLoop(ByVal outputfile)
        Dim i As Integer
        Dim linestring As String
        linestring = ""
        id = 1
        externalLoop.ClearDeactiveSegments()

        For i = 0 To externalLoop.Topsegments.Count() - 1

            If externalLoop.Topsegments(i).Active Then


                outputfile.writeline("SL" & id & " = " & externalLoop.Topsegments(i).StartNode.id + 1 & "," & externalLoop.Topsegments(i).EndNode.id + 1 & "};")

                linestring = linestring & id & ","
                id = id + 1
            End If

        Next

        For i = 0 To externalLoop.rightsegments.Count() - 1
            If externalLoop.rightsegments(i).Active Then


                outputfile.writeline("SL" & id & " = " & externalLoop.rightsegments(i).StartNode.id + 1 & "," & externalLoop.rightsegments(i).EndNode.id + 1 & "};")

                linestring = linestring & id & ","
                id = id + 1
            End If
        Next

        For i = 0 To externalLoop.Bottomsegments.Count() - 1
            If externalLoop.Bottomsegments(i).Active Then


                outputfile.writeline("SL" & id & " = " & externalLoop.Bottomsegments(i).StartNode.id + 1 & "," & externalLoop.Bottomsegments(i).EndNode.id + 1 & "};")
                linestring = linestring & id & ","
                id = id + 1
            End If
        Next
        For i = 0 To externalLoop.leftsegments.Count() - 1
            If externalLoop.leftsegments(i).Active Then

                outputfile.writeline("SL" & id & " = " & externalLoop.leftsegments(i).StartNode.id + 1 & "," & externalLoop.leftsegments(i).EndNode.id + 1 & "};")
                ' The left side comes last, so a comma follows its number only when it is not the
                ' list's final entry.
                linestring = linestring & id
                If i <> externalLoop.leftsegments.Count() - 1 Then
                    linestring = linestring & ","
                End If

                id = id + 1
            End If
        Next
        outputfile.writeline("CL" & id & " = {" & linestring & "};")

        outputfile.writeline("SF" & id & "= newsf;Trimmed Curve(SF")
        id = id + 1


    End Sub

    ''' <summary>
    ''' Writes each active internal segment with 1-based node ids, plus a Line entry with the same
    ''' number, continuing the count from outExternalLoop.
    ''' </summary>
    Sub outSegments(ByVal outputfile)

        For i = 0 To segments.Count() - 1

            If segments(i).Active Then
                outputfile.writeline("RL" & id & " = " & segments(i).StartNode.id + 1 & "," & segments(i).EndNode.id + 1 & "};")
                outputfile.writeline("Line{" & id & "};")
                id = id + 1
            End If
        Next


    End Sub
    ''' <summary>
    ''' Writes only the sole nodes that split no segment, as 1-based ids; it reads SoleNodesActivity
    ''' by the same index, so adjustSoleNodes must have run.
    ''' </summary>
    Sub outSolePoints(ByVal outputfile)

        For i = 0 To SoleNodes.Count() - 1
            If SoleNodesActivity(i) Then
                outputfile.writeline("Point{" & SoleNodes(i) + 1 & "};")
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes every point, active or not, with a 1-based id, its coordinates, z fixed at 0 and its
    ''' size.
    ''' </summary>
    Sub outPoints(ByVal outputfile)
        For i = 0 To points.Count() - 1
            outputfile.writeline("SP" & points(i).id + 1 & "=" & points(i).x & "," _
                                 & points(i).y & "," _
                                 & 0 & "," _
                                 & points(i).meshD & "};")
        Next

    End Sub
    ''' <summary>
    ''' Writes each active arc as a circle through its three nodes' 1-based ids, numbered after the
    ''' internal segments.
    ''' </summary>
    Sub outarcSegments(ByVal outputfile)

        For i = 0 To arcsegments.Count() - 1

            If arcsegments(i).Active Then
                outputfile.writeline("CIR" & id & " = new Circle;Circle(" & arcsegments(i).Node1.id + 1 & "," & arcsegments(i).Node2.id + 1 & "," & arcsegments(i).Node3.id + 1 & "};")
                outputfile.writeline("Line{" & id & "};")
                id = id + 1


            End If
        Next


    End Sub


    Sub AdjustDiscritization(ByVal Zcutoff)
        For i = 0 To points.Count() - 1

            If points(i).y >= Zcutoff Then
            End If
        Next
        For i = 0 To SoleNodes.Count() - 1


        Next


    End Sub
    ''' <summary>
    ''' Linear size interpolation between meshS at xs and meshE at xe for x strictly inside;
    ''' otherwise meshcurrent is returned. For xs = 0, xe = 10, x = 2.5, meshS = 1 and meshE = 3 the
    ''' result is 1 + 2 · 0.25 = 1.5. When xs is not below xe, no x is inside.
    ''' </summary>
    Function Meshd(ByVal xs, ByVal xe, ByVal x, ByVal meshcurrent, ByVal meshS, ByVal meshE)
        If x > xs And x < xe Then
            Return meshS + (meshE - meshS) * (x - xs) / (xe - xs)
        Else
            Return meshcurrent
        End If
    End Function
    ''' <summary>
    ''' Tests whether (xp, yp) lies on the closed segment, ends included, using values rounded to 4
    ''' decimals. A vertical segment is handled first because the slope would divide by zero. For
    ''' the segment (0, 0)-(2, 2) the point (1, 1) gives True and (3, 3) gives False on the range
    ''' test.
    ''' </summary>
    Function NodeInSegment(ByRef xp As Double, ByRef yp As Double, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double)
        Dim xMax, yMax, xMin, yMin, m As Double
        If Math.Round(x2, 4) = Math.Round(x1, 4) Then
            xMax = Math.Max(x1, x2)
            yMax = Math.Max(y1, y2)
            xMin = Math.Min(x1, x2)
            yMin = Math.Min(y1, y2)
            If Math.Round(xp, 4) = Math.Round(x1, 4) And Math.Round(yp, 4) <= Math.Round(yMax, 4) And Math.Round(yp, 4) >= Math.Round(yMin, 4) Then
                Return True
            Else

                Return False
            End If
        End If
        m = (y2 - y1) / (x2 - x1)
        xMax = Math.Max(x1, x2)
        yMax = Math.Max(y1, y2)
        xMin = Math.Min(x1, x2)
        yMin = Math.Min(y1, y2)

        If Math.Round(yp, 4) = Math.Round(m * (xp - x1) + y1, 4) And Math.Round(yp, 4) <= Math.Round(yMax, 4) And Math.Round(yp, 4) >= Math.Round(yMin, 4) And Math.Round(xp, 4) <= Math.Round(xMax, 4) And Math.Round(xp, 4) >= Math.Round(xMin, 4) Then
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Reads MESH_0.inp from meshdir, which is joined by plain concatenation and so needs its
    ''' trailing separator, then keeps the full soil mesh and the part inside the perimeter.
    ''' </summary>
    Sub readAndAdjustOutput(ByVal meshdir)
        Dim meshpointsTemp As New List(Of MeshNode)
        Dim meshTrianglesTemp As New List(Of meshTriangle)
        Dim meshQuadTemp As New List(Of MeshQuad)
        Dim SoleNodestemp As New List(Of Integer)

        ReadMesh(meshdir, meshpointsTemp, meshTrianglesTemp, meshQuadTemp)

        'adjustmesh
        AdjustMesh(meshpointsTemp, meshTrianglesTemp, meshQuadTemp)
    End Sub
    ''' <summary>
    ''' Same reading as readAndAdjustOutput, but only the full soil nodes and quads are stored; no
    ''' perimeter filtering is done.
    ''' </summary>
    Sub readAndAdjustOutputSingle(ByVal meshdir)
        Dim meshpointsTemp As New List(Of MeshNode)
        Dim meshTrianglesTemp As New List(Of meshTriangle)
        Dim meshQuadTemp As New List(Of MeshQuad)
        Dim SoleNodestemp As New List(Of Integer)

        ReadMesh(meshdir, meshpointsTemp, meshTrianglesTemp, meshQuadTemp)

        'adjustmesh
        AdjustMeshSingle(meshpointsTemp, meshTrianglesTemp, meshQuadTemp)
    End Sub
    ''' <summary>
    ''' Parses the mesher output line by line. Before the $Elements marker, lines of four fields are
    ''' nodes: id, x and y, with the fourth field ignored. After it, lines of eight or nine fields
    ''' are elements: field 1 gives the type, and node ids start at field 5. Nodes are found at
    ''' position id - 1, so they must be listed in order and numbered from 1.
    ''' </summary>
    Sub ReadMesh(ByVal meshdir, ByRef meshpointsTemp, ByRef meshTrianglesTemp, ByRef meshQuadTemp)

        Dim line As String
        Dim info() As String
        Dim meshstart As Boolean
        Dim dir As String = meshdir + "MESH_0.inp"
        Dim r As StreamReader = New StreamReader(dir)
        meshstart = True
        While Not r.EndOfStream
            line = r.ReadLine
            info = line.Split(New String() {"", ""}, StringSplitOptions.RemoveEmptyEntries)
            If meshstart And info.GetUpperBound(0) = 3 Then
                meshpointsTemp.Add(New MeshNode(info(0), info(1), info(2), 0))
            ElseIf meshstart = False And (info.GetUpperBound(0) = 7 Or info.GetUpperBound(0) = 8) Then
                If CDbl(info(1)) = 2 Then
                    Dim dx1, dy1 As Double
                    dx1 = (meshpointsTemp(info(5) - 1).x _
                        + meshpointsTemp(info(6) - 1).x _
                        + meshpointsTemp(info(7) - 1).x) / 3
                    dy1 = (meshpointsTemp(info(5) - 1).y _
                        + meshpointsTemp(info(6) - 1).y _
                        + meshpointsTemp(info(7) - 1).y) / 3

                    ' The second and third nodes are stored swapped, reversing the triangle's
                    ' winding; the centre is the average of its three corners.
                    meshTrianglesTemp.Add(New meshTriangle(info(5), info(7), info(6), dx1, dy1))


                ElseIf CDbl(info(1)) = 3 Then
                    Dim dx1, dy1 As Double
                    dx1 = (meshpointsTemp(info(5) - 1).x _
                        + meshpointsTemp(info(6) - 1).x _
                        + meshpointsTemp(info(7) - 1).x _
                        + meshpointsTemp(info(8) - 1).x) / 4
                    dy1 = (meshpointsTemp(info(5) - 1).y _
                        + meshpointsTemp(info(6) - 1).y _
                        + meshpointsTemp(info(7) - 1).y _
                        + meshpointsTemp(info(8) - 1).y) / 4


                    Dim corner1() As Object = {meshpointsTemp(info(5) - 1).x, meshpointsTemp(info(5) - 1).y}
                    Dim corner4() As Object = {meshpointsTemp(info(8) - 1).x, meshpointsTemp(info(8) - 1).y}
                    Dim corner3() As Object = {meshpointsTemp(info(7) - 1).x, meshpointsTemp(info(7) - 1).y}
                    Dim corner2() As Object = {meshpointsTemp(info(6) - 1).x, meshpointsTemp(info(6) - 1).y}


                    ' Each vector is twice the step between midpoints of opposite edges; for
                    ' example, the first runs from the midpoint of corners 1-2 to that of corners
                    ' 3-4. Acos of its x part over its length is its angle from the +x axis,
                    ' between 0 and pi.
                    Dim d11 = Math.Sqrt((corner3(0) + corner4(0) - corner2(0) - corner1(0)) ^ 2 + (corner3(1) + corner4(1) - corner2(1) - corner1(1)) ^ 2)
                    Dim quadangle1 = Math.Abs(Math.Acos((corner3(0) + corner4(0) - corner2(0) - corner1(0)) / d11))

                    Dim d21 = Math.Sqrt((corner2(0) + corner3(0) - corner1(0) - corner4(0)) ^ 2 + (corner2(1) + corner3(1) - corner1(1) - corner4(1)) ^ 2)
                    Dim quadangle2 = Math.Abs(Math.Acos((corner2(0) + corner3(0) - corner1(0) - corner4(0)) / d21))

                    Dim d31 = Math.Sqrt((corner1(0) + corner2(0) - corner4(0) - corner3(0)) ^ 2 + (corner1(1) + corner2(1) - corner4(1) - corner3(1)) ^ 2)
                    Dim quadangle3 = Math.Abs(Math.Acos((corner1(0) + corner2(0) - corner4(0) - corner3(0)) / d31))

                    Dim d41 = Math.Sqrt((corner4(0) + corner1(0) - corner3(0) - corner2(0)) ^ 2 + (corner4(1) + corner1(1) - corner3(1) - corner2(1)) ^ 2)
                    Dim quadangle4 = Math.Abs(Math.Acos((corner4(0) + corner1(0) - corner3(0) - corner2(0)) / d41))
                    Dim Type As Integer
                    ' Picks the midline closest to +x; ties go to the lower type.
                    If quadangle1 <= quadangle2 And quadangle1 <= quadangle3 And quadangle1 <= quadangle4 Then
                        Type = 0
                    ElseIf quadangle2 <= quadangle1 And quadangle2 <= quadangle3 And quadangle2 <= quadangle4 Then
                        Type = 1

                    ElseIf quadangle3 <= quadangle1 And quadangle3 <= quadangle2 And quadangle3 <= quadangle4 Then
                        Type = 2
                    Else
                        Type = 3
                    End If
                    ' Each type stores the corners in reversed order, starting at a different
                    ' corner. For the square (0,0), (1,0), (1,1), (0,1), the angles are pi/2, 0,
                    ' pi/2 and pi, so type 1 is chosen and the stored order is (0,1), (1,1),
                    ' (1,0), (0,0).
                    If Type = 0 Then

                        meshQuadTemp.Add(New MeshQuad(info(5), info(8), info(7), info(6), dx1, dy1))
                    ElseIf Type = 1 Then

                        meshQuadTemp.Add(New MeshQuad(info(8), info(7), info(6), info(5), dx1, dy1))

                    ElseIf Type = 2 Then

                        meshQuadTemp.Add(New MeshQuad(info(7), info(6), info(5), info(8), dx1, dy1))
                    ElseIf Type = 3 Then

                        meshQuadTemp.Add(New MeshQuad(info(6), info(5), info(8), info(7), dx1, dy1))


                    End If

                End If
            End If


            ' The marker is checked after the line has been handled, so the marker line itself is
            ' never read as an element.
            If info(0) = "$Elements" Then
                meshstart = False

            End If
        End While
        r.Close()

    End Sub
    Sub AdjustMesh(ByRef meshpointsTemp As List(Of MeshNode), ByRef meshTrianglesTemp As List(Of meshTriangle), ByRef meshquadsTemp As List(Of MeshQuad))
        'adjustmesh
        Dim point As Integer
        ' meshpointsSoil refers to the same list as the read nodes, while the quads get new
        ' copies. Those copies keep the original numbering when the kept quads, which are the read
        ' objects themselves, are renumbered below.
        meshpointsSoil = meshpointsTemp
        meshQuadsSoil.Clear()
        For i = 0 To meshquadsTemp.Count() - 1
            meshQuadsSoil.Add(New MeshQuad(meshquadsTemp(i).node1, meshquadsTemp(i).node2, meshquadsTemp(i).node3, meshquadsTemp(i).node4, meshquadsTemp(i).CenterX, meshquadsTemp(i).CenterY))
        Next

        ' Maps each original node id, from 1 up to the node count, to a new consecutive 1-based
        ' number for nodes inside the perimeter. For example, if only the read nodes 2 and 5 are
        ' inside, they map to 1 and 2. Nodes outside the perimeter keep the default 0.
        Dim newcount(meshpointsTemp.Count()) As Double
        point = 1
        For i = 0 To meshpointsTemp.Count() - 1
            If isinperimeter(meshpointsTemp(i).x, meshpointsTemp(i).y) Then
                meshpoints.Add(meshpointsTemp(i))
                newcount(meshpointsTemp(i).id) = point
                point = point + 1
            End If
        Next
        For i = 0 To meshTrianglesTemp.Count() - 1
            ' An element is kept when its centre is inside the perimeter, and its node ids are
            ' then rewritten through the map; the kept nodes keep their original id field.
            If isinperimeter(meshTrianglesTemp(i).CenterX, meshTrianglesTemp(i).CenterY) Then

                meshtriangles.Add(meshTrianglesTemp(i))
                meshtriangles(meshtriangles.Count - 1).node1 = newcount(meshtriangles(meshtriangles.Count - 1).node1)
                meshtriangles(meshtriangles.Count - 1).node2 = newcount(meshtriangles(meshtriangles.Count - 1).node2)
                meshtriangles(meshtriangles.Count - 1).node3 = newcount(meshtriangles(meshtriangles.Count - 1).node3)
            End If
        Next

        For i = 0 To meshquadsTemp.Count() - 1
            If isinperimeter(meshquadsTemp(i).CenterX, meshquadsTemp(i).CenterY) Then

                meshQuads.Add(meshquadsTemp(i))

                meshQuads(meshQuads.Count - 1).node1 = newcount(meshQuads(meshQuads.Count - 1).node1)
                meshQuads(meshQuads.Count - 1).node2 = newcount(meshQuads(meshQuads.Count - 1).node2)
                meshQuads(meshQuads.Count - 1).node3 = newcount(meshQuads(meshQuads.Count - 1).node3)
                meshQuads(meshQuads.Count - 1).node4 = newcount(meshQuads(meshQuads.Count - 1).node4)

            End If
        Next


    End Sub
    ''' <summary>
    ''' Stores the read nodes and a copy of every quad as the soil mesh; triangles are not kept.
    ''' </summary>
    Sub AdjustMeshSingle(ByRef meshpointsTemp As List(Of MeshNode), ByRef meshTrianglesTemp As List(Of meshTriangle), ByRef meshquadsTemp As List(Of MeshQuad))
        'adjustmesh
        meshpointsSoil = meshpointsTemp
        meshQuadsSoil.Clear()
        For i = 0 To meshquadsTemp.Count() - 1
            meshQuadsSoil.Add(New MeshQuad(meshquadsTemp(i).node1, meshquadsTemp(i).node2, meshquadsTemp(i).node3, meshquadsTemp(i).node4, meshquadsTemp(i).CenterX, meshquadsTemp(i).CenterY))
        Next
    End Sub

    ' The segment test of the perimeter's ray cast: SegmentsIntersecting's codes, with {0} where
    ' the two segments do not meet (the test itself returns nothing then).
    Private Function SegmentsIntersectingForPerimeter(ByVal seg1 As MeshSegment, ByVal seg2 As MeshSegment) As Object
        Dim r As Object = MeshSegmentGeometry.SegmentsIntersecting(seg1, seg2)
        If r Is Nothing Then Return New Integer() {0}
        Return r
    End Function

    ''' <summary>
    ''' Ray-casting containment test: counts crossings between the perimeter edges and the segment
    ''' from a reference point, built from left and top, to (x, y). An odd count means inside. Any
    ''' collinear or endpoint contact returns True at once, so points on the boundary count as
    ''' inside. For a square perimeter and a point within it, the ray crosses one edge, giving 1,
    ''' which is odd.
    ''' </summary>
    Function isinperimeter(ByVal x, ByVal y)
        Dim nsegx(perimeter.Count()), nsegy(perimeter.Count()) As Double

        Dim interval As Integer
        Dim xtopRight, ytopright As Double
        For i = 0 To perimeter.Count() - 1
            nsegx(i) = perimeter(i).x
            nsegy(i) = perimeter(i).y
        Next
        ' Repeats the first vertex at the end so the last edge closes the polygon.
        nsegx(perimeter.Count()) = perimeter(0).x
        nsegy(perimeter.Count()) = perimeter(0).y
        interval = 0
        xtopRight = NumericConstants.GetDouble(1641) * left
        ytopright = NumericConstants.GetDouble(671) * top
        For i = 0 To perimeter.Count() - 1
            Dim intersecpolygon
            intersecpolygon = SegmentsIntersectingForPerimeter(New MeshSegment(New MeshNode(0, nsegx(i), nsegy(i), 0), New MeshNode(0, nsegx(i + 1), nsegy(i + 1), 0)), New MeshSegment(New MeshNode(0, xtopRight, ytopright, 0), New MeshNode(0, x, y, 0)))
            If ((intersecpolygon(0) = 1) Or intersecpolygon(0) = 2) Then
                Return True
            ElseIf intersecpolygon(0) = 3 Then
                interval = interval + 1
            End If
        Next
        If interval Mod 2 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes three space-separated text files next to dir: kept nodes to _vp.txt, triangles with
    ''' centres to _et.txt, and quads with centres to _eq.txt. It reuses file number 1, which must
    ''' be free.
    ''' </summary>
    Sub WriteMeshTEST(ByVal dir)

        FileOpen(1, dir & "_vp.txt", OpenMode.Output)


        For i = 0 To meshpoints.Count() - 1


            PrintLine(1, meshpoints(i).id & " " & meshpoints(i).x & " " & meshpoints(i).y)


        Next
        FileClose(1)

        FileOpen(1, dir & "_et.txt", OpenMode.Output)
        For i = 0 To meshtriangles.Count() - 1


            PrintLine(1, meshtriangles(i).node1 & " " & meshtriangles(i).node2 & " " & meshtriangles(i).node3 & " " & meshtriangles(i).CenterX & " " & meshtriangles(i).CenterY)
        Next
        FileClose(1)

        FileOpen(1, dir & "_eq.txt", OpenMode.Output)
        For i = 0 To meshQuads.Count() - 1


            PrintLine(1, meshQuads(i).node1 & " " & meshQuads(i).node2 & " " & meshQuads(i).node3 & " " & meshQuads(i).node4 & " " & meshQuads(i).CenterX & " " & meshQuads(i).CenterY)
        Next

        FileClose(1)

    End Sub

End Class
