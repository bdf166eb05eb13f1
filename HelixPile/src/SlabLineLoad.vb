''' <summary>
''' Запись на сетку линейной равномерно-распределенной силы
''' Только для элементов оболочек
''' </summary>
Public Class SlabLineLoad
    Public q1 As Double
    Public q2 As Double
    Public x1 As Double
    Public y1 As Double
    Public z1 As Double
    Public x2 As Double
    Public y2 As Double
    Public z2 As Double
    Public ForceType As Integer
    Public Const ForceType_FZ As Integer = 0
    Public Const ForceType_FY As Integer = 1
    Public Const ForceType_FX As Integer = 2
    Public Const ForceType_Mxx As Integer = 3
    Public Const ForceType_Myy As Integer = 4
    Public Const ForceType_Mzz As Integer = 5

    'Динамичность нагрузки
    Public isdynamic As Boolean = False
    Public excitationid As Integer = 0
    ''' <summary>
    ''' Parameters are untyped, so values arrive as Object and convert on assignment; z1 and z2 are
    ''' not set here and keep 0, which the load calculations ignore because they use only x and y.
    ''' excitationid is stored only when isdynamic is True and otherwise stays 0.
    ''' </summary>
    Sub New(ByVal forceTypeValue, ByVal q1, ByVal q2, ByVal x1, ByVal y1, ByVal x2, ByVal y2, ByVal isdynamic, ByVal excitationid)
        ForceType = forceTypeValue
        Me.x1 = x1
        Me.x2 = x2
        Me.y1 = y1
        Me.y2 = y2

        Me.q1 = q1
        Me.q2 = q2
        Me.isdynamic = isdynamic
        If isdynamic Then
            Me.excitationid = excitationid
        End If
    End Sub
    ''' <summary>
    ''' Typed variant that also stores the z coordinates of both ends; the dynamic flag and
    ''' excitation id follow the same rule as the untyped constructor.
    ''' </summary>
    Sub New(ByVal forceTypeValue As Integer, ByVal q1 As Double, ByVal q2 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, ByVal isdynamic As Boolean, ByVal excitationid As Integer)
        ForceType = forceTypeValue
        Me.x1 = x1
        Me.x2 = x2
        Me.y1 = y1
        Me.y2 = y2
        Me.z1 = z1
        Me.z2 = z2
        Me.q1 = q1
        Me.q2 = q2
        Me.isdynamic = isdynamic
        If isdynamic Then
            Me.excitationid = excitationid
        End If
    End Sub

    ''' <summary>
    ''' Lumps the trapezoidal line load, whose intensity runs linearly from q1 at (x1,y1) to q2 at
    ''' (x2,y2), into nodal values and writes one "F" record per node to file number 1, which must
    ''' already be open. At least two mesh nodes must lie on the line, or the vertexlist(1) access
    ''' fails. Example with q1=q2=10 from (0,0) to (2,0) and nodes at x=0,1,2: first node
    ''' 1*(10+0)/2=5, middle node 1*(10+10)/2=10, last node 0.5*(10+10)/2=5, totalling q*L=20.
    ''' </summary>
    Public Sub recordLoad(ByVal nodes)
        Dim vertexlist As List(Of meshNodePY) = getNodesIdLine(nodes)
        ' One slot per node found on the line; the bound Count-1-1+1 equals Count-1.
        Dim ForceValues(vertexlist.Count - 1 - 1 + 1) As Double
        Dim forcex As Double
        ' Total length in plan; it is the denominator of every linear interpolation of the
        ' intensity below.
        Dim line_len As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        'Первый элемент на линии
        Dim elem_len As Double = Math.Sqrt((vertexlist(0).x - vertexlist(1).x) ^ 2 + (vertexlist(0).y - vertexlist(1).y) ^ 2)
        'Сила в 1ом узле
        Dim forceoneNode As Double = q1
        ' First node takes the first whole segment as its tributary length, with the intensity
        ' change over that segment.
        Dim forceTwoNode As Double = (q2 - q1) * (elem_len) / line_len
        ForceValues(0) = elem_len * (forceoneNode + forceTwoNode) / 2
        ' Interior nodes: the tributary runs from the midpoint with the previous node to the
        ' midpoint with the next, both measured as distances from (x1,y1). The intensity is
        ' interpolated at each distance, and the trapezoid area is the nodal value.
        For i = 1 To vertexlist.Count - 1 - 1
            elem_len = Math.Sqrt(((vertexlist(i).x + vertexlist(i - 1).x) / 2 - x1) ^ 2 +
                                 ((vertexlist(i).y + vertexlist(i - 1).y) / 2 - y1) ^ 2)
            Dim elem_len2 As Double =
                Math.Sqrt(((vertexlist(i + 1).x + vertexlist(i).x) / 2 - x1) ^ 2 +
                          ((vertexlist(i + 1).y + vertexlist(i).y) / 2 - y1) ^ 2)
            forceoneNode = q1 + (q2 - q1) *
                (elem_len) / line_len
            forceTwoNode = q1 + (q2 - q1) *
                (elem_len2) / line_len
            ForceValues(i) = (elem_len2 - elem_len) * (forceoneNode + forceTwoNode) / 2

        Next
        ' The last node is treated as the line end: its tributary runs from the midpoint of
        ' (x2,y2) and the previous node to the full line length forcex, ending at intensity q2.
        Dim index As Integer = vertexlist.Count - 1
        elem_len = Math.Sqrt(((x2 + vertexlist(index - 1).x) / 2 - x1) ^ 2 +
                             ((y2 + vertexlist(index - 1).y) / 2 - y1) ^ 2)
        forcex = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)

        forceoneNode = q1 + (q2 - q1) * (elem_len) / line_len
        ForceValues(index) = (forcex - elem_len) * (forceoneNode + q2) / 2
        ' Each record carries the node id and six components with only the slot chosen by
        ' ForceType nonzero; FZ is written with its sign flipped. A ForceType outside the six
        ' constants writes nothing.
        For i = 0 To vertexlist.Count - 1
            If ForceType = ForceType_FZ Then
                PrintLine(1, "F" & vertexlist(i).id & "," & 0 & "," & 0 & "," & -ForceValues(i) & "," &
                          0 & "," & 0 & "," & 0)
            ElseIf ForceType = ForceType_FY Then
                PrintLine(1, "F" & vertexlist(i).id & "," & ForceValues(i) & "," & 0 & "," & 0 & "," &
                          0 & "," & 0 & "," & 0)
            ElseIf ForceType = ForceType_Mxx Then
                PrintLine(1, "F" & vertexlist(i).id & "," & 0 & "," & 0 & "," & 0 & "," &
                          ForceValues(i) & "," & 0 & "," & 0)
            ElseIf ForceType = ForceType_Myy Then
                PrintLine(1, "F" & vertexlist(i).id & "," & 0 & "," & 0 & "," & 0 & "," &
                          0 & "," & ForceValues(i) & "," & 0)
            ElseIf ForceType = ForceType_Mzz Then
                PrintLine(1, "F" & vertexlist(i).id & "," & 0 & "," & 0 & "," & 0 & "," &
                          0 & "," & 0 & "," & ForceValues(i))
            ElseIf ForceType = ForceType_FX Then
                PrintLine(1, "F" & vertexlist(i).id & "," & 0 & "," & ForceValues(i) & "," & 0 & "," &
                          0 & "," & 0 & "," & 0)
            End If
        Next
    End Sub

    'Записывает нагрузки на отдельносьтоящую балку
    'для OpeneesEditora
    Public Sub recordLoadOpensees(ByRef nodes As List(Of FEnode3D))
        ' Same nodal lumping as recordLoad; only the output line format differs.
        Dim vertexlist As List(Of meshNodePY) = getNodesIdLine(nodes)
        Dim ForceValues(vertexlist.Count - 1 - 1 + 1) As Double
        Dim forcex As Double
        Dim line_len As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        'Первый элемент на линии
        Dim elem_len As Double = Math.Sqrt((vertexlist(0).x - vertexlist(1).x) ^ 2 + (vertexlist(0).y - vertexlist(1).y) ^ 2)
        'Сила в 1ом узле
        Dim forceoneNode As Double = q1
        Dim forceTwoNode As Double = (q2 - q1) * (elem_len) / line_len
        ForceValues(0) = elem_len * (forceoneNode + forceTwoNode) / 2
        For i = 1 To vertexlist.Count - 1 - 1
            elem_len = Math.Sqrt(((vertexlist(i).x + vertexlist(i - 1).x) / 2 - x1) ^ 2 +
                                 ((vertexlist(i).y + vertexlist(i - 1).y) / 2 - y1) ^ 2)
            Dim elem_len2 As Double =
                Math.Sqrt(((vertexlist(i + 1).x + vertexlist(i).x) / 2 - x1) ^ 2 +
                          ((vertexlist(i + 1).y + vertexlist(i).y) / 2 - y1) ^ 2)
            forceoneNode = q1 + (q2 - q1) *
                (elem_len) / line_len
            forceTwoNode = q1 + (q2 - q1) *
                (elem_len2) / line_len
            ForceValues(i) = (elem_len2 - elem_len) * (forceoneNode + forceTwoNode) / 2

        Next
        Dim index As Integer = vertexlist.Count - 1
        elem_len = Math.Sqrt(((x2 + vertexlist(index - 1).x) / 2 - x1) ^ 2 +
                             ((y2 + vertexlist(index - 1).y) / 2 - y1) ^ 2)
        forcex = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)

        forceoneNode = q1 + (q2 - q1) * (elem_len) / line_len
        ForceValues(index) = (forcex - elem_len) * (forceoneNode + q2) / 2
        ' Each line starts with the "pattern PlainSP 1" prefix and "load" plus the node id,
        ' followed by the same six comma-separated components; FZ is again negated.
        For i = 0 To vertexlist.Count - 1
            If ForceType = ForceType_FZ Then
                PrintLine(1, "pattern PlainSP 1" & "{" & "load" & vertexlist(i).id & "," & 0 & "," & 0 & "," & -ForceValues(i) & "," &
                          0 & "," & 0 & "," & 0)
            ElseIf ForceType = ForceType_Mxx Then
                PrintLine(1, "pattern PlainSP 1" & "{" & "load" & vertexlist(i).id & "," & 0 & "," & 0 & "," & 0 & "," &
                          ForceValues(i) & "," & 0 & "," & 0)
            ElseIf ForceType = ForceType_FX Then
                PrintLine(1, "pattern PlainSP 1" & "{" & "load" & vertexlist(i).id & "," & ForceValues(i) & "," & 0 & "," & 0 & "," &
                          0 & "," & 0 & "," & 0)
            ElseIf ForceType = ForceType_FY Then
                PrintLine(1, "pattern PlainSP 1" & "{" & "load" & vertexlist(i).id & "," & 0 & "," & ForceValues(i) & "," & 0 & "," &
                          0 & "," & 0 & "," & 0)
            ElseIf ForceType = ForceType_Myy Then
                PrintLine(1, "pattern PlainSP 1" & "{" & "load" & vertexlist(i).id & "," & 0 & "," & 0 & "," & 0 & "," &
                          0 & "," & ForceValues(i) & "," & 0)
            ElseIf ForceType = ForceType_Mzz Then
                PrintLine(1, "pattern PlainSP 1" & "{" & "load" & vertexlist(i).id & "," & 0 & "," & 0 & "," & 0 & "," &
                          0 & "," & 0 & "," & ForceValues(i))
            End If
        Next
    End Sub

    'Вычисление поверхностных сил при записи в оболочечные элементы
    Public Sub recordLoadMeshless(ByVal slabnodes As List(Of meshNodePY), ByVal slabElements As List(Of ShellMit))
        ' Maps element node numbers to positions in slabnodes, which assumes the list is ordered
        ' by consecutive ids. For example, if the first node id is 110, shift is 8 and element
        ' node number 9 maps to index 0.
        Dim shift As Integer = slabnodes(0).id - 102
        ' Five-point buffers hold the quadrilateral with its first vertex repeated at the end, so
        ' the edge loops in RayCasting and RayCastingLine close the polygon.
        Dim recElemx As New List(Of Double)(New Double(4) {})
        Dim recElemy As New List(Of Double)(New Double(4) {})

        ' Each shell element receives the part of the load line inside it. The intensity at a clip
        ' point is q1 plus its distance from (x1,y1) times (q2-q1)/L; with q1=0, q2=10, L=4 and a
        ' crossing 1 from the start, it gets 2.5.
        For i = 0 To slabElements.Count - 1
            ' Any exception for one element, such as an index out of range from the node mapping,
            ' is swallowed, and that element simply gets no load.
            Try
                recElemx(0) = slabnodes(slabElements(i).Node1 - 1 - shift).x
                recElemx(1) = slabnodes(slabElements(i).node2 - 1 - shift).x
                recElemx(2) = slabnodes(slabElements(i).node3 - 1 - shift).x
                recElemx(3) = slabnodes(slabElements(i).node4 - 1 - shift).x
                recElemx(4) = recElemx(0)
                recElemy(0) = slabnodes(slabElements(i).Node1 - 1 - shift).y
                recElemy(1) = slabnodes(slabElements(i).node2 - 1 - shift).y
                recElemy(2) = slabnodes(slabElements(i).node3 - 1 - shift).y
                recElemy(3) = slabnodes(slabElements(i).node4 - 1 - shift).y
                recElemy(4) = recElemy(0)

                Dim ins1 As Boolean = RayCasting(x1, y1, recElemx, recElemy) 'True if the first point is inside
                Dim ins2 As Boolean = RayCasting(x2, y2, recElemx, recElemy) 'True if the second point is inside
                Dim ret As Object = RayCastingLine(x1, y1, x2, y2, recElemx, recElemy)
                ' Both ends inside: the whole line goes to this element with the original
                ' intensities.
                If ins1 And ins2 Then
                    slabElements(i).RecordLineLoad(x1, y1, x2, y2, q1, q2, ForceType)
                ElseIf ret(0).Count = 2 Then
                    Dim x3 As Double = ret(0)(0)
                    Dim y3 As Double = ret(1)(0)
                    Dim x4 As Double = ret(0)(1)
                    Dim y4 As Double = ret(1)(1)
                    Dim q21 As Double = q1 + Math.Sqrt(
                                                       (x3 - x1) ^ 2 + (y3 - y1) ^ 2) *
                                                   (q2 - q1) / Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
                    Dim q22 As Double = q1 + Math.Sqrt(
                                                       (x4 - x1) ^ 2 + (y4 - y1) ^ 2) *
                                                   (q2 - q1) / Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
                    slabElements(i).RecordLineLoad(x3, y3, x4, y4, q21, q22, ForceType)
                ElseIf ret(0).Count = 1 Then
                    If ins1 Then
                        Dim x3 As Double = ret(0)(0)
                        Dim y3 As Double = ret(1)(0)
                        Dim q22 As Double = q1 + Math.Sqrt(
                                                           (x3 - x1) ^ 2 + (y3 - y1) ^ 2) *
                                                       (q2 - q1) / Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
                        slabElements(i).RecordLineLoad(x1, y1, x3, y3, q1, q22, ForceType)
                    ElseIf ins2 Then
                        Dim x3 As Double = ret(0)(0)
                        Dim y3 As Double = ret(1)(0)
                        Dim q21 As Double = q1 + Math.Sqrt(
                                                           (x3 - x1) ^ 2 + (y3 - y1) ^ 2) *
                                                       (q2 - q1) / Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
                        slabElements(i).RecordLineLoad(x3, y3, x2, y2, q21, q2, ForceType)
                    End If
                ElseIf ret(0).Count > 2 Then
                    MsgBox("lostload")
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Collects the points where the segment (xp,yp)-(xf,yf) meets the polygon edges and returns a
    ''' two-element array: x coordinates in index 0 and y coordinates in index 1, in matching order.
    ''' Going by the handling below, SegmentsIntersecting's code 3 is a proper crossing carrying its
    ''' point in items 1 and 2. Code 2 is a touching case whose flags pick which endpoint to record,
    ''' and code 1 adds nothing.
    ''' </summary>
    Function RayCastingLine(ByVal xp As Double, ByVal yp As Double, ByVal xf As Double, ByVal yf As Double, ByVal xpol As List(Of Double), ByVal ypol As List(Of Double))
        Dim xinter As New List(Of Double)
        Dim yinter As New List(Of Double)
        Dim xmin As Double = Double.MaxValue
        Dim ymax As Double = Double.MaxValue
        For i As Integer = 0 To xpol.Count - 1
            xmin = Math.Max(xmin, xpol(i))
            ymax = Math.Max(ymax, ypol(i))
        Next
        Dim countIntersect As Integer = 0
        Dim xnew As Double = xf
        Dim ynew As Double = yf
        For i = 0 To xpol.Count - 2
            Dim intersection As Object = SegmentsIntersecting(
                      New MeshSegment(New MeshNode(0, xpol(i), ypol(i), 0), New MeshNode(0, xpol(i + 1), ypol(i + 1), 0)),
                      New MeshSegment(New MeshNode(0, xnew, ynew, 0), New MeshNode(0, xp, yp, 0)))
            If intersection(0) = 1 Then
            ElseIf intersection(0) = 2 Then
                If intersection(1) = 1 And intersection(2) = 2 Then
                    ' Endpoint contacts go through addNewInterface, so a vertex shared by two
                    ' adjacent edges is counted once. Proper crossings at code 3 are added without
                    ' that check.
                    addNewInterface(xp, yp, xinter, yinter)
                ElseIf intersection(1) = 1 And intersection(2) = 1 Then
                    addNewInterface(xnew, ynew, xinter, yinter)
                ElseIf intersection(1) = 2 And intersection(2) = 1 Then
                    addNewInterface(xpol(i), ypol(i), xinter, yinter)
                ElseIf intersection(1) = 2 And intersection(2) = 2 Then
                    addNewInterface(xpol(i + 1), ypol(i + 1), xinter, yinter)
                End If
            ElseIf intersection(0) = 3 Then
                countIntersect += 1
                xinter.Add(intersection(1))
                yinter.Add(intersection(2))
            End If
        Next
        Dim list(2 - 1) As List(Of Double)
        list(0) = xinter
        list(1) = yinter
        Return list
    End Function
    ''' <summary>
    ''' Appends the point only if no stored point has exactly equal x and y; the comparison has no
    ''' tolerance.
    ''' </summary>
    Sub addNewInterface(ByVal xp As Double, ByVal yp As Double, ByRef xlist As List(Of Double), ByRef ylist As List(Of Double))
        For i = 0 To xlist.Count - 1
            If xp = xlist(i) And yp = ylist(i) Then Exit Sub
        Next
        xlist.Add(xp)
        ylist.Add(yp)
    End Sub

    ''' <summary>
    ''' Point-in-polygon test by crossing parity: it counts proper crossings of the segment from
    ''' (xnew,ynew) to the point and treats an odd count as inside. Any touching result (code 1 or
    ''' 2) returns True immediately, so points on an edge count as inside.
    ''' </summary>
    Function RayCasting(ByVal xp As Double, ByVal yp As Double, ByVal xpol As List(Of Double), ByVal ypol As List(Of Double))
        Dim xmax As Double = Double.MaxValue
        Dim ymax As Double = Double.MaxValue
        For i As Integer = 0 To xpol.Count - 1
            xmax = Math.Max(xmax, xpol(i))
            ymax = Math.Max(ymax, ypol(i))
        Next
        Dim countIntersect As Integer = 0
        Dim xnew As Double = xmax + Math.Abs(10 ^ (-8.0) * xmax)
        ' A zero result would put the ray's end at the origin, so it is nudged to 1e-8.
        If xnew = 0 Then
            xnew = 10 ^ (-8.0)
        End If
        Dim ynew As Double = ymax + Math.Abs(10 ^ (-8.0) * ymax)
        If ynew = 0 Then
            ynew = 10 ^ (-8.0)
        End If
        For i As Integer = 0 To xpol.Count - 2
            Dim intersection As Object = SegmentsIntersecting(
                      New MeshSegment(New MeshNode(0, xpol(i), ypol(i), 0), New MeshNode(0, xpol(i + 1), ypol(i + 1), 0)),
                      New MeshSegment(New MeshNode(0, xnew, ynew, 0), New MeshNode(0, xp, yp, 0)))
            If intersection(0) = 1 Or intersection(0) = 2 Then
                Return True
            End If
            If intersection(0) = 3 Then
                countIntersect += 1
            End If
        Next
        If countIntersect Mod 2 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns u.X*v.Y - u.Y*v.X, the z component of the cross product of two plane vectors; the
    ''' arguments are late-bound, so any objects with X and Y members work.
    ''' </summary>
    Function cross2D(ByVal u, ByVal v)
        Return u.X * v.Y - u.Y * v.X
    End Function

    ''' <summary>
    ''' Selects the nodes lying on the load segment, comparing coordinates rounded to 4 decimals as
    ''' the tolerance. It returns new meshNodePY copies with z=0, so the caller's nodes are not
    ''' changed by the later sort. It returns them ordered from (x1,y1) toward (x2,y2).
    ''' </summary>
    Function getNodesIdLine(ByVal nodes)
        Dim list As New List(Of meshNodePY)
        ' A vertical line has no finite slope, so nodes are matched on x alone and bounded by the
        ' y range.
        If x2 - x1 = 0 Then
            Dim ymax As Double = Math.Max(y1, y2)
            Dim ymin As Double = Math.Min(y1, y2)
            For i = 0 To nodes.count - 1
                If Math.Round(nodes(i).x, 4) = Math.Round(x1, 4) Then
                    If Math.Round(nodes(i).y, 4) <= Math.Round(ymax, 4) _
                            And Math.Round(nodes(i).y, 4) >= Math.Round(ymin, 4) Then

                        list.Add(New meshNodePY(nodes(i).id, nodes(i).x, nodes(i).y, 0))

                    End If
                End If
            Next
        Else
            ' For any other line, a node must satisfy y = a*(x-x1)+y1 and fall inside the
            ' segment's bounding box in both x and y.
            Dim a As Double = (y2 - y1) / (x2 - x1)

            Dim xmax As Double = Math.Max(x1, x2)
            Dim ymax As Double = Math.Max(y1, y2)
            Dim xmin As Double = Math.Min(x1, x2)
            Dim ymin As Double = Math.Min(y1, y2)
            For i = 0 To nodes.count - 1
                If Math.Round(nodes(i).y, 4) = Math.Round(a * (nodes(i).x - x1) + y1, 4) Then
                    If Math.Round(nodes(i).y, 4) <= Math.Round(ymax, 4) _
                        And Math.Round(nodes(i).y, 4) >= Math.Round(ymin, 4) Then
                        If Math.Round(nodes(i).x, 4) <= Math.Round(xmax, 4) And
                           Math.Round(nodes(i).x, 4) >= Math.Round(xmin, 4) _
                           Then
                            list.Add(New meshNodePY(nodes(i).id, nodes(i).x, nodes(i).y, 0))

                        End If
                    End If
                End If
            Next
        End If
        ' Sorting by distance from the far end, largest first, puts the node nearest (x1,y1) at
        ' index 0, which the lumping in recordLoad relies on.
        SortBydistanceWithId(x2, y2, list)
        Return list
    End Function
    ''' <summary>
    ''' Insertion sort in descending distance from (xo,yo). It moves the id, x and y fields between
    ''' list entries instead of swapping objects, so each entry's fields are rewritten in place.
    ''' Equal distances keep their input order.
    ''' </summary>
    Sub SortBydistanceWithId(ByRef xo As Double, ByRef yo As Double, ByRef vertexlist As List(Of meshNodePY))
        Dim j As Integer
        Dim i As Integer
        Dim distance As Double
        Dim distance_i As Double
        For j = 1 To vertexlist.Count - 1
            distance = Math.Sqrt((vertexlist(j).y - yo) ^ 2 + (vertexlist(j).x - xo) ^ 2)
            Dim id_j As Integer = vertexlist(j).id
            Dim x_j As Double = vertexlist(j).x
            Dim y_j As Double = vertexlist(j).y
            For i = j - 1 To 0 Step -1

                distance_i = Math.Sqrt((vertexlist(i).y - yo) ^ 2 + (vertexlist(i).x - xo) ^ 2)
                ' Stops shifting once the earlier entry is at least as far away; the negated
                ' comparison is the same as distance_i >= distance.
                If -distance_i <= -distance Then
                    Exit For
                End If
                vertexlist(i + 1).y = vertexlist(i).y
                vertexlist(i + 1).id = vertexlist(i).id
                vertexlist(i + 1).x = vertexlist(i).x
            Next
            ' If the inner loop ran to the end without exiting, VB leaves i at -1, so the saved
            ' node lands at index 0.
            vertexlist(i + 1).y = y_j
            vertexlist(i + 1).x = x_j
            vertexlist(i + 1).id = id_j
        Next

    End Sub
End Class
