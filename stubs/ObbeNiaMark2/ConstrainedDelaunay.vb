' Part of the replacement for ObbeNiaMark2, the program family's terrain-model library (not the real
' library). The triangulation engine behind sDtm.Triangulate, sDtm.SplitByPolygon and the section
' triangulator in stubs/dxSectionTriangulator: an incremental Delaunay triangulation (point location
' by walking, Lawson edge flips) with constraint edges recovered by flipping the edges they cross,
' and an optional boundary polygon that drops the triangles outside it.
Namespace Global.ObbeNiaMark2.Dtm

    Public Class sConstrainedDelaunay
        Private ReadOnly xs As New List(Of Double)
        Private ReadOnly ys As New List(Of Double)
        Private ReadOnly tris As New List(Of Integer())
        Private ReadOnly edgeTri As New Dictionary(Of Long, Integer)
        Private ReadOnly fixedEdges As New HashSet(Of Long)
        Private ReadOnly alias_ As Integer()
        Private ReadOnly nUser As Integer
        Private lastTri As Integer

        ''' <summary>Triangulates the points (Delaunay). Coincident points are merged into the first.</summary>
        Public Sub New(x As IList(Of Double), y As IList(Of Double))
            nUser = x.Count
            ReDim alias_(nUser - 1)
            Dim minX As Double = If(nUser > 0, x.Min(), 0), minY As Double = If(nUser > 0, y.Min(), 0)
            Dim size As Double = If(nUser > 0, Math.Max(x.Max() - minX, y.Max() - minY), 1)
            If size <= 0 Then size = 1
            For i As Integer = 0 To nUser - 1
                xs.Add((x(i) - minX) / size)
                ys.Add((y(i) - minY) / size)
                alias_(i) = i
            Next
            xs.Add(-100) : ys.Add(-100)
            xs.Add(200) : ys.Add(-100)
            xs.Add(0.5) : ys.Add(200)
            AddTriangle(nUser, nUser + 1, nUser + 2)
            For i As Integer = 0 To nUser - 1
                InsertPoint(i)
            Next
        End Sub

        ''' <summary>The point that stands for point i (itself unless it coincides with an earlier one).</summary>
        Public Function PointFor(i As Integer) As Integer
            Return alias_(i)
        End Function

        Private Shared Function Key(a As Integer, b As Integer) As Long
            Return (CLng(a) << 32) Or CLng(b)
        End Function
        Private Shared Function UKey(a As Integer, b As Integer) As Long
            Return If(a < b, Key(a, b), Key(b, a))
        End Function

        Private Function Orient(a As Integer, b As Integer, c As Integer) As Double
            Return (xs(b) - xs(a)) * (ys(c) - ys(a)) - (ys(b) - ys(a)) * (xs(c) - xs(a))
        End Function

        ''' <summary>Positive when d lies inside the circle through the counter-clockwise a, b, c.</summary>
        Private Function InCircle(a As Integer, b As Integer, c As Integer, d As Integer) As Double
            Dim adx = xs(a) - xs(d), ady = ys(a) - ys(d)
            Dim bdx = xs(b) - xs(d), bdy = ys(b) - ys(d)
            Dim cdx = xs(c) - xs(d), cdy = ys(c) - ys(d)
            Return (adx * adx + ady * ady) * (bdx * cdy - cdx * bdy) -
                   (bdx * bdx + bdy * bdy) * (adx * cdy - cdx * ady) +
                   (cdx * cdx + cdy * cdy) * (adx * bdy - bdx * ady)
        End Function

        Private Function AddTriangle(a As Integer, b As Integer, c As Integer) As Integer
            If Orient(a, b, c) < 0 Then
                Dim t = b : b = c : c = t
            End If
            Dim idx As Integer = tris.Count
            tris.Add({a, b, c})
            edgeTri(Key(a, b)) = idx
            edgeTri(Key(b, c)) = idx
            edgeTri(Key(c, a)) = idx
            lastTri = idx
            Return idx
        End Function

        Private Sub RemoveTriangle(t As Integer)
            Dim v = tris(t)
            For k As Integer = 0 To 2
                Dim ek = Key(v(k), v((k + 1) Mod 3))
                Dim owner As Integer
                If edgeTri.TryGetValue(ek, owner) AndAlso owner = t Then edgeTri.Remove(ek)
            Next
            tris(t) = Nothing
        End Sub

        ''' <summary>The triangle on the left of the directed edge a-b, or -1.</summary>
        Private Function TriangleLeftOf(a As Integer, b As Integer) As Integer
            Dim t As Integer
            If edgeTri.TryGetValue(Key(a, b), t) Then Return t
            Return -1
        End Function

        Private Function Third(t As Integer, a As Integer, b As Integer) As Integer
            For Each v In tris(t)
                If v <> a AndAlso v <> b Then Return v
            Next
            Return -1
        End Function

        Private Function Locate(p As Integer) As Integer
            Dim t As Integer = lastTri
            If t >= tris.Count OrElse tris(t) Is Nothing Then t = tris.FindLastIndex(Function(x) x IsNot Nothing)
            For steps As Integer = 0 To tris.Count + 10
                Dim v = tris(t)
                Dim moved As Boolean = False
                For k As Integer = 0 To 2
                    Dim a = v(k), b = v((k + 1) Mod 3)
                    If Orient(a, b, p) < 0 Then
                        Dim n = TriangleLeftOf(b, a)
                        If n >= 0 Then
                            t = n
                            moved = True
                            Exit For
                        End If
                    End If
                Next
                If Not moved Then Return t
            Next
            For i As Integer = 0 To tris.Count - 1
                Dim v = tris(i)
                If v IsNot Nothing AndAlso Orient(v(0), v(1), p) >= 0 AndAlso Orient(v(1), v(2), p) >= 0 AndAlso Orient(v(2), v(0), p) >= 0 Then Return i
            Next
            Return t
        End Function

        Private Sub InsertPoint(p As Integer)
            Dim t = Locate(p)
            Dim v = tris(t)
            For Each q In v
                If Math.Abs(xs(q) - xs(p)) < 0.000000001 AndAlso Math.Abs(ys(q) - ys(p)) < 0.000000001 AndAlso q < nUser Then
                    alias_(p) = q
                    Return
                End If
            Next
            Dim stack As New Stack(Of Integer())
            For k As Integer = 0 To 2
                Dim a = v(k), b = v((k + 1) Mod 3), c = v((k + 2) Mod 3)
                Dim len2 = (xs(b) - xs(a)) ^ 2 + (ys(b) - ys(a)) ^ 2
                If Math.Abs(Orient(a, b, p)) <= 0.000000000001 * Math.Sqrt(len2) Then
                    Dim u = TriangleLeftOf(b, a)
                    RemoveTriangle(t)
                    AddTriangle(a, p, c) : AddTriangle(p, b, c)
                    stack.Push({b, c, p}) : stack.Push({c, a, p})
                    If u >= 0 Then
                        Dim d = Third(u, a, b)
                        RemoveTriangle(u)
                        AddTriangle(b, p, d) : AddTriangle(p, a, d)
                        stack.Push({a, d, p}) : stack.Push({d, b, p})
                    End If
                    Legalize(stack)
                    Return
                End If
            Next
            RemoveTriangle(t)
            AddTriangle(v(0), v(1), p) : AddTriangle(v(1), v(2), p) : AddTriangle(v(2), v(0), p)
            stack.Push({v(0), v(1), p}) : stack.Push({v(1), v(2), p}) : stack.Push({v(2), v(0), p})
            Legalize(stack)
        End Sub

        ''' <summary>Flips each edge a-b (seen from the triangle a, b, p) that fails the empty-circle test.</summary>
        Private Sub Legalize(stack As Stack(Of Integer()))
            Dim guard As Integer = 0
            While stack.Count > 0 AndAlso guard < 10000000
                guard += 1
                Dim e = stack.Pop()
                Dim a = e(0), b = e(1), p = e(2)
                If fixedEdges.Contains(UKey(a, b)) Then Continue While
                Dim t = TriangleLeftOf(a, b)
                Dim u = TriangleLeftOf(b, a)
                If t < 0 OrElse u < 0 OrElse Third(t, a, b) <> p Then Continue While
                Dim d = Third(u, a, b)
                If InCircle(a, b, p, d) > 0 Then
                    RemoveTriangle(t) : RemoveTriangle(u)
                    AddTriangle(a, d, p) : AddTriangle(d, b, p)
                    stack.Push({a, d, p}) : stack.Push({d, b, p})
                End If
            End While
        End Sub

        Private Function Crosses(a As Integer, b As Integer, u As Integer, v As Integer) As Boolean
            If a = u OrElse a = v OrElse b = u OrElse b = v Then Return False
            Dim o1 = Orient(a, b, u), o2 = Orient(a, b, v), o3 = Orient(u, v, a), o4 = Orient(u, v, b)
            Return ((o1 > 0 AndAlso o2 < 0) OrElse (o1 < 0 AndAlso o2 > 0)) AndAlso ((o3 > 0 AndAlso o4 < 0) OrElse (o3 < 0 AndAlso o4 > 0))
        End Function

        ''' <summary>Makes the segment between points i and j an edge of the triangulation.</summary>
        Public Sub AddConstraint(i As Integer, j As Integer)
            InsertConstraint(alias_(i), alias_(j), 0)
        End Sub

        Private Sub InsertConstraint(a As Integer, b As Integer, depth As Integer)
            If a = b OrElse depth > 1000 Then Return
            If TriangleLeftOf(a, b) >= 0 OrElse TriangleLeftOf(b, a) >= 0 Then
                fixedEdges.Add(UKey(a, b))
                Return
            End If
            ' a point lying on the segment splits it in two
            Dim len = Math.Sqrt((xs(b) - xs(a)) ^ 2 + (ys(b) - ys(a)) ^ 2)
            Dim bestT As Double = 2, best As Integer = -1
            For v As Integer = 0 To nUser - 1
                If v = a OrElse v = b OrElse alias_(v) <> v Then Continue For
                If Math.Abs(Orient(a, b, v)) <= 0.000000001 * len Then
                    Dim tt = ((xs(v) - xs(a)) * (xs(b) - xs(a)) + (ys(v) - ys(a)) * (ys(b) - ys(a))) / (len * len)
                    If tt > 0.000000001 AndAlso tt < 1 - 0.000000001 AndAlso tt < bestT Then
                        bestT = tt
                        best = v
                    End If
                End If
            Next
            If best >= 0 Then
                InsertConstraint(a, best, depth + 1)
                InsertConstraint(best, b, depth + 1)
                Return
            End If

            Dim queue As New Queue(Of Integer())
            For t As Integer = 0 To tris.Count - 1
                Dim v = tris(t)
                If v Is Nothing Then Continue For
                For k As Integer = 0 To 2
                    Dim u = v(k), w = v((k + 1) Mod 3)
                    If u < w AndAlso Crosses(a, b, u, w) Then queue.Enqueue({u, w})
                Next
            Next
            Dim made As New List(Of Integer())
            Dim guard As Integer = 0
            While queue.Count > 0 AndAlso guard < 100000
                guard += 1
                Dim e = queue.Dequeue()
                Dim u = e(0), v = e(1)
                Dim t1 = TriangleLeftOf(u, v), t2 = TriangleLeftOf(v, u)
                If t1 < 0 OrElse t2 < 0 Then Continue While
                Dim w1 = Third(t1, u, v), w2 = Third(t2, u, v)
                If Not Crosses(u, v, w1, w2) Then
                    queue.Enqueue(e)
                    Continue While
                End If
                RemoveTriangle(t1) : RemoveTriangle(t2)
                AddTriangle(u, w2, w1) : AddTriangle(w2, v, w1)
                If Crosses(a, b, w1, w2) Then queue.Enqueue({w1, w2}) Else made.Add({w1, w2})
            End While
            fixedEdges.Add(UKey(a, b))
            ' restore the empty-circle property around the new edges
            Dim stack As New Stack(Of Integer())
            For Each e In made
                Dim t = TriangleLeftOf(e(0), e(1))
                If t >= 0 Then stack.Push({e(0), e(1), Third(t, e(0), e(1))})
                t = TriangleLeftOf(e(1), e(0))
                If t >= 0 Then stack.Push({e(1), e(0), Third(t, e(0), e(1))})
            Next
            Legalize(stack)
        End Sub

        ''' <summary>
        ''' The triangles (counter-clockwise point indices). With a boundary (point indices of a
        ''' polygon whose sides were added as constraints), only the triangles inside it.
        ''' </summary>
        Public Function Triangles(Optional boundary As IList(Of Integer) = Nothing) As List(Of Integer())
            Dim result As New List(Of Integer())
            For Each v In tris
                If v Is Nothing OrElse v(0) >= nUser OrElse v(1) >= nUser OrElse v(2) >= nUser Then Continue For
                If boundary IsNot Nothing AndAlso boundary.Count >= 3 Then
                    Dim cx = (xs(v(0)) + xs(v(1)) + xs(v(2))) / 3, cy = (ys(v(0)) + ys(v(1)) + ys(v(2))) / 3
                    If Not Inside(boundary, cx, cy) Then Continue For
                End If
                result.Add(CType(v.Clone(), Integer()))
            Next
            Return result
        End Function

        Private Function Inside(poly As IList(Of Integer), px As Double, py As Double) As Boolean
            Dim c As Boolean = False
            Dim j = poly.Count - 1
            For i As Integer = 0 To poly.Count - 1
                Dim xi = xs(alias_(poly(i))), yi = ys(alias_(poly(i))), xj = xs(alias_(poly(j))), yj = ys(alias_(poly(j)))
                If ((yi > py) <> (yj > py)) AndAlso (px < (xj - xi) * (py - yi) / (yj - yi) + xi) Then c = Not c
                j = i
            Next
            Return c
        End Function
    End Class

End Namespace
