' Cuts a region, given as an outer boundary plus optional islands, with a family of parallel lines
' and rebuilds the pieces between neighbouring lines as separate polygons, then draws them with
' GDI+. slicePolygon copies every contour's nodes into one index-linked node list, adds a node
' where a slicing line crosses an edge, pairs the crossings along each line and splices them into
' the rings. populateSlicedPolygonArray then walks that list, hopping across paired crossings, and
' collects closed pieces into SlicedContours. Contours, SlicedContours and the node lists keep a
' placeholder at index 0 and real data from index 1. reslice must run again after the contours
' change, because drawing and getSlicedPolygon read SlicedContours as it was last built.
Imports System.Drawing.Drawing2D
Public Class classPolygonSliceBase
    ''' <summary>
    ''' Index 0 is an empty placeholder Polygon, index 1 the outer boundary, and later entries the
    ''' islands.
    ''' </summary>
    Friend Contours As List(Of Polygon) 'συλλογή που περιέχει το εξωτερικό polygon και 0 ή περισσότερες νησίδες
    ''' <summary>
    ''' Stays an empty list until the first reslice; after one, index 0 is a placeholder and the
    ''' pieces start at index 1.
    ''' </summary>
    Friend SlicedContours As List(Of Polygon)
    ''' <summary>
    ''' Positions 1..h hold copies of the contour nodes and later positions hold crossing nodes;
    ''' PrevIndex, NextIndex and Group are all indices into this same list. It is Nothing when fewer
    ''' than two contours exist.
    ''' </summary>
    Friend SliceNodes As List(Of sNodeCl) 'διπλά συνδεδεμένη λίστα με ενδεχόμενες νησίδες και boundaries
    ''' <summary>
    ''' Used as a slope, not an angle: tomh builds lines y = SliceAngle * x + c, so the default of
    ''' 17 means a rise of 17 per unit of x.
    ''' </summary>
    Friend SliceAngle As Double               'κλίση των ευθειών που κόβουν το πολύγωνο
    ''' <summary>
    ''' Perpendicular gap between neighbouring lines; slicePolygon converts it into a step of the
    ''' intercept c.
    ''' </summary>
    Friend SliceSpacing As Double             'απόσταση των παράλληλων γραμμών

    ''' <summary>
    ''' Holds only the placeholder, with no boundary, so slicePolygon returns Nothing until a
    ''' polygon is added.
    ''' </summary>
    Public Sub New()
        'Create collection with outer boundary and islands (optional)
        Contours = New List(Of Polygon)
        SlicedContours = New List(Of Polygon)
        Contours.Clear()
        Contours.Add(New Polygon)
        SliceAngle = 17
        SliceSpacing = 60

    End Sub

    ''' <summary>
    ''' The arrays go to Polygon unchanged, while addIsland and the derived constructor first shift
    ''' their input by one place. OptReSlice is only read.
    ''' </summary>
    Public Sub New(aX() As Double, aY() As Double, in_klish As Double, in_spacing As Double, ByRef OptReSlice As Boolean)
        'Create collection with outer boundary and islands (optional)
        Contours = New List(Of Polygon)
        SlicedContours = New List(Of Polygon)
        Contours.Clear()
        Contours.Add(New Polygon)
        Contours.Add(New Polygon(aX, aY))
        SliceAngle = in_klish
        SliceSpacing = in_spacing
        If OptReSlice = True Then
            reslice(in_klish, in_spacing)
        End If
    End Sub

    ''' <summary>
    ''' slicePolygon must run first, because populateSlicedPolygonArray reads the SliceNodes it
    ''' returns.
    ''' </summary>
    Public Sub reslice()
        SliceNodes = slicePolygon()
        populateSlicedPolygonArray()
    End Sub

    Public Sub reslice(kl As Double, sp As Double)
        SliceAngle = kl
        SliceSpacing = sp
        reslice()
    End Sub

    Public Sub addIsland(aX1() As Double, aY1() As Double, ByRef OptReSlice As Boolean)
        ' Copies the points into arrays one element longer, with element 0 left at 0. For example,
        ' three input points give four-element arrays whose points sit at 1..3.
        Dim i As Integer = aX1.GetUpperBound(0) + 1
        Dim ax1New(i) As Double
        Dim aY1New(i) As Double
        For n = 1 To i
            ax1New(n) = aX1(n - 1)
            aY1New(n) = aY1(n - 1)
        Next
        ' After the parameterless constructor no boundary exists yet, so the first polygon added
        ' here lands at index 1 and is treated as the outer boundary.
        Contours.Add(New Polygon(ax1New, aY1New))
        If OptReSlice = True Then
            reslice(SliceAngle, SliceSpacing)
        End If
    End Sub

    ''' <summary>
    ''' Returns piece a of the last slicing, and falls back to the outer boundary when a is past the
    ''' end. Index 0 yields the empty placeholder.
    ''' </summary>
    Friend Function getSlicedPolygon(a As Int32) As Polygon
        Dim b As Polygon
        If a <= SlicedContours.Count - 1 Then
            b = SlicedContours(a)
        Else
            b = Contours(1)
        End If
        Return b
    End Function

    ''' <summary>
    ''' Appends an island's points to mainPolygon's node list as a separate ring and returns the
    ''' same object it received. Element 0 of the coordinate arrays is skipped. Example: with n0 = 5
    ''' (nodes 1..4) and four-element arrays (n1 = 4), the clone goes to 5, island points to 6..8,
    ''' and the terminal node to 9, with Prev 8 and Next 6.
    ''' </summary>
    Private Function appendPolygon(ByRef mainPolygon As Polygon, cPX() As Double, cPY() As Double) As Polygon
        Dim n0, n1, ip As Integer

        n0 = mainPolygon.Nodes.Count
        n1 = cPX.GetUpperBound(0) + 1

        'Starting Nodes and terminating  Nodes have the same Coordinates
        Dim StartingNode As sNodeCl = mainPolygon.Nodes(1).clone
        ' The clone of node 1 is placed at index n0 and linked between node n0-1, the last node
        ' before this call, and node 1. The main ring therefore passes a duplicate of its first
        ' vertex.
        StartingNode.NextIndex = 1
        StartingNode.PrevIndex = n0 - 1
        mainPolygon.Nodes(1).PrevIndex = n0
        mainPolygon.Nodes.Add(StartingNode)
        'Mid Nodes
        mainPolygon.Nodes(n0 - 1).NextIndex = n0
        For i = 1 To n1 - 1
            ip = n0 + i
            Dim a = New sNodeCl With {.x = cPX(i), .y = cPY(i), .PrevIndex = ip - 1, .NextIndex = ip + 1}
            mainPolygon.Nodes.Add(a)
        Next
        mainPolygon.Nodes(n0 + n1 - 1).NextIndex = n0 + n1
        mainPolygon.Nodes(n0 + 1).PrevIndex = n0 + n1
        'Terminal Node
        Dim b = New sNodeCl With {.x = cPX(1), .y = cPY(1), .PrevIndex = n0 + n1 - 1, .NextIndex = n0 + 1, .IsFixed = True}
        mainPolygon.Nodes.Add(b)
        mainPolygon.reCalc()
        Return mainPolygon
    End Function

    ''' <summary>
    ''' slices a polygon (along spacing direction) </summary>
    ''' <returns>list with nodes holding previous node indexes and next node indexes</returns>
    Private Function slicePolygon() As List(Of sNodeCl)
        Dim ipAr As List(Of sNodeCl) = Nothing
        Dim min As New sNodeCl, max As New sNodeCl
        Dim btm As Double, top As Double
        Dim h As Integer
        Dim n0 As Integer

        ' With only the placeholder, or with nothing, in Contours, no slicing happens and Nothing
        ' is returned.
        If Contours.Count >= 2 Then
            'μέγιστο-ελάχιστο του περιγράμματος
            min = armin(Contours(1).Nodes)
            max = armax(Contours(1).Nodes)
            Dim wm As Double, ip As Integer, ip2 As Integer
            ' Slopes smaller than 1e-4 in size, negative ones included, become +1e-4, which keeps
            ' the a that tomh divides by away from zero.
            If Math.Abs(SliceAngle) > Math.Pow(10, -4) Then wm = SliceAngle Else wm = Math.Pow(10, -4)
            ' btm and top span the intercepts c = y - wm*x over the boundary's bounding box.
            ' Example: x from 0 to 10, y from 0 to 5 and wm = 2 give btm = 0 - 20 = -20 and top =
            ' 5 - 0 = 5.
            If wm > 0 Then
                btm = min.y - wm * max.x
                top = max.y - wm * min.x
            Else
                'special case of wm
                btm = min.y - wm * min.x
                top = max.y - wm * max.x
            End If
            Dim pn As New Pen(Color.Green, 20)
            'ipA contains the original points and all new points created from the slicing lines
            Dim ipA As New List(Of sNodeCl)
            Dim dummy As New sNodeCl
            ' The placeholder makes ipA(i) correspond to cPy.Nodes(i), so the copied NextIndex
            ' values still point at the right entries.
            ipA.Add(dummy)
            Dim a9 As New sNodeCl
            Dim cPy As Polygon = Contours(1).clone
            Dim mainClockwise As Boolean = Contours(1).isClockwise
            Dim arin, arout As Boolean
            For n = 2 To Contours.Count - 1
                arin = Contours(n).isClockwise
                ' True when the island winds the same way as the outer boundary; the flag is
                ' passed to getXarray and getYarray.
                arout = (mainClockwise = arin)
                appendPolygon(cPy, Contours(n).getXarray(arout), Contours(n).getYarray(arout))
            Next

            n0 = 0
            'populates ipA list with all nodes of the merged polygon
            For i = 1 To cPy.Nodes.Count - 1
                n0 = n0 + 1
                ipA.Add(cPy.Nodes(i).clone)
                ipA(n0).IsHidden = True
            Next
            ' h is the last contour node; every index above h is a crossing node.
            h = n0
            ' Lines y = wm*x + c and y = wm*x + c + d lie d*cos(atan(wm)) apart, so d = spacing /
            ' cos(atan(wm)). Example: wm = 1 and spacing 60 give a step of about 84.85.
            Dim kll As Double = SliceSpacing / Math.Cos(Math.Atan(wm))
            ' Each y here is the line's intercept c, not a point's ordinate.
            For y = btm To top Step kll
                ip2 = n0 + 1
                For n = 1 To cPy.Nodes.Count - 1
                    ' Tests the edge from node n to its NextIndex. A kept node records that edge's
                    ' start as PrevIndex and its end as NextIndex, which the splicing below relies
                    ' on.
                    a9 = tomh(wm, y, ipA(n), ipA(ipA(n).NextIndex))
                    If a9.name = "" Then
                        n0 = n0 + 1
                        a9.PrevIndex = n
                        a9.NextIndex = ipA(n).NextIndex
                        ipA.Add(a9.clone)
                    End If
                Next
                'νέα ταξινόμηση
                If (n0 - ip2) Mod 2 = 1 Then
                    sort(ipA, ip2, n0)
                    For i = ip2 To n0 Step 2
                        ipA(i).Group = i + 1
                        ipA(i + 1).Group = i
                    Next
                Else
                    ' An odd count, or no crossings at all (the difference is -1), rewinds the
                    ' counter n0 so this line's pairs are dropped.
                    n0 = ip2 - 1
                End If
            Next
            'κλείσιμο γραμμών
            For n = 1 To h
                Dim seg(n0) As Integer
                Dim c3 As Integer = 0

                ' Gathers the crossings on edge n in the order they were found, which is by
                ' increasing intercept. Along a straight edge that order is monotone, so comparing
                ' only the first two distances to node n fixes the direction.
                For m = h + 1 To n0
                    If ipA(m).PrevIndex = n Then
                        c3 = c3 + 1
                        seg(c3) = m
                    End If
                Next
                If c3 > 1 Then
                    Select Case Distance(ipA(seg(1)), ipA(n))
                        Case < Distance(ipA(seg(2)), ipA(n))
                            ip = 1
                        Case Else
                            ip = -1
                    End Select
                Else
                    ip = 0
                End If
                Select Case ip
                    Case 0
                        ' A single crossing is spliced between n and its old next; its PrevIndex
                        ' is already n.
                        If c3 = 1 Then
                            ipA(seg(1)).NextIndex = ipA(n).NextIndex
                            ipA(ipA(n).NextIndex).PrevIndex = seg(1)
                            ipA(n).NextIndex = seg(1)
                        End If
                    ' The chain runs seg(1) to seg(c3) away from n. seg(1).PrevIndex = n and
                    ' seg(c3).NextIndex = old next were already set when the nodes were created,
                    ' so only inner links and the two ends change.
                    Case 1
                        For i = 1 To c3 - 1
                            ipA(seg(i)).NextIndex = seg(i + 1)
                        Next
                        For i = 2 To c3
                            ipA(seg(i)).PrevIndex = seg(i - 1)
                        Next
                        ipA(ipA(n).NextIndex).PrevIndex = seg(c3)
                        ipA(n).NextIndex = seg(1)
                    ' The nearest crossing is the last in seg, so the chain is linked in reverse,
                    ' from seg(c3) down to seg(1).
                    Case -1
                        For i = 2 To c3
                            ipA(seg(i)).NextIndex = seg(i - 1)
                        Next
                        For i = 1 To c3 - 1
                            ipA(seg(i)).PrevIndex = seg(i + 1)
                        Next
                        ipA(ipA(n).NextIndex).PrevIndex = seg(1)
                        ipA(n).NextIndex = seg(c3)
                End Select
            Next
            ipAr = ipA
        End If
        Return ipAr
    End Function

    ''' <summary>
    ''' Node 1's ring is walked via NextIndex, and each node is tried as the start of a piece. From
    ''' it, the trace follows boundary links and jumps across each mutual Group pair, so every
    ''' closed loop bounds a strip between two slicing lines. Order counts the visits to each node.
    ''' </summary>
    Private Sub populateSlicedPolygonArray()
        If SliceNodes IsNot Nothing AndAlso SliceNodes.Count > 1 Then
            Dim slicedList As New List(Of Polygon)
            Dim mainPolygon = New Polygon
            slicedList.Add(mainPolygon)
            Dim arY As Integer = 0
            Dim ipB, startAr As Integer
            ipB = 1
            startAr = 1
            SliceNodes(0).Order = 1381
            Dim first_cn, cn As Integer
            Dim stopEs, br As Boolean
            Dim sbr As Integer
            For i = 1 To SliceNodes.Count - 1
                SliceNodes(i).Order = 0
            Next
            first_cn = 0
            stopEs = False
            br = False
            sbr = 1
            While Not stopEs

                first_cn = ipB
                br = False
                Dim xar As New List(Of Double), yar As New List(Of Double)
                ' Placeholder at 0 so the arrays given to Polygon carry their points from index 1.
                xar.Add(0) : yar.Add(0)
                Dim ipA As Integer = 0
                Dim inverse As Boolean = False

                cn = ipB
                xar.Add(SliceNodes(ipB).x)
                yar.Add(SliceNodes(ipB).y)
                cn = SliceNodes(ipB).NextIndex
                ' A start whose next node is the one two steps before node 1 may reuse a node
                ' visited once; otherwise only unvisited nodes start a piece.
                If cn = SliceNodes(SliceNodes(startAr).PrevIndex).PrevIndex Then
                    sbr = 2
                Else
                    sbr = 1
                End If
                If SliceNodes(cn).Order < sbr Then
                    Do Until br
                        ipA = ipA + 1
                        xar.Add(SliceNodes(cn).x)
                        yar.Add(SliceNodes(cn).y)
                        ' Group = 0 marks a contour node, so the trace follows the ring.
                        If SliceNodes(cn).Group = 0 Then
                            cn = SliceNodes(cn).NextIndex
                            inverse = False
                        Else
                            If inverse = True Then
                                cn = SliceNodes(cn).NextIndex
                                inverse = False
                            Else
                                ' Mutually paired crossings make the trace jump across the slicing
                                ' line. inverse then forces the next step to take NextIndex, so
                                ' the trace cannot jump straight back.
                                If SliceNodes(SliceNodes(cn).Group).Group = cn Then
                                    cn = SliceNodes(cn).Group
                                    inverse = True
                                Else
                                    cn = SliceNodes(cn).NextIndex
                                    inverse = False
                                End If

                            End If
                        End If

                        SliceNodes(cn).Order = SliceNodes(cn).Order + 1
                        If cn = first_cn Then
                            br = True
                        End If
                        ' Caps a trace at 721 steps, so a loop that never returns to first_cn
                        ' still ends.
                        If ipA > 720 Then
                            br = True
                        End If

                    Loop
                End If

                ' A piece is kept only if the trace took at least three steps and its area is
                ' above 1e-12.
                If ipA > 2 Then
                    Dim coll1 = New Polygon
                    coll1 = New Polygon(xar.ToArray, yar.ToArray)
                    If coll1.area > Math.Pow(10, -12) Then
                        arY = arY + 1
                        slicedList.Add(coll1)
                    End If
                End If
                ipB = SliceNodes(ipB).NextIndex

                If ipB = startAr Then
                    stopEs = True
                End If
            End While
            SlicedContours = slicedList
        End If
    End Sub

    ''' <summary>
    ''' Component-wise maxima from index 1 onward, so the result is a bounding-box corner and not
    ''' necessarily a vertex. The list needs an entry at index 1.
    ''' </summary>
    Public Function armax(ByVal p As List(Of sNodeCl)) As sNodeCl
        Dim maxp = New sNodeCl
        maxp.x = p(1).x
        maxp.y = p(1).y

        For n = 2 To p.Count - 1
            maxp.x = Math.Max(maxp.x, p(n).x)
            maxp.y = Math.Max(maxp.y, p(n).y)
        Next
        Return maxp
    End Function
    Public Function armin(ByVal p As List(Of sNodeCl)) As sNodeCl
        Dim minp = New sNodeCl
        minp.x = p(1).x
        minp.y = p(1).y

        For n = 2 To p.Count - 1
            minp.x = Math.Min(minp.x, p(n).x)
            minp.y = Math.Min(minp.y, p(n).y)
        Next
        Return minp
    End Function

    ''' <summary>
    ''' Scales the x values of a, b and c by the slope of a-b and compares c's scaled value with the
    ''' range of a's and b's.
    ''' </summary>
    Private Function isin(a As sNodeCl, b As sNodeCl, c As sNodeCl) As Boolean
        Dim lam2 As Double, e, f, g As Double
        lam2 = (a.y - b.y) / (a.x - b.x)
        e = lam2 * (a.x)
        f = lam2 * (b.x)
        g = lam2 * (c.x)
        If g <= Math.Max(e, f) = False And g >= Math.Min(e, f) = False Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Exchange sort by ascending x over the inclusive index range b..c; nodes outside the range
    ''' stay in place.
    ''' </summary>
    Private Sub sort(a As List(Of sNodeCl), b As Int32, c As Int32)
        Dim f As Integer
        For e = b To c
            f = e + 1
            For d = f To c
                If a(e).x > a(d).x Then
                    Swap(a(e), a(d))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Used only for its ByRef effect: when list items are passed ByRef, VB copies the swapped
    ''' values back into the list. The return value is never set.
    ''' </summary>
    Private Function Swap(Of T)(ByRef a As T, ByRef b As T) As T
        Dim z As T
        z = a
        a = b
        b = z
    End Function

    ''' <summary>
    ''' Intersects the line y = a*x + b with the line through c and d. A vertical edge uses x = c.x,
    ''' a parallel edge gives no point, a horizontal one uses x = (c.y - b)/a, and any other uses x
    ''' = (c.y - b - f*c.x)/(a - f). The result is labelled "corr." or "dummy" by the range test in
    ''' each branch.
    ''' </summary>
    Private Function tomh(a As Double, b As Double, c As sNodeCl, d As sNodeCl) As sNodeCl
        Dim e = New sNodeCl, f As Double

        e.name = ""
        If d.x = c.x Then
            e.x = d.x
            e.y = a * e.x + b
            If e.y <= Math.Max(d.y, c.y) = False And e.y >= Math.Min(d.y, c.y) = False Then
                e.name = "corr."
                Return e
            Else
                e.name = "dummy"
                Return e
            End If
        Else
            f = (d.y - c.y) / (d.x - c.x)
            If a = f Then
                e.name = "dummy"
                Return e
            Else
                If f = 0 Then
                    e.x = (c.y - b) / a
                    e.y = d.y
                    If e.x <= Math.Max(d.x, c.x) = False And e.x >= Math.Min(d.x, c.x) = False Then
                        e.name = "corr."
                        Return e
                    Else
                        e.name = "dummy"
                        Return e
                    End If
                Else
                    e.x = (c.y - b - (f * c.x)) / (a - f)
                    e.y = a * e.x + b
                    If isin(c, d, e) Then
                        e.name = "corr."
                    Else
                        e.name = "dummy"
                    End If
                    Return e
                End If
            End If
        End If
    End Function


    Private Function Distance(ByRef a As sNodeCl, ByRef b As sNodeCl) As Double
        Return Math.Sqrt(Math.Pow(b.x - a.x, 2) + Math.Pow(b.y - a.y, 2))
    End Function
End Class

''' <summary>
''' Adds drawing. World coordinates map to screen as (f1 + (x - f4.Left)*f3, f2 + (f4.Top - y)*f3),
''' which flips y.
''' </summary>
Public Class classPolygonSlice
    Inherits classPolygonSliceBase

    ''' <summary>
    ''' The base parameterless constructor runs implicitly, leaving only the placeholder with the
    ''' defaults 17 and 60.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The base parameterless constructor runs first. Clear then drops its placeholder before the
    ''' placeholder and the shifted boundary are added again.
    ''' </summary>
    Public Sub New(aX1() As Double, aY1() As Double, in_gwnia As Double, in_spacing As Double, OptReslice As Boolean)
        'Create collection with outer boundary and islands (optional)
        Dim i As Integer = aX1.GetUpperBound(0) + 1
        Dim ax1New(i) As Double, aY1New(i) As Double
        For n = 1 To i
            ax1New(n) = aX1(n - 1)
            aY1New(n) = aY1(n - 1)
        Next
        Contours.Clear()
        Contours.Add(New Polygon)
        Contours.Add(New Polygon(ax1New, aY1New))
        SliceAngle = in_gwnia
        SliceSpacing = in_spacing
        If OptReslice = True Then
            reslice(in_gwnia, in_spacing)
        End If
    End Sub

    ''' <summary>
    ''' Fills all contours in raw coordinates with light gray and outlines the outer boundary in
    ''' black.
    ''' </summary>
    Public Sub drawMe(ByRef surf As Graphics, ByRef OptDrawSliced As Boolean)
        Dim pn As New Pen(Color.DarkOrange, 20)
        Dim bsh As Brush = New SolidBrush(Color.LightGray)
        Contours(1).FillColor = Color.LightGray
        sDrawPolygon(Contours, Pens.Black, surf)
        sDrawPolygonOutLine(Contours(1), Pens.Black, surf)
        Dim pnGr As New Pen(Color.Green, 20)
    End Sub

    ''' <summary>
    ''' Example of the mapping: f1 = 10, f4.Left = 100 and f3 = 2 put x = 105 at screen x 20.
    ''' </summary>
    Friend Sub drawMe(ByRef surf As Graphics, ByRef OptDrawSliced As Boolean, ByRef f1 As Integer,
                      ByRef f2 As Integer, ByRef f3 As Double, ByRef f4 As ProjectInfoHelper.ProjectInfo2,
                      ByRef aPath As GraphicsPath)
        Dim pn As New Pen(Color.DarkOrange, 20)
        Dim bsh As Brush = New SolidBrush(Color.LightGray)
        'clear path to fast draw other polygon path
        aPath.Reset()
        Contours(1).FillColor = Color.LightGray
        ' Adds the filled contour path to aPath.
        sDrawPolygon(Contours, Pens.Black, surf, f1, f2, f3, f4, aPath)

        Dim pnGr As New Pen(Color.Green, 20)

        Dim pnRd As New Pen(Color.Red, 20)
        If OptDrawSliced = True Then
            ' Starts at 1 to skip the placeholder piece; the last piece is outlined in crimson and
            ' the others in green.
            For i = 1 To SlicedContours.Count - 1
                If i = SlicedContours.Count - 1 Then
                    sDrawPolygonOutLine(SlicedContours(i), New Pen(Color.Crimson, 20), surf, f1, f2, f3, f4, aPath)
                Else
                    sDrawPolygonOutLine(SlicedContours(i), pnGr, surf, f1, f2, f3, f4, aPath)
                End If
                ' Marks each piece's centroid with a small red circle and writes the piece's index
                ' beside it.
                surf.DrawEllipse(pnRd, CSng(f1 + (SlicedContours(i).Centroid.x - f4.Left) * f3) - 2, CSng(f2 + (f4.Top - SlicedContours(i).Centroid.y) * f3) - 2, 6, 6)
                Dim fnt As New Font("Arial", 5)
                surf.DrawString(i.ToString, fnt, Brushes.Black, New PointF(CSng(f1 + (SlicedContours(i).Centroid.x - f4.Left) * f3), CSng(f2 + (f4.Top - SlicedContours(i).Centroid.y) * f3) - 4))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same as the previous overload except that col sets the fill; SaddleBrown selects a hatch
    ''' brush in sDrawPolygon.
    ''' </summary>
    Friend Sub drawMe(ByRef surf As Graphics, ByRef OptDrawSliced As Boolean, ByRef f1 As Integer,
                      ByRef f2 As Integer, ByRef f3 As Double, ByRef f4 As ProjectInfoHelper.ProjectInfo2,
                      ByRef aPath As GraphicsPath, ByRef col As Color)
        Dim pn As New Pen(Color.DarkOrange, 20)
        Dim bsh As Brush = New SolidBrush(Color.LightGray)
        'clear path to fast draw other polygon path
        aPath.Reset()
        Contours(1).FillColor = col
        sDrawPolygon(Contours, Pens.Black, surf, f1, f2, f3, f4, aPath)

        Dim pnGr As New Pen(Color.Green, 20)

        Dim pnRd As New Pen(Color.Red, 20)
        If OptDrawSliced = True Then
            For i = 1 To SlicedContours.Count - 1
                If i = SlicedContours.Count - 1 Then
                    sDrawPolygonOutLine(SlicedContours(i), New Pen(Color.Crimson, 20), surf, f1, f2, f3, f4, aPath)
                Else
                    sDrawPolygonOutLine(SlicedContours(i), pnGr, surf, f1, f2, f3, f4, aPath)
                End If
                surf.DrawEllipse(pnRd, CSng(f1 + (SlicedContours(i).Centroid.x - f4.Left) * f3) - 2, CSng(f2 + (f4.Top - SlicedContours(i).Centroid.y) * f3) - 2, 6, 6)
                Dim fnt As New Font("Arial", 5)
                surf.DrawString(i.ToString, fnt, Brushes.Black, New PointF(CSng(f1 + (SlicedContours(i).Centroid.x - f4.Left) * f3), CSng(f2 + (f4.Top - SlicedContours(i).Centroid.y) * f3) - 4))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Traces every contour after the placeholder edge by edge (node to NextIndex) in raw
    ''' coordinates and fills the result with Contours(1)'s fill color.
    ''' </summary>
    Private Sub sDrawPolygon(a As List(Of Polygon), b As Pen, ByRef c As Graphics)
        Dim pl As New Pen(Color.Purple, 20)
        Dim bsh As Brush = New SolidBrush(a(1).FillColor)
        Dim pg As New GraphicsPath

        For n = 1 To a.Count - 1
            For m = 1 To a(n).Nodes.Count - 1
                pg.AddLine(CSng(a(n).Nodes(m).x), CSng(a(n).Nodes(m).y), CSng(a(n).Nodes(a(n).Nodes(m).NextIndex).x), CSng(a(n).Nodes(a(n).Nodes(m).NextIndex).y))
            Next
        Next
        pg.CloseFigure()
        c.FillPath(bsh, pg)
    End Sub

    Private Sub sDrawPolygon(a As List(Of Polygon), b As Pen, ByRef c As Graphics, ByRef f1 As Integer, ByRef f2 As Integer, ByRef f3 As Double, ByRef f4 As ProjectInfoHelper.ProjectInfo2, ByRef aPath As GraphicsPath)
        'list of polygons: the first one is the outer boundary and the next ones are islands
        Dim pl As New Pen(Color.Purple, 20)
        Dim bsh As Brush
        ' A SaddleBrown fill is drawn as a sandy hatch; any other color is filled solid.
        If Color.SaddleBrown = a(1).FillColor Then
            bsh = New HatchBrush(HatchStyle.Percent40, Color.SandyBrown, Color.SaddleBrown)
        Else
            bsh = New SolidBrush(a(1).FillColor)
        End If

        Dim pg As New GraphicsPath

        For n = 1 To a.Count - 1
            For m = 1 To a(n).Nodes.Count - 1
                pg.AddLine(CSng(f1 + (a(n).Nodes(m).x - f4.Left) * f3), CSng(f2 + (f4.Top - a(n).Nodes(m).y) * f3), CSng(f1 + (a(n).Nodes(a(n).Nodes(m).NextIndex).x - f4.Left) * f3), CSng(f2 + (f4.Top - a(n).Nodes(a(n).Nodes(m).NextIndex).y) * f3))
            Next
            ' Each contour becomes its own figure. Under the path's default alternate fill mode,
            ' islands inside the boundary stay unfilled.
            pg.CloseFigure()
        Next
        pg.CloseFigure()
        c.FillPath(bsh, pg)
        ' Appends the contour geometry to the caller's aPath.
        aPath.AddPath(pg, True)
    End Sub

    ''' <summary>
    ''' Outlines one polygon in raw coordinates by following each node's NextIndex.
    ''' </summary>
    Private Sub sDrawPolygonOutLine(a As Polygon, b As Pen, ByRef c As Graphics)
        Dim pg As New GraphicsPath

        For m = 1 To a.Nodes.Count - 1
            pg.AddLine(CSng(a.Nodes(m).x), CSng(a.Nodes(m).y), CSng(a.Nodes(a.Nodes(m).NextIndex).x), CSng(a.Nodes(a.Nodes(m).NextIndex).y))
        Next
        pg.CloseFigure()
        c.DrawPath(b, pg)
    End Sub

    ''' <summary>
    ''' Walks the nodes in list order and draws each edge to the node's NextIndex, numbering the
    ''' drawn edges with the running count ik. Each figure ends up as its own GraphicsPath.
    ''' </summary>
    Private Sub sDrawPolygonOutLine(ByVal a As Polygon, ByVal b As Pen, ByRef c As Graphics, ByRef f1 As Integer, ByRef f2 As Integer, ByRef f3 As Double, ByRef f4 As ProjectInfoHelper.ProjectInfo2, ByRef aPath As GraphicsPath)
        Dim pg As New GraphicsPath
        'list to save polygon in series of polygons to add in the Path container
        Dim plC As New List(Of GraphicsPath)
        Dim ik As Integer = 1
        For m = 1 To a.Nodes.Count - 1
            ' An IsFixed node ends the current figure, and the edge leaving it is not drawn.
            If a.Nodes(m).IsFixed Then
                pg.CloseFigure()
                plC.Add(pg)
                pg = New GraphicsPath
            Else
                ' Edges leading to a node with IsSelected set are left out.
                If a.Nodes(a.Nodes(m).NextIndex).IsSelected = False Then
                    pg.AddLine(CSng(f1 + (a.Nodes(m).x - f4.Left) * f3), CSng(f2 + (f4.Top - a.Nodes(m).y) * f3), CSng(f1 + (a.Nodes(a.Nodes(m).NextIndex).x - f4.Left) * f3), CSng(f2 + (f4.Top - a.Nodes(a.Nodes(m).NextIndex).y) * f3))
                    Dim fnt As New Font("Arial", 4)
                    c.DrawString(ik.ToString, fnt, Brushes.Black, New PointF(CSng(f1 + (a.Nodes(m).x - f4.Left) * f3), CSng(f2 + (f4.Top - a.Nodes(m).y) * f3) - 4))
                    ik = ik + 1
                End If
            End If
        Next

        ' aPath is ByRef, so a path created here reaches the caller.
        If aPath Is Nothing Then aPath = New GraphicsPath()

        'μεταφέρουμε το τελευταίο graphic path στη λίστα plC
        pg.CloseFigure()
        plC.Add(pg)

        ' Reset clears aPath here, so after a drawMe call aPath holds only the figures of the last
        ' outline drawn.
        aPath.Reset()
        For Each gp As GraphicsPath In plC
            'adds Geometry to the container
            Try
                ' A figure that throws is skipped, and the remaining figures are still added and
                ' drawn.
                aPath.AddPath(gp, False)
                'Draws the Geometry
                c.DrawPath(b, gp)
            Catch ex As Exception
            End Try
        Next
    End Sub
End Class
