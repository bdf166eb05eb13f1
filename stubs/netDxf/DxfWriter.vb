' Replacement for the netDxf drawing-file library (not the real library): writes a DxfDocument as
' ASCII DXF (AutoCAD 2000 group codes): HEADER, TABLES (line types, layers), BLOCKS, ENTITIES, EOF.
' Paper-space entities carry group 67 and their layout name (410). No OBJECTS section, no classes.
Namespace Global.netDxf

    Friend Class DxfWriter
        Private ReadOnly doc As DxfDocument
        Private ReadOnly w As TextWriter
        Private handle As Integer = &H20

        Public Sub New(doc As DxfDocument, w As TextWriter)
            Me.doc = doc
            Me.w = w
        End Sub

        Private Sub Pair(code As Integer, value As String)
            w.WriteLine(code.ToString(CultureInfo.InvariantCulture).PadLeft(3))
            w.WriteLine(value)
        End Sub
        Private Sub Pair(code As Integer, value As Double)
            Pair(code, value.ToString("R", CultureInfo.InvariantCulture))
        End Sub
        Private Sub Pair(code As Integer, value As Integer)
            Pair(code, value.ToString(CultureInfo.InvariantCulture))
        End Sub
        Private Sub Point(code As Integer, x As Double, y As Double, Optional z As Double = 0)
            Pair(code, x)
            Pair(code + 10, y)
            Pair(code + 20, z)
        End Sub
        Private Function NextHandle() As String
            handle += 1
            Return handle.ToString("X")
        End Function

        Public Sub Write()
            Pair(0, "SECTION")
            Pair(2, "HEADER")
            Pair(9, "$ACADVER")
            ' The version is always written as AC1015 (AutoCAD 2000), since the document has no
            ' version setting here. netDxf writes the version chosen for the document.
            Pair(1, "AC1015")
            Pair(9, "$INSBASE")
            Point(10, 0, 0)
            Pair(9, "$VIEWCTR")
            Pair(10, doc.Viewport.ViewCenter.X)
            Pair(20, doc.Viewport.ViewCenter.Y)
            Pair(9, "$VIEWSIZE")
            Pair(40, doc.Viewport.ViewHeight)
            Pair(0, "ENDSEC")

            WriteTables()

            Pair(0, "SECTION")
            Pair(2, "BLOCKS")
            For Each b In doc.Blocks
                Pair(0, "BLOCK")
                Pair(5, NextHandle())
                Pair(8, "0")
                Pair(2, b.Name)
                Pair(70, 0)
                Point(10, 0, 0)
                Pair(3, b.Name)
                For Each e In b.Entities
                    WriteEntity(e, Nothing)
                Next
                Pair(0, "ENDBLK")
                Pair(5, NextHandle())
                Pair(8, "0")
            Next
            Pair(0, "ENDSEC")

            Pair(0, "SECTION")
            Pair(2, "ENTITIES")
            For Each lay In doc.Layouts
                For Each e In lay.AssociatedBlock.Entities
                    WriteEntity(e, lay)
                Next
            Next
            Pair(0, "ENDSEC")
            Pair(0, "EOF")
        End Sub

        Private Sub WriteTables()
            Dim lineTypes As New List(Of String) From {"Continuous"}
            For Each l In doc.Layers
                If l.LineType IsNot Nothing AndAlso Not lineTypes.Contains(l.LineType.Name, StringComparer.OrdinalIgnoreCase) _
                    AndAlso Not IsByName(l.LineType.Name) Then lineTypes.Add(l.LineType.Name)
            Next
            For Each e In doc.AllEntities()
                doc.RegisterLayer(e.Layer)
                If e.LineType IsNot Nothing AndAlso Not IsByName(e.LineType.Name) AndAlso Not lineTypes.Contains(e.LineType.Name, StringComparer.OrdinalIgnoreCase) Then lineTypes.Add(e.LineType.Name)
            Next

            ' Only the LTYPE and LAYER tables are written. netDxf also writes other tables, such
            ' as text styles, dimension styles and block records.
            Pair(0, "SECTION")
            Pair(2, "TABLES")
            Pair(0, "TABLE")
            Pair(2, "LTYPE")
            Pair(70, lineTypes.Count)
            ' Each line type is written with an empty description and no dash segments, so a
            ' dashed type draws as continuous. netDxf writes the real pattern of each line type.
            For Each lt In lineTypes
                Pair(0, "LTYPE")
                Pair(5, NextHandle())
                Pair(2, lt)
                Pair(70, 0)
                Pair(3, "")
                Pair(72, 65)
                Pair(73, 0)
                Pair(40, 0.0)
            Next
            Pair(0, "ENDTAB")
            Pair(0, "TABLE")
            Pair(2, "LAYER")
            Pair(70, doc.Layers.Count)
            For Each l In doc.Layers
                Pair(0, "LAYER")
                Pair(5, NextHandle())
                Pair(2, l.Name)
                Pair(70, If(l.IsFrozen, 1, 0) Or If(l.IsLocked, 4, 0))
                Dim colour As Integer = If(l.Color Is Nothing, 7, l.Color.Index)
                If colour < 1 OrElse colour > 255 Then colour = 7
                Pair(62, If(l.IsVisible, colour, -colour))
                Pair(6, If(l.LineType Is Nothing OrElse IsByName(l.LineType.Name), "Continuous", l.LineType.Name))
                Pair(370, If(l.Lineweight Is Nothing, -3, CInt(l.Lineweight.Value)))
            Next
            Pair(0, "ENDTAB")
            Pair(0, "ENDSEC")
        End Sub

        Private Shared Function IsByName(name As String) As Boolean
            Return String.IsNullOrEmpty(name) OrElse name.Equals("ByLayer", StringComparison.OrdinalIgnoreCase) OrElse name.Equals("ByBlock", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Sub Common(e As Entities.EntityObject, kind As String, lay As Objects.Layout)
            Pair(0, kind)
            Pair(5, NextHandle())
            If lay IsNot Nothing AndAlso lay.IsPaperSpace Then
                Pair(67, 1)
                Pair(410, lay.Name)
            End If
            Pair(8, If(e.Layer Is Nothing, "0", e.Layer.Name))
            If e.LineType IsNot Nothing AndAlso Not e.LineType.Name.Equals("ByLayer", StringComparison.OrdinalIgnoreCase) Then Pair(6, e.LineType.Name)
            If e.Color IsNot Nothing AndAlso e.Color.Index <> 256 Then Pair(62, CInt(e.Color.Index))
            If e.LineTypeScale <> 1 Then Pair(48, e.LineTypeScale)
            If e.Lineweight IsNot Nothing AndAlso e.Lineweight.Value <> -1 Then Pair(370, CInt(e.Lineweight.Value))
        End Sub

        Private Sub WriteEntity(e As Entities.EntityObject, lay As Objects.Layout)
            Select Case True
                Case TypeOf e Is Entities.Line
                    Dim l As Entities.Line = e
                    Common(e, "LINE", lay)
                    Point(10, l.StartPoint.X, l.StartPoint.Y, l.StartPoint.Z)
                    Point(11, l.EndPoint.X, l.EndPoint.Y, l.EndPoint.Z)
                Case TypeOf e Is Entities.LwPolyline
                    Dim p As Entities.LwPolyline = e
                    Common(e, "LWPOLYLINE", lay)
                    Pair(90, p.Vertexes.Count)
                    Pair(70, If(p.IsClosed, 1, 0))
                    If p.Elevation <> 0 Then Pair(38, p.Elevation)
                    For Each v In p.Vertexes
                        Pair(10, v.Location.X)
                        Pair(20, v.Location.Y)
                        If v.Bulge <> 0 Then Pair(42, v.Bulge)
                    Next
                Case TypeOf e Is Entities.Polyline
                    Dim p As Entities.Polyline = e
                    Common(e, "POLYLINE", lay)
                    Pair(66, 1)
                    Point(10, 0, 0)
                    Pair(70, 8 Or If(p.IsClosed, 1, 0))
                    For Each v In p.Vertexes
                        Common(e, "VERTEX", lay)
                        Point(10, v.Location.X, v.Location.Y, v.Location.Z)
                        Pair(70, 32)
                    Next
                    Common(e, "SEQEND", lay)
                Case TypeOf e Is Entities.Circle
                    Dim c As Entities.Circle = e
                    Common(e, "CIRCLE", lay)
                    Point(10, c.Center.X, c.Center.Y, c.Center.Z)
                    Pair(40, c.Radius)
                Case TypeOf e Is Entities.Arc
                    Dim a As Entities.Arc = e
                    Common(e, "ARC", lay)
                    Point(10, a.Center.X, a.Center.Y, a.Center.Z)
                    Pair(40, a.Radius)
                    Pair(50, a.StartAngle)
                    Pair(51, a.EndAngle)
                Case TypeOf e Is Entities.Text
                    Dim t As Entities.Text = e
                    Common(e, "TEXT", lay)
                    Point(10, t.Position.X, t.Position.Y, t.Position.Z)
                    Pair(40, t.Height)
                    Pair(1, t.Value)
                    If t.Rotation <> 0 Then Pair(50, t.Rotation)
                    Dim h As Integer, v As Integer
                    AlignmentCodes(t.Alignment, h, v)
                    If h <> 0 Then Pair(72, h)
                    If h <> 0 OrElse v <> 0 Then Point(11, t.Position.X, t.Position.Y, t.Position.Z)
                    If v <> 0 Then Pair(73, v)
                Case TypeOf e Is Entities.Point
                    Dim p As Entities.Point = e
                    Common(e, "POINT", lay)
                    Point(10, p.Location.X, p.Location.Y, p.Location.Z)
                Case TypeOf e Is Entities.Insert
                    Dim i As Entities.Insert = e
                    Common(e, "INSERT", lay)
                    Pair(2, i.Block.Name)
                    Point(10, i.Position.X, i.Position.Y, i.Position.Z)
                    Pair(41, i.Scale.X)
                    Pair(42, i.Scale.Y)
                    Pair(43, i.Scale.Z)
                    If i.Rotation <> 0 Then Pair(50, i.Rotation)
                Case TypeOf e Is Entities.Hatch
                    WriteHatch(e, lay)
                Case TypeOf e Is Entities.Dimension
                    Dim d As Entities.Dimension = e
                    Common(e, "DIMENSION", lay)
                    Dim dp As Vector2 = d.DefinitionPoint()
                    Point(10, dp.X, dp.Y)
                    Point(11, (d.FirstReferencePoint.X + d.SecondReferencePoint.X) / 2 + dp.X - d.FirstReferencePoint.X,
                          (d.FirstReferencePoint.Y + d.SecondReferencePoint.Y) / 2 + dp.Y - d.FirstReferencePoint.Y)
                    Pair(70, d.DimensionTypeCode)
                    If d.UserText IsNot Nothing Then Pair(1, d.UserText)
                    If d.Style IsNot Nothing Then Pair(3, d.Style.Name)
                    Point(13, d.FirstReferencePoint.X, d.FirstReferencePoint.Y)
                    Point(14, d.SecondReferencePoint.X, d.SecondReferencePoint.Y)
                    If TypeOf d Is Entities.LinearDimension Then Pair(50, CType(d, Entities.LinearDimension).Rotation)
                Case TypeOf e Is Entities.Viewport
                    Dim v As Entities.Viewport = e
                    Common(e, "VIEWPORT", lay)
                    Point(10, v.Center.X, v.Center.Y, v.Center.Z)
                    Pair(40, v.Width)
                    Pair(41, v.Height)
                    Pair(12, v.ViewCenter.X)
                    Pair(22, v.ViewCenter.Y)
                    Pair(45, v.ViewHeight)
            End Select
        End Sub

        ''' <summary>DXF horizontal (72) and vertical (73) justification codes of an alignment.</summary>
        Friend Shared Sub AlignmentCodes(a As Entities.TextAlignment, ByRef h As Integer, ByRef v As Integer)
            Dim n As Integer = a
            If n >= 20 Then
                h = n - 20
                v = 0
            Else
                h = (n - 1) Mod 3
                v = 3 - (n - 1) \ 3
            End If
        End Sub

        Private Sub WriteHatch(h As Entities.Hatch, lay As Objects.Layout)
            Common(h, "HATCH", lay)
            Point(10, 0, 0)
            Pair(210, 0.0)
            Pair(220, 0.0)
            Pair(230, 1.0)
            Pair(2, h.Pattern.Name)
            Dim solid As Boolean = h.Pattern.Name.Equals("SOLID", StringComparison.OrdinalIgnoreCase)
            Pair(70, If(solid, 1, 0))
            Pair(71, If(h.Associative, 1, 0))
            Pair(91, h.BoundaryPaths.Count)
            For Each path In h.BoundaryPaths
                Dim pts As New List(Of LwPolylineVertexData)
                ' Only polyline and line edges become boundary points, and a line gives just its
                ' start point. Arc, ellipse and spline edges, which netDxf writes as edge data,
                ' are dropped here.
                For Each edge In path.Edges
                    If TypeOf edge Is Entities.LwPolyline Then
                        For Each v In CType(edge, Entities.LwPolyline).Vertexes
                            pts.Add(New LwPolylineVertexData With {.X = v.Location.X, .Y = v.Location.Y, .Bulge = v.Bulge})
                        Next
                    ElseIf TypeOf edge Is Entities.Line Then
                        Dim l As Entities.Line = edge
                        pts.Add(New LwPolylineVertexData With {.X = l.StartPoint.X, .Y = l.StartPoint.Y})
                    End If
                Next
                ' Every path is flagged external polyline (2 Or 1), whatever edges it was built
                ' from. netDxf writes edge-type paths for non-polyline boundaries.
                Pair(92, 2 Or 1)
                Pair(72, If(pts.Any(Function(p) p.Bulge <> 0), 1, 0))
                Pair(73, 1)
                Pair(93, pts.Count)
                For Each p In pts
                    Pair(10, p.X)
                    Pair(20, p.Y)
                    If p.Bulge <> 0 Then Pair(42, p.Bulge)
                Next
                Pair(97, 0)
            Next
            Pair(75, 0)
            Pair(76, CInt(h.Pattern.Type))
            ' A non-solid pattern gets its angle and scale but zero pattern lines (78 = 0). netDxf
            ' writes the line definitions of the pattern.
            If Not solid Then
                Pair(52, h.Pattern.Angle)
                Pair(41, h.Pattern.Scale)
                Pair(77, 0)
                Pair(78, 0)
            End If
            Pair(98, 0)
        End Sub

        Private Structure LwPolylineVertexData
            Public X As Double
            Public Y As Double
            Public Bulge As Double
        End Structure
    End Class

End Namespace
