''' <summary>
''' Holds one polyline section: a MeshPolySegment whose nodes give the shape, plus a list of
''' ElementRecord2 items. copyme, redimStg and the XML pair handle the segment and the items
''' together: WriteToXML nests both under one named element, and ReadFromXML rebuilds the items from
''' child nodes. GetPerimeterLine shifts the node polyline by a fixed offset. GetPolygon widens the
''' polyline into a closed outline by offsetting each segment to both sides and joining the offsets
''' at every node. Both geometry methods read only Segment.Nodes and leave the section unchanged.
''' </summary>
Friend Class PolySection
    Public Segment As HelixPile.MeshPolySegment = New HelixPile.MeshPolySegment
    Public Items As List(Of ElementRecord2) = New List(Of ElementRecord2)
    Public Indices As List(Of Integer) = New List(Of Integer)
    Public Function copyme() As Object
        Dim copy As New PolySection
        copy.Segment = Me.Segment.copyme
        For i As Integer = 0 To Me.Items.Count - 1
            ' copyme returns Object, so each item's copy is cast back to ElementRecord2 before it
            ' is added.
            copy.Items.Add(CType(Me.Items(i).copyme, ElementRecord2))
        Next
        Return copy
    End Function
    Public Sub redimStg(ByVal ar As Integer)
        For i As Integer = 0 To Me.Items.Count - 1
            ' Passes the same ar to every item; the section keeps no size of its own.
            Me.Items(i).redimStg(ar)
        Next
    End Sub
    Public Sub WriteToXML(ByRef name As String, ByRef v As System.Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement(name)
        v.WriteAttributeString(TextDecoder.Decode("", 60462), ID)
        ' The segment is written before the items, inside the element opened above, and both get
        ' the same ID that the element carries.
        Segment.WriteToXML(v, ID)
        For i As Integer = 0 To Me.Items.Count - 1
            Items(i).WriteToXML(v, ID)
        Next
        v.WriteEndElement()
    End Sub
    Public Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)
        ' Only Items is cleared. Segment reads into its existing object, and child nodes with any
        ' other local name are ignored.
        Items.Clear()
        For Each pp As Xml.XmlNode In xl
            Select Case pp.LocalName

                Case TextDecoder.Decode("", 60591)
                    Segment.ReadFromXML(pp.ChildNodes)
                Case TextDecoder.Decode("", 57504)
                    Dim bb As New ElementRecord2
                    bb.ReadFromXML(pp.ChildNodes)
                    Items.Add(bb)
            End Select
        Next
    End Sub


    Public Function GetPerimeterLine(ByRef a1 As Double, ByRef a2 As Double) As TunnelData.Path2
        Dim path As New TunnelData.Path2
        For i As Integer = 0 To Me.Segment.Nodes.Count - 1
            ' Each node is translated by (a1, a2) into a new DataPoint, and the nodes themselves
            ' are not changed.
            path.Points.Add(New GraphDrawing2.DataPoint With {.X = Me.Segment.Nodes(i).x + a1, .Y = Me.Segment.Nodes(i).y + a2})
        Next
        Return path
    End Function

    Public Sub GetPolygon(ByRef a1 As Double, ByRef px As List(Of Double), ByRef py As List(Of Double), Optional ByRef L_1 As Double = 0)
        Dim ax1(Me.Segment.Nodes.Count - BinaryResources.GetInt(0)) As Double
        Dim ay1(Me.Segment.Nodes.Count - BinaryResources.GetInt(0)) As Double

        For i As Integer = 0 To Me.Segment.Nodes.Count - 1
            ax1(i) = Me.Segment.Nodes(i).x
            ay1(i) = Me.Segment.Nodes(i).y
        Next

        Dim xlft(ax1.GetUpperBound(BinaryResources.GetInt(1))) As Double
        Dim ylft(ax1.GetUpperBound(BinaryResources.GetInt(1))) As Double
        Dim xrt(ax1.GetUpperBound(BinaryResources.GetInt(1))) As Double
        Dim yrt(ax1.GetUpperBound(BinaryResources.GetInt(1))) As Double
        Dim xf((ax1.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) * BinaryResources.GetInt(3) - BinaryResources.GetInt(0)) As Double
        Dim yf((ax1.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) * BinaryResources.GetInt(3) - BinaryResources.GetInt(0)) As Double
        Dim firstLeft As HelixPile.lineFirstdegree
        Dim firstRight As HelixPile.lineFirstdegree
        Dim lastLeft As HelixPile.lineFirstdegree
        Dim lastRight As HelixPile.lineFirstdegree
        Dim prevLeft As HelixPile.lineFirstdegree
        Dim prevRight As HelixPile.lineFirstdegree
        Dim nextLeft As HelixPile.lineFirstdegree
        Dim nextRight As HelixPile.lineFirstdegree
        For i As Integer = BinaryResources.GetInt(1) To ax1.GetUpperBound(BinaryResources.GetInt(1))
            If i = 0 Then
                ' In the i = 0 branch only the outgoing segment exists, so the node is placed on
                ' each of its offset lines with pointInLineVertical instead of intersecting two
                ' offsets.
                Dim firstLine As New HelixPile.lineFirstdegree(ax1(i), ax1(i + BinaryResources.GetInt(0)), ay1(i), ay1(i + BinaryResources.GetInt(0)))
                firstLine.getParallelLines(a1, firstLeft, firstRight, L_1)
                firstLeft.pointInLineVertical(ax1(i), ay1(i), xlft(i), ylft(i))
                firstRight.pointInLineVertical(ax1(i), ay1(i), xrt(i), yrt(i))

            ElseIf i = ax1.GetUpperBound(BinaryResources.GetInt(1)) Then
                ' The last node likewise has only the incoming segment, so it is placed on that
                ' segment's two offset lines.
                Dim lastLine As New HelixPile.lineFirstdegree(ax1(i - BinaryResources.GetInt(0)), ax1(i), ay1(i - BinaryResources.GetInt(0)), ay1(i))
                lastLine.getParallelLines(a1, lastLeft, lastRight, L_1)
                lastLeft.pointInLineVertical(ax1(i), ay1(i), xlft(i), ylft(i))
                lastRight.pointInLineVertical(ax1(i), ay1(i), xrt(i), yrt(i))
            Else
                Dim prevLine As New HelixPile.lineFirstdegree(ax1(i - BinaryResources.GetInt(0)), ax1(i), ay1(i - BinaryResources.GetInt(0)), ay1(i))
                prevLine.getParallelLines(a1, prevLeft, prevRight, L_1)
                Dim nextLine As New HelixPile.lineFirstdegree(ax1(i), ax1(i + BinaryResources.GetInt(0)), ay1(i), ay1(i + BinaryResources.GetInt(0)))
                nextLine.getParallelLines(a1, nextLeft, nextRight, L_1)
                ' An interior node takes the crossing of the incoming and outgoing offset lines on
                ' each side, so the outline's corners follow the bend of the polyline.
                prevLeft.getIntersection(nextLeft, xlft(i), ylft(i))
                prevRight.getIntersection(nextRight, xrt(i), yrt(i))
            End If
        Next
        For i As Integer = BinaryResources.GetInt(1) To ax1.GetUpperBound(BinaryResources.GetInt(1))
            xf(i) = xlft(i)
            yf(i) = ylft(i)
            ' Right-side points go to an index that falls as i rises, so they are stored in
            ' reverse order and the outline runs along the left side and back along the right.
            xf(((ax1.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) * BinaryResources.GetInt(3)) - BinaryResources.GetInt(0) - i) = xrt(i)
            yf(((ax1.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) * BinaryResources.GetInt(3)) - BinaryResources.GetInt(0) - i) = yrt(i)
        Next
        For i As Integer = 0 To xf.GetUpperBound(BinaryResources.GetInt(1))
            ' Points are appended, so anything already in px and py stays ahead of this outline.
            px.Add(xf(i))
            py.Add(yf(i))
        Next
    End Sub

End Class
