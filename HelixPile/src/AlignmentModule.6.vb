Imports System.Xml
Imports HelixPile.ObbeNia

Partial Module AlignmentModule

    ''' <summary>
    ''' The points where the segment a-b crosses the path in plan, each with the elevation of the
    ''' path interpolated at the crossing; Nothing for a path of fewer than two points.
    ''' </summary>
    Public Function Path3D_Segment_Intersect_List(ByRef path As List(Of SlabReinforcement.SlabPoint), ByRef a As SlabReinforcement.SlabPoint, ByRef b As SlabReinforcement.SlabPoint) As List(Of SlabReinforcement.SlabPoint)
        ' A Nothing path, or one with fewer than two points, returns Nothing, while a valid path
        ' with no crossings returns an empty list; IntersectionPointsWithPath checks for both.
        If path Is Nothing OrElse path.Count < 2 Then Return Nothing
        Dim found As New List(Of SlabReinforcement.SlabPoint)
        ' Each consecutive pair of path points forms one segment, tested in path order, so
        ' crossings come out ordered along the path.
        For i As Integer = 1 To path.Count - 1
            Dim p0 As SlabReinforcement.SlabPoint = path(i - 1)
            Dim p1 As SlabReinforcement.SlabPoint = path(i)
            ' A new point is made per segment, so every entry added to found is a distinct object.
            Dim cross As New SlabReinforcement.SlabPoint
            If GeometryHelpers.LineSegmentsIntesect(p0, p1, a, b, cross) Then
                Dim L As Double = GeometryHelpers.Node_DistancePlan(p0, p1)
                If L > 0 Then
                    ' Z is interpolated linearly by plan distance along the segment: with p0.Z =
                    ' 10, p1.Z = 20, L = 4 and the crossing 1 from p0, Z = 10 + 10·1/4 = 12.5.
                    cross.Z = p0.Z + (p1.Z - p0.Z) * GeometryHelpers.Node_DistancePlan(p0, cross) / L
                Else
                    ' A segment with zero plan length cannot be interpolated along, so the
                    ' crossing takes the start point's elevation.
                    cross.Z = p0.Z
                End If
                found.Add(cross)
            End If
        Next
        Return found
    End Function


    Partial Public Class Station

#Region "construction parameters"


        'depth of the tunel

        'rectangular
        'circular

        'tunel section
        'color
        'construction method
#End Region

#Region "construction secuence"

#End Region

#Region "design params"
#End Region

#Region "read from XML"


        ''' <summary>
        ''' Each child is matched by its LocalName; unknown elements are ignored, and absent ones
        ''' leave the field as it was. Text goes through Visual Basic's implicit conversion, so
        ''' non-numeric text in a numeric element throws InvalidCastException.
        ''' </summary>
        Public Sub ReadXML(ByRef xmlnodelist As XmlNodeList)
            For Each xmlnode As XmlNode In xmlnodelist

                Select Case xmlnode.LocalName
                    Case "Name"
                        Name = xmlnode.InnerText
                    Case "Multiplier"
                        Multiplier = xmlnode.InnerText
                    Case "Azimuth"
                        Azimuth = xmlnode.InnerText
                    Case "AngleFromX"
                        AngleFromX = xmlnode.InnerText
                    Case "PointOfRef"
                        ' Fills the existing PointOfRef object from the node instead of replacing
                        ' it.
                        Call ReadNode3DFromXML(xmlnode, PointOfRef)
                    Case "Points"
                        ' The vertex list is read from the element's children into Points, so read
                        ' stations carry their stored outline without calling RegeneratePoints.
                        Call AlignmentPoint.ReadXMLlist(xmlnode.ChildNodes, Points)
                    Case "Depth"
                        Depth = xmlnode.InnerText
                    Case "RECT_Width"
                        width = xmlnode.InnerText
                    Case "RECT_Length"
                        Length = xmlnode.InnerText
                    Case "CIRC_ArcNumber"
                        ArcNumber = xmlnode.InnerText

                    Case "CIRC_Radius"
                        Radius = xmlnode.InnerText
                    Case "MyColor"
                        Dim color As Integer
                        color = xmlnode.InnerText
                        ' The stored Integer is taken as packed ARGB, the reverse of ToArgb in
                        ' WriteToXML.
                        MyColor = System.Drawing.Color.FromArgb(color)
                    Case "TUNNEL_SECTION_TAG"
                        TUNNEL_SECTION_TAG = xmlnode.InnerText
                    Case "CONSTRUCTION_MODE"
                        CONSTRUCTION_TYPE = xmlnode.InnerText
                    ' The tag name comes from the same TextDecoder.Decode call that WriteToXML
                    ' uses for this value.
                    Case TextDecoder.Decode("", 60132)
                        WALL_SECTION_TAG = xmlnode.InnerText
                    Case "ELS_BASE"
                        EL_BASE = xmlnode.InnerText
                    Case "GENERAL_SHAPE_TYPE"
                        GENERAL_SHAPE_TYPE = xmlnode.InnerText
                    Case "m"
                        EmbedMode = xmlnode.InnerText
                    Case "WallEmbedUserRock"
                        WallEmbedUserRock = xmlnode.InnerText
                    Case "SupportElMode"
                        SupportElMode = xmlnode.InnerText
                    Case "SupportELS"
                        Call ReadDoubleListFromXML(xmlnode, SupportELS)
                    Case "SupportDepths"
                        Call ReadDoubleListFromXML(xmlnode, SupportDepths)
                    Case "ExcavateToCloseRock"
                        ExcavateToCloseRock = xmlnode.InnerText
                    Case "TopElevation"
                        TopElevation = xmlnode.InnerText
                    Case "WaterElevation"
                        WaterElevation = xmlnode.InnerText
                    Case "WallTypeMode"
                        WallTypeMode = xmlnode.InnerText
                    Case "WallTypeUser"
                        WallTypeUser = xmlnode.InnerText

                    Case "LocationIsFixed"
                        LocationIsFixed = xmlnode.InnerText
                End Select
            Next

        End Sub

        ''' <summary>
        ''' final is always replaced by a new list; each child named RoadSupportDepths becomes one
        ''' integer list in document order, and other children are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlistRoadRef(ByRef xmlnodelist As XmlNodeList, ByRef final As List(Of List(Of Integer)))
            final = New List(Of List(Of Integer))
            For Each xmlnode As XmlNode In xmlnodelist
                Select Case xmlnode.LocalName
                    Case "RoadSupportDepths"
                        Dim obj As New List(Of Integer)
                        Call XmlStore.ReadIntegerListFromXML(xmlnode, obj)
                        final.Add(obj)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' final is always replaced by a new list, so the caller's earlier list is not modified;
        ''' each child named Wall becomes a new Station read from its own children, and other
        ''' children are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef xmlnodelist As XmlNodeList, ByRef final As List(Of Station))
            final = New List(Of Station)
            For Each xmlnode As XmlNode In xmlnodelist
                Select Case xmlnode.LocalName
                    Case "Wall"
                        Dim obj As New Station
                        With obj
                            Call .ReadXML(xmlnode.ChildNodes)
                        End With
                        final.Add(obj)
                End Select
            Next
        End Sub

#End Region

        ''' <summary>
        ''' regenerates the points from the shape parameters
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RegeneratePoints()
            'redefine rectangle points
            Select Case GENERAL_SHAPE_TYPE
                ' Points is cleared before rebuilding because addRectangle and AddCircle only
                ' append.
                Case 0
                    Points.Clear()
                    Call addRectangle(Length, width)
                Case 1
                    Points.Clear()
                    Call AddCircle(Radius)
                ' Shape type 2, like any unlisted value, leaves the current Points unchanged.
                Case 2
            End Select
        End Sub
        ''' <summary>
        ''' Sums plan distances between consecutive generated nodes, so the closing edge counts only
        ''' when the node list returns to its first point; nodes (0,0), (3,0), (3,4) give 3 + 4 = 7.
        ''' GenerateNodes indexes Points directly, so an empty Points throws before these checks
        ''' run.
        ''' </summary>
        Public Function ReturnPerimeterLength() As Double
            Dim nodes As List(Of SlabReinforcement.SlabPoint)
            nodes = GenerateNodes()
            If nodes Is Nothing Then Return 0
            If nodes.Count < 1 Then Return 0
            Dim os As Double
            For i = 0 To nodes.Count - 2 'gets the next 2 elements
                os += Node_DistancePlan(nodes(i), nodes(i + 1))
            Next
            Return os
        End Function

        Public Function ReturnArea() As Double
            Dim nodes As List(Of SlabReinforcement.SlabPoint)
            nodes = GenerateNodes()
            If nodes Is Nothing Then Return 0
            ' Because this uses the GenerateNodes output, arc vertices contribute their sampled
            ' points to the area rather than a single corner.
            Return Region_Area(nodes, True)
        End Function

        ''' <summary>
        ''' Tests each edge between consecutive generated nodes against the whole path and
        ''' concatenates the crossings edge by edge; an edge for which Path3D_Segment_Intersect_List
        ''' returns Nothing or an empty list adds nothing.
        ''' </summary>
        Public Function IntersectionPointsWithPath(ByRef path As List(Of SlabReinforcement.SlabPoint)) As List(Of SlabReinforcement.SlabPoint)
            Dim nodes, nodeslist As List(Of SlabReinforcement.SlabPoint)
            Dim os As New List(Of SlabReinforcement.SlabPoint)
            nodes = New List(Of SlabReinforcement.SlabPoint)
            'gets the border nodes
            nodes = GenerateNodes()
            For i = 0 To nodes.Count - 2 'goes to the last one
                nodeslist = Path3D_Segment_Intersect_List(path, nodes(i), nodes(i + 1))
                If Not nodeslist Is Nothing Then
                    If nodeslist.Count > 0 Then os.AddRange(nodeslist)
                End If
            Next
            Return os
        End Function

        ''' <summary>
        ''' Uses the raw Points vertices, not GenerateNodes, so an arc vertex becomes a single
        ''' polyline vertex.
        ''' </summary>
        Public Function GenerateSpolyline() As sPolylineType
            Dim sp As New sPolylineType
            sp.closed = True
            For Each b As AlignmentPoint In Points
                sp.addVertex(New sPolylineVertexType(b.Point.X, b.Point.Y, b.Point.Z))
            Next
            Return sp
        End Function
       
        ''' <summary>
        ''' moves the composite path
        ''' </summary>
        ''' <param name="dx"></param>
        ''' <param name="dy"></param>
        ''' <param name="dz"></param>
        ''' <remarks></remarks>
        Public Overloads Sub Move(ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)

            ' The reference point and every vertex shift by the same delta, keeping the outline's
            ' position relative to PointOfRef, so a later RegeneratePoints rebuilds it at the
            ' moved place.
            If PointOfRef Is Nothing = False Then
                Call PointOfRef.Move(dx, dy, dz)
            End If
            For Each CalcPoint As AlignmentPoint In Points
                Call CalcPoint.Point.Move(dx, dy, dz)
            Next

        End Sub
    End Class

    ''' <summary>
    ''' deals with stations
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ConstructionSection

        Public NAME As String
        ''' <summary>
        ''' The default of 1 is StationDefined, so a new section applies only between STATION1 and
        ''' STATION2, both 0 until set.
        ''' </summary>
        Public STATION_DEF As Integer = 1 'station definition mode
        Public Const StationModeNone As Integer = 0 'station is fixed and defined by the limit stations of a path
        Public Const StationDefined As Integer = 1 'station is fixed and defined by the limit stations of another Zone of that same path
        ''' <summary>
        ''' The bounds are inclusive: station s applies when STATION1 ≤ s ≤ STATION2, and a range
        ''' with STATION1 above STATION2 matches nothing.
        ''' </summary>
        Public STATION1 As Double
        Public STATION2 As Double
        ''' <summary>
        ''' GetQuickDescription labels values 0 to 5 as ENCLOSURE, TUNNEL, RACK, SLAB, an empty
        ''' label and GAP.
        ''' </summary>
        Public TYPE As Integer
        Public Const SectionTypeDefault As Integer = 0 'enclosure
        Public Const SectionTypeOne As Integer = 1 'tunnel
        Public Const SectionTypeTwo As Integer = 2 'rack
        Public Const SectionTypeThree As Integer = 3 'node wall
        Public Const SectionTypeFour As Integer = 4 'along object
        Public Const SectionTypeFive As Integer = 5 'gap, as between east and west tunnel

        Public TUNNEL_SECTION_TAG As String

        Public WALL_SECTION_TAG As String

        Public SOE_SUPPORT_TYPE As Integer = 1
        Public Const SoeSupportNone As Integer = 0 'supports are directly at the wall
        Public Const SoeSupportStrut As Integer = 1 'beside the wall
        Public Const SoeSupportAnchor As Integer = 2 'supports are placed behind lagging so that there is no direct contact between the walls

        Public ClearananceDoubleTunnels As Double = 8.5 'distance center-to-center of the tunnels
        Public RailLinesPerTunnel As Integer = 0
        Public TwoDirectional As Boolean = True

        Public Sub New()
        End Sub

        ''' <summary>
        ''' With NAME "A", STATION_DEF 1, STATION1 10.12345, STATION2 20 and TYPE 1, the result is
        ''' "ASta 10.123 to 20 TUNNEL"; no separator follows NAME, mode 0 gives "ASta  TUNNEL", and
        ''' an unlisted TYPE leaves a trailing space.
        ''' </summary>
        Public Function GetQuickDescription() As String
            Dim OS As String
            OS = NAME
            Select Case STATION_DEF
                Case StationModeNone
                    OS += "Sta "
                Case StationDefined
                    OS = OS & "Sta " & Math.Round(STATION1, 3) & " to " & Math.Round(STATION2, 3)
            End Select

            Dim doT As String = ""
            Select Case TYPE
                Case 0
                    doT = "ENCLOSURE"
                Case 1
                    doT = "TUNNEL"
                Case 2
                    doT = "RACK"
                Case 3
                    doT = "SLAB"
                Case 4
                    doT = ""
                Case 5
                    doT = "GAP"
            End Select
            OS += " " & doT
            Return OS
        End Function

        ''' <summary>
        ''' Each section is written with its zero-based position as ID, under the element name
        ''' SubwayConstructionSectionList, which is the name ReadXMLlist looks for, so the list
        ''' reads back in order; a Nothing list still writes the wrapper with its version attribute.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As XmlWriter, ByRef lista As List(Of ConstructionSection), Optional ByRef elementoname As String = "SubwayConstructionSectionList")
            '<SubwayConstructionSectionList version = "1" >
            writer.WriteStartElement(elementoname)
            writer.WriteAttributeString("version", "1")
            If lista Is Nothing = False Then
                Dim counter As Integer = -1
                For Each c As ConstructionSection In lista
                    counter += 1
                    Call c.WriteToXML(writer, counter, "SubwayConstructionSectionList")
                Next
            End If

            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' final is always replaced by a new list; children named SubwayConstructionSectionList
        ''' each become a section, and other children are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef xmlnodelist As XmlNodeList, ByRef final As List(Of ConstructionSection))

            final = New List(Of ConstructionSection)
            For Each xmlnode As XmlNode In xmlnodelist
                Select Case xmlnode.LocalName
                    Case "SubwayConstructionSectionList"

                        Dim obj As New ConstructionSection
                        With obj
                            Call .ReadXML(xmlnode.ChildNodes)
                        End With
                        final.Add(obj)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Nothing returns Nothing; otherwise the result holds each section's Clone in the same
        ''' order.
        ''' </summary>
        Public Shared Function CloneList(ByRef lista As List(Of ConstructionSection)) As List(Of ConstructionSection)
            If lista Is Nothing Then Return Nothing
            Dim OS As New List(Of ConstructionSection)
            For Each c As ConstructionSection In lista
                OS.Add(c.Clone)
            Next
            Return OS
        End Function
    End Class

End Module
