' Turns a user-drawn outer outline and any inner outlines into mesh segments, splits the enclosed
' region into separate areas along the inner outlines, and breaks the outlines into lining
' sections between crossing points. Every node is drawn from one private pool, so coincident
' vertices share an id and later steps compare ids rather than coordinates. SubdivideAreas runs
' the whole chain: polylines become polygons, polygons become segments, crossings are inserted,
' areas are split, sections are cut and inactive areas are dropped. The class also copies itself,
' reads and writes XML, rescales units, supplies drawing coordinates and maps a flat model index
' to an area or lining item.
Imports System.Xml
Partial Class genericTunnelSection
    ''' <summary>
    ''' Set to True by the constructor and carried by both copy methods; no other code here reads or
    ''' changes it.
    ''' </summary>
    Public IsFilled As Boolean
    ''' <summary>
    ''' Stays False until SubdivideAreas finishes; it is written to XML as showBoundary and read
    ''' back from it.
    ''' </summary>
    Public SectionIsGenerated As Boolean
    Public ExternalPolyline As UserPolyline
    Public InternalPolylines As List(Of UserPolyline)
    ''' <summary>
    ''' Cached result of ExternalUserToLinear, used by createExternalPolySegment; it is never copied
    ''' or written to XML.
    ''' </summary>
    Dim externalpolygon As polygon
    Dim internalPolygons As List(Of polygon)
    Public ExternalSegment As MeshPolySegment
    ''' <summary>
    ''' Shared node pool. CheckIfExistingElseNewPoint gives each new node an id equal to its index,
    ''' so points(id) finds the node for any id in the segments.
    ''' </summary>
    Dim points As List(Of MeshNode)
    ''' <summary>
    ''' One mesh segment per internal polygon, in the same order, rebuilt by
    ''' createInternalPolySegments after the pool is cleared.
    ''' </summary>
    Dim segments As List(Of MeshPolySegment)
    ''' <summary>
    ''' Regions left after subdivision; during SubdivideAreas an entry whose Active flag is False
    ''' has been split and is removed at the end.
    ''' </summary>
    Public Areas As List(Of MeshPolySegment)
    Public ExternalSections As List(Of PolySection) 'external
    Public InternalSections As List(Of PolySection) 'internal

    'these variables are used to scale subdivs in the nonlinear tunnel visualization form
    Public Lmax As Double
    Dim soilLossAreas() As List(Of soilLossArea)

    Public Sub New()
        IsFilled = True
        SectionIsGenerated = False
        ExternalPolyline = New UserPolyline
        InternalPolylines = New List(Of UserPolyline)
        externalpolygon = New polygon
        internalPolygons = New List(Of polygon)
        ExternalSegment = New MeshPolySegment
        points = New List(Of MeshNode)
        segments = New List(Of MeshPolySegment)

        Areas = New List(Of MeshPolySegment)

        ExternalSections = New List(Of PolySection)
        InternalSections = New List(Of PolySection)

        ' Lmax starts from a fixed constant and is later recomputed by CalculateScaleControlSegs
        ' or read from XML.
        Lmax = NumericConstants.GetDouble(85)
    End Sub
    ''' <summary>
    ''' Replaces the polylines with copies of a's; Areas and both section lists get copies appended
    ''' to whatever they already hold.
    ''' </summary>
    Public Sub copyfrom(ByVal a As genericTunnelSection)
        Me.SectionIsGenerated = a.SectionIsGenerated
        Me.IsFilled = a.IsFilled
        Me.ExternalPolyline = CType(a.ExternalPolyline.copyme, UserPolyline)
        Me.InternalPolylines.Clear()
        For i = 0 To a.InternalPolylines.Count - 1
            Me.InternalPolylines.Add(CType(a.InternalPolylines(i).copyme, UserPolyline))
        Next
        For i = 0 To a.Areas.Count - 1
            Me.Areas.Add(a.Areas(i).copyme)
        Next
        For i = 0 To a.ExternalSections.Count - 1
            Me.ExternalSections.Add(CType(a.ExternalSections(i).copyme, PolySection))
        Next
        For i = 0 To a.InternalSections.Count - 1
            Me.InternalSections.Add(CType(a.InternalSections(i).copyme, PolySection))
        Next
    End Sub
    ''' <summary>
    ''' Builds a new section holding copies of the public state; unlike copyfrom it also carries
    ''' Lmax and ExternalSegment. The private pool, polygons and segments are not copied, so
    ''' SubdivideAreas or CreateExternalInternalPolys must run before the copy is subdivided again.
    ''' </summary>
    Public Function copyme()
        Dim tns As New genericTunnelSection
        tns.SectionIsGenerated = Me.SectionIsGenerated
        tns.IsFilled = Me.IsFilled
        tns.Lmax = Me.Lmax
        tns.ExternalPolyline = CType(Me.ExternalPolyline.copyme, UserPolyline)
        For i = 0 To Me.InternalPolylines.Count - 1
            tns.InternalPolylines.Add(CType(Me.InternalPolylines(i).copyme, UserPolyline))
        Next
        tns.ExternalSegment = Me.ExternalSegment.copyme
        For i = 0 To Me.Areas.Count - 1
            tns.Areas.Add(Me.Areas(i).copyme)
        Next
        For i = 0 To Me.ExternalSections.Count - 1
            tns.ExternalSections.Add(CType(Me.ExternalSections(i).copyme, PolySection))
        Next
        For i = 0 To Me.InternalSections.Count - 1
            tns.InternalSections.Add(CType(Me.InternalSections(i).copyme, PolySection))
        Next
        Return tns
    End Function
    ''' <summary>
    ''' All five arguments are outputs. The bounding box of every external and internal section node
    ''' gives the two scales, the fit factor for a drawing area of wX by wY, and a new Lmax.
    ''' </summary>
    Public Sub CalculateScaleControlSegs(ByRef LiningScale As Double, ByRef ExcavationScale As Double, ByRef fitting_scale As Double, ByRef wX As Double, ByRef wY As Double)
        ' The box starts from fixed seed values and is only widened by the loops, so the seeds
        ' always lie inside it.
        Dim liningxmin As Double = NumericConstants.GetDouble(320)
        Dim liningxmax As Double = NumericConstants.GetDouble(676)
        Dim liningymin As Double = NumericConstants.GetDouble(320)
        Dim liningymax As Double = NumericConstants.GetDouble(676)
        For j = 0 To ExternalSections.Count - 1
            For i = 0 To ExternalSections(j).Segment.Nodes.Count - 1
                liningxmin = Math.Min(liningxmin, ExternalSections(j).Segment.Nodes(i).x)
                liningxmax = Math.Max(liningxmax, ExternalSections(j).Segment.Nodes(i).x)
                liningymin = Math.Min(liningymin, ExternalSections(j).Segment.Nodes(i).y)
                liningymax = Math.Max(liningymax, ExternalSections(j).Segment.Nodes(i).y)
            Next
        Next
        For j = 0 To InternalSections.Count - 1
            For i = 0 To InternalSections(j).Segment.Nodes.Count - 1
                liningxmin = Math.Min(liningxmin, InternalSections(j).Segment.Nodes(i).x)
                liningxmax = Math.Max(liningxmax, InternalSections(j).Segment.Nodes(i).x)
                liningymin = Math.Min(liningymin, InternalSections(j).Segment.Nodes(i).y)
                liningymax = Math.Max(liningymax, InternalSections(j).Segment.Nodes(i).y)
            Next
        Next
        ' Each scale is the sum of the box's two bounds on one axis divided by a constant, which
        ' gives a value that follows the box centre.
        LiningScale = (liningxmin + liningxmax) / NumericConstants.GetDouble(11)
        ExcavationScale = (liningymin + liningymax) / NumericConstants.GetDouble(11)
        ' The smaller of the two ratios is used, so the drawing fits on the tighter axis; a box
        ' with zero width or height makes that ratio infinite in Double arithmetic.
        fitting_scale = Math.Min(NumericConstants.GetDouble(247) * wX / (liningxmax - liningxmin), NumericConstants.GetDouble(247) * wY / (liningymax - liningymin))
        ' Example: x from 0 to 10 and y from 0 to 4 gives a combined extent of 14, divided by the
        ' constant.
        Lmax = ((liningxmax - liningxmin) + (liningymax - liningymin)) / NumericConstants.GetDouble(11)
    End Sub
    ''' <summary>
    ''' Writes a TunnelSection element whose child order matches the names ReadFromXML switches on;
    ''' the same ID is passed to every child writer.
    ''' </summary>
    Public Sub WriteToXML(ByRef v As XmlWriter, ByRef ID As String)
        v.WriteStartElement("TunnelSection")
        v.WriteAttributeString("ID", ID)
        ' The element name showBoundary holds SectionIsGenerated, and ScaleNonlinearTunnels holds
        ' Lmax.
        v.WriteElementString("showBoundary", CStr(SectionIsGenerated))
        v.WriteElementString("ScaleNonlinearTunnels", CStr(Lmax))

        ' The external polyline goes through WriteToXMLex and each internal one through
        ' WriteToXML.
        ExternalPolyline.WriteToXMLex(v, ID)
        Dim indx As Integer
        For indx = 0 To InternalPolylines.Count - 1
            InternalPolylines(indx).WriteToXML(v, ID)
        Next
        ExternalSegment.WriteToXML("outerSegment", v, ID)
        For i = 0 To Areas.Count - 1
            Areas(i).WriteToXML(v, ID)
        Next
        For i = 0 To ExternalSections.Count - 1
            ExternalSections(i).WriteToXML("liningSegment", v, ID)
        Next
        For i = 0 To InternalSections.Count - 1
            InternalSections(i).WriteToXML("liningSegmentinternal", v, ID)
        Next
        v.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Takes the children of a TunnelSection element and dispatches on each child's local name;
    ''' names that no case lists are ignored.
    ''' </summary>
    Sub ReadFromXML(ByRef xl As System.Xml.XmlNodeList)
        ' Only these two lists are emptied first; the section lists are appended to.
        InternalPolylines.Clear()
        Areas.Clear()
        For Each x As XmlNode In xl
            Select Case x.LocalName
                Case "showBoundary"
                    SectionIsGenerated = CBool(x.InnerText)
                Case "ScaleNonlinearTunnels"
                    Lmax = CDbl(x.InnerText)
                Case "UserPolyline"
                    ExternalPolyline.ReadFromXML(x.ChildNodes)
                Case "UserPolyline"
                    Dim g As New UserPolyline
                    g.ReadFromXML(x.ChildNodes)
                    InternalPolylines.Add(g)
                Case "outerSegment"
                    Dim ss As New MeshPolySegment
                    ss.ReadFromXML(x.ChildNodes)
                    ExternalSegment = ss
                Case "subdividedSegment"
                    Dim ss As New MeshPolySegment
                    ss.ReadFromXML(x.ChildNodes)
                    Areas.Add(ss)
                Case "liningSegment"
                    Dim ss As New PolySection
                    ss.ReadFromXML(x.ChildNodes)
                    ExternalSections.Add(ss)
                Case "liningSegmentinternal"
                    Dim ss As New PolySection
                    ss.ReadFromXML(x.ChildNodes)
                    InternalSections.Add(ss)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' The first vertex is taken as is. Each later vertex extends the coordinate lists through its
    ''' own addxy, which is given the previous vertex's coordinates, and the result becomes
    ''' externalpolygon.
    ''' </summary>
    Sub ExternalUserToLinear()
        Dim xlocs As New List(Of Double)
        Dim ylocs As New List(Of Double)
        For i = 0 To Me.ExternalPolyline.pointlist.Count - 1
            If i = 0 Then
                xlocs.Add(Me.ExternalPolyline.pointlist(i).x)
                ylocs.Add(Me.ExternalPolyline.pointlist(i).y)
            Else
                Me.ExternalPolyline.pointlist(i).addxy(xlocs, ylocs, Me.ExternalPolyline.pointlist(i - 1).x, Me.ExternalPolyline.pointlist(i - 1).y)
            End If
        Next
        externalpolygon = New polygon(xlocs, ylocs)
    End Sub
    ''' <summary>
    ''' Same conversion as ExternalUserToLinear, applied to each internal polyline in turn;
    ''' internalPolygons is rebuilt in polyline order.
    ''' </summary>
    Sub InternalUserToLinear()
        internalPolygons.Clear()
        For k = 0 To Me.InternalPolylines.Count - 1
            Dim xlocs As New List(Of Double)
            Dim ylocs As New List(Of Double)
            For i = 0 To Me.InternalPolylines(k).pointlist.Count - 1
                If i = 0 Then
                    xlocs.Add(Me.InternalPolylines(k).pointlist(i).x)
                    ylocs.Add(Me.InternalPolylines(k).pointlist(i).y)
                Else
                    Me.InternalPolylines(k).pointlist(i).addxy(xlocs, ylocs, Me.InternalPolylines(k).pointlist(i - 1).x, Me.InternalPolylines(k).pointlist(i - 1).y)
                End If
            Next
            internalPolygons.Add(New polygon(xlocs, ylocs))
        Next
    End Sub

    ''' <summary>
    ''' Passes a unchanged to every area, external section and internal section.
    ''' </summary>
    Public Sub redimStg(a)
        For js = 0 To Areas.Count - 1
            Areas(js).redimStg(a)
        Next
        For i = 0 To ExternalSections.Count - 1
            ExternalSections(i).redimStg(a)
        Next
        For i = 0 To InternalSections.Count - 1
            InternalSections(i).redimStg(a)
        Next
    End Sub
    ''' <summary>
    ''' Cuts the outer segment, then each internal segment, into runs that end at nodes flagged
    ''' IntersectNode. Example: nodes N0 to N5 with N2 and N4 flagged give runs N0-N2, N2-N4 and
    ''' N4-N5.
    ''' </summary>
    Sub subdivideSegments()

        ExternalSections.Clear()
        Dim s As New PolySection
        ' A flagged node closes the current run and also starts the next one, so neighbouring
        ' sections share that node.
        For i = 0 To ExternalSegment.Nodes.Count - 1
            s.Segment.Nodes.Add(ExternalSegment.Nodes(i))
            ' The count test keeps a flagged first node from producing a section with one node.
            If ExternalSegment.Nodes(i).IntersectNode = True And s.Segment.Nodes.Count > 1 Then
                ExternalSections.Add(CType(s.copyme, PolySection))
                s.Segment = New MeshPolySegment
                s.Segment.Nodes.Add(ExternalSegment.Nodes(i))
            End If
        Next
        ' Nodes after the last flagged node form a final run; a lone leftover node is dropped.
        If s.Segment.Nodes.Count > 1 Then
            ExternalSections.Add(CType(s.copyme, PolySection))
        End If
        ' Each internal segment starts a fresh run, so no section spans two segments.
        InternalSections.Clear()
        For j = 0 To segments.Count - 1
            s = New PolySection
            For i = 0 To segments(j).Nodes.Count - 1
                s.Segment.Nodes.Add(segments(j).Nodes(i))
                If segments(j).Nodes(i).IntersectNode = True And s.Segment.Nodes.Count > 1 Then
                    InternalSections.Add(CType(s.copyme, PolySection))
                    s.Segment = New MeshPolySegment
                    s.Segment.Nodes.Add(segments(j).Nodes(i))
                End If
            Next
            If s.Segment.Nodes.Count > 1 Then
                InternalSections.Add(CType(s.copyme, PolySection))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the polygons and mesh segments without computing crossings or splitting areas.
    ''' </summary>
    Public Sub CreateExternalInternalPolys()

        ExternalUserToLinear()
        InternalUserToLinear()

        ' Clearing the pool restarts ids at 0; it must happen before the segments are built so ids
        ' still match positions in points.
        Me.points.Clear()
        Me.segments.Clear()
        Me.createExternalPolySegment()
        Me.createInternalPolySegments()
    End Sub
    ''' <summary>
    ''' The full subdivision pass; each step relies on the one before it, so the order of the calls
    ''' must stay as written.
    ''' </summary>
    Public Sub SubdivideAreas()
        ExternalUserToLinear()
        InternalUserToLinear()

        Me.points.Clear()
        Me.segments.Clear()
        Me.createExternalPolySegment()
        Me.createInternalPolySegments()
        ' Inserts crossing nodes into ExternalSegment and segments and flags them, which the area
        ' split and subdivideSegments both depend on.
        Me.calculateInterfacePoints()

        Me.Areas.Clear()
        ' The outer outline is the first area, to be split by each internal segment in turn.
        Areas.Add(CType(ExternalSegment.copyme, MeshPolySegment))

        ' New pieces are collected in addedSegs and appended only after the inner loop, so a piece
        ' made by segment i is not split again by that same segment.
        For i = 0 To segments.Count - 1
            Dim addedSegs As New List(Of MeshPolySegment)
            For j = 0 To Areas.Count - 1
                If Areas(j).Active = True Then
                    Dim nodes As New List(Of MeshNode)
                    ' Walking the area's nodes in order puts the shared nodes in nodes in the
                    ' order the area meets them, which DivideAreaWithSegment expects.
                    For k = 0 To Areas(j).Nodes.Count - 1
                        For ii = 0 To segments(i).Nodes.Count - 1
                            If segments(i).Nodes(ii).id = Areas(j).Nodes(k).id Then
                                nodes.Add(segments(i).Nodes(ii))
                            End If
                        Next
                    Next
                    ' A split happens only when exactly two of the segment's nodes lie on the
                    ' area; zero, one or more than two leave the area whole.
                    If nodes.Count = 2 Then
                        Me.DivideAreaWithSegment(Areas(j), segments(i), nodes, addedSegs)
                        ' The split area is marked inactive rather than removed, so the indices j
                        ' keep pointing at the same areas during the loop.
                        Areas(j).Active = False
                    End If
                End If
            Next
            For j = 0 To addedSegs.Count - 1
                Areas.Add(CType(addedSegs(j), MeshPolySegment))
            Next
        Next
        ' Run after the split so the flags set by calculateInterfacePoints are used for cutting
        ' the sections.
        subdivideSegments()

        ' Index advances only when nothing is removed, because RemoveAt shifts the following areas
        ' down by one.
        Dim index As Integer = 0
        Do Until index > Areas.Count - 1
            If Areas(index).Active = False Then
                Areas.RemoveAt(index)
            Else
                index += 1
            End If
        Loop

        SectionIsGenerated = True
    End Sub
    ''' <summary>
    ''' Splits area along the part of segment between nodes(0) and nodes(1) and appends both pieces
    ''' to newAreas. Example: area ids 0,1,2,3 with the segment path 1,7,3 gives t1 = 0,1,7,3 and t2
    ''' = 3,7,1,2,3.
    ''' </summary>
    Sub DivideAreaWithSegment(ByRef area As MeshPolySegment, ByRef segment As MeshPolySegment, ByVal nodes As List(Of MeshNode), ByRef newAreas As List(Of MeshPolySegment))

        'check if nodes(0) or nodes(1) comes first in segment.
        Dim t1 As New MeshPolySegment
        ' t1 keeps the area nodes outside the two shared nodes and t2 keeps the nodes between
        ' them; both take the cut path.
        Dim t2 As New MeshPolySegment
        Dim segmentnodes As New List(Of MeshNode)
        Dim flipsegment As Boolean = False
        Dim id1, id2 As Integer
        ' Finds where the two shared nodes sit in segment; if an id occurs more than once, the
        ' last match wins.
        For i = 0 To segment.Nodes.Count - 1
            If segment.Nodes(i).id = nodes(0).id Then
                id1 = i
            End If
            If segment.Nodes(i).id = nodes(1).id Then
                id2 = i
            End If
        Next
        ' Mirroring the indices for the reversed list keeps id1 no greater than id2. Example: five
        ' nodes, id1 = 3 and id2 = 1 become id1 = 1 and id2 = 3.
        If id2 < id1 Then
            flipsegment = True
            id1 = segment.Nodes.Count - 1 - id1
            id2 = segment.Nodes.Count - 1 - id2
        End If
        ' segmentnodes is segment in the order used by id1 and id2, reversed when needed.
        For i = 0 To segment.Nodes.Count - 1
            If flipsegment = True Then
                segmentnodes.Add(segment.Nodes(segment.Nodes.Count - 1 - i))
            Else
                segmentnodes.Add(segment.Nodes(i))
            End If
        Next

        ' Stage 1 fills t1 up to nodes(0), stage 2 fills t2 up to nodes(1), and stage 3 sends the
        ' rest to t1.
        Dim stage As Integer = 1
        For i = 0 To area.Nodes.Count - 1
            If stage = 1 Then
                If area.Nodes(i).id = nodes(0).id Then
                    ' The area's own node at nodes(0) is replaced by the cut path: forward into t1
                    ' and backward into t2, so t2 starts at nodes(1).
                    For j = id1 To id2
                        t1.Nodes.Add(segmentnodes(j))
                        t2.Nodes.Add(segmentnodes(id2 - (j - id1)))
                    Next
                    stage = 2
                Else
                    t1.Nodes.Add(area.Nodes(i))
                End If
            ElseIf stage = 2 Then
                ' t2 is closed with the node at id2, which has the id of nodes(1) and of t2's
                ' first node; the area's node at nodes(1) is not added to t1, whose cut path
                ' already ends there.
                If area.Nodes(i).id = nodes(1).id Then
                    t2.Nodes.Add(segmentnodes(id2))
                    stage = 3
                Else
                    t2.Nodes.Add(area.Nodes(i))
                End If
            ElseIf stage = 3 Then
                ' If nodes(1) never follows nodes(0) in the area, stage 3 is not reached and t1
                ' gets no trailing nodes.
                t1.Nodes.Add(area.Nodes(i))
            End If
        Next
        ' Both pieces are added even if one of them came out short.
        newAreas.Add(t1)
        newAreas.Add(t2)
    End Sub

    ''' <summary>
    ''' Checks the outer segment against every internal segment, then each unordered pair of
    ''' internal segments once.
    ''' </summary>
    Sub calculateInterfacePoints()

        For j = 0 To segments.Count - 1
            findInterfaces(ExternalSegment, segments(j))
        Next
        ' Starting i at j + 1 skips self-pairs and pairs already checked.
        For j = 0 To segments.Count - 1
            For i = j + 1 To segments.Count - 1
                findInterfaces(segments(j), segments(i))
            Next
        Next
    End Sub
    Sub sortinternalsegments()

    End Sub
    ''' <summary>
    ''' One node per polygon vertex, with its id taken from the pool so vertices at coinciding
    ''' coordinates share an id.
    ''' </summary>
    Sub createExternalPolySegment()
        Dim t As New List(Of MeshNode)
        For i = 0 To externalpolygon.points2d.Count - 1
            Dim x = externalpolygon.XAt(i)
            Dim y = externalpolygon.YAt(i)
            ' The node gets the pooled id but is a separate MeshNode object from the one in
            ' points, so flags must be set on both.
            t.Add(New MeshNode(CheckIfExistingElseNewPoint(x, y), x, y, 0))
        Next
        ExternalSegment = New MeshPolySegment(t)
    End Sub
    ''' <summary>
    ''' Built after the outer segment, so internal vertices that coincide with outer vertices reuse
    ''' the outer ids; SubdivideAreas detects shared nodes through this.
    ''' </summary>
    Sub createInternalPolySegments()
        For j = 0 To internalPolygons.Count - 1
            Dim t As New List(Of MeshNode)
            For i = 0 To internalPolygons(j).points2d.Count - 1
                Dim x = internalPolygons(j).XAt(i)
                Dim y = internalPolygons(j).YAt(i)
                t.Add(New MeshNode(CheckIfExistingElseNewPoint(x, y), x, y, 0))
            Next
            segments.Add(New MeshPolySegment(t))
        Next
    End Sub
    ''' <summary>
    ''' Appends the coordinates of area a, shifted by (x, y), to xp and yp; the area's last node is
    ''' not included.
    ''' </summary>
    Sub getAreaIds(ByVal a As Integer, ByRef x As Double, ByRef y As Double, ByRef xp As List(Of Double), ByRef yp As List(Of Double))
        For i = 0 To Me.Areas(a).Nodes.Count - 2
            xp.Add(x + Me.Areas(a).Nodes(i).x)
            yp.Add(y + Me.Areas(a).Nodes(i).y)
        Next
    End Sub
    ''' <summary>
    ''' Appends the outline of lining layer s of external section sindex, shifted by (x, y), to xp
    ''' and yp.
    ''' </summary>
    Sub getexSegmentIds(ByVal sindex As Integer, ByVal s As Integer, ByRef x As Double, ByRef y As Double, ByRef xp As List(Of Double), ByRef yp As List(Of Double))
        Dim r As Double = NumericConstants.GetDouble(8)

        ' The offset r is a base constant plus the thicknesses of layers 0 to s - 1. Example: for
        ' s = 2 with layers 0.3 and 0.2 thick, r is the base plus 0.5.
        For i = 1 To s
            r += Me.ExternalSections(sindex).Items.Item(i - 1).thickness
        Next
        ' Half of layer s's thickness is passed along with r to GetPolygon.
        ExternalSections(sindex).GetPolygon(CDbl(Me.ExternalSections(sindex).Items.Item(s).thickness / 2), xp, yp, r)
        ' The shift covers every entry of xp and yp, so lists passed in must be empty or their
        ' earlier entries get shifted too.
        For i = 0 To xp.Count - 1
            xp(i) += x
            yp(i) += y
        Next
    End Sub
    ''' <summary>
    ''' Forwards a and b to the perimeter line of external section i.
    ''' </summary>
    Function GetCenterlineExternal(ByRef i As Integer, ByRef a As Double, ByRef b As Double) As TunnelData.Path2
        Return Me.ExternalSections(i).GetPerimeterLine(a, b)
    End Function
    Public Function GetCenterlineInternal(ByRef i As Integer, ByRef a As Double, ByRef b As Double) As TunnelData.Path2
        Return Me.InternalSections(i).GetPerimeterLine(a, b)
    End Function
    ''' <summary>
    ''' Like getexSegmentIds, except the offset is the base constant alone, with no earlier layer
    ''' thicknesses added; the lists must start empty for the same reason.
    ''' </summary>
    Sub getinSegmentIds(ByVal sindex As Integer, ByVal s As Integer, ByRef x As Double, ByRef y As Double, ByRef xp As List(Of Double), ByRef yp As List(Of Double))

        InternalSections(sindex).GetPolygon(CDbl(Me.InternalSections(sindex).Items.Item(s).thickness / 2), xp, yp, NumericConstants.GetDouble(8))
        For i = 0 To xp.Count - 1
            xp(i) += x
            yp(i) += y
        Next
    End Sub
    ''' <summary>
    ''' Multiplies every stored length by unitsratio: polylines, Lmax, cached polygons, segments,
    ''' pooled points, areas and each section's Segment.
    ''' </summary>
    Public Sub UpdateUnits(ByRef unitsratio As Double)
        ExternalPolyline.updateUnits(unitsratio)
        For i = 0 To Me.InternalPolylines.Count - 1
            Me.InternalPolylines(i).updateUnits(unitsratio)
        Next
        Me.Lmax *= unitsratio


        Me.externalpolygon.updateUnits(unitsratio)
        For i = 0 To Me.internalPolygons.Count - 1
            Me.internalPolygons(i).updateUnits(unitsratio)
        Next

        Me.ExternalSegment.updateUnits(unitsratio)
        For i = 0 To Me.segments.Count - 1
            Me.segments(i).updateUnits(unitsratio)
        Next
        ' Pooled points are scaled one by one because they are separate objects from the nodes
        ' scaled in the segments above.
        For i = 0 To Me.points.Count - 1
            Me.points(i).x *= unitsratio
            Me.points(i).y *= unitsratio
        Next
        For i = 0 To Me.Areas.Count - 1
            Me.Areas(i).updateUnits(unitsratio)
        Next
        ' Only each section's Segment is scaled here.
        For i = 0 To Me.ExternalSections.Count - 1
            Me.ExternalSections(i).Segment.updateUnits(unitsratio)
        Next
        For i = 0 To Me.InternalSections.Count - 1
            Me.InternalSections(i).Segment.updateUnits(unitsratio)
        Next
    End Sub
    ''' <summary>
    ''' Runs the same edge-pair scan as findInterfaces but changes nothing, returning new nodes with
    ''' id 0 at each touching or crossing point.
    ''' </summary>
    Function getInterfaces(ByVal a As MeshPolySegment, ByVal b As MeshPolySegment)

        Dim newpoints As New List(Of MeshNode)
        Dim i As Integer = 0
        Do While i < a.Nodes.Count - 1
            Dim j As Integer = 0
            Do While j < b.Nodes.Count - 1
                ' Edge pairs that join the same two ids in either direction are skipped.
                If Not (((a.Nodes(i).id = b.Nodes(j).id) And (a.Nodes(i + 1).id = b.Nodes(j + 1).id)) Or ((a.Nodes(i).id = b.Nodes(j + 1).id) And (a.Nodes(i + 1).id = b.Nodes(j).id))) Then

                    Dim intersection = SegmentsIntersecting(New MeshSegment(a.Nodes(i), a.Nodes(i + 1)), New MeshSegment(b.Nodes(j), b.Nodes(j + 1)))
                    ' Result code 2 picks one of the four edge endpoints through elements 1 and 2;
                    ' code 3 carries a point in elements 1 and 2; other codes add nothing.
                    If intersection(0) <> 0 Then
                        If intersection(0) <> 1 Then
                            If intersection(0) = 2 Then
                                If intersection(1) = 1 And intersection(2) = 1 Then
                                    newpoints.Add(New MeshNode(0, b.Nodes(j).x, b.Nodes(j).y, 0))
                                ElseIf intersection(1) = 1 And intersection(2) = 2 Then
                                    newpoints.Add(New MeshNode(0, b.Nodes(j + 1).x, b.Nodes(j + 1).y, 0))
                                ElseIf intersection(1) = 2 And intersection(2) = 1 Then
                                    newpoints.Add(New MeshNode(0, a.Nodes(i).x, a.Nodes(i).y, 0))
                                ElseIf intersection(1) = 2 And intersection(2) = 2 Then
                                    newpoints.Add(New MeshNode(0, a.Nodes(i + 1).x, a.Nodes(i + 1).y, 0))
                                End If
                            ElseIf intersection(0) = 3 Then
                                newpoints.Add(New MeshNode(0, intersection(1), intersection(2), 0))
                            ElseIf intersection(0) = NumericConstants.GetInt(15) Then
                            End If
                        End If
                    End If
                End If
                j += 1
            Loop
            i += 1
        Loop
        Return newpoints
    End Function
    ''' <summary>
    ''' Scans every edge of a against every edge of b and inserts or flags nodes wherever they meet,
    ''' changing both segments in place.
    ''' </summary>
    Sub findInterfaces(ByVal a As MeshPolySegment, ByVal b As MeshPolySegment)
        Dim i As Integer = 0
        ' Do While reads Nodes.Count on every pass, so nodes inserted during the scan are scanned
        ' too; a For loop would fix the bound once.
        Do While i < a.Nodes.Count - 1
            Dim j As Integer = 0
            Do While j < b.Nodes.Count - 1
                ' Skips edge pairs that join the same two ids, such as an edge shared by both
                ' outlines.
                If Not (((a.Nodes(i).id = b.Nodes(j).id) And (a.Nodes(i + 1).id = b.Nodes(j + 1).id)) Or ((a.Nodes(i).id = b.Nodes(j + 1).id) And (a.Nodes(i + 1).id = b.Nodes(j).id))) Then
                    Dim intersection = SegmentsIntersecting(New MeshSegment(a.Nodes(i), a.Nodes(i + 1)), New MeshSegment(b.Nodes(j), b.Nodes(j + 1)))
                    If intersection(0) <> 0 Then
                        If intersection(0) = 1 Then
                            EliminateCollinearSegments(intersection, i, j)
                        ElseIf intersection(0) = 2 Then
                            ' Code 2 means one edge's endpoint lies on the other edge; that
                            ' endpoint is inserted into the other segment.
                            EliminateEndpoints(intersection, i, j, a, b)
                        ElseIf intersection(0) = 3 Then
                            ' Code 3 carries a point in elements 1 and 2 that is inserted into
                            ' both segments.
                            EliminateIntersection(intersection(1), intersection(2), i, j, a, b)
                        ElseIf intersection(0) = NumericConstants.GetInt(15) Then
                            ' This code is handled by comparing endpoint ids; each shared endpoint
                            ' is flagged in the pool and in both segments, because the segment
                            ' nodes can be separate objects from the pooled ones.
                            If a.Nodes(i).id = b.Nodes(j).id Then
                                points(a.Nodes(i).id).IntersectNode = True
                                a.Nodes(i).IntersectNode = True
                                b.Nodes(j).IntersectNode = True
                            End If
                            If a.Nodes(i).id = b.Nodes(j + 1).id Then
                                points(a.Nodes(i).id).IntersectNode = True
                                a.Nodes(i).IntersectNode = True
                                b.Nodes(j + 1).IntersectNode = True
                            End If
                            If a.Nodes(i + 1).id = b.Nodes(j).id Then
                                points(a.Nodes(i + 1).id).IntersectNode = True
                                a.Nodes(i + 1).IntersectNode = True
                                b.Nodes(j).IntersectNode = True
                            End If
                            If a.Nodes(i + 1).id = b.Nodes(j + 1).id Then
                                points(a.Nodes(i + 1).id).IntersectNode = True
                                a.Nodes(i + 1).IntersectNode = True
                                b.Nodes(j + 1).IntersectNode = True
                            End If
                        End If
                    End If
                End If
                j += 1
            Loop
            i += 1
        Loop
    End Sub
    Sub EliminateCollinearSegments(a, b, c)
    End Sub
    ''' <summary>
    ''' a is the result array from SegmentsIntersecting; b and c are the starting indices of the
    ''' current edges in d and e. The chosen endpoint's pooled node is inserted right after that
    ''' start, in whichever segment does not already contain it.
    ''' </summary>
    Sub EliminateEndpoints(ByVal a As Object, ByVal b As Integer, ByVal c As Integer, ByRef d As MeshPolySegment, ByRef e As MeshPolySegment)
        ' Element 1 picks the edge, with 1 meaning e's endpoint is inserted into d; element 2
        ' picks that edge's first or second node.
        If a(1) = 1 And a(2) = 1 Then
            Dim t As Double = CheckIfExistingElseNewPoint(e.Nodes(c).x, e.Nodes(c).y, 0)
            d.Nodes.Insert(b + 1, points(t))
            points(t).IntersectNode = True
        ElseIf a(1) = 1 And a(2) = 2 Then
            Dim t As Double = CheckIfExistingElseNewPoint(e.Nodes(c + 1).x, e.Nodes(c + 1).y, 0)
            d.Nodes.Insert(b + 1, points(t))
            points(t).IntersectNode = True
        ElseIf a(1) = 2 And a(2) = 1 Then
            Dim t As Double = CheckIfExistingElseNewPoint(d.Nodes(b).x, d.Nodes(b).y, 0)
            e.Nodes.Insert(c + 1, points(t))
            points(t).IntersectNode = True
        ElseIf a(1) = 2 And a(2) = 2 Then
            Dim t As Double = CheckIfExistingElseNewPoint(d.Nodes(b + 1).x, d.Nodes(b + 1).y, 0)
            e.Nodes.Insert(c + 1, points(t))
            points(t).IntersectNode = True
        End If
    End Sub
    ''' <summary>
    ''' Pools the point (a, b), flags it, and inserts that one pooled object after index c in e and
    ''' after index d in f, so both segments hold the same node.
    ''' </summary>
    Sub EliminateIntersection(ByVal a As Double, ByVal b As Double, ByVal c As Integer, ByVal d As Integer, ByRef e As MeshPolySegment, ByRef f As MeshPolySegment)
        Dim t As Double = CheckIfExistingElseNewPoint(a, b, 0)
        Me.points(t).IntersectNode = True
        e.Nodes.Insert(c + 1, Me.points(t))
        f.Nodes.Insert(d + 1, Me.points(t))
    End Sub
    ''' <summary>
    ''' Returns the id of a pooled node at (a, b), matching after rounding both coordinates to a
    ''' fixed number of decimals; otherwise it appends a node whose id is the current count and
    ''' returns that id. The third argument is not read.
    ''' </summary>
    Function CheckIfExistingElseNewPoint(ByVal a, ByVal b, Optional ByVal c = True)
        For i = 0 To Me.points.Count - 1
            ' Equality is tested on the rounded values, so two points that round the same way
            ' share an id even if they are not exactly equal.
            If Math.Round(Me.points(i).x, NumericConstants.GetInt(17)) = Math.Round(a, NumericConstants.GetInt(17)) And Math.Round(Me.points(i).y, NumericConstants.GetInt(17)) = Math.Round(b, NumericConstants.GetInt(17)) Then
                Return Me.points(i).id
            End If
        Next
        points.Add(New MeshNode(Me.points.Count, a, b, 0))
        Return points(points.Count - 1).id
    End Function
    ''' <summary>
    ''' Late-bound dot product of any two objects that have x and y members.
    ''' </summary>
    Function dotProduct(ByVal a, ByVal b)
        Return a.x * b.x + a.y * b.y
    End Function
    ''' <summary>
    ''' Late-bound z component of the 2D cross product; it is positive when b is turned
    ''' anticlockwise from a in a y-up frame.
    ''' </summary>
    Function cross2D(ByVal a, ByVal b)
        Return a.x * b.y - a.y * b.x
    End Function
    ''' <summary>
    ''' Maps the flat index a to an area, then to each item of each external section, then to each
    ''' internal section item. Example: 3 areas and external sections with 2 and 1 items put a = 4
    ''' on external section 0, item 1, and a = 6 on internal section 0, item 0.
    ''' </summary>
    Function ModelToGenericObject(ByRef a As Integer, Optional ByRef b As Integer = 0, Optional ByVal c As Boolean = False)

        ' b stays -1 for an area; for a lining item it receives the item's Index.
        b = -1
        If a <= Me.Areas.Count - 1 Then
            Return Me.Areas(a)
        Else
            Dim k As Integer = 0
            ' k counts the items in order, so a - Areas.Count is the position among the external
            ' items.
            For i = 0 To ExternalSections.Count - 1
                For j = 0 To ExternalSections(i).Items.Count - 1
                    If a - Me.Areas.Count = k Then
                        b = ExternalSections(i).Items(j).Index
                        ' With c set, the section's node list is returned instead of the item.
                        If c Then
                            Return ExternalSections(i).Segment.Nodes
                        Else
                            Return ExternalSections(i).Items(j)
                        End If
                    End If
                    k += 1
                Next
            Next
            ' s keeps the number of external items, so internal positions are counted from after
            ' them.
            Dim s As Integer = k
            k = 0
            For i = 0 To InternalSections.Count - 1
                For j = 0 To InternalSections(i).Items.Count - 1
                    If a - Me.Areas.Count - s = k Then
                        b = InternalSections(i).Items(j).Index
                        If c Then
                            Return InternalSections(i).Segment.Nodes
                        Else
                            Return InternalSections(i).Items(j)
                        End If
                    End If
                    k += 1
                Next
            Next
            ' An index past the last internal item shows a message box and returns 0.
            MsgBox("An internal error related to finding the material of layer has occured." & vbCrLf & _
                       "Check the individual coating area liner assignments." & vbCrLf & _
                       "Error described as: " & "Me.ModelToGenericObject")
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Copies a(0) to a(upper bound) into the stiffness array of every item in every section; a
    ''' needs at least as many entries as the longest array.
    ''' </summary>
    Public Sub adjustLiningStiffness(ByRef a As List(Of Double))
        For i = 0 To ExternalSections.Count - 1
            For j = 0 To ExternalSections(i).Items.Count - 1
                For k = 0 To ExternalSections(i).Items(j).StiffnessValues.GetUpperBound(0)
                    ExternalSections(i).Items(j).StiffnessValues(CInt(k)) = a(k)
                Next
            Next
        Next
        For i = 0 To InternalSections.Count - 1
            For j = 0 To InternalSections(i).Items.Count - 1
                For k = 0 To InternalSections(i).Items(j).StiffnessValues.GetUpperBound(0)
                    InternalSections(i).Items(j).StiffnessValues(CInt(k)) = a(k)
                Next
            Next
        Next
    End Sub
End Class
