''' <summary>
''' Applies a uniform area pressure qz to triangular slab elements by writing nodal "load" lines to
''' file number 1. With applyOnWholeArea False, only elements whose centroid lies inside a closed
''' polygon get load. The point-taking constructor fills x and y with the polygon's vertices,
''' repeats the first vertex to close it, and tracks xmax and ymax. withinperimeter then casts a
''' segment from the query point to a point beyond xmax and ymax and counts edge crossings using
''' SegmentsIntersecting.
''' </summary>
Class SlabAreaLoad
    Public qz As Double
    Public applyOnWholeArea As Boolean = True
    Public PT() As GraphDrawing2.DataPoint
    Function isInArea(ByVal x As Double, ByVal y As Double)
        Return withinperimeter(x, y)
    End Function

    ''' <summary>
    ''' Leaves x and y empty, so withinperimeter finds no crossings and returns False for every
    ''' point.
    ''' </summary>
    Sub New(ByVal qz, ByVal applyonwholearea)
        Me.qz = qz
        Me.applyOnWholeArea = applyonwholearea
    End Sub

    Sub New(ByVal qz As Double, ByVal applyonwholearea As Boolean, ByRef pts() As GraphDrawing2.DataPoint)
        PT = pts
        Me.qz = qz
        Me.applyOnWholeArea = applyonwholearea
        Dim i As Integer
        ' pts must hold at least one point, since PT(0) is read after the loop.
        For i = 0 To PT.GetUpperBound(0)
            xmax = Math.Max(xmax, PT(i).X)
            ymax = Math.Max(ymax, PT(i).Y)
            x.Add(PT(i).X)
            y.Add(PT(i).Y)
        Next
        ' Repeating the first vertex adds the closing edge, which withinperimeter's loop up to
        ' Count - 2 needs.
        x.Add(PT(0).X)
        y.Add(PT(0).Y)
    End Sub

    ''' <summary>
    ''' Starting very low lets the first vertex set the maximum; these run before the constructor
    ''' body.
    ''' </summary>
    Public xmax As Double = -1000000
    Public ymax As Double = -1000000


    Public x As New List(Of Double)
    Public y As New List(Of Double)
    Function withinperimeter(ByVal xo As Double, ByVal yo As Double) As Boolean
        Dim xx As Double
        Dim yy As Double

        Dim count As Integer = 0
        ' Far end of the ray, past the largest coordinates, e.g. xmax 10, ymax 4 gives (11.7,
        ' 4.252); a zero result becomes 1.
        xx = xmax + Math.Abs(0.17 * xmax)
        If xx = 0 Then xx = 1
        yy = ymax + Math.Abs(0.063 * ymax)
        If yy = 0 Then yy = 1
        Dim int
        For i = 0 To x.Count - 2
            int = SegmentsIntersecting(New dpSegment(New dpNode(0, x(i), y(i), 0), New dpNode(0, x(i + 1), y(i + 1), 0)), New dpSegment(New dpNode(0, xx, yy, 0), New dpNode(0, xo, yo, 0)))

            If int(0) = 1 Then
                ' The ray runs along this edge's line; only a point lying on the edge touches it.
                If xo >= Math.Min(x(i), x(i + 1)) And xo <= Math.Max(x(i), x(i + 1)) And yo >= Math.Min(y(i), y(i + 1)) And yo <= Math.Max(y(i), y(i + 1)) Then Return True
            ElseIf int(0) = 2 And (int.Length = 1 OrElse int(1) = 1) Then
                ' A second entry of 1 means an edge touches an end of the ray, such as the query
                ' point lying on an edge, and counts as inside.
                Return True
            ElseIf int(0) = 2 Then
                ' The ray passes through a vertex: count the edge only if its other end lies left of the ray.
                Dim k As Integer
                ' Third entry 2 means the ray passed through vertex i+1, so the edge's other end
                ' is vertex i.
                If int(2) = 2 Then k = i Else k = i + 1
                ' Counting by side makes a pass through a vertex shared by two edges count once,
                ' and a graze count zero or twice.
                If (xo - xx) * (y(k) - yy) - (yo - yy) * (x(k) - xx) > 0 Then count += 1
            End If
            If int(0) = 3 Then count += 1
        Next
        ' An even number of crossings places the point outside.
        If count Mod 2 = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' File 1 must be open for output. Each triangle's area times qz is split equally over its
    ''' three nodes as negative z force, e.g. area 0.6, qz 10 gives -2 per node; shared nodes get
    ''' one line per element.
    ''' </summary>
    Sub recordOpensees(ByRef slabelements As List(Of FElinearTriangle3D))
        For i = 0 To slabelements.Count - 1
            If applyOnWholeArea Then
                Dim EQR As Double = slabelements(i).area / 3
                PrintLine(1, "load " & slabelements(i).Node1.id & " 0 0 " & -EQR * qz & " 0 0 0")
                PrintLine(1, "load " & slabelements(i).Node2.id & " 0 0 " & -EQR * qz & " 0 0 0")
                PrintLine(1, "load " & slabelements(i).Node3.id & " 0 0 " & -EQR * qz & " 0 0 0")
            Else
                ' Only the centroid is tested, so a partly covered element gets all of its load or
                ' none.
                If isInArea(slabelements(i).CentroidX, slabelements(i).CentroidY) Then
                    Dim EQR As Double = slabelements(i).area / 3
                    PrintLine(1, "load " & slabelements(i).Node1.id & " 0 0 " & -EQR * qz & " 0 0 0")
                    PrintLine(1, "load " & slabelements(i).Node2.id & " 0 0 " & -EQR * qz & " 0 0 0")
                    PrintLine(1, "load " & slabelements(i).Node3.id & " 0 0 " & -EQR * qz & " 0 0 0")
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns {0} for no hit, identical or parallel segments; {1} for collinear; {2,...} for
    ''' endpoint contact; {3, x, y} for a crossing. ss runs along seg1, tt along seg2.
    ''' </summary>
    Shared Function SegmentsIntersecting(ByVal seg1 As dpSegment, ByVal seg2 As dpSegment)
        Dim SMALL_NUM = 0.0000001
        'tolerance
        Dim p0 = seg1.StartNode
        Dim p1 = seg1.EndNode
        Dim p2 = seg2.StartNode
        Dim p3 = seg2.EndNode
        Dim u = New dpNode(0, p1.x - p0.x, p1.y - p0.y, 0)
        Dim v = New dpNode(0, p3.x - p2.x, p3.y - p2.y, 0)
        Dim w = New dpNode(0, p2.x - p0.x, p2.y - p0.y, 0)

        Dim D As Double = cross2D(u, v)
        Dim Di As Double = cross2D(w, u)
        Dim Ds As Double = cross2D(w, v)

        If p0.x = p3.x And p0.y = p3.y And p1.x = p2.x And p1.y = p2.y Then
            Return {0}
        End If
        If p0.x = p2.x And p0.y = p2.y And p1.x = p3.x And p1.y = p3.y Then
            Return {0}
        End If

        ' are the lines parallel?
        If Math.Abs(D) <= SMALL_NUM And Math.Abs(Di) <= SMALL_NUM Then
            ' are the lines collinear?
            Return {1}
        ElseIf Math.Abs(D) <= SMALL_NUM And Not Di = 0 Then
            Return {0}
        End If

        ' Rounding to 8 places lets parameters that are nearly 0 or 1 match exactly.
        Dim ss = Math.Round(Ds / D, 8)
        Dim tt = Math.Round(Di / D, 8)
        If (ss = 1 Or ss = 0) And (tt = 1 Or tt = 0) Then
            Return {2}
        ElseIf ss = 1 And (tt > 0 And tt < 1) Then
            Return {2, 2, 2}
            'vertex touching
        ElseIf ss = 0 And (tt > 0 And tt < 1) Then
            Return {2, 2, 1}
            'vertex touching
        ElseIf tt = 1 And (ss > 0 And ss < 1) Then
            Return {2, 1, 2}
            'vertex touching
        ElseIf tt = 0 And (ss > 0 And ss < 1) Then
            Return {2, 1, 1}
            'vertex touching
        ElseIf Not D = 0 And (ss >= 0 And ss <= 1) And (tt >= 0 And tt <= 1) Then
            'there is intersection
            Return {3, Math.Round(p0.x + ss * u.x, 8), Math.Round(p0.y + ss * u.y, 8)}
        End If

        Return {0}
    End Function
    Function dotProduct(ByVal u, ByVal v)
        Return u.x * v.x + u.y * v.y
    End Function
    ''' <summary>
    ''' Z component of the planar cross product; zero when u and v are parallel.
    ''' </summary>
    Shared Function cross2D(ByVal u, ByVal v)
        Return u.x * v.y - u.y * v.x
    End Function
    Function distance(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Return Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
    End Function
End Class
