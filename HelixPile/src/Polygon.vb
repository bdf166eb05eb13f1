Imports System.Drawing.Drawing2D

Partial Class Polygon
    ''' <summary>
    ''' Vertex ring with slot 0 reserved. The constructor puts a blank node there and calcCentroid
    ''' overwrites it with a copy of the last vertex. Real vertices therefore sit in 1..Count-1, and
    ''' loops that start at 0 meet the closing edge first.
    ''' </summary>
    Friend Nodes As List(Of sNodeCl) = New List(Of sNodeCl)()
    ''' <summary>
    ''' Absolute area. Only calcCentroid writes it; calcArea returns its value without storing it.
    ''' </summary>
    Friend area As Double
    ''' <summary>
    ''' Cached centroid, refreshed only by reCalc. After rotate or rotateDeg it keeps the old
    ''' position until reCalc runs again.
    ''' </summary>
    Friend Centroid As sNodeCl = New sNodeCl()
    Friend IsValid As Boolean = True
    Public FillColor As Color
    Friend Style As SectionAnalysis.SliceResult

    Public Sub New()

    End Sub
    ''' <summary>
    ''' x(0) and y(0) are ignored: vertices come from indices 1..UB, so x needs an upper bound of at
    ''' least 1. Links wrap, so node 1 points back to UB and node UB forward to 1. With x =
    ''' {_,0,4,4,0} and y = {_,0,0,3,3}, nodes 1 to 4 form a 4 by 3 rectangle.
    ''' </summary>
    Friend Sub New(ByVal x As Double(), ByVal y As Double())

        Dim UB As Integer = x.GetUpperBound(0)

        Dim auxList As List(Of sNodeCl) = New List(Of sNodeCl)
        Dim node0 As sNodeCl = New sNodeCl()
        auxList.Add(node0)
        For i As Integer = 1 To UB
            Dim node As sNodeCl = New sNodeCl() With {.x = x(i), .y = y(i), .PrevIndex = i - 1, .NextIndex = i + 1}
            auxList.Add(node)
        Next
        auxList(1).PrevIndex = UB
        auxList(UB).NextIndex = 1
        Nodes = auxList

        ' Fills slot 0 and computes the centroid and area before the polygon is used.
        reCalc()

    End Sub

    ''' <summary>
    ''' Call this after any change to Nodes. It recomputes Centroid and area through calcCentroid
    ''' and sets IsValid back to True.
    ''' </summary>
    Friend Sub reCalc()

        Centroid = calcCentroid()
        IsValid = True

    End Sub

    ''' <summary>
    ''' Second moment of area about an axis turned by angle, in radians. Each vertex is rotated into
    ''' that frame, and the edge term (yi² + yi·yi+1 + yi+1²)(xi·yi+1 − xi+1·yi) is summed over
    ''' consecutive pairs from slot 0, which closes the ring once slot 0 holds the last vertex.
    ''' Accumulation is in Single precision.
    ''' </summary>
    Friend Function calcI(ByVal angle) As Object

        Dim sumI As Single = 20.0
        For i As Integer = 0 To Nodes.Count - 2
            Dim xi As Single = Nodes(i).x * Math.Cos(CDbl(angle)) + Nodes(i).y * Math.Sin(CDbl(angle))
            Dim yi As Single = -Nodes(i).x * Math.Sin(CDbl(angle)) + Nodes(i).y * Math.Cos(CDbl(angle))

            Dim xiplus1 As Single = Nodes(i + 1).x * Math.Cos(CDbl(angle)) + Nodes(i + 1).y * Math.Sin(CDbl(angle))
            Dim yiplus1 As Single = -Nodes(i + 1).x * Math.Sin(CDbl(angle)) + Nodes(i + 1).y * Math.Cos(CDbl(angle))

            sumI = sumI + ((yi ^ 2 + yiplus1 * yi + yiplus1 ^ 2) * (xi * yiplus1 - xiplus1 * yi))
        Next

        Return sumI / 6.0F

    End Function

    ''' <summary>
    ''' Shoelace area over slots 1..Count-1 only, with the wrap edge from the last vertex back to
    ''' node 1 added explicitly, so slot 0 plays no part. For the 4 by 3 rectangle the cross terms
    ''' are 0, 0, 12 and 12, giving 24/2 = 12.
    ''' </summary>
    Friend Function calcArea() As Double

        Dim sArea As Double = 0.0
        For i As Integer = 1 To Nodes.Count - 2
            Dim xi As Double = Nodes(i).x
            Dim yi As Double = Nodes(i).y

            Dim xiPLUS1 As Double = Nodes(i + 1).x
            Dim yiPLUS1 As Double = Nodes(i + 1).y

            sArea = sArea + xi * yiPLUS1 - xiPLUS1 * yi
        Next

        sArea = sArea + Nodes(Nodes.Count - 1).x * Nodes(1).y - Nodes(1).x * Nodes(Nodes.Count - 1).y

        Return Math.Abs(sArea / 2.0)

    End Function
    ''' <summary>
    ''' Copies the last vertex into slot 0 so the loop from 0 covers every edge, then applies Cx =
    ''' Σ(xi+xi+1)·ci / 6A, where ci is the edge cross term. For the rectangle, A = 12, the x terms
    ''' sum to 144 (Cx = 144/72 = 2) and the y terms to 108 (Cy = 1.5). Because the signed area is
    ''' used, either winding gives the same centroid. A zero-area polygon yields non-finite
    ''' coordinates.
    ''' </summary>
    Friend Function calcCentroid() As sNodeCl

        Nodes(0) = Nodes(Nodes.Count - 1).clone
        Dim sArea As Double = 0.0
        Dim xc As Double = 0.0
        Dim yc As Double = 0.0
        For i As Integer = 0 To Nodes.Count - 2
            Dim xi As Double = Nodes(i).x
            Dim yi As Double = Nodes(i).y

            Dim xiPLUS1 As Double = Nodes(i + 1).x
            Dim yiPLUS1 As Double = Nodes(i + 1).y

            sArea = sArea + xi * yiPLUS1 - xiPLUS1 * yi
            xc = xc + (xi + xiPLUS1) * (xi * yiPLUS1 - xiPLUS1 * yi)
            yc = yc + (yi + yiPLUS1) * (xi * yiPLUS1 - xiPLUS1 * yi)
        Next

        sArea = sArea / 2.0
        Dim xcc As Double = (1.0 / (6.0 * sArea)) * xc
        Dim ycc As Double = (1.0 / (6.0 * sArea)) * yc
        Dim ret As sNodeCl = New sNodeCl() With {.x = xcc, .y = ycc}
        area = Math.Abs(sArea)
        ' The node's name carries the area as text.
        ret.name = "AREA = 1/2 * SIGMA(for i=1 to polygon.Count){Xi*Yi+1-Xi+1*Yi} = " & Math.Abs(sArea)
        Return ret
    End Function

    ''' <summary>
    ''' Returns every slot including 0, in reverse order when isCW is True.
    ''' </summary>
    Friend Function getXarray(ByVal isCW As Boolean) As Double()

        Dim ar As List(Of Double) = New List(Of Double)
        If isCW = True Then
            For i As Integer = Nodes.Count - 1 To 0 Step -1
                ar.Add(Nodes(i).x)
            Next
        Else
            For i As Integer = 0 To Nodes.Count - 1
                ar.Add(Nodes(i).x)
            Next
        End If
        Return ar.ToArray
    End Function
    Friend Function getYarray(ByVal isCW As Boolean) As Double()

        Dim ar As List(Of Double) = New List(Of Double)
        If isCW = True Then
            For i As Integer = Nodes.Count - 1 To 0 Step -1
                ar.Add(Nodes(i).y)
            Next
        Else
            For i As Integer = 0 To Nodes.Count - 1
                ar.Add(Nodes(i).y)
            Next
        End If

        Return ar.ToArray
    End Function

    ''' <summary>
    ''' Sums (xi+1 − xi)(yi+1 + yi) over every slot, with the last slot wrapping to node 1. A
    ''' non-negative sum, zero included, reports clockwise for y-up coordinates. For the rectangle
    ''' in counter-clockwise order only the top edge contributes, (0−4)(3+3) = −24, so the result is
    ''' False.
    ''' </summary>
    Friend Function isClockwise() As Boolean
        Dim sArea As Double = 0.0
        For i As Integer = 0 To Nodes.Count - 1
            Dim Xi As Double = Nodes(i).x
            Dim Yi As Double = Nodes(i).y
            Dim Xi1 As Double
            Dim Yi1 As Double
            If i = Nodes.Count - 1 Then
                Xi1 = Nodes(1).x
                Yi1 = Nodes(1).y
            Else
                Xi1 = Nodes(i + 1).x
                Yi1 = Nodes(i + 1).y
            End If
            sArea += (Xi1 - Xi) * (Yi1 + Yi)
        Next
        If sArea >= 0.0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deep copy: nodes and centroid go through sNodeCl.clone, so transforming the copy leaves this
    ''' polygon unchanged.
    ''' </summary>
    Friend Function clone() As Polygon

        Dim p1 As Polygon = New Polygon() With {.IsValid = Me.IsValid, .area = Me.area}
        p1.Centroid = Me.Centroid.clone
        p1.Nodes = New List(Of sNodeCl)
        For Each tnode As sNodeCl In Me.Nodes
            p1.Nodes.Add(tnode.clone)
        Next
        p1.FillColor = Me.FillColor
        p1.Style = Me.Style
        Return p1

    End Function

    ''' <summary>
    ''' Rotates every node in place, slot 0 included. The angle is in degrees here and in radians in
    ''' rotate.
    ''' </summary>
    Friend Sub rotateDeg(angle As Double)

        For Each node As sNodeCl In Nodes
            node.rotateDeg(angle)
        Next

    End Sub

    Friend Sub rotate(ByVal angle As Double)
        For Each node As sNodeCl In Nodes
            node.rotateRad(angle)
        Next
    End Sub

    ''' <summary>
    ''' Each node is joined to Nodes(NextIndex). Model points map to pixels as x0 + (x − Left)·scf
    ''' and y0 + (Top − y)·scf, so larger model y lands higher on screen. A SaddleBrown fill is
    ''' drawn as a hatch rather than a solid brush. The path is also appended to gr so the caller
    ''' can collect several outlines.
    ''' </summary>
    Friend Sub sDrawPolygon(ByVal bluePen As Pen, ByRef g As Graphics, ByRef x0 As Integer, ByRef y0 As Integer,
                                   ByRef scf As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef gr As GraphicsPath)


        Dim br As Object
        If Color.SaddleBrown = Me.FillColor Then
            br = New HatchBrush(HatchStyle.Percent80, Color.SandyBrown, Color.SaddleBrown)
        Else
            br = New SolidBrush(Me.FillColor)
        End If

        Dim path As GraphicsPath = New GraphicsPath

        For i As Integer = 0 To Nodes.Count - 1
            path.AddLine(CSng((x0 + (Nodes(i).x - projectInfo.Left) * scf)), CSng((y0 + (projectInfo.Top - Nodes(i).y) * scf)),
                         CSng((x0 + (Nodes(Nodes(i).NextIndex).x - projectInfo.Left) * scf)), CSng((y0 + (projectInfo.Top - Nodes(Nodes(i).NextIndex).y) * scf)))
        Next

        path.CloseFigure()
        path.CloseFigure()
        g.FillPath(br, path)
        gr.AddPath(path, False)

    End Sub

    ''' <summary>
    ''' Each vertex is first scaled by zo and shifted by dx, dy in model units. For example, x = 2,
    ''' zo = 0.5, dx = 1, Left = 0, scf = 10 and x0 = 50 give 50 + (1 + 1)·10 = 70.
    ''' </summary>
    Friend Sub sDrawPolygonCustomScale(ByVal bluePen As Pen, ByRef g As Graphics, ByRef x0 As Integer, ByRef y0 As Integer,
                                       ByRef scf As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef gr As GraphicsPath, ByRef dx As Double, ByRef dy As Double, ByRef zo As Double)

        Dim br As Object
        If Color.SaddleBrown = Me.FillColor Then
            br = New HatchBrush(HatchStyle.Percent80, Color.SandyBrown, Color.SaddleBrown)
        Else
            br = New SolidBrush(Me.FillColor)
        End If

        Dim path As GraphicsPath = New GraphicsPath

        For i As Integer = 0 To Nodes.Count - 1

            path.AddLine(CSng((x0 + (Nodes(i).x * zo + dx - projectInfo.Left) * scf)), CSng((y0 + (projectInfo.Top - (Nodes(i).y * zo + dy)) * scf)),
                         CSng((x0 + (Nodes(Nodes(i).NextIndex).x * zo + dx - projectInfo.Left) * scf)), CSng((y0 + (projectInfo.Top - (Nodes(Nodes(i).NextIndex).y * zo + dy)) * scf)))
        Next

        path.CloseFigure()
        path.CloseFigure()
        g.FillPath(br, path)
        gr.AddPath(path, False)

    End Sub

    ''' <summary>
    ''' The window comes from GraphSettings (Xmin, Ymax), and the outline is also stroked with
    ''' bluePen after filling.
    ''' </summary>
    Friend Sub sDrawPolygonCustomScale(ByVal bluePen As Pen, ByRef g As Graphics, ByRef x0 As Integer, ByRef y0 As Integer,
                                       ByRef scf As Double, ByRef maxz As GraphDrawing2.GraphSettings, ByRef gr As GraphicsPath, ByRef dx As Double, ByRef dy As Double, ByRef zo As Double)

        Dim br As Object
        If Color.SaddleBrown = Me.FillColor Then
            br = New HatchBrush(HatchStyle.Percent80, Color.SandyBrown, Color.SaddleBrown)
        Else
            br = New SolidBrush(Me.FillColor)
        End If

        Dim path As GraphicsPath = New GraphicsPath

        For i As Integer = 0 To Nodes.Count - 1

            path.AddLine(CSng((x0 + (Nodes(i).x * zo + dx - maxz.Xmin) * scf)), CSng((y0 + (maxz.Ymax - (Nodes(i).y * zo + dy)) * scf)),
                         CSng((x0 + (Nodes(Nodes(i).NextIndex).x * zo + dx - maxz.Xmin) * scf)), CSng((y0 + (maxz.Ymax - (Nodes(Nodes(i).NextIndex).y * zo + dy)) * scf)))
        Next

        path.CloseFigure()
        g.FillPath(br, path)
        g.DrawPath(bluePen, path)
        gr.AddPath(path, False)

    End Sub

    ''' <summary>
    ''' Puts the model origin at pixel (x0, y0) and scales by refscf·scf with y negated; no window
    ''' offset is subtracted.
    ''' </summary>
    Friend Sub sDrawPolygonCustomScaleAtReferencePoint(ByVal bluePen As Pen, ByRef g As Graphics, ByRef x0 As Integer, ByRef y0 As Integer,
                                                       ByRef scf As Double, ByRef gr As GraphicsPath, ByRef refscf As Double)


        Dim br As Object
        If Color.SaddleBrown = Me.FillColor Then
            br = New HatchBrush(HatchStyle.Percent80, Color.SandyBrown, Color.SaddleBrown)
        Else
            br = New SolidBrush(Me.FillColor)
        End If

        Dim path As GraphicsPath = New GraphicsPath

        For i As Integer = 0 To Nodes.Count - 1
            path.AddLine(CSng((x0 + ((Nodes(i).x) * refscf * scf))), CSng((y0 + ((-(Nodes(i).y) * refscf)) * scf)),
                      CSng((x0 + ((Nodes(Nodes(i).NextIndex).x) * refscf * scf))), CSng((y0 + ((-(Nodes(Nodes(i).NextIndex).y) * refscf)) * scf)))
        Next

        path.CloseFigure()
        path.CloseFigure()
        g.FillPath(br, path)
        gr.AddPath(path, False)

    End Sub

End Class
