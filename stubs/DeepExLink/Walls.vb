' Part of the stand-in for the companion link library (DeepExLink): see Geometry.vb.
' This file: wall perimeters, their segments and items, wall sections and templates, bracing lines.
' A segment stands at Transform.Position, turned by Transform.Rotation.z (degrees) in plan; its
' Dimension is (plan length, width, height down from the top).

Namespace Global.DeepExLink

    <Serializable>
    Public Class WallPerimeterDx
        Inherits DeepExEntity
        Public Property Segments As New List(Of WallSegmentDx)

        Public Sub AddSegment(ByVal segment As WallSegmentDx)
            segment.ParentPerimeterTag = Tag
            Segments.Add(segment)
        End Sub

        Public Function GetWallSegmentByIndex(ByVal index As Integer) As WallSegmentDx
            Return Segments(index)
        End Function

        ''' <summary>Puts the segment in place of the one with its tag; adds it when there is none and addIfMissing.</summary>
        Public Function UpdateSegment(ByVal segment As WallSegmentDx, ByVal addIfMissing As Boolean) As Boolean
            Dim i = Segments.FindIndex(Function(s) s.Tag = segment.Tag)
            If i >= 0 Then
                segment.ParentPerimeterTag = Tag
                Segments(i) = segment
                Return True
            End If
            If addIfMissing Then AddSegment(segment)
            Return addIfMissing
        End Function

        ''' <summary>Removes the segments whose tags are in the list, or with keepListed those that are not.</summary>
        Public Sub RemoveSegmentsByList(ByVal tags As List(Of String), ByVal keepListed As Boolean)
            Segments.RemoveAll(Function(s) tags.Contains(s.Tag) <> keepListed)
        End Sub
    End Class

    <Serializable>
    Public Class WallSegmentDx
        Inherits DeepExEntity
        Public Property Dimension As New Vertex()
        Public Property ParentPerimeterTag As String = ""
        Public Property Positioning As Integer
        Public Property useSingleSection As Boolean
        Public Property SingleSectionTag As String = ""
        Public Property StartNodeTag As String = ""
        Public Property EndNodeTag As String = ""
        Public Property ItemList As New List(Of WallItemDx)
        Public Property BraceLineList As New List(Of BracingLineDx)

        Public Sub SetupWallByNodeAndAzimuth(ByVal start As Vertex, ByVal azimuthDeg As Double, ByVal planLength As Double, ByVal width As Double, ByVal height As Double)
            Transform.Position = start.Clone()
            Transform.Rotation.z = azimuthDeg
            Dimension = New Vertex(planLength, width, height)
        End Sub

        Public Sub SetNodeTags(ByVal startTag As String, ByVal endTag As String)
            StartNodeTag = startTag
            EndNodeTag = endTag
        End Sub

        Public Sub SetSingleSection(ByVal sectionTag As String)
            useSingleSection = True
            SingleSectionTag = sectionTag
        End Sub

        Public Function GetStartPoint() As Vertex
            Return Transform.Position
        End Function

        Public Function GetEndPoint() As Vertex
            Return TransformLocalCoordsToWorld(New Vertex(Dimension.x, 0, 0))
        End Function

        ''' <summary>The wall's height, from its top down.</summary>
        Public Function GetLength() As Double
            Return Dimension.z
        End Function

        Public Function TransformLocalCoordsToWorld(ByVal local As Vertex) As Vertex
            Return Transform.ToWorld(local)
        End Function

        Public Function TransformWorldCoordsToLocal(ByVal world As Vertex) As Vertex
            Return Transform.ToLocal(world)
        End Function

        Public Function GetItemList() As List(Of WallItemDx)
            Return ItemList
        End Function

        Public Function GetItemByTag(ByVal itemTag As String) As WallItemDx
            Return ItemList.FirstOrDefault(Function(i) i.Tag = itemTag)
        End Function

        ''' <summary>Adds a bracing line; with replace, one of the same tag goes first.</summary>
        Public Sub AddBraceLine(ByVal line As BracingLineDx, ByVal replace As Boolean)
            If replace Then BraceLineList.RemoveAll(Function(b) b.Tag = line.Tag)
            BraceLineList.Add(line)
        End Sub

        ''' <summary>
        ''' World positions of the enabled items whose wall section type is in the filter (an empty
        ''' filter takes all). With filterByElevation the points are put at that elevation, taken from
        ''' the segment's top when relative.
        ''' </summary>
        Public Function GetAllItemsReferencePoint(ByVal typeFilter As List(Of Integer), ByVal filterByElevation As Boolean, ByVal elevation As Double, ByVal useRelativeElevations As Boolean) As List(Of Vertex)
            Dim points As New List(Of Vertex)
            For Each item In ItemList
                If item.isDisabled Then Continue For
                If typeFilter IsNot Nothing AndAlso typeFilter.Count > 0 Then
                    Dim section = item.GetWallSection()
                    If section Is Nothing OrElse Not typeFilter.Contains(section.WallType) Then Continue For
                End If
                Dim p = TransformLocalCoordsToWorld(item.Transform.Position)
                If filterByElevation Then p.z = If(useRelativeElevations, Transform.Position.z + elevation, elevation)
                points.Add(p)
            Next
            Return points
        End Function

        ''' <summary>
        ''' Takes the other segment's data. With copyItems its items replace these (with keepModified,
        ''' the items changed by hand here stay); with copyPlacement its position and size too.
        ''' </summary>
        Public Sub UpdatePropertiesFrom(ByVal other As WallSegmentDx, ByVal copyItems As Boolean, ByVal copyPlacement As Boolean, ByVal keepModified As Boolean)
            Name = other.Name
            Positioning = other.Positioning
            useSingleSection = other.useSingleSection
            SingleSectionTag = other.SingleSectionTag
            BraceLineList = other.BraceLineList
            If copyPlacement Then
                Transform = other.Transform
                Dimension = other.Dimension
            End If
            If copyItems Then
                Dim kept = If(keepModified, ItemList.Where(Function(i) i.isManuallyModified).ToList(), New List(Of WallItemDx))
                ItemList = other.ItemList.Where(Function(i) Not kept.Any(Function(k) k.Tag = i.Tag)).Concat(kept).ToList()
            End If
        End Sub
    End Class

    ''' <summary>One item (pile, panel ...) of a wall segment, in the segment's own axes.</summary>
    <Serializable>
    Public Class WallItemDx
        Inherits DeepExEntity
        Public Property Dimension As New Vertex()
        Public Property SectionTag As String = ""
        Public Property LayerTag As String = ""
        Public Property LocalIndex As Integer
        Public Property SingleTemplateIndex As Integer
        Public Property RelativeItemTag As String = ""
        Public Property RelativePosition As New Vertex()
        Public Property InitialOffsetFromReference As New Vertex()
        Public Property isRelativeTo As Boolean
        Public Property isAlternate As Boolean
        Public Property isDisabled As Boolean
        Public Property isLast As Boolean
        Public Property isManuallyModified As Boolean
        Public Property useAbsoluteElevation As Boolean
        Public Property useLocalDef As Boolean

        Public Function GetDimensions() As Vertex
            Return Dimension
        End Function

        Public Function GetSectionTag() As String
            Return SectionTag
        End Function

        Public Function GetTemplateIndex() As Integer
            Return SingleTemplateIndex
        End Function

        Public Function GetWallSection() As WallSectionDx
            If dbRef Is Nothing Then Return Nothing
            Return dbRef.GetWallSectionByTag(SectionTag)
        End Function
    End Class

    ''' <summary>A wall cross-section: the templates its items repeat.</summary>
    <Serializable>
    Public Class WallSectionDx
        Inherits DeepExEntity
        Public Property WallType As Integer
        Public Property DimensionNominal As New Vertex()
        Public Property hasAlternateForm As Boolean
        Public Property isItemsIndependent As Boolean
        Public Property WallItems As New List(Of WallSectionItemDx)

        Public Function getTag() As String
            Return Tag
        End Function

        Public Sub AddWallItem(ByVal item As WallSectionItemDx)
            WallItems.Add(item)
        End Sub

        Public Function GetWallItem(ByVal index As Integer) As WallSectionItemDx
            Return WallItems(index)
        End Function

        ''' <summary>The reference point of the first item's template.</summary>
        Public Function GetReferencePoint() As Vertex
            Dim template = If(WallItems.Count > 0, WallItems(0).GetTemplate(), Nothing)
            Return If(template Is Nothing, New Vertex(), template.ReferencePoint)
        End Function
    End Class

    <Serializable>
    Public Class WallSectionItemDx
        Inherits DeepExEntity
        Public Property TemplateTag As String = ""

        Public Function GetTemplate() As WallTemplateDx
            If dbRef Is Nothing Then Return Nothing
            Return dbRef.GetWallTemplateByTag(TemplateTag)
        End Function
    End Class

    <Serializable>
    Public Class WallTemplateDx
        Inherits DeepExEntity
        Public Property Dimension As New Vertex()
        Public Property ReferencePoint As New Vertex()
        Public Property Components As New ComponentListDx()
        Public Property AlternateIsFlipped As Boolean
        Public Property AlternateUsesOffset As Boolean
        Public Property AlternateOffset As Double
    End Class

    <Serializable>
    Public Class BracingLineDx
        Inherits DeepExEntity
        Public Property Positioning As Integer
        Public Property PointsList As New List(Of Vertex)

        Public Sub AddNode(ByVal point As Vertex)
            PointsList.Add(point)
        End Sub
    End Class

End Namespace
