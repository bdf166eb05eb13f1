' Replacement for the netDxf drawing-file library (not the real library): reads ASCII DXF into a
' DxfDocument: view centre and height (HEADER), layers (TABLES), user blocks (BLOCKS), layouts
' (OBJECTS) and the LINE, LWPOLYLINE, POLYLINE/VERTEX, CIRCLE, ARC, TEXT, POINT and INSERT
' entities. Other entities are skipped.
Namespace Global.netDxf

    Friend Class DxfReader
        Private ReadOnly codes As New List(Of Integer)
        Private ReadOnly values As New List(Of String)
        Private pos As Integer
        Private ReadOnly doc As New DxfDocument
        Private ReadOnly pendingInserts As New List(Of KeyValuePair(Of Entities.Insert, String))

        Public Sub New(lines As String())
            Dim i As Integer = 0
            While i + 1 < lines.Length
                Dim c As Integer
                If Not Integer.TryParse(lines(i).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, c) Then Throw New FormatException("Not a DXF group code at line " & (i + 1))
                codes.Add(c)
                values.Add(lines(i + 1).Trim())
                i += 2
            End While
            If codes.Count = 0 Then Throw New FormatException("Empty DXF file")
        End Sub

        Private ReadOnly Property Code As Integer
            Get
                Return If(pos < codes.Count, codes(pos), 0)
            End Get
        End Property
        Private ReadOnly Property Value As String
            Get
                Return If(pos < values.Count, values(pos), "EOF")
            End Get
        End Property
        Public Function Read() As DxfDocument
            While pos < codes.Count
                If Code = 0 AndAlso Value = "SECTION" Then
                    pos += 1
                    Dim name As String = Value
                    pos += 1
                    Select Case name
                        ' Only $VIEWCTR and $VIEWSIZE are kept (see ReadHeader). $ACADVER and the
                        ' other header variables that netDxf reads into the document are passed
                        ' over, so the file's version is never checked here.
                        Case "HEADER" : ReadHeader()
                        Case "TABLES" : ReadTables()
                        Case "BLOCKS" : ReadBlocks()
                        Case "ENTITIES" : ReadEntities(Nothing)
                        Case "OBJECTS" : ReadObjects()
                        Case Else : SkipToEndSec()
                    End Select
                ElseIf Code = 0 AndAlso Value = "EOF" Then
                    Exit While
                Else
                    pos += 1
                End If
            End While
            For Each p In pendingInserts
                Dim b = doc.Blocks(p.Value)
                If b Is Nothing Then b = doc.Blocks.Add(New Blocks.Block(p.Value))
                p.Key.Block = b
            Next
            Return doc
        End Function

        Private Sub SkipToEndSec()
            While pos < codes.Count AndAlso Not (Code = 0 AndAlso Value = "ENDSEC")
                pos += 1
            End While
            pos += 1
        End Sub

        ''' <summary>The group pairs of one record, up to the next group 0.</summary>
        Private Function Record() As List(Of KeyValuePair(Of Integer, String))
            Dim r As New List(Of KeyValuePair(Of Integer, String))
            pos += 1
            While pos < codes.Count AndAlso Code <> 0
                r.Add(New KeyValuePair(Of Integer, String)(Code, Value))
                pos += 1
            End While
            Return r
        End Function

        Private Shared Function Num(r As List(Of KeyValuePair(Of Integer, String)), c As Integer, Optional def As Double = 0) As Double
            For Each p In r
                If p.Key = c Then Return Double.Parse(p.Value, NumberStyles.Float, CultureInfo.InvariantCulture)
            Next
            Return def
        End Function
        Private Shared Function Str(r As List(Of KeyValuePair(Of Integer, String)), c As Integer, Optional def As String = Nothing) As String
            For Each p In r
                If p.Key = c Then Return p.Value
            Next
            Return def
        End Function

        ''' <summary>Reads the view centre and height; other header variables are skipped.</summary>
        Private Sub ReadHeader()
            While pos < codes.Count AndAlso Not (Code = 0 AndAlso Value = "ENDSEC")
                If Code = 9 AndAlso (Value = "$VIEWCTR" OrElse Value = "$VIEWSIZE") Then
                    Dim name = Value
                    Dim r As New List(Of KeyValuePair(Of Integer, String))
                    pos += 1
                    While pos < codes.Count AndAlso Code <> 9 AndAlso Code <> 0
                        r.Add(New KeyValuePair(Of Integer, String)(Code, Value))
                        pos += 1
                    End While
                    If name = "$VIEWCTR" Then doc.Viewport.ViewCenter = New Vector2(Num(r, 10), Num(r, 20)) Else doc.Viewport.ViewHeight = Num(r, 40, 1)
                Else
                    pos += 1
                End If
            End While
            pos += 1
        End Sub

        Private Sub ReadTables()
            While pos < codes.Count AndAlso Not (Code = 0 AndAlso Value = "ENDSEC")
                ' Only LAYER records are read from TABLES. Line types, text styles, dimension
                ' styles and the other tables that netDxf reads are skipped. Each layer's line
                ' type is rebuilt from its name alone, with no dash pattern.
                If Code = 0 AndAlso Value = "LAYER" Then
                    Dim r = Record()
                    Dim l As New Tables.Layer(Str(r, 2, "0"))
                    Dim colour As Integer = CInt(Num(r, 62, 7))
                    l.IsVisible = colour >= 0
                    l.Color = New AciColor(CShort(Math.Abs(colour)))
                    Dim flags As Integer = CInt(Num(r, 70))
                    l.IsFrozen = (flags And 1) <> 0
                    l.IsLocked = (flags And 4) <> 0
                    l.LineType = New Tables.LineType(Str(r, 6, "Continuous"))
                    l.Lineweight = New Lineweight(CShort(Num(r, 370, -3)))
                    Dim known = doc.Layers.FirstOrDefault(Function(x) x.Name.Equals(l.Name, StringComparison.OrdinalIgnoreCase))
                    If known IsNot Nothing Then doc.Layers.Remove(known)
                    doc.Layers.Add(l)
                Else
                    pos += 1
                End If
            End While
            pos += 1
        End Sub

        Private Sub ReadBlocks()
            While pos < codes.Count AndAlso Not (Code = 0 AndAlso Value = "ENDSEC")
                If Code = 0 AndAlso Value = "BLOCK" Then
                    Dim r = Record()
                    Dim name As String = Str(r, 2, "")
                    Dim b As New Blocks.Block(name)
                    ReadEntities(b)
                    If Not name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) AndAlso
                       Not name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase) AndAlso
                       doc.Blocks(name) Is Nothing Then doc.Blocks.Add(b)
                Else
                    pos += 1
                End If
            End While
            pos += 1
        End Sub

        Private Sub ReadObjects()
            While pos < codes.Count AndAlso Not (Code = 0 AndAlso Value = "ENDSEC")
                ' A layout keeps only its name. The plot settings and other layout data that
                ' netDxf reads are dropped.
                If Code = 0 AndAlso Value = "LAYOUT" Then
                    Dim r = Record()
                    Dim name As String = Str(r, 1)
                    If Not String.IsNullOrEmpty(name) Then doc.Layouts.Add(New Objects.Layout(name))
                Else
                    pos += 1
                End If
            End While
            pos += 1
        End Sub

        ''' <summary>Reads entities up to ENDSEC (owner Nothing: the layouts) or ENDBLK (owner a block).</summary>
        Private Sub ReadEntities(owner As Blocks.Block)
            While pos < codes.Count
                If Code <> 0 Then
                    pos += 1
                    Continue While
                End If
                Dim kind As String = Value
                If kind = "ENDSEC" OrElse kind = "ENDBLK" Then
                    If kind = "ENDBLK" Then Record() Else pos += 1
                    Return
                End If
                Dim r = Record()
                Dim e As Entities.EntityObject = Nothing
                ' Entity kinds not named here, such as HATCH, DIMENSION, MTEXT or VIEWPORT, leave
                ' e at Nothing and are skipped by the check below. netDxf reads all of them into
                ' the document.
                Select Case kind
                    Case "LINE"
                        e = New Entities.Line(New Vector3(Num(r, 10), Num(r, 20), Num(r, 30)), New Vector3(Num(r, 11), Num(r, 21), Num(r, 31)))
                    Case "CIRCLE"
                        e = New Entities.Circle(New Vector3(Num(r, 10), Num(r, 20), Num(r, 30)), Num(r, 40))
                    Case "ARC"
                        e = New Entities.Arc(New Vector3(Num(r, 10), Num(r, 20), Num(r, 30)), Num(r, 40), Num(r, 50), Num(r, 51))
                    Case "POINT"
                        e = New Entities.Point(New Vector3(Num(r, 10), Num(r, 20), Num(r, 30)))
                    Case "TEXT"
                        ' TEXT keeps only its value, position, height, rotation and alignment. The
                        ' width factor, oblique angle and text style, which netDxf reads, are not
                        ' taken from the record.
                        Dim t As New Entities.Text(Str(r, 1, ""), New Vector3(Num(r, 10), Num(r, 20), Num(r, 30)), Num(r, 40, 1))
                        t.Rotation = Num(r, 50)
                        Dim h As Integer = CInt(Num(r, 72)), v As Integer = CInt(Num(r, 73))
                        If h >= 0 AndAlso h <= 2 AndAlso v >= 0 AndAlso v <= 3 Then
                            t.Alignment = If(v = 0, 20 + h, (3 - v) * 3 + h + 1)
                        End If
                        e = t
                    Case "LWPOLYLINE"
                        Dim verts As New List(Of Entities.LwPolylineVertex)
                        Dim x As Double = 0
                        For Each p In r
                            Select Case p.Key
                                Case 10 : x = Double.Parse(p.Value, NumberStyles.Float, CultureInfo.InvariantCulture)
                                Case 20 : verts.Add(New Entities.LwPolylineVertex(x, Double.Parse(p.Value, NumberStyles.Float, CultureInfo.InvariantCulture)))
                                Case 42 : If verts.Count > 0 Then verts(verts.Count - 1).Bulge = Double.Parse(p.Value, NumberStyles.Float, CultureInfo.InvariantCulture)
                            End Select
                        Next
                        Dim pl As New Entities.LwPolyline(verts, (CInt(Num(r, 70)) And 1) <> 0)
                        pl.Elevation = Num(r, 38)
                        e = pl
                    Case "POLYLINE"
                        Dim pts As New List(Of Vector3)
                        While pos < codes.Count AndAlso Code = 0 AndAlso Value = "VERTEX"
                            Dim vr = Record()
                            pts.Add(New Vector3(Num(vr, 10), Num(vr, 20), Num(vr, 30)))
                        End While
                        If pos < codes.Count AndAlso Code = 0 AndAlso Value = "SEQEND" Then Record()
                        e = New Entities.Polyline(pts, (CInt(Num(r, 70)) And 1) <> 0)
                    Case "INSERT"
                        Dim ins As New Entities.Insert(Nothing, New Vector3(Num(r, 10), Num(r, 20), Num(r, 30)))
                        ins.Scale = New Vector3(Num(r, 41, 1), Num(r, 42, 1), Num(r, 43, 1))
                        ins.Rotation = Num(r, 50)
                        pendingInserts.Add(New KeyValuePair(Of Entities.Insert, String)(ins, Str(r, 2, "")))
                        e = ins
                End Select
                If e Is Nothing Then Continue While

                e.Layer = doc.RegisterLayer(New Tables.Layer(Str(r, 8, "0")))
                e.Color = New AciColor(CShort(Num(r, 62, 256)))
                e.LineType = New Tables.LineType(Str(r, 6, "ByLayer"))
                e.LineTypeScale = Num(r, 48, 1)
                e.Lineweight = New Lineweight(CShort(Num(r, 370, -1)))
                If owner IsNot Nothing Then
                    e.Owner = owner
                    owner.Entities.Add(e)
                Else
                    Dim layoutName As String = Str(r, 410, Nothing)
                    If layoutName Is Nothing Then layoutName = If(Num(r, 67) = 1, "Layout1", DxfDocument.ModelLayoutName)
                    Dim lay = doc.Layouts.Add(New Objects.Layout(layoutName))
                    e.Owner = lay.AssociatedBlock
                    lay.AssociatedBlock.Entities.Add(e)
                End If
            End While
        End Sub

    End Class

End Namespace
