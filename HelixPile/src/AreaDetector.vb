''' <summary>
''' Keeps project area outlines in two coordinate forms: local plan nodes (x, y) and geographic
''' nodes, where y is latitude and x is longitude. It draws them either on a plan graphic or on a
''' GMap control, saves and loads them as XML, and reads geographic nodes from a delimited text
''' file. Every draw call ends in GenerateDetectionPaths, which rebuilds each shape's Detection.Path
''' from the outline just drawn, so hit tests follow the last drawn geometry. DetectAreas3D and
''' DetectProjectArea first clear Detection.IsEnabled, then set it again only on hit areas. They
''' raise the caller's WasDetected flag when any enabled state changed.
''' </summary>
Module AreaDetector

    ''' <summary>
    ''' Hit-tests every area with the same W and H and returns the indices of the areas hit, in list
    ''' order. Each area's IsEnabled flag ends up True only if that area was hit during this call.
    ''' For example, with three areas where only areas 1 and 2 are hit, the result is {1, 2}. If
    ''' area 0 was enabled before the call, it is now disabled, so WasDetected becomes True.
    ''' </summary>
    Public Function DetectAreas3D(ByRef areas As List(Of ProjectArea),
                                  ByRef W As Integer,
                                  ByRef H As Integer,
                                  ByRef WasDetected As Boolean) As Array
        '-----------------------------------------------------------------------------
        Dim i As Integer
        ' Left as Nothing until the first hit, so the function returns Nothing, not an empty
        ' array, when no area is hit or areas is Nothing.
        Dim detected() As Integer
        If areas IsNot Nothing Then
            Dim n As Integer = areas.Count - 1
            ' Records each area's enabled state before the reset, so the last loop can tell
            ' whether this call changed anything.
            Dim previous(n) As Boolean
            Dim cnt As Integer = -1
            ' Disables every area before testing, so an area left enabled from an earlier call
            ' does not stay enabled unless it is hit again.
            For i = 0 To n
                previous(i) = areas(i).Shape.Detection.IsEnabled
                areas(i).Shape.Detection.IsEnabled = False
            Next
            For i = 0 To n
                ' An exception from IsDetected is swallowed. That area then counts as not hit and
                ' stays disabled, and the remaining areas are still tested.
                Try
                    If areas(i).Shape.Detection.IsDetected(W, H) Then
                        cnt = cnt + 1
                        ' Grows the result array by one slot per hit and keeps the earlier
                        ' indices.
                        ReDim Preserve detected(cnt)
                        detected(cnt) = i
                        areas(i).Shape.Detection.IsEnabled = True
                    End If
                Catch ex As Exception

                End Try
            Next
            ' Stops at the first area whose enabled state differs. WasDetected is only ever set to
            ' True here and never cleared, so the caller must set it to False beforehand if it
            ' needs to see a change from this call alone.
            For i = 0 To n
                If previous(i) <> areas(i).Shape.Detection.IsEnabled Then
                    WasDetected = True
                    Exit For
                End If
            Next
        End If
        Return detected

    End Function

    ''' <summary>
    ''' Pairs one master outline (Shape) with any number of extra outlines (Shapes), written as
    ''' "SlaveArea". Type chooses plan or latitude drawing. It is pushed into Shape.Type only when
    ''' drawing on a map.
    ''' </summary>
    Public Class ProjectArea

        Public Name As String
        Public Shape As New AreaShape
        Public Type As Integer
        Public Const LatitudeType As Integer = 0
        Public Const PlanType As Integer = 1

        Public Shapes As New List(Of AreaShape)

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Writes the element GENNAME with the ID attribute, then the name, the type, the master
        ''' shape as "MasterInfo" and each extra shape as "SlaveArea". ReadXML expects the child
        ''' elements in this layout.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "ProjectArea")
            '********************************************
            w.WriteStartElement(GENNAME)

            w.WriteAttributeString("Αριθμος", ID)
            w.WriteElementString("Ονομασια", Name)
            ' Type is an Integer and is written as its decimal text. ReadXML converts it back
            ' implicitly.
            w.WriteElementString("Τυπος", Type)
            Me.Shape.WriteToXML(w, "0", "MasterInfo")
            For Each sla In Shapes
                sla.WriteToXML(w, "0", "SlaveArea")
            Next
            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Replaces Shape and empties Shapes before reading, so loading into an existing object
        ''' does not add to old outlines. Child elements with other names are ignored.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)

            Me.Shape = New AreaShape()
            Shapes.Clear()
            '***************************
            For Each ch As System.Xml.XmlNode In nodes
                Select Case ch.LocalName
                    Case "Ονομασια"
                        Me.Name = ch.InnerText
                    Case "MasterInfo"
                        Me.Shape.ReadXML(ch.ChildNodes)
                    Case "Τυπος"
                        ' Relies on implicit string-to-Integer conversion, so non-numeric text
                        ' throws here.
                        Me.Type = ch.InnerText
                    Case "SlaveArea"
                        Dim sla As New AreaShape()
                        sla.ReadXML(ch.ChildNodes)
                        Shapes.Add(sla)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Points the caller's variable at a new ProjectArea. The object the caller held before is
        ''' not modified.
        ''' </summary>
        Public Sub Copy(ByRef a2 As ProjectArea)

            a2 = New ProjectArea()
            a2.Name = Me.Name
            a2.Type = Me.Type
            ' AreaShape.Clone does not copy Detection, so the copy starts with a fresh detection
            ' state and no path until it is drawn.
            a2.Shape = Me.Shape.Clone
            a2.Shapes.Clear()
            For Each sa In Me.Shapes
                a2.Shapes.Add(sa.Clone)
            Next

        End Sub

        ''' <summary>
        ''' With a map control, the area type is copied into the master shape and DrawOnGMAP picks
        ''' plan or geographic drawing. Without one, only plan-type areas are drawn, and
        ''' latitude-type areas are skipped silently. Extra shapes in Shapes are never drawn here.
        ''' </summary>
        Public Sub DrawPlan(ByRef gmapCtr As GMap.NET.WindowsForms.GMapControl, ByRef pen1 As Pen, ByRef gr As Graphics,
                            ByRef TR As GraphDrawing2.GraphSettings,
                            ByRef plan_width As Integer,
                            ByRef plan_height As Integer,
                            Optional ByRef brush1 As Brush = Nothing)

            If gmapCtr IsNot Nothing Then
                ' DrawOnGMAP selects on Shape.Type, so this assignment is what makes the area's
                ' own Type decide how it is drawn.
                Me.Shape.Type = Me.Type
                Me.Shape.DrawOnGMAP(gmapCtr, pen1, gr, TR, plan_width, plan_height, brush1)
                Return
            Else
                If Me.Type = PlanType Then
                    Me.Shape.DrawOnPlan(gr, TR, pen1, plan_width, plan_height)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Single-area form of DetectAreas3D, with the same rules. The area is re-enabled only when
        ''' hit, exceptions count as a miss, and WasDetected is only set to True when the enabled
        ''' state changed. It returns False for a Nothing area without touching WasDetected.
        ''' </summary>
        Public Shared Function DetectProjectArea(ByRef area As ProjectArea,
                                                 ByRef W As Integer,
                                                 ByRef H As Integer,
                                                 ByRef WasDetected As Boolean) As Boolean
            '-----------------------------------------------------------------------------
            Dim Previousb As Boolean
            DetectProjectArea = False
            If area Is Nothing Then Return False
            Previousb = area.Shape.Detection.IsEnabled
            area.Shape.Detection.IsEnabled = False
            Try
                If area.Shape.Detection.IsDetected(W, H) Then
                    area.Shape.Detection.IsEnabled = True
                    DetectProjectArea = True
                End If
            Catch ex As Exception

            End Try

            If Previousb <> area.Shape.Detection.IsEnabled Then
                WasDetected = True
            End If

        End Function

        ''' <summary>
        ''' Serializes one area inside a "ProjectArea" wrapper element. The inner element is also
        ''' named "ProjectArea", because WriteToXML uses its default element name. readXMLString
        ''' expects this nesting.
        ''' </summary>
        Public Shared Function writeToXMLString(ByRef area As ProjectArea) As String

            Dim sb As New System.Text.StringBuilder()
            Try
                Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings()
                settings.Indent = True
                settings.IndentChars = " "

                settings.Encoding = New System.Text.UTF8Encoding
                Dim w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sb, settings)
                w.WriteStartElement("ProjectArea")
                w.WriteAttributeString("Εφαρμογη", "MathhKrieging")
                If area IsNot Nothing Then
                    ' "Area" is passed as the ID, so every area written this way carries the same
                    ' ID attribute.
                    area.WriteToXML(w, "Area")
                End If
                w.WriteEndElement()
                w.Flush()
                w.Close()
            Catch ex As Exception
                ' Any writer exception makes the result an empty string instead of partial XML.
                writeToXMLString = ""
                Exit Function
            End Try
            writeToXMLString = sb.ToString
        End Function

        ''' <summary>
        ''' Parses the nested layout made by writeToXMLString and rebuilds area from the inner
        ''' "ProjectArea" element. If no inner element is found, it still returns True and leaves
        ''' area as it was.
        ''' </summary>
        Public Shared Function readXMLString(ByRef xml As String, ByRef area As ProjectArea) As Boolean

            Try
                Dim rea As System.Xml.XmlReader =
            System.Xml.XmlReader.Create(New System.IO.StringReader(xml))
                Dim doc1 As New System.Xml.XmlDocument()
                doc1.Load(rea)
                '----------------------------
                For Each ch As System.Xml.XmlNode In doc1.SelectNodes("ProjectArea")
                    Select Case ch.LocalName
                        Case "ProjectArea"
                            For Each prch As System.Xml.XmlNode In ch.ChildNodes
                                Select Case prch.LocalName
                                    Case "ProjectArea"
                                        ' A new object is created for each inner element found, so
                                        ' when there are several, the last one read is returned.
                                        area = New ProjectArea
                                        area.ReadXML(prch.ChildNodes)
                                    Case Else

                                End Select
                            Next
                        Case Else

                    End Select
                Next

                rea.Close()

            Catch ex As Exception
                ' On any parse failure, area is set to Nothing and False is returned, so the
                ' caller does not get a half-read object.
                area = Nothing
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Replaces the master shape's geographic nodes with one node per text line. The first
        ''' field is x and the second is y. The field separator character comes from
        ''' BinaryResources.
        ''' </summary>
        Public Sub ReadFromTextFile(ByRef fileName As String)

            Dim f = FreeFile()
            ' FileOpen sits outside the Try, so a missing or locked file throws to the caller
            ' before any nodes are cleared.
            FileOpen(f, fileName, OpenMode.Input)
            Me.Shape.LatitudeNodes.Clear()
            Try

                Do Until EOF(f)
                    Dim t As String = LineInput(f)
                    ' A line with fewer than two fields, or with non-numeric text, throws. The
                    ' catch below then stops reading, and the nodes already added are kept.
                    Dim sp As String() = t.Split(ChrW(BinaryResources.GetInt(259)))
                    Dim p As New HelixPile.sNodeCl
                    p.y = sp(1)
                    p.x = sp(0)
                    Me.Shape.LatitudeNodes.Add(p)
                Loop
            Catch ex As Exception
                ' The exception is swallowed, so the file is still closed below and the partly
                ' filled node list stays.
                f = f
            End Try

            FileClose(f)

        End Sub

    End Class

    ''' <summary>
    ''' One outline in two coordinate lists. LocalNodes are plan x, y. LatitudeNodes are geographic,
    ''' with x as longitude and y as latitude. Type picks which list the grid edits and which draw
    ''' routine runs. Detection holds the hit-test path built when the shape is drawn.
    ''' </summary>
    Public Class AreaShape

        Public Name As String
        Public Type As Integer
        Public Const LatitudeType As Integer = 0
        Public Const PlanType As Integer = 1
        Public IsOpen As Boolean
        Public LocalNodes As New List(Of HelixPile.sNodeCl)
        Public LatitudeNodes As New List(Of HelixPile.sNodeCl)
        Public Detection As New PathDetection.PathShape

        ''' <summary>
        ''' Copies name, type, open flag and both node lists through sNodeCl.clone. Detection is not
        ''' copied, so the clone keeps its own new PathShape.
        ''' </summary>
        Public Function Clone() As AreaShape

            Dim NA As New AreaShape
            NA.Name = Me.Name
            NA.Type = Me.Type
            NA.IsOpen = Me.IsOpen

            For Each p In Me.LocalNodes
                Dim tp As New HelixPile.sNodeCl
                tp = p.clone
                NA.LocalNodes.Add(tp)
            Next


            For Each p In Me.LatitudeNodes
                Dim tp As New HelixPile.sNodeCl
                tp = p.clone
                NA.LatitudeNodes.Add(tp)
            Next

            Return NA

        End Function

        Public Sub New()

        End Sub

        ''' <summary>
        ''' An open shape is drawn as a polyline. A closed shape gets its last point joined back to
        ''' its first.
        ''' </summary>
        Public Sub New(ByVal openShape As Boolean)
            IsOpen = openShape
        End Sub

        ''' <summary>
        ''' Writes one edited grid cell back into the node list chosen by Type. Column 0 sets x,
        ''' column 1 sets y, and other columns are ignored. The grid's row index is used directly as
        ''' the node index, so rows must line up with the list.
        ''' </summary>
        Public Sub GetDGV(ByRef dgv As DataGridView, ByVal e As DataGridViewCellEventArgs)

            Dim cnt As Integer = e.RowIndex

            ' A negative row index, as for header cells, has no node behind it.
            If cnt < 0 Then Return
            Select Case Type
                Case LatitudeType
                    Select Case e.ColumnIndex
                        Case 0
                            Me.LatitudeNodes(cnt).x = dgv(0, cnt).Value
                        Case 1
                            Me.LatitudeNodes(cnt).y = dgv(1, cnt).Value
                    End Select
                Case PlanType
                    Select Case e.ColumnIndex
                        Case 0
                            Me.LocalNodes(cnt).x = dgv(0, cnt).Value
                        Case 1
                            Me.LocalNodes(cnt).y = dgv(1, cnt).Value
                    End Select
            End Select

        End Sub

        ''' <summary>
        ''' Writes the shape under OverWriteElementName, or under "ProjectArea" when it is empty.
        ''' Local nodes are written as "ΚΟΜΒΟΣ" and geographic nodes as "ΚΟΜΒΟΣlat". This keeps the
        ''' two lists apart when they are read back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, OverWriteElementName As String)
            '*******************************************************************
            If OverWriteElementName = "" Then
                w.WriteStartElement("ProjectArea")
            Else
                w.WriteStartElement(OverWriteElementName)
            End If


            w.WriteAttributeString("ΚΩΔΙΚΟΣ", ID)
            w.WriteElementString("ΤΥΠΟΣ", Type)
            w.WriteElementString("ΚΛΕΙΣΤΗ", IsOpen)

            Dim cnt As Integer = -1

            ' Each node's x, y and z go out as child elements that ReadXML reads back by element
            ' name.
            For Each cross In LocalNodes
                w.WriteStartElement("ΚΟΜΒΟΣ")
                w.WriteAttributeString("ΚΩΔΙΚΟΣ", cnt)
                w.WriteElementString("ΧΩΡΙΚΟΣ", cross.x)
                w.WriteElementString("ΥΨΟΜΕΤΡΙΚΟΣ", cross.y)
                w.WriteElementString("geo", cross.z)
                w.WriteEndElement()
            Next

            For Each cross In LatitudeNodes
                w.WriteStartElement("ΚΟΜΒΟΣlat")
                w.WriteAttributeString("ΚΩΔΙΚΟΣ", cnt)
                w.WriteElementString("ΧΩΡΙΚΟΣ", cross.x)
                w.WriteElementString("ΥΨΟΜΕΤΡΙΚΟΣ", cross.y)
                w.WriteElementString("geo", cross.z)
                w.WriteEndElement()
            Next


            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Empties both node lists first, then fills them in document order. A node element missing
        ''' a coordinate child keeps that coordinate at sNodeCl's default.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)

            '-------------------
            LocalNodes.Clear()
            LatitudeNodes.Clear()

            For Each ch As System.Xml.XmlNode In nodes
                Select Case ch.LocalName
                    Case "Ονομασια"
                        Me.Name = ch.InnerText
                    Case "ΤΥΠΟΣ"
                        Me.Type = ch.InnerText
                    Case "ΚΛΕΙΣΤΗ"
                        Me.IsOpen = ch.InnerText
                    Case "ΚΟΜΒΟΣ"
                        Dim np As New HelixPile.sNodeCl
                        For Each nch As System.Xml.XmlNode In ch.ChildNodes
                            Select Case nch.LocalName
                                Case "ΧΩΡΙΚΟΣ"
                                    np.x = nch.InnerText
                                Case "ΥΨΟΜΕΤΡΙΚΟΣ"
                                    np.y = nch.InnerText
                                Case "geo"
                                    np.z = nch.InnerText
                            End Select
                        Next
                        Me.LocalNodes.Add(np)

                    Case "ΚΟΜΒΟΣlat"
                        Dim np As New HelixPile.sNodeCl
                        For Each nch As System.Xml.XmlNode In ch.ChildNodes
                            Select Case nch.LocalName
                                Case "ΧΩΡΙΚΟΣ"
                                    np.x = nch.InnerText
                                Case "ΥΨΟΜΕΤΡΙΚΟΣ"
                                    np.y = nch.InnerText
                                Case "geo"
                                    np.z = nch.InnerText
                            End Select
                        Next
                        Me.LatitudeNodes.Add(np)

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Maps local nodes to pixels: X = pl_width + (x − Xmin)·XScale and Y = pl_height + (Ymax −
        ''' y)·YScale, which flips y so larger values are drawn higher. For example, Xmin 0, XScale
        ''' 2, pl_width 10 and x 5 give X 20. Ymax 100, YScale 2, pl_height 10 and y 40 give Y 130.
        ''' It draws nothing with fewer than two nodes.
        ''' </summary>
        Public Sub DrawOnPlan(ByRef gr As Graphics,
                              ByRef ShapeTr As GraphDrawing2.GraphSettings,
                              ByRef pen1 As Pen,
                              ByRef pl_width As Integer,
                              ByRef pl_height As Integer)
            '-------------------------------------------------------------------------------
            If Me.LocalNodes.Count <= 1 Then Return
            Dim gp As New Drawing2D.GraphicsPath
            Dim p(Me.LocalNodes.Count - 1) As PointF
            For a1 = 0 To Me.LocalNodes.Count - 1
                p(a1).X = pl_width + (Me.LocalNodes(a1).x - ShapeTr.Xmin) * ShapeTr.XScale
                p(a1).Y = pl_height + (ShapeTr.Ymax - Me.LocalNodes(a1).y) * ShapeTr.YScale
            Next
            gp.AddLines(p)
            ' CloseFigure joins the last point back to the first, so a closed outline gets its
            ' final edge.
            If Not IsOpen Then gp.CloseFigure()
            ' The detection path is rebuilt from this exact pixel path before drawing, so later
            ' hit tests match what is on screen.
            GenerateDetectionPaths(Me.Detection, gp, pen1)
            gr.DrawPath(pen1, gp)

        End Sub

        ''' <summary>
        ''' Converts each geographic node to control pixels through the map's projection, builds the
        ''' path, optionally fills it, and then outlines it.
        ''' </summary>
        Public Sub DrawOnPlanLatitude(ByRef GMAPCTR As GMap.NET.WindowsForms.GMapControl,
                              ByRef pen1 As Pen,
                              ByRef gr As Graphics,
                              Optional ByRef BrushOntop As Brush = Nothing)
            '-------------------------------------------------------------------------------

            If Me.LocalNodes.Count <= 1 AndAlso Me.LatitudeNodes.Count <= 1 Then Return
            Dim gp As New Drawing2D.GraphicsPath
            Dim p(Me.LatitudeNodes.Count - 1) As PointF
            For a1 = 0 To Me.LatitudeNodes.Count - 1
                Dim p1 As GMap.NET.GPoint
                ' PointLatLng takes latitude first, so y is passed as latitude and x as longitude.
                p1 = GMAPCTR.FromLatLngToLocal(New GMap.NET.PointLatLng(Me.LatitudeNodes(a1).y, Me.LatitudeNodes(a1).x))
                p(a1).X = p1.X
                p(a1).Y = p1.Y
            Next
            gp.AddLines(p)
            If Not IsOpen Then gp.CloseFigure()
            GenerateDetectionPaths(Me.Detection, gp, pen1)
            ' The fill is painted before the outline, so the outline stays visible on top of it.
            If BrushOntop IsNot Nothing Then
                gr.FillPath(BrushOntop, gp)
            End If
            gr.DrawPath(pen1, gp)

        End Sub

        ''' <summary>
        ''' Dispatches on Type: latitude shapes are drawn through the map projection, and plan
        ''' shapes through the plan scaling in ShapeTr. Any other Type value draws nothing.
        ''' </summary>
        Public Sub DrawOnGMAP(ByRef gmapctr As GMap.NET.WindowsForms.GMapControl,
                                ByRef pen1 As Pen,
                                ByRef Gr As Graphics,
                                ByRef ShapeTr As GraphDrawing2.GraphSettings,
                                ByRef width As Integer,
                                ByRef height As Integer,
                                Optional ByRef Brush1 As Brush = Nothing)
            '------------------------------------------------------------------
            Select Case Me.Type
                Case LatitudeType
                    DrawOnPlanLatitude(gmapctr, pen1, Gr, Brush1)
                Case PlanType
                    DrawOnPlan(Gr, ShapeTr, pen1, width, height)
            End Select

        End Sub

        ''' <summary>
        ''' Replaces Detection.Path with a copy of the drawn path widened by a 1-unit black pen. The
        ''' hit-test region is therefore a thin band along the outline, not the enclosed area. The
        ''' label point is set from the first local node.
        ''' </summary>
        Public Sub GenerateDetectionPaths(ByRef Detection As PathDetection.PathShape,
                                                ByRef gp As Drawing2D.GraphicsPath,
                                                ByRef pen As Pen)
            '---------------------------------------------------------------------------------------------
            Dim ps As Pen
            ps = New Pen(Color.Black, 1)
            If Me.LocalNodes.Count > 0 Then
                ' CInt rounds the coordinates to whole numbers. The label point is left unchanged
                ' when there are no local nodes.
                Detection.LabelPoint.X = CInt(Me.LocalNodes(0).x)
                Detection.LabelPoint.Y = CInt(Me.LocalNodes(0).y)
            End If

            Detection.Path = New Drawing2D.GraphicsPath
            Detection.Path.AddPath(gp, False)
            ' Widen changes Detection.Path only. gp was added as a copy, so the path drawn
            ' afterwards is unchanged.
            Detection.Path.Widen(ps)

        End Sub

        ''' <summary>
        ''' Adds up the straight-line distances between consecutive local nodes in plan units. The
        ''' loop's upper bound comes from BinaryResources. With fewer than two nodes, it returns a
        ''' value read from BinaryResources instead.
        ''' </summary>
        Public Function GetLength() As Double

            If Me.LocalNodes.Count <= 1 Then
                Return BinaryResources.GetDouble(8)
            End If
            Dim ls As Double
            For a1 = 0 To Me.LocalNodes.Count - BinaryResources.GetInt(3)
                ls = ls + Math.Sqrt((Me.LocalNodes(a1 + 1).x - Me.LocalNodes(a1).x) ^ 2 + (Me.LocalNodes(a1 + 1).y - Me.LocalNodes(a1).y) ^ 2)
            Next

            Return ls

        End Function

        ''' <summary>
        ''' Adds the segments from node 0 up to node n+1. For n = 1, that is the lengths 0→1 plus
        ''' 1→2. The caller must keep n+1 below LocalNodes.Count.
        ''' </summary>
        Public Function GetLength(ByVal n As Integer) As Double

            If Me.LocalNodes.Count <= 1 Then
                Return BinaryResources.GetDouble(8)
            End If
            Dim ls As Double
            For a1 = 0 To n
                ls = ls + Math.Sqrt((Me.LocalNodes(a1 + 1).x - Me.LocalNodes(a1).x) ^ 2 + (Me.LocalNodes(a1 + 1).y - Me.LocalNodes(a1).y) ^ 2)
            Next

            Return ls

        End Function

        ''' <summary>
        ''' Rebuilds LocalNodes from LatitudeNodes as length offsets from the project's reference
        ''' longitude and latitude. Any earlier local nodes are discarded. Plan geometry should be
        ''' refreshed this way after the geographic nodes change.
        ''' </summary>
        Public Sub SetLocalCoordinatesFromGlobal(ByRef dat As ProjectInfoHelper.ProjectInfo2)
            '----------------------------------------------------------------------------
            Me.LocalNodes.Clear()
            For Each p In Me.LatitudeNodes
                Dim cr As New HelixPile.sNodeCl
                ' The longitude conversion also receives the node's latitude (p.y), so the same
                ' longitude difference can give different x lengths at different latitudes.
                cr.x = MapDataHelpers.MapData.LongitudeToLength(p.x - CountryLookup.Project3D.MapRef.RefLongitude, dat, p.y)
                cr.y = MapDataHelpers.MapData.LatitudeToLength(p.y - CountryLookup.Project3D.MapRef.RefLatitude, dat)
                Me.LocalNodes.Add(cr.clone)
            Next

        End Sub

    End Class

End Module
