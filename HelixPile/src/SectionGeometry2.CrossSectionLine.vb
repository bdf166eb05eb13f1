Partial Module SectionGeometry2

    ''' <summary>
    ''' A cross-section (geo section) line of the project: a named polyline in plan (Path), with its
    ''' points in plan (LocalNodes) and in latitude/longitude (LatitudeNodes), along which the soil
    ''' profile of a section is taken.
    ''' </summary>
    Public Class CrossSectionLine
        ''' <summary>
        ''' Key that GetFromTag looks up and that is written as the Tag attribute; the Integer
        ''' constructor fills it with the section number's text.
        ''' </summary>
        Public Tag As String = ""
        Public Name As String = ""
        ''' <summary>
        ''' Holds the plan polyline: GenerateBoringAtX walks its LocalNodes, and Clone gives each
        ''' copy the result of Path.Clone rather than this same reference.
        ''' </summary>
        Public Path As New AreaDetector.AreaShape(True)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' CStr turns the section number into the tag text, so section 12 gets Tag "12".
        ''' </summary>
        Public Sub New(ByVal GeoSectionTag As Integer)
            Tag = CStr(GeoSectionTag)
        End Sub

        ''' <summary>
        ''' Name and Path are always copied; Tag is copied only when CopyTag is True, otherwise the
        ''' copy keeps its default Tag.
        ''' </summary>
        Public Function Clone(ByVal CopyTag As Boolean) As CrossSectionLine
            Dim c As New CrossSectionLine With {.Name = Name, .Path = Path.Clone()}
            If CopyTag Then c.Tag = Tag
            Return c
        End Function

        ''' <summary>
        ''' A Nothing list gives an empty list, never Nothing; the copies keep the input order.
        ''' </summary>
        Public Shared Function CloneList(ByRef Lines As List(Of CrossSectionLine), ByVal CopyTags As Boolean) As List(Of CrossSectionLine)
            Dim out As New List(Of CrossSectionLine)
            If Lines Is Nothing Then Return out
            For Each l In Lines
                out.Add(l.Clone(CopyTags))
            Next
            Return out
        End Function

        ''' <summary>
        ''' Returns the first line whose Tag equals the given text, so with duplicate tags the later
        ''' lines are never found; Nothing when the list is Nothing or no tag matches.
        ''' </summary>
        Public Shared Function GetFromTag(ByVal Tag As String, ByRef Lines As List(Of CrossSectionLine)) As CrossSectionLine
            If Lines Is Nothing Then Return Nothing
            For Each l In Lines
                If l.Tag = Tag Then Return l
            Next
            Return Nothing
        End Function

        Public Sub DrawPlan(ByRef pen As Pen, ByRef gr As Graphics, ByRef Tr As GraphDrawing2.GraphSettings, ByRef pl_width As Integer, ByRef pl_height As Integer)
            Path.DrawOnPlan(gr, Tr, pen, pl_width, pl_height)
        End Sub

        ''' <summary>
        ''' The boring at plan distance X along the line: the project's closest boring, placed at
        ''' that point of the line. Nothing where the line has no points or the project no boring.
        ''' </summary>
        Public Function GenerateBoringAtX(ByVal X As Double) As BoringHelpers.Boring
            If Path.LocalNodes.Count = 0 Then Return Nothing
            Dim px As Double = Path.LocalNodes(0).x, py As Double = Path.LocalNodes(0).y
            Dim walked As Double = 0
            ' Sums segment lengths until reaching the segment that contains X, then interpolates
            ' on it. Example: nodes (0,0), (3,4), (3,10) give segments of 5 and 6; for X = 8 the
            ' first ends at 5, so t = (8 - 5) / 6 = 0.5 and the point is (3,7). Zero-length
            ' segments are passed over, an X beyond the end leaves the last node, a negative X
            ' clamps t to 0 (first node), and a single node is used as it is.
            For i As Integer = 1 To Path.LocalNodes.Count - 1
                Dim a = Path.LocalNodes(i - 1), b = Path.LocalNodes(i)
                Dim seg As Double = Math.Sqrt((b.x - a.x) ^ 2 + (b.y - a.y) ^ 2)
                If seg > 0 AndAlso walked + seg >= X Then
                    Dim t As Double = Math.Max(0, (X - walked) / seg)
                    px = a.x + (b.x - a.x) * t : py = a.y + (b.y - a.y) * t
                    Exit For
                End If
                walked += seg
                px = b.x : py = b.y
            Next
            ' The project's boring for the point is looked up at depth argument 0, then its X and
            ' Y are set to the point on the line; a Nothing result is returned unchanged.
            Dim boring As BoringHelpers.Boring = CountryLookup.Project3D.GetBoringAtFEM3D(px, py, 0)
            If boring IsNot Nothing Then boring.X = px : boring.Y = py
            Return boring
        End Function

        ''' <summary>
        ''' The list element is always written, and for a Nothing list it is empty; each item
        ''' carries Tag and Name attributes and its Path written under the name "Path", which
        ''' ReadListFromXML expects.
        ''' </summary>
        Public Shared Sub WriteListToXML(ByRef w As Xml.XmlWriter, ByRef Lines As List(Of CrossSectionLine), ByVal ListName As String, ByVal ItemName As String)
            w.WriteStartElement(ListName)
            If Lines IsNot Nothing Then
                For Each l In Lines
                    w.WriteStartElement(ItemName)
                    w.WriteAttributeString("Tag", l.Tag)
                    w.WriteAttributeString("Name", l.Name)
                    l.Path.WriteToXML(w, l.Tag, "Path")
                    w.WriteEndElement()
                Next
            End If
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Replaces the list's contents: a Nothing list is created (ByRef, so the caller receives
        ''' it) and an existing one is cleared. Missing attributes keep the defaults, and only child
        ''' nodes named "Path" are read, through their own child nodes.
        ''' </summary>
        Public Shared Sub ReadListFromXML(ByRef nodes As Xml.XmlNodeList, ByRef Lines As List(Of CrossSectionLine))
            If Lines Is Nothing Then Lines = New List(Of CrossSectionLine)
            Lines.Clear()
            For Each node As Xml.XmlNode In nodes
                Dim l As New CrossSectionLine
                If node.Attributes IsNot Nothing Then
                    If node.Attributes("Tag") IsNot Nothing Then l.Tag = node.Attributes("Tag").Value
                    If node.Attributes("Name") IsNot Nothing Then l.Name = node.Attributes("Name").Value
                End If
                For Each child As Xml.XmlNode In node.ChildNodes
                    If child.Name = "Path" Then l.Path.ReadXML(child.ChildNodes)
                Next
                Lines.Add(l)
            Next
        End Sub
    End Class

End Module
