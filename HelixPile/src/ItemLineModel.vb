''' <summary>
''' Holds the program's construction-item model: each ConstructionItem owns ItemLineSegments, and
''' each segment owns the ItemLinePoints of its polyline plus the calculation points and rock bolts
''' generated from them. ProjectXmlIO writes and reads that tree as nested XML elements. Geometry is
''' built in steps: points come from a surface line, a wizard or a node list, SetFromTunnelSection
''' gives each point a plan direction, a scale and positioned lining sections, and GenerateCalcItems
''' subdivides every leg into calculation points with stage sequences and, for template
''' calculations, bolts. TagCounters is shared process-wide state that hands out the "UTL", "LS" and
''' "LP" tags and is written out with the data. Hit tests, plan intersection queries and stage edits
''' walk the same item, segment and point hierarchy, forwarding down to the level that holds the
''' data.
''' </summary>
Module ItemLineModel

    Public Class ProjectXmlIO
        ''' <summary>
        ''' Serializes the whole item list into an indented string by delegating to WriteToXML with
        ''' an empty ID. Any exception is swallowed and an empty string is returned, so callers must
        ''' treat "" as failure. NSL is only read, even though it is passed ByRef.
        ''' </summary>
        Public Shared Function writeSectionsToXMLString(ByRef NSL As List(Of ConstructionItem)) As String
            Dim SB As New System.Text.StringBuilder
            Try
                Dim settings As New System.Xml.XmlWriterSettings()
                settings.Indent = True
                settings.IndentChars = vbTab
                settings.Encoding = New System.Text.UTF8Encoding
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(SB, settings)
                WriteToXML(writer, "", NSL)
                ' The writer buffers its output, so it must be flushed and closed before SB is
                ' read; reading the builder earlier could return a truncated document.
                writer.Flush() : writer.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return SB.ToString
        End Function

        ''' <summary>
        ''' Parses XM into a DOM and rebuilds mNL from it. Returns True on success and False on any
        ''' exception, whether from malformed XML or from an unconvertible value deep in a nested
        ''' reader. The nested readers clear and refill lists as they go, so a False result can
        ''' leave mNL partly filled.
        ''' </summary>
        Public Shared Function readXMLString(ByRef XM As String, ByRef mNL As List(Of ConstructionItem)) As Boolean
            Try
                Dim reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(XM))
                ' Load data
                Dim xmlData As New System.Xml.XmlDocument
                xmlData.Load(reader)
                Dim NL As System.Xml.XmlNodeList
                ' The "//" path matches UtilityFullData elements at any depth. Each match calls
                ' ReadXML, which clears mNL first, so with two such elements only the items of the
                ' last one survive.
                NL = xmlData.SelectNodes("//UtilityFullData")
                For Each nNode As System.Xml.XmlNode In NL
                    Select Case nNode.LocalName
                        Case "UtilityFullData"
                            ReadXML(nNode.ChildNodes, mNL)
                    End Select
                Next
                reader.Close()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Writes one wrapper element named GENNAME with the caller's ID, then the shared tag
        ''' counters, then every item in list order.
        ''' </summary>
        Public Shared Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, ByRef UL As List(Of ConstructionItem), Optional GENNAME As String = "UtilityFullData")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            TagCounters.WriteToXML(w)
            ' Starting at -1 gives the first item the ID 0, so IDs mirror list positions; the
            ' Integer is converted implicitly to the String ID parameter.
            Dim ic As Integer = -1
            For Each iUL In UL
                ic = ic + 1
                iUL.WriteToXML(w, ic)
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Rebuilds UL from the children of one wrapper element, clearing it first. Only two child
        ''' names are acted on: a "Town" child is handed to TagCounters.ReadXML, and each
        ''' "ItemLineSegment" child becomes an item; any other name is skipped silently. Items are
        ''' created without a tag so no counter value is spent, and their tags come from the XML.
        ''' </summary>
        Public Shared Sub ReadXML(ByRef xl As System.Xml.XmlNodeList, ByRef UL As List(Of ConstructionItem))
            UL.Clear()
            For Each xn As System.Xml.XmlNode In xl
                Select Case xn.LocalName
                    Case "Town"
                        TagCounters.ReadXML(xn.ChildNodes)
                    Case "ItemLineSegment"
                        Dim UT As New ConstructionItem(False)
                        UT.ReadXML(xn.ChildNodes)
                        UL.Add(UT)
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Process-wide counters behind the generated tags. Because they are Shared there is one set
    ''' per application, not one per project, so loading or resetting affects every tag issued
    ''' afterwards.
    ''' </summary>
    Public Class TagCounters
        Public Shared UtilityNetworkTagCounter As Integer = 0
        Public Shared ItemLineSegmentTagCounter As Integer = 0
        Public Shared ItemLinePointTagCounter As Integer = 0

        ''' <summary>
        ''' After Reset the next tags restart at 1 ("UTL1", "LS1", "LP1"). These can repeat tags
        ''' already held by objects in memory unless the counters are then restored to higher
        ''' values.
        ''' </summary>
        Public Shared Sub Reset()
            UtilityNetworkTagCounter = 0
            ItemLineSegmentTagCounter = 0
            ItemLinePointTagCounter = 0
        End Sub

        ''' <summary>
        ''' Increments first and then formats, so from 0 the first call yields "UTL1" and leaves the
        ''' counter at 1. The two functions below follow the same pattern with "LS" and "LP".
        ''' </summary>
        Public Shared Function GetNextUtilityNetworkTag() As String
            UtilityNetworkTagCounter = UtilityNetworkTagCounter + 1
            Return "UTL" & UtilityNetworkTagCounter
        End Function

        Public Shared Function GetNextItemLineSegmentTag() As String
            ItemLineSegmentTagCounter = ItemLineSegmentTagCounter + 1
            Return "LS" & ItemLineSegmentTagCounter
        End Function

        Public Shared Function GetNextItemLinePointTag() As String
            ItemLinePointTagCounter = ItemLinePointTagCounter + 1
            Return "LP" & ItemLinePointTagCounter
        End Function

        ''' <summary>
        ''' Writes the counters as text children of a "TWN" element whose Units attribute is the
        ''' fixed text "SI"; the Integers become element text through implicit conversion.
        ''' </summary>
        Public Shared Sub WriteToXML(ByRef w As System.Xml.XmlWriter)
            w.WriteStartElement("TWN")
            w.WriteAttributeString("Units", "SI")
            w.WriteElementString("NetworkCounter", UtilityNetworkTagCounter)
            w.WriteElementString("NetworkItemLineSegmentCounter", ItemLineSegmentTagCounter)
            w.WriteElementString("NetworkItemLinePointCounter", ItemLinePointTagCounter)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Assigns each recognized child's text to the matching counter by implicit conversion.
        ''' Non-numeric text throws, which readXMLString reports as False, and a counter whose
        ''' element is absent keeps its current value.
        ''' </summary>
        Public Shared Sub ReadXML(ByRef xl As System.Xml.XmlNodeList)
            For Each xn As System.Xml.XmlNode In xl
                Select Case xn.LocalName
                    Case "NetworkCounter"
                        UtilityNetworkTagCounter = xn.InnerText
                    Case "NetworkItemLineSegmentCounter"
                        ItemLineSegmentTagCounter = xn.InnerText
                    Case "NetworkItemLinePointCounter"
                        ItemLinePointTagCounter = xn.InnerText
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Top-level construction item: a named, categorized group of ItemLineSegments with cost and
    ''' finite-element settings. Most operations loop over Items and forward to the segments, and
    ''' the Shared overloads do the same across a whole item list.
    ''' </summary>
    Public Class ConstructionItem
        Public NAME As String
        Public CATEGORY As New List(Of String)
        Public Items As New List(Of ItemLineSegment)
        Public TAG As String
        ''' <summary>
        ''' PurposeType starts at -1 and ConstructionType at 0; ReadXML overwrites them only when
        ''' the matching elements are present.
        ''' </summary>
        Public PurposeType As Integer = -1
        Public ConstructionType As Integer = 0
        Public IncludeInCostEstimation As Boolean
        Public FEM_MODEL_APPROACH As Integer = 0
        Public DLFEM As Double = 0
        Public Const KindUnspecified As Integer = 0
        Public Const KindStandard As Integer = 1

        ''' <summary>
        ''' Pass False when the tag will be set afterwards, as in XML reading or cloning, so that no
        ''' "UTL" counter value is used up.
        ''' </summary>
        Public Sub New(ByVal AssignTag As Boolean)
            If AssignTag Then TAG = TagCounters.GetNextUtilityNetworkTag()
        End Sub

        ''' <summary>
        ''' Returns the largest stage number any segment reports, or 0 for an item with no segments.
        ''' </summary>
        Public Function ReturnMaxNumberOfStages() As Integer
            Dim mxN As Integer = 0
            For Each iSeg In Items
                mxN = Math.Max(mxN, iSeg.ReturnMaxNumberOfStages())
            Next
            Return mxN
        End Function

        ''' <summary>
        ''' Same maximum taken across a list of items; mxN starts at the Integer default of 0, so an
        ''' empty list gives 0.
        ''' </summary>
        Public Shared Function ReturnMaxNumberOfStages(ByRef ItemList As List(Of ConstructionItem)) As Integer
            Dim mxN As Integer
            For Each iItem In ItemList
                mxN = Math.Max(mxN, iItem.ReturnMaxNumberOfStages())
            Next
            Return mxN
        End Function

        ''' <summary>
        ''' Copies the scalar settings and category strings into a fresh item, copying the item tag
        ''' only when RetainTag is set. Segments, however, are always cloned with their tags
        ''' retained, so a clone made without its own tag still holds segments carrying the same
        ''' "LS" tags as the source.
        ''' </summary>
        Public Function Clone(ByVal RetainTag As Boolean) As ConstructionItem
            Dim dummy As New ConstructionItem(False)
            dummy.NAME = NAME
            If CATEGORY IsNot Nothing Then
                dummy.CATEGORY.AddRange(CATEGORY)
            End If
            If RetainTag Then
                dummy.TAG = TAG
            End If
            dummy.PurposeType = PurposeType
            dummy.ConstructionType = ConstructionType
            dummy.IncludeInCostEstimation = IncludeInCostEstimation
            dummy.FEM_MODEL_APPROACH = FEM_MODEL_APPROACH
            dummy.DLFEM = DLFEM
            For Each iSeg In Items
                ' ItemLineSegment.Clone returns Object, hence the cast back.
                dummy.Items.Add(CType(iSeg.Clone(True), ItemLineSegment))
            Next
            Return dummy
        End Function

        ''' <summary>
        ''' Writes the item as one element whose element names are produced by TextDecoder.Decode.
        ''' The ID attribute is the list position supplied by the caller, and each segment gets its
        ''' position within the item as its ID.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 61903))
            w.WriteAttributeString(TextDecoder.Decode("", 60505), ID)
            ' CATEGORY is written through XmlStore as a string list, with one wrapper element name
            ' and one entry element name.
            XmlStore.WriteStringListToXML(w, TextDecoder.Decode("", 63727), CATEGORY, TextDecoder.Decode("", 57570))
            w.WriteElementString(TextDecoder.Decode("", 61645), NAME)
            w.WriteElementString(TextDecoder.Decode("", 57734), TAG)
            w.WriteElementString(TextDecoder.Decode("", 60075), PurposeType)
            w.WriteElementString(TextDecoder.Decode("", 59692), ConstructionType)
            w.WriteElementString(TextDecoder.Decode("", 58044), IncludeInCostEstimation)
            w.WriteElementString(TextDecoder.Decode("", 61710), FEM_MODEL_APPROACH)
            w.WriteElementString(TextDecoder.Decode("", 57818), DLFEM)
            Dim ic As Integer = -1
            For Each iSeg In Items
                ic = ic + 1
                iSeg.WriteToXML(w, ic, TextDecoder.Decode("", 59859))
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears the categories and segments, then fills fields from children whose names match
        ''' decoded strings. Children with other names are ignored, and fields without an element
        ''' keep their current values. Values are converted implicitly, so malformed numbers or
        ''' booleans throw to the caller.
        ''' </summary>
        Public Sub ReadXML(ByRef xl As System.Xml.XmlNodeList)
            CATEGORY.Clear()
            Items.Clear()
            For Each xn As System.Xml.XmlNode In xl
                Select Case xn.LocalName
                    Case TextDecoder.Decode("", 63455)
                        NAME = xn.InnerText
                    Case TextDecoder.Decode("", 57422)
                        TAG = xn.InnerText
                    Case TextDecoder.Decode("", 58759)
                        XmlStore.ReadStringListFromXML(xn, CATEGORY)
                    Case TextDecoder.Decode("", 63363)
                        ' Segments read from XML are created without a tag; their own ReadXML
                        ' restores the stored one.
                        Dim NewSeg As New ItemLineSegment(False)
                        NewSeg.ReadXML(xn.ChildNodes)
                        Items.Add(NewSeg)
                    Case TextDecoder.Decode("", 63335)
                        PurposeType = xn.InnerText
                    Case TextDecoder.Decode("", 57474)
                        ConstructionType = xn.InnerText
                    Case TextDecoder.Decode("", 58048)
                        IncludeInCostEstimation = xn.InnerText
                    Case TextDecoder.Decode("", 58001)
                        FEM_MODEL_APPROACH = xn.InnerText
                    Case TextDecoder.Decode("", 63390)
                        DLFEM = xn.InnerText
                End Select
            Next
            ' If DLFEM is still 0 after reading, whether it was absent or stored as 0, it is
            ' replaced by the unit-system default taken from the project's general info. A saved 0
            ' therefore does not survive a round trip.
            If DLFEM = 0 Then SetInitialDFFEM(CountryLookup.Project3D.GeneralInfo.UnitSystem)
        End Sub

        ''' <summary>
        ''' Appends one segment built from a surface line's plan points, all placed at the given
        ''' elevation, and lets SetFromTunnelSection derive directions and lining sections from TS.
        ''' A line whose points are Nothing, or that has a single point (upper bound 0), adds
        ''' nothing.
        ''' </summary>
        Public Sub AddFromSurfaceLine(ByRef SL As SurfaceLineModule.SurfaceLine, ByRef Elevation As Double, ByRef TS As TunnelData.TunnelSection,
                                      ByRef BH As ProjectInfoHelper.ProjectInfo2, ByRef LS As List(Of HelixPile.LiningSection))
            If SL.Points IsNot Nothing AndAlso SL.Points.GetUpperBound(0) <> 0 Then
                Dim NewSeg As New ItemLineSegment(True)
                ' The number in the segment name counts from 1: with two segments already present,
                ' the new one is numbered 3.
                Dim SegIndex As Integer = Items.Count + 1
                For ip As Integer = 0 To SL.Points.GetUpperBound(0)
                    ' Each point takes a fresh "LP" tag; its name is a decoded prefix followed by
                    ' its zero-based index.
                    Dim NewPoint As New ItemLinePoint(True)
                    NewPoint.Name = TextDecoder.Decode("", 62568) & ip
                    NewPoint.SECTION_TAG = TS.Tag
                    NewPoint.N1.x = SL.Points(ip).X
                    NewPoint.N1.y = SL.Points(ip).Y
                    NewPoint.N1.z = Elevation
                    NewSeg.Items.Add(NewPoint)
                Next
                NewSeg.NAME = TextDecoder.Decode("", 63238) & SegIndex
                ' Must run after all points are added, because it needs at least two points to
                ' compute leg directions; with fewer it only sets the section tag.
                NewSeg.SetFromTunnelSection(TS, BH, LS)
                Items.Add(NewSeg)
            End If
        End Sub

        ''' <summary>
        ''' Same construction as AddFromSurfaceLine, except that each point keeps its own z from Pts
        ''' instead of sharing one elevation.
        ''' </summary>
        Public Sub AddFromWizard(ByRef Pts As HelixPile.point3d(), ByRef TS As TunnelData.TunnelSection,
                                 ByRef BH As ProjectInfoHelper.ProjectInfo2, ByRef LS As List(Of HelixPile.LiningSection))
            If Pts IsNot Nothing AndAlso Pts.GetUpperBound(0) <> 0 Then
                Dim NewSeg As New ItemLineSegment(True)
                Dim SegIndex As Integer = Items.Count + 1
                For ip As Integer = 0 To Pts.GetUpperBound(0)
                    Dim NewPoint As New ItemLinePoint(True)
                    NewPoint.Name = TextDecoder.Decode("", 62004) & ip
                    NewPoint.SECTION_TAG = TS.Tag
                    NewPoint.N1.x = Pts(ip).x
                    NewPoint.N1.y = Pts(ip).y
                    NewPoint.N1.z = Pts(ip).z
                    NewSeg.Items.Add(NewPoint)
                Next
                NewSeg.NAME = TextDecoder.Decode("", 59081) & SegIndex
                NewSeg.SetFromTunnelSection(TS, BH, LS)
                Items.Add(NewSeg)
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the geometry of every segment whose SECTION_TAG still matches a section in
        ''' Sections. Segments whose tag finds no section are left as they are. Call this after
        ''' section or lining data change.
        ''' </summary>
        Public Sub Regenerate(ByRef BH As ProjectInfoHelper.ProjectInfo2, ByRef LS As List(Of HelixPile.LiningSection), ByRef Sections As List(Of TunnelData.TunnelSection))
            For Each iSeg In Items
                Dim TS As TunnelData.TunnelSection = TunnelData.TunnelSection.ReturnBasedOnTag(iSeg.SECTION_TAG, Sections)
                If TS IsNot Nothing Then
                    iSeg.SetFromTunnelSection(TS, BH, LS)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Shared form of the instance Regenerate, run on the segments of the given item.
        ''' </summary>
        Public Shared Sub Regenerate(ByRef BH As ProjectInfoHelper.ProjectInfo2, ByRef LS As List(Of HelixPile.LiningSection), ByRef Sections As List(Of TunnelData.TunnelSection), ByRef Item As ConstructionItem)
            For Each iSeg In Item.Items
                Dim TS As TunnelData.TunnelSection = TunnelData.TunnelSection.ReturnBasedOnTag(iSeg.SECTION_TAG, Sections)
                If TS IsNot Nothing Then
                    iSeg.SetFromTunnelSection(TS, BH, LS)
                End If
            Next
        End Sub

        Public Shared Sub Regenerate(ByRef BH As ProjectInfoHelper.ProjectInfo2, ByRef Templates As List(Of EmbankmentTemplateModule.EmbankmentTemplate), ByRef Item As ConstructionItem)
        End Sub

        ''' <summary>
        ''' Hit test used for highlighting, where each segment's DetectionState.IsEnabled serves as
        ''' its highlight flag. Segments before the first hit are switched off, the hit segment is
        ''' switched on and the loop returns, so segments after it keep their flags. TotalChange is
        ''' only ever set to True here, so the caller must reset it before a sweep.
        ''' </summary>
        Public Function IsDetected(ByRef X As Integer, ByRef Y As Integer, ByRef TotalChange As Boolean) As Boolean
            For Each iSeg In Items
                Dim OriginalStatus As Boolean = iSeg.DetectionState.IsEnabled
                If iSeg.DetectionState.IsDetected(X, Y) Then
                    If Not OriginalStatus Then TotalChange = True : iSeg.DetectionState.IsEnabled = True
                    Return True
                End If
                If OriginalStatus Then
                    iSeg.DetectionState.IsEnabled = False : TotalChange = True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' For each visible group, GroupId indexes ItemList and each entry's EntryId indexes that
        ''' item's segments. A group is listed once, on its first hit segment, because the inner
        ''' loop exits there. Returns Nothing, not an empty list, when there are no items or no
        ''' visible groups, and both indices must be in range or the indexers throw.
        ''' </summary>
        Public Shared Function DetectListAtPointFromVisibleItems(ByRef ItemList As List(Of ConstructionItem), ByRef X As Integer, ByRef Y As Integer,
                                                                 ByRef TotalChange As Boolean, ByRef VisibleGroups As List(Of CountryLookup.Group)) As List(Of Integer)
            If ItemList.Count = 0 Then
                Return Nothing
            ElseIf VisibleGroups.Count = 0 Then
                Return Nothing
            Else
                Dim DetectedList As New List(Of Integer)
                For Each iGroup In VisibleGroups
                    Dim CurItem As ConstructionItem = ItemList(iGroup.GroupId)
                    For Each iEntry In iGroup.Items
                        ' This is the segment-level IsDetected, which also flips that segment's
                        ' highlight flag and sets TotalChange.
                        If CurItem.Items(iEntry.EntryId).IsDetected(X, Y, TotalChange) Then
                            DetectedList.Add(iGroup.GroupId)
                            Exit For
                        End If
                    Next
                Next
                Return DetectedList
            End If
        End Function

        ''' <summary>
        ''' Hit-tests every item and returns the indices of those hit, in list order. Returns
        ''' Nothing for an empty list and an empty list when nothing is hit. Each item updates its
        ''' segments' highlight flags as it is tested.
        ''' </summary>
        Public Shared Function DetectedListAtPoint(ByRef ItemList As List(Of ConstructionItem), ByRef X As Integer, ByRef Y As Integer, ByRef TotalChange As Boolean) As List(Of Integer)
            If ItemList.Count = 0 Then
                Return Nothing
            Else
                Dim DetectedList As New List(Of Integer)
                For ic As Integer = 0 To ItemList.Count - 1
                    If ItemList(ic).IsDetected(X, Y, TotalChange) Then
                        DetectedList.Add(ic)
                    End If
                Next
                Return DetectedList
            End If
        End Function

        ''' <summary>
        ''' Read-only hit test: returns the position of every segment under the point without
        ''' touching the highlight flags or TotalChange.
        ''' </summary>
        Public Function DetectedItemLineList(ByRef X As Integer, ByRef Y As Integer) As List(Of Integer)
            Dim DetectedList As New List(Of Integer)
            Dim ic As Integer = -1
            For Each iSeg In Items
                ic = ic + 1
                If iSeg.DetectionState.IsDetected(X, Y) Then
                    DetectedList.Add(ic)
                End If
            Next
            Return DetectedList
        End Function

        ''' <summary>
        ''' Returns Nothing at once when there are no items or no visible groups.
        ''' </summary>
        Public Shared Function DetectListOfBoltsFromVisibleItems(ByRef ItemList As List(Of ConstructionItem), ByRef X As Integer, ByRef Y As Integer,
                                                                 ByRef TotalChange As Boolean, ByRef VisibleGroups As List(Of CountryLookup.Group),
                                                                 ByRef Project As CountryLookup.ProjectModel) As List(Of PairItemModule.PairItemSelection)
            Dim DetectedBolts As List(Of Integer) = Nothing
            If ItemList.Count = 0 Then
                Return Nothing
            ElseIf VisibleGroups.Count = 0 Then
                Return Nothing
            Else
                Dim SelectionList As New List(Of PairItemModule.PairItemSelection)
                For Each iGroup In VisibleGroups
                    Dim CurItem As ConstructionItem = ItemList(iGroup.GroupId)
                    For Each iEntry In iGroup.Items
                        If CurItem.Items(iEntry.EntryId).RockBolts.Count > 0 AndAlso DetectedBolts IsNot Nothing AndAlso DetectedBolts.Count > 0 Then
                            SelectionList.Add(New PairItemModule.PairItemSelection With {.ItemId = iGroup.GroupId, .StartValue = iEntry.EntryId, .EndValue = DetectedBolts(0)})
                            Return SelectionList
                        End If
                    Next
                Next
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Forwards an inclusive stage range to every segment, which removes those stages from its
        ''' deactivation list; DeactivateFromStage below does the reverse.
        ''' </summary>
        Public Sub ActivateFromStage(ByRef StartingStageIndex As Integer, ByRef EndingStageIndex As Integer)
            For Each iSeg In Items
                iSeg.ActivateFromStage(StartingStageIndex, EndingStageIndex)
            Next
        End Sub

        Public Sub DeactivateFromStage(ByRef StartingStageIndex As Integer, ByRef EndingStageIndex As Integer)
            For Each iSeg In Items
                iSeg.DeactivateFromStage(StartingStageIndex, EndingStageIndex)
            Next
        End Sub

        ''' <summary>
        ''' Collects the plan intersections of the line MyPt1–MyPt2 with every segment, concatenated
        ''' in segment order. The z of each node is whatever LineSegmentsIntesect produced; it is
        ''' not interpolated along the segment.
        ''' </summary>
        Public Function ListOfIntersectionPointsWithLine(ByRef MyPt1 As NodeTools.Node, ByRef MyPt2 As NodeTools.Node) As List(Of NodeTools.Node)
            Dim Pnts As New List(Of NodeTools.Node)
            For Each iSeg In Items
                Dim SegPnts As New List(Of NodeTools.Node)
                SegPnts = iSeg.ListOfIntersectionPointsWithLine(MyPt1, MyPt2)
                If SegPnts.Count > 0 Then
                    Pnts.AddRange(SegPnts)
                End If
            Next
            Return Pnts
        End Function

        ''' <summary>
        ''' Convenience overload that converts slab points to nodes before the main search.
        ''' </summary>
        Public Function ListOfIntersectionPointsWithLineWithItmlList(ByRef MyPt1 As SlabReinforcement.SlabPoint, ByRef MyPt2 As SlabReinforcement.SlabPoint,
                                                                     ByRef ItemIndex As Integer) As List(Of IntersectionItem)
            Dim N1 As NodeTools.Node = MyPt1.ToSimpleNode()
            Dim N2 As NodeTools.Node = MyPt2.ToSimpleNode()
            Return ListOfIntersectionPointsWithLineWithItmlList(N1, N2, ItemIndex)
        End Function

        ''' <summary>
        ''' Builds one IntersectionItem for each segment the line crosses, tagged with the caller's
        ''' ItemIndex. For each crossing it adds one IntersectionPoint holding the segment's
        ''' position together with all of that segment's crossing nodes and leg indices. A segment
        ''' crossed twice therefore yields two IntersectionPoints, each holding both nodes and both
        ''' indices.
        ''' </summary>
        Public Function ListOfIntersectionPointsWithLineWithItmlList(ByRef MyPt1 As NodeTools.Node, ByRef MyPt2 As NodeTools.Node,
                                                                     ByRef ItemIndex As Integer) As List(Of IntersectionItem)
            Dim Result As New List(Of IntersectionItem)
            Dim ic As Integer = -1
            For Each iSeg In Items
                ic = ic + 1
                Dim SegPnts As New List(Of NodeTools.Node)
                Dim SegIndex As New List(Of Integer)
                ' The segment method fills SegIndex with the leg-start index of each crossing and
                ' gives each node a z interpolated along its leg.
                SegPnts = iSeg.ListOfIntersectionPointsWithLineWithItemList(MyPt1, MyPt2, SegIndex)
                If SegPnts.Count > 0 Then
                    Dim NewItem As New IntersectionItem
                    NewItem.ItemIndex = ItemIndex
                    ' In VB a Nothing string compares equal to "", so both an empty and an unset
                    ' GeoSectionTag leave the item's tag unset.
                    If iSeg.GeoSectionTag <> "" Then
                        NewItem.GeoSectionTag = iSeg.GeoSectionTag
                    End If
                    For Each iPnt In SegPnts
                        Dim NewPoint As New IntersectionPoint
                        NewPoint.ItemIndex = ic
                        NewPoint.Nodes.AddRange(SegPnts)
                        NewPoint.ItemPointIndices.AddRange(SegIndex)
                        NewItem.Points.Add(NewPoint)
                    Next
                    Result.Add(NewItem)
                End If
            Next
            Return Result
        End Function

        ''' <summary>
        ''' Returns True as soon as any item, checked in list order, is crossed by the line; returns
        ''' False for an empty list.
        ''' </summary>
        Public Shared Function LineIntersectsItems(ByRef ItemList As List(Of ConstructionItem), ByRef MyPt1 As NodeTools.Node, ByRef MyPt2 As NodeTools.Node) As Boolean
            For Each iItem In ItemList
                If iItem.ListOfIntersectionPointsWithLine(MyPt1, MyPt2).Count > 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Slab-point overload of the angle-limited search below.
        ''' </summary>
        Public Function ListOfIntersectionPointsWithLineWithItmlListWithIntersectionLimit(ByRef MyPt1 As SlabReinforcement.SlabPoint, ByRef MyPt2 As SlabReinforcement.SlabPoint,
                                                                                          ByRef ItemIndex As Integer, ByRef limit_sin As Double) As List(Of IntersectionItem)
            Dim N1 As NodeTools.Node = MyPt1.ToSimpleNode()
            Dim N2 As NodeTools.Node = MyPt2.ToSimpleNode()
            Return ListOfIntersectionPointsWithLineWithItmlListWithIntersectionLimit(N1, N2, ItemIndex, limit_sin)
        End Function

        ''' <summary>
        ''' Same grouping as ListOfIntersectionPointsWithLineWithItmlList, except that crossings too
        ''' shallow to pass the segment's angle test are dropped before grouping. A segment with
        ''' only shallow crossings therefore produces no IntersectionItem.
        ''' </summary>
        Public Function ListOfIntersectionPointsWithLineWithItmlListWithIntersectionLimit(ByRef MyPt1 As NodeTools.Node, ByRef MyPt2 As NodeTools.Node,
                                                                                          ByRef ItemIndex As Integer, ByRef limit_sin As Double) As List(Of IntersectionItem)
            Dim Result As New List(Of IntersectionItem)
            Dim ic As Integer = -1
            For Each iSeg In Items
                ic = ic + 1
                Dim SegPnts As New List(Of NodeTools.Node)
                Dim SegIndex As New List(Of Integer)
                SegPnts = iSeg.ListOfIntersectionPointsWithLineWithItemListWithThetaLimit(MyPt1, MyPt2, SegIndex, limit_sin)
                If SegPnts.Count > 0 Then
                    Dim NewItem As New IntersectionItem
                    NewItem.ItemIndex = ItemIndex
                    If iSeg.GeoSectionTag <> "" Then
                        NewItem.GeoSectionTag = iSeg.GeoSectionTag
                    End If
                    For Each iPnt In SegPnts
                        Dim NewPoint As New IntersectionPoint
                        NewPoint.ItemIndex = ic
                        NewPoint.Nodes.AddRange(SegPnts)
                        NewPoint.ItemPointIndices.AddRange(SegIndex)
                        NewItem.Points.Add(NewPoint)
                    Next
                    Result.Add(NewItem)
                End If
            Next
            Return Result
        End Function

        ''' <summary>
        ''' Sets DLFEM from one of two stored constants: unit system 1 selects one, and every other
        ''' value selects the other.
        ''' </summary>
        Public Sub SetInitialDFFEM(ByRef UnitSystem As Integer)
            If UnitSystem = 1 Then
                DLFEM = BinaryResources.GetDouble(60)
            Else
                DLFEM = BinaryResources.GetDouble(83)
            End If
        End Sub

        ''' <summary>
        ''' Embankment variant of AddFromSurfaceLine. The segment and each point take the template's
        ''' TAG as their section tag, and the segment is coloured sandy brown. No section geometry
        ''' is generated here, so the points have no lining sections until something else sets them.
        ''' </summary>
        Public Sub AddFromSurfaceLineForEmbankment(ByRef SL As SurfaceLineModule.SurfaceLine, ByRef Elevation As Double,
                                                   ByRef Template As EmbankmentTemplateModule.EmbankmentTemplate, ByRef BH As ProjectInfoHelper.ProjectInfo2)
            If SL.Points IsNot Nothing AndAlso SL.Points.GetUpperBound(0) <> 0 Then
                Dim NewSeg As New ItemLineSegment(True)
                NewSeg.SECTION_TAG = Template.TAG
                Dim SegIndex As Integer = Items.Count + 1
                For ip As Integer = 0 To SL.Points.GetUpperBound(0)
                    Dim NewPoint As New ItemLinePoint(True)
                    NewPoint.Name = TextDecoder.Decode("", 63088) & ip
                    NewPoint.SECTION_TAG = Template.TAG
                    NewPoint.N1.x = SL.Points(ip).X
                    NewPoint.N1.y = SL.Points(ip).Y
                    NewPoint.N1.z = Elevation
                    NewSeg.Items.Add(NewPoint)
                Next
                NewSeg.MyColor = Color.SandyBrown
                NewSeg.NAME = TextDecoder.Decode("", 59495) & SegIndex
                Items.Add(NewSeg)
            End If
        End Sub

        ''' <summary>
        ''' Starting from the segment at SegmentIndex, chains on other segments whose start
        ''' continues the chain's end direction. Each other segment is visited once, in index order,
        ''' and joins when the direction from the chain's last point to its first point is within
        ''' Tolerance of the chain's final leg direction, as judged by VAL_IsWithinTolerance; it
        ''' then becomes the new chain end. A segment skipped early is not revisited, even if a
        ''' later addition would make it fit. Every segment reached needs at least two points.
        ''' </summary>
        Public Function GetListOfSegmentsAlongItemLine(ByRef SegmentIndex As Integer, ByRef Tolerance As Double) As List(Of ItemLineSegment)
            Dim SegList As New List(Of ItemLineSegment)
            SegList.Add(Items(SegmentIndex))
            If Items.Count = 1 Then
                Return SegList
            Else
                Dim LastSeg As Integer = 0
                ' PrevPnt and LastPnt are the last two points of the current chain end, and
                ' together they define its outgoing direction.
                Dim PrevPnt As Integer = SegList(0).Items.Count - 2
                Dim LastPnt As Integer = PrevPnt + 1
                Dim LastAngle As Double = FindAnglefromX(SegList(0).Items(PrevPnt).N1, SegList(0).Items(LastPnt).N1)
                For iSeg As Integer = 0 To Items.Count - 1
                    If iSeg <> SegmentIndex Then
                        Dim JoinAngle As Double = FindAnglefromX(SegList(LastSeg).Items(LastPnt).N1, Items(iSeg).Items(0).N1)
                        If VAL_IsWithinTolerance(JoinAngle, LastAngle, Tolerance) Then
                            SegList.Add(Items(iSeg))
                            LastSeg = SegList.Count - 1
                            PrevPnt = SegList(LastSeg).Items.Count - 2
                            LastPnt = PrevPnt + 1
                            LastAngle = FindAnglefromX(SegList(LastSeg).Items(PrevPnt).N1, SegList(LastSeg).Items(LastPnt).N1)
                        End If
                    End If
                Next
                Return SegList
            End If
        End Function

        ''' <summary>
        ''' Flattens the segments of every item whose GeoSectionTag equals GeoTag. MatchingItems
        ''' receives each contributing item's position once; it is appended to rather than cleared,
        ''' so the caller should supply a fresh list.
        ''' </summary>
        Public Shared Function GetListOfSegmentsWithMatchingGeoSectionTag(ByRef ItemList As List(Of ConstructionItem), ByRef GeoTag As String,
                                                                          ByRef MatchingItems As List(Of Integer)) As List(Of ItemLineSegment)
            Dim ic As Integer = -1
            Dim SegList As New List(Of ItemLineSegment)
            For Each iItem In ItemList
                ic = ic + 1
                Dim Matching As List(Of ItemLineSegment) = iItem.GetListOfSegmentsWithMatchingGeoSectionTagBase(GeoTag)
                If Matching.Count > 0 Then
                    MatchingItems.Add(ic)
                    SegList.AddRange(Matching)
                End If
            Next
            Return SegList
        End Function

        ''' <summary>
        ''' Uses VB string equality, so a Nothing tag matches an empty GeoTag.
        ''' </summary>
        Public Function GetListOfSegmentsWithMatchingGeoSectionTagBase(ByRef GeoTag As String) As List(Of ItemLineSegment)
            Dim SegList As New List(Of ItemLineSegment)
            For Each iSeg In Items
                If iSeg.GeoSectionTag = GeoTag Then
                    SegList.Add(iSeg)
                End If
            Next
            Return SegList
        End Function

        ''' <summary>
        ''' Shifts every input point in plan, x by DX and y by DY. The arguments come in the order
        ''' DX, DZ, DY, so the y offset is the third argument. Calculation points and bolts are not
        ''' moved.
        ''' </summary>
        Public Sub MoveDXDY(ByRef DX As Double, ByRef DZ As Double, ByRef DY As Double)
            For Each iSeg In Items
                For Each iPnt In iSeg.Items
                    iPnt.N1.x += DX
                    iPnt.N1.y += DY
                Next
            Next
        End Sub

        ''' <summary>
        ''' The Shared stage operations forward to every item, each item forwards to its segments,
        ''' and each segment applies the change to its rock bolts only.
        ''' </summary>
        Public Shared Sub AddStage(ByRef StageIndex As Integer, ByRef ItemList As List(Of ConstructionItem))
            For Each iItem In ItemList
                iItem.AddStage(StageIndex)
            Next
        End Sub

        Public Sub AddStage(ByRef StageIndex As Integer)
            For Each iSeg In Items
                iSeg.AddStage(StageIndex)
            Next
        End Sub

        Public Shared Sub DeleteStage(ByRef StageIndex As Integer, ByRef ItemList As List(Of ConstructionItem))
            For Each iItem In ItemList
                iItem.DeleteStage(StageIndex)
            Next
        End Sub

        Public Sub DeleteStage(ByRef StageIndex As Integer)
            For Each iSeg In Items
                iSeg.DeleteStage(StageIndex)
            Next
        End Sub

        Public Shared Sub InsertStage(ByRef StartindgStage As Integer, ByRef EndingStage As Integer, ByRef ItemList As List(Of ConstructionItem))
            For Each iItem In ItemList
                iItem.InsertStage(StartindgStage, EndingStage)
            Next
        End Sub

        Public Sub InsertStage(ByRef StartindgStage As Integer, ByRef EndingStage As Integer)
            For Each iSeg In Items
                iSeg.InsertStage(StartindgStage, EndingStage)
            Next
        End Sub

        ''' <summary>
        ''' Converts every segment's bolts, input points and calculation points with the given
        ''' conversion.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            For Each iSeg In Items
                iSeg.ModifyUnits(u, DoRound)
            Next
        End Sub

        ''' <summary>
        ''' Quick generation for an item holding exactly one segment; with any other segment count
        ''' nothing happens. It creates only a start and an end calculation point, gives the start
        ''' point's first cut an excavation stage with volume loss, and activates that section's
        ''' outline one stage later. The segment needs at least two distinct points, because its
        ''' first leg fixes the direction.
        ''' </summary>
        Public Sub GenerateCalcItemsWiz_Simple(ByRef StartOffset As Double, ByRef StepLength As Double, ByRef StageNumber As Integer, ByRef StepCount As Integer,
                                               ByRef ExtraValue1 As Double, ByRef ExtraValue2 As Double, ByRef VolumeLoss As Double)
            If Items.Count = 1 Then
                Items(0).CalcItemPoints.Clear()
                ' The direction comes from the first leg only, even if the segment has more
                ' points.
                Dim SegLength As Double = Math.Sqrt((Items(0).Items(1).N1.x - Items(0).Items(0).N1.x) ^ 2 +
                                                    (Items(0).Items(1).N1.y - Items(0).Items(0).N1.y) ^ 2 +
                                                    (Items(0).Items(1).N1.z - Items(0).Items(0).N1.z) ^ 2)
                Dim DirV(2) As Double
                DirV(0) = (Items(0).Items(1).N1.x - Items(0).Items(0).N1.x) / SegLength
                DirV(1) = (Items(0).Items(1).N1.y - Items(0).Items(0).N1.y) / SegLength
                DirV(2) = (Items(0).Items(1).N1.z - Items(0).Items(0).N1.z) / SegLength
                ' EndDistance is the plan length left after the start offset and the stepped part:
                ' a plan length of 100, StartOffset 10, StepLength 5 and StepCount 4 give 100 − 10
                ' − 20 = 70.
                Dim EndDistance As Double = Items(0).GetPlanLength() - StartOffset - StepLength * StepCount

                Dim StartPoint As New ItemLinePoint(False)
                ' The start point is a copy of the first input point under a new "LP" tag. Its
                ' sections are replaced by a fresh copy list so that later stage edits do not
                ' reach the input point.
                StartPoint = Items(0).Items(0).Clone(False)
                StartPoint.TAG = TagCounters.GetNextItemLinePointTag()
                StartPoint.TunnelSections = TunnelData.LiningSegment.CloneList(Items(0).Items(0).TunnelSections)
                StartPoint.Name = TextDecoder.Decode("", 57417)
                Items(0).CalcItemPoints.Add(StartPoint)

                Dim EndPoint As New ItemLinePoint(False)
                EndPoint = Items(0).Items(0).Clone(False)
                EndPoint.TAG = TagCounters.GetNextItemLinePointTag()
                EndPoint.TunnelSections = TunnelData.LiningSegment.CloneList(Items(0).Items(0).TunnelSections)
                EndPoint.Name = TextDecoder.Decode("", 60701)
                ' The end point sits EndDistance from the start point along the first leg's unit
                ' direction, and its lining sections are moved by the same vector so they stay
                ' centred on it.
                EndPoint.N1 = New HelixPile.sNodeCl With {.x = StartPoint.N1.x + EndDistance * DirV(0),
                                                          .y = StartPoint.N1.y + EndDistance * DirV(1),
                                                          .z = StartPoint.N1.z + EndDistance * DirV(2)}
                For Each iSec In EndPoint.TunnelSections
                    iSec.Move(EndDistance * DirV(0), EndDistance * DirV(1), EndDistance * DirV(2))
                Next
                Items(0).CalcItemPoints.Add(EndPoint)

                Dim FirstPoint As ItemLinePoint = Items(0).CalcItemPoints(0)
                ' Assumes the first calculation point has at least one section with at least one
                ' cut. Index 0 refers to the stage just added only if the stage list was empty
                ' beforehand.
                FirstPoint.TunnelSections(0).Cuts(0).StageProperties.Add(New StageFunctions.Stage())
                FirstPoint.TunnelSections(0).Cuts(0).StageProperties(0).StageNumber = StageNumber
                FirstPoint.TunnelSections(0).Cuts(0).StageProperties(0).StageActiveState = 1
                FirstPoint.TunnelSections(0).Cuts(0).StageProperties(0).VolumeLossPercent = VolumeLoss
                FirstPoint.TunnelSections(0).Cuts(0).StageProperties(0).VolumeLossPercent_start = VolumeLoss
                FirstPoint.TunnelSections(0).Cuts(0).StageProperties(0).UseVolumeLoss = True
                FirstPoint.TunnelSections(0).Outline.StageProperties.Add(New StageFunctions.Stage())
                ' The outline activates one stage after the excavation: StageNumber 4 excavates
                ' the cut at stage 4 and activates the outline at stage 5.
                FirstPoint.TunnelSections(0).Outline.StageProperties(0).StageNumber = StageNumber + 1
                FirstPoint.TunnelSections(0).Outline.StageProperties(0).StageActiveState = 1
            End If
        End Sub
    End Class

#Region "Item Line"
    ''' <summary>
    ''' A polyline of ItemLinePoints with its own stage data. SetFromTunnelSection orients and
    ''' scales the points and attaches lining sections, GenerateCalcItems subdivides the legs into
    ''' CalcItemPoints, and the bolt generators fill RockBolts from pairs of calculation points.
    ''' </summary>
    Public Class ItemLineSegment
        ' The point dist along the 3D line between two item nodes (GeometryHelpers'
        ' Find_NodeBetweenNodes3DFull on their coordinates); with limited, False beyond the nodes.
        Private Shared Function Find_NodeBetweenNodes3D_FULL(ByRef n1 As sNodeCl, ByRef n2 As sNodeCl, ByVal dist As Double, ByRef result As SlabReinforcement.SlabPoint, ByVal limited As Boolean) As Boolean
            Dim p1 As New SlabReinforcement.SlabPoint With {.X = n1.x, .Y = n1.y, .Z = n1.z}
            Dim p2 As New SlabReinforcement.SlabPoint With {.X = n2.x, .Y = n2.y, .Z = n2.z}
            Return GeometryHelpers.Find_NodeBetweenNodes3DFull(p1, p2, dist, result, limited)
        End Function
        Public NAME As String
        Public Items As New List(Of ItemLinePoint)
        ''' <summary>
        ''' Generated calculation points; GenerateCalcItems rebuilds them, and they are saved under
        ''' "GeneratedItems".
        ''' </summary>
        Public CalcItemPoints As New List(Of ItemLinePoint)
        Public TAG As String
        Public SECTION_TAG As String
        Public UseSameSection As Boolean = True 'if true section tag from top level is used
        Public UseLongitudeLatitude As Boolean 'if true x,y,z values are interpreted as latitude, longitude, and elevation. in such a case, z must be coded in meters
        ''' <summary>
        ''' Hit-test shape whose IsEnabled flag serves as the highlight state that IsDetected
        ''' toggles.
        ''' </summary>
        Public DetectionState As New PathDetection.PathShape
        Public AuxDetectionState As New PathDetection.PathShape
        ''' <summary>
        ''' Despite its name, this list holds the stages in which the segment is switched off:
        ''' IsActive returns False for any stage listed here, and the list is saved as
        ''' "DeactivatedStages".
        ''' </summary>
        Public ActiveStages As New List(Of Integer)
        Public MyColor As Color = Color.LightGray
        Public HasInstallDate As Boolean
        Public DateInstalled As Date
        Public HasRemoveDate As Boolean
        Public DateRemoved As Date
        Public StageProperties As New List(Of StageFunctions.Stage)
        Public GeoSectionTag As String
        ''' <summary>
        ''' The initializer refers to a constant declared below; constants are compile-time values,
        ''' so declaration order does not matter.
        ''' </summary>
        Public SettlementAnalysisType As Integer = AnalysisTypeNone
        Public Const AnalysisTypeNone As Integer = 0
        Public Const AnalysisTypeStandard As Integer = 1
        Public Const AnalysisTypeDetailed As Integer = 2

        Public RailLinesNumber As Integer = 0
        ''' <summary>
        ''' Bolts generated between calculation points; after loading, each one gets connection kind
        ''' 4, the same kind the generators assign.
        ''' </summary>
        Public RockBolts As New List(Of AnchorModule2.Anchor)
        Public TunnelInstallTemplateTag As String = ""
        Public Sub New(ByVal ASSIGN_TAG As Boolean)
            If ASSIGN_TAG = True Then TAG = TagCounters.GetNextItemLineSegmentTag
        End Sub

        ''' <summary>
        ''' Single-segment form of the highlight hit test: sets IsEnabled to match the hit result
        ''' and sets TotalChange only when the flag flips.
        ''' </summary>
        Public Function IsDetected(ByRef X As Integer, ByRef Y As Integer, ByRef TotalChange As Boolean) As Boolean
            Dim OriginalStatus As Boolean = DetectionState.IsEnabled
            If DetectionState.IsDetected(X, Y) = True Then
                If OriginalStatus = False Then TotalChange = True : DetectionState.IsEnabled = True
                Return True
            Else
                If OriginalStatus = True Then
                    DetectionState.IsEnabled = False : TotalChange = True
                End If
                Return False
            End If
        End Function

        ''' <summary>
        ''' Replaces all points with one point per node, each taking a fresh "LP" tag and the given
        ''' section tag, and makes the segment use one shared section.
        ''' </summary>
        Public Sub SetFromListOfProjectNodes(ByRef NL As List(Of NodeTools.Node), ByRef SectionTag As String)
            Items.Clear()
            UseSameSection = True 'if true section tag from top level is used
            SECTION_TAG = SectionTag
            For Each [iN] In NL
                Dim NewPoint As New ItemLinePoint(True)
                NewPoint.N1.x = [iN].X
                NewPoint.N1.y = [iN].Y
                NewPoint.N1.z = [iN].Z
                NewPoint.SECTION_TAG = SectionTag
                Items.Add(NewPoint)
            Next
        End Sub

        ''' <summary>
        ''' Same as SetFromListOfProjectNodes, but the coordinates go into GLOB and N1 keeps its
        ''' default. It does not change UseLongitudeLatitude, so the caller must set that flag
        ''' itself.
        ''' </summary>
        Public Sub SetFromListOfLatLongNodes(ByRef NL As List(Of NodeTools.Node), ByRef SectionTag As String)
            Items.Clear()
            UseSameSection = True 'if true section tag from top level is used
            SECTION_TAG = SectionTag
            For Each [iN] In NL
                Dim NewPoint As New ItemLinePoint(True)
                NewPoint.GLOB.x = [iN].X
                NewPoint.GLOB.y = [iN].Y
                NewPoint.GLOB.z = [iN].Z
                NewPoint.SECTION_TAG = SectionTag
                Items.Add(NewPoint)
            Next
        End Sub

        ''' <summary>
        ''' Returns Object, so callers cast the result to ItemLineSegment. Points and calculation
        ''' points keep their tags only when RetainTag is set, bolts are copied through CopyTo, and
        ''' the stage list is cloned. The copy's detection shapes are new defaults.
        ''' </summary>
        Public Function Clone(ByVal RetainTag As Boolean)
            Dim dummy As New ItemLineSegment(False)
            dummy.NAME = NAME
            If RetainTag = True Then
                dummy.TAG = TAG
            End If
            dummy.UseSameSection = UseSameSection
            dummy.SECTION_TAG = Me.SECTION_TAG
            For Each pntIN In Items
                dummy.Items.Add(pntIN.Clone(RetainTag))
            Next
            If Me.ActiveStages IsNot Nothing Then
                dummy.ActiveStages.AddRange(Me.ActiveStages)
            End If
            dummy.MyColor = MyColor
            dummy.HasInstallDate = HasInstallDate
            dummy.HasRemoveDate = HasRemoveDate
            dummy.DateInstalled = Me.DateInstalled
            dummy.DateRemoved = DateRemoved
            dummy.StageProperties = StageFunctions.Stage.CloneList(Me.StageProperties)
            dummy.SettlementAnalysisType = SettlementAnalysisType
            dummy.RailLinesNumber = RailLinesNumber
            dummy.TunnelInstallTemplateTag = TunnelInstallTemplateTag
            For Each inp In Me.CalcItemPoints
                dummy.CalcItemPoints.Add(inp.Clone(RetainTag))
            Next
            For Each iGB In Me.RockBolts
                Dim dummyB As New AnchorModule2.Anchor
                iGB.CopyTo(dummyB, True)
                dummy.RockBolts.Add(dummyB)
            Next
            Return dummy
        End Function

        ''' <summary>
        ''' Writes the segment as one element. Points and calculation points are written as repeated
        ''' "Items" and "GeneratedItems" elements indexed from 0, so the order within each list is
        ''' preserved on reading.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "ItemLineSegment")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", NAME)
            w.WriteElementString("Tag", TAG)
            w.WriteElementString("SectionTag", SECTION_TAG)
            w.WriteElementString("UseSameSection", UseSameSection)
            w.WriteElementString("UseLongitudeLatitude", UseLongitudeLatitude)
            Dim ic As Integer = -1
            For Each Item In Items
                ic = ic + 1 : Item.WriteToXML(w, ic, "Items")
            Next
            ' The colour is stored as its 32-bit ARGB integer and rebuilt by Color.FromArgb on
            ' reading.
            w.WriteElementString("MyColor", MyColor.ToArgb)
            XmlStore.WriteIntegerListToXML(w, "DeactivatedStages", ActiveStages, "Stage")
            w.WriteElementString("HasInstallDate", HasInstallDate)
            w.WriteElementString("HasRemoveDate", HasRemoveDate)
            ' Dates are stored as OLE Automation doubles, which keep the time of day and
            ' round-trip through Date.FromOADate.
            w.WriteElementString("DateInstalled", Me.DateInstalled.ToOADate)
            w.WriteElementString("DateRemoved", Me.DateRemoved.ToOADate)
            w.WriteElementString("GeoSectionTag", GeoSectionTag)
            w.WriteElementString("SettlementAnalysisType", SettlementAnalysisType)

            StageFunctions.Stage.WriteXMLlist(w, StageProperties, "StageProperties")
            w.WriteElementString("RailLinesNumber", RailLinesNumber)
            w.WriteElementString("TunnelInstallTemplateTag", TunnelInstallTemplateTag)
            ic = -1
            For Each iG In CalcItemPoints
                ic = ic + 1 : iG.WriteToXML(w, ic, "GeneratedItems")
            Next
            AnchorModule2.Anchor.WriteXMLlist(w, "GeneratedTunnelBolts", "GTB", RockBolts)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears the point, calculation point, bolt and deactivation lists before reading, so
        ''' repeated reads do not accumulate. Children with unknown names are ignored, and fields
        ''' without an element keep their values. Booleans and numbers are converted implicitly and
        ''' throw on malformed text.
        ''' </summary>
        Public Sub ReadXML(ByRef xl As System.Xml.XmlNodeList)
            Items.Clear()
            CalcItemPoints.Clear()
            RockBolts.Clear()
            ActiveStages.Clear()
            For Each xn As System.Xml.XmlNode In xl
                Select Case xn.LocalName
                    Case "Name"
                        NAME = xn.InnerText
                    Case "Tag"
                        TAG = xn.InnerText
                    Case "SectionTag"
                        SECTION_TAG = xn.InnerText
                    Case "UseSameSection"
                        UseSameSection = xn.InnerText
                    Case "UseLongitudeLatitude"
                        UseLongitudeLatitude = xn.InnerText
                    Case "MyColor"
                        MyColor = System.Drawing.Color.FromArgb(xn.InnerText)
                    Case "Items"
                        Dim NewItem As New ItemLinePoint(False)
                        NewItem.ReadFromXML(xn.ChildNodes)
                        Items.Add(NewItem)
                    Case "DeactivatedStages"
                        XmlStore.ReadIntegerListFromXML(xn, Me.ActiveStages)
                    Case "HasInstallDate"
                        HasInstallDate = xn.InnerText
                    Case "HasRemoveDate"
                        HasRemoveDate = xn.InnerText
                    Case "DateInstalled"
                        Dim oDate As Double = xn.InnerText
                        DateInstalled = Date.FromOADate(oDate)
                    Case "DateRemoved"
                        Dim oDate As Double = xn.InnerText
                        DateRemoved = Date.FromOADate(oDate)
                    Case "SettlementAnalysisType"
                        SettlementAnalysisType = xn.InnerText
                    Case "StageProperties"
                        StageFunctions.Stage.ReadXMLlist(xn.ChildNodes, Me.StageProperties)
                    Case "GeoSectionTag"
                        GeoSectionTag = xn.InnerText
                    Case "RailLinesNumber"
                        RailLinesNumber = xn.InnerText
                    Case "TunnelInstallTemplateTag"
                        TunnelInstallTemplateTag = xn.InnerText
                    Case "GeneratedItems"
                        Dim NewItem As New ItemLinePoint(False)
                        NewItem.ReadFromXML(xn.ChildNodes)
                        CalcItemPoints.Add(NewItem)
                    Case "GeneratedTunnelBolts"
                        AnchorModule2.Anchor.ReadXMLlist(xn.ChildNodes, Me.RockBolts)
                        ' Bolts read from XML are set to start connection kind 4, matching what
                        ' GenerateRockBoltsBetweenNodesWithDirection assigns when it generates
                        ' them.
                        For Each iB In RockBolts : iB.StartConnectionKind = 4 : Next
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Orients every point along the polyline and rebuilds its lining sections from TS. The
        ''' plan angle of each leg is taken, the last one is repeated so there is one angle per
        ''' point, and a fixed extra rotation is added. Each interior point then gets an angle
        ''' between its incoming and outgoing legs, plus an x scale that widens the section at
        ''' bends. With fewer than two points only SECTION_TAG changes.
        ''' </summary>
        Public Sub SetFromTunnelSection(ByRef TS As TunnelData.TunnelSection, ByRef BH As ProjectInfoHelper.ProjectInfo2,
                                        ByRef LS As List(Of HelixPile.LiningSection))
            SECTION_TAG = TS.Tag
            Dim Rot As Double
            If Items.Count > 1 Then
                Dim TRM As New TunnelData.TunnelModel
                ' The regions are generated once here and reused for every point, with each point
                ' positioning its own copies.
                TRM.GenerateRegions(TS, BH, LS)
                Dim Rall As New List(Of Double)
                ' loop between items to find the angle
                Dim ic As Integer = -1
                For ic = 0 To Items.Count - 2
                    ' FindAnglefromX is given the next point first, so the result is the angle of
                    ' the leg from point ic towards ic+1. A negative result is wrapped by adding
                    ' the constant at index 397.
                    Rot = FindAnglefromX(Items(ic + 1).N1.x, Items(ic + 1).N1.y,
                                         Items(ic).N1.x, Items(ic).N1.y)
                    If Rot < 0 Then Rot = BinaryResources.GetDouble(397) + Rot
                    Rall.Add(Rot)
                Next
                ' Repeating the last leg angle makes Rall as long as Items: four points give three
                ' legs plus one repeat, so four angles.
                Rall.Add(Rot)
                'here we define the directions for the item points and add an extra angle for rotation
                Dim Rall1 As New List(Of Double)
                Dim Rall2 As New List(Of Double)
                Dim ExtraRotation As Double = BinaryResources.GetDouble(84)
                For ic = 0 To Rall.Count - 1
                    Rot = Rall(ic) + ExtraRotation
                    If Rot < 0 Then Rot = BinaryResources.GetDouble(397) + Rot
                    Rall2.Add(Rot)
                Next
                Rall1.Add(Rall2(0))
                'here we adjust the direction and set the scale vector
                Dim SelectedAngle As Double
                Dim vRotIndex As Integer
                Dim vendRotIndex As Integer
                Dim NewRot As Double
                ' Only interior points are adjusted; the end points keep their own leg angles.
                ' With two points the loop is empty and Rall1 holds just the first and last
                ' entries of Rall2.
                For ic = 1 To Rall2.Count - 2
                    vRotIndex = ic - 1
                    Rot = GetAngleFromVectors(Rall2(vRotIndex), Rall2(ic))
                    SelectedAngle = BinaryResources.GetDouble(17) * Rot
                    ' The scale is 1/|cos| of the blended angle: 1 when the legs are aligned,
                    ' growing as the bend sharpens, and capped at 2, which 1/|cos| exceeds once
                    ' |cos| drops below 0.5.
                    Items(ic).SCLX = 1 / Math.Abs(Math.Cos(SelectedAngle))
                    If Items(ic).SCLX > 2 Then Items(ic).SCLX = 2
                    NewRot = Rall2(vRotIndex) + SelectedAngle
                    ' The blended angle is wrapped back into the range bounded by the constant at
                    ' index 397, in both directions.
                    If NewRot < 0 Then NewRot = BinaryResources.GetDouble(397) + NewRot
                    If NewRot > BinaryResources.GetDouble(397) Then NewRot = NewRot - BinaryResources.GetDouble(397)
                    Rall1.Add(NewRot)
                Next
                'and apply directions
                vendRotIndex = Rall2.Count - 1
                Rall1.Add(Rall2(vendRotIndex))
                Dim IncludeIndex As New List(Of Integer)
                ' Despite its name, this list is passed as the exclusion list. For shape type 0,
                ' regions of type 3 and 2 are therefore left out of each point's sections; other
                ' shapes keep every region.
                If TS.SHAPE_TYPE = 0 Then
                    IncludeIndex.Add(3) : IncludeIndex.Add(2)
                End If
                ic = -1
                For ic = 0 To Items.Count - 1
                    With Items(ic)
                        ' DIR becomes a unit vector in plan at the chosen angle with zero z, which
                        ' SetSectionFromTunnelInstance uses to place the section.
                        .DIR.x = Math.Cos(Rall1(ic))
                        .DIR.y = Math.Sin(Rall1(ic))
                        .DIR.z = 0
                        If .ConnectedWallPerimeterTag = "" Then
                            .SetSectionFromTunnelInstance(TRM, IncludeIndex)
                        Else
                            Dim ConnectedWall As WallModel.WallPerimeter = CountryLookup.Project3D.ReturnWallPerimeterByTag(.ConnectedWallPerimeterTag)
                            ' When the connected wall no longer exists, the link is cleared and
                            ' the method returns, so the points after this one keep their previous
                            ' DIR and sections.
                            If ConnectedWall Is Nothing Then
                                .ConnectedWallPerimeterTag = ""
                                .SetSectionFromTunnelInstance(TRM, IncludeIndex)
                                Exit Sub
                            End If
                            .SetSectionFromTunnelInstance(TRM, IncludeIndex)
                        End If
                    End With
                Next
            End If
        End Sub

        ''' <summary>
        ''' A stage in the deactivation list always wins. Otherwise the stage record found by the
        ''' StageFunctions lookup for this stage decides, with a StageActiveState above 0 meaning
        ''' active. A segment without such a record counts as active.
        ''' </summary>
        Public Function IsActive(ByRef Stage As Integer) As Boolean
            If ActiveStages.Contains(Stage) = True Then Return False

            Dim curStagePRop = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithDefinedActiveState(Me.StageProperties, Stage)
            If curStagePRop Is Nothing Then
                Return True
            ElseIf curStagePRop.StageActiveState > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Lining form of IsActive: same deactivation check, but it reads the lining state field,
        ''' and without a record the lining counts as inactive.
        ''' </summary>
        Public Function IsActive_Lining(ByRef Stage As Integer) As Boolean
            If ActiveStages.Contains(Stage) = True Then Return False
            Dim curStagePRop = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithDefinedActiveState_lining(Me.StageProperties, Stage)
            If curStagePRop Is Nothing Then
                Return False
            ElseIf curStagePRop.StageActiveState_Lining > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Active only when the segment and both given points are active at the stage.
        ''' </summary>
        Public Function IsActiveGeneral(ByRef Stage As Integer, ByRef sP As ItemLinePoint, ByRef eP As ItemLinePoint) As Boolean
            If IsActive(Stage) = False Then Return False
            Dim [aS] As Boolean = sP.IsActive(Stage)
            Dim aE As Boolean = eP.IsActive(Stage)
            If [aS] = False Or aE = False Then Return False Else Return True
        End Function

        ''' <summary>
        ''' Removes each stage of the inclusive range from the deactivation list; a reversed range
        ''' does nothing. One removal per stage is enough because DeactivateFromStage never adds
        ''' duplicates.
        ''' </summary>
        Public Sub ActivateFromStage(ByRef StartingStageIndex As Integer, ByRef EndingStageIndex As Integer)
            For iStage As Integer = StartingStageIndex To EndingStageIndex
                If ActiveStages.Contains(iStage) Then
                    ActiveStages.Remove(iStage)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adds each stage of the inclusive range to the deactivation list, skipping stages already
        ''' present.
        ''' </summary>
        Public Sub DeactivateFromStage(ByRef StartingStageIndex As Integer, ByRef EndingStageIndex As Integer)
            For iStage As Integer = StartingStageIndex To EndingStageIndex
                If ActiveStages.Contains(iStage) = False Then
                    ActiveStages.Add(iStage)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Stage-data lookup with a fallback: the point's own records are searched first, then the
        ''' segment's, and Nothing is returned when neither yields a record. The three functions
        ''' below follow the same order, with lookups that also require volume-loss,
        ''' consolidation-time or drawdown data.
        ''' </summary>
        Public Function ReturnItemLinePointStageProperties(ByRef Stage As Integer, ByRef LPoint As ItemLinePoint) As StageFunctions.Stage
            Dim curItem = StageFunctions.Stage.ReturnItemFromStageAndBeyond(LPoint.StageProperties, Stage)
            If curItem IsNot Nothing Then
                Return curItem
            Else
                Dim curItemLine = StageFunctions.Stage.ReturnItemFromStageAndBeyond(Me.StageProperties, Stage)
                If curItemLine IsNot Nothing Then
                    Return curItemLine
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Function ReturnItemLinePointStagePropertiesWithSpecifiedVolumeLoss(ByRef Stage As Integer, ByRef LPoint As ItemLinePoint) As StageFunctions.Stage
            Dim curItem = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithVolumeLoss(LPoint.StageProperties, Stage)
            If curItem IsNot Nothing Then
                Return curItem
            Else
                Dim curItemLine = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithVolumeLoss(Me.StageProperties, Stage)
                If curItemLine IsNot Nothing Then
                    Return curItemLine
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Function ReturnItemLinePointStagePropertiesWithSpecifiedConsolidationTime(ByRef Stage As Integer, ByRef LPoint As ItemLinePoint) As StageFunctions.Stage
            Dim curItem = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithConsolidationTime(LPoint.StageProperties, Stage)
            If curItem IsNot Nothing Then
                Return curItem
            Else
                Dim curItemLine = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithConsolidationTime(Me.StageProperties, Stage)
                If curItemLine IsNot Nothing Then
                    Return curItemLine
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Function ReturnItemLinePointStagePropertiesWithSpecifiedDrawDownConditions(ByRef Stage As Integer, ByRef LPoint As ItemLinePoint) As StageFunctions.Stage
            Dim curItem = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithDrawDown(LPoint.StageProperties, Stage)
            If curItem IsNot Nothing Then
                Return curItem
            Else
                Dim curItemLine = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithDrawDown(Me.StageProperties, Stage)
                If curItemLine IsNot Nothing Then
                    Return curItemLine
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Tests the line MyPt1–MyPt2 against each leg of the polyline in plan. A new node is
        ''' created per leg, so each hit is a separate object. At least two points are needed;
        ''' otherwise the list is empty.
        ''' </summary>
        Public Function ListOfIntersectionPointsWithLine(ByRef MyPt1 As NodeTools.Node, ByRef MyPt2 As NodeTools.Node) As List(Of NodeTools.Node)
            Dim Pnts As New List(Of NodeTools.Node)
            If Items.Count > 1 Then
                Dim vPnt As NodeTools.Node
                For ic = 1 To Items.Count - 1
                    vPnt = New NodeTools.Node(False)
                    If LineSegmentsIntesect(MyPt1, MyPt2,
                                            scNodeCLtoNode(Items(ic - 1).N1), scNodeCLtoNode(Items(ic).N1),
                                            vPnt) = True Then Pnts.Add(vPnt)
                Next
            End If
            Return Pnts
        End Function

        ''' <summary>
        ''' Like ListOfIntersectionPointsWithLine, but it also appends the leg-start index of each
        ''' hit to Index, which is not cleared, and gives each hit a z interpolated along the leg by
        ''' plan distance.
        ''' </summary>
        Public Function ListOfIntersectionPointsWithLineWithItemList(ByRef MyPt1 As NodeTools.Node, ByRef MyPt2 As NodeTools.Node,
                                                                     ByRef Index As List(Of Integer)) As List(Of NodeTools.Node)
            Dim Pnts As New List(Of NodeTools.Node)
            If Items.Count > 1 Then
                Dim vPnt As NodeTools.Node
                For ic = 1 To Items.Count - 1
                    vPnt = New NodeTools.Node(False)
                    If LineSegmentsIntesect(MyPt1, MyPt2,
                                            scNodeCLtoNode(Items(ic - 1).N1), scNodeCLtoNode(Items(ic).N1),
                                            vPnt) = True Then

                        ' Linear z by plan fraction: a leg from z 10 to z 20 with a plan length of
                        ' 40, hit 10 from its start, gives 10 + 10 × 10/40 = 12.5.
                        vPnt.Z = Items(ic - 1).N1.z + (Items(ic).N1.z - Items(ic - 1).N1.z) * Me.DistanceNodeToScNodePlan(vPnt, Items(ic - 1).N1) / Me.DistanceNodeToScNodePlan(Items(ic).N1, Items(ic - 1).N1)
                        Pnts.Add(vPnt) : Index.Add(ic - 1)
                    End If
                Next
            End If
            Return Pnts
        End Function

        ''' <summary>
        ''' Same as ListOfIntersectionPointsWithLineWithItemList, but a hit is kept only when the
        ''' crossing angle is steep enough. Despite its name, limit_sin is an angle in radians,
        ''' compared through its sine.
        ''' </summary>
        Public Function ListOfIntersectionPointsWithLineWithItemListWithThetaLimit(ByRef MyPt1 As NodeTools.Node, ByRef MyPt2 As NodeTools.Node,
                                                                     ByRef Index As List(Of Integer), ByRef limit_sin As Double) As List(Of NodeTools.Node)
            Dim Pnts As New List(Of NodeTools.Node)
            If Items.Count > 1 Then
                Dim vPnt As NodeTools.Node
                For ic = 1 To Items.Count - 1
                    vPnt = New NodeTools.Node(False)
                    If LineSegmentsIntesect(MyPt1, MyPt2,
                                            scNodeCLtoNode(Items(ic - 1).N1), scNodeCLtoNode(Items(ic).N1),
                                            vPnt) = True Then
                        ' The angle is the one FindAngle_From3Points returns for MyPt1, the hit
                        ' and the leg start. Comparing absolute sines treats angles near 0 and
                        ' near π alike: with a limit of 0.5236 rad (30°), a 20° crossing has a
                        ' sine of 0.342, below 0.5, and is dropped, while a 90° crossing is kept.
                        Dim cTheta As Double = FindAngle_From3Points(MyPt1, vPnt, scNodeCLtoNode(Items(ic - 1).N1))
                        If Math.Abs(Math.Sin(cTheta)) > Math.Abs(Math.Sin(limit_sin)) Then
                            vPnt.Z = Items(ic - 1).N1.z + (Items(ic).N1.z - Items(ic - 1).N1.z) * Me.DistanceNodeToScNodePlan(vPnt, Items(ic - 1).N1) / Me.DistanceNodeToScNodePlan(Items(ic).N1, Items(ic - 1).N1)
                            Pnts.Add(vPnt) : Index.Add(ic - 1)
                        End If
                    End If
                Next
            End If
            Return Pnts
        End Function

#Region "Utillity Functions"
        ''' <summary>
        ''' Plan distance, ignoring z, between a node and an item point; the overload below takes
        ''' two item points.
        ''' </summary>
        Private Function DistanceNodeToScNodePlan(ByRef N1 As NodeTools.Node, ByRef N2 As HelixPile.sNodeCl) As Double
            Return Math.Sqrt(((N1.X) - (N2.x)) ^ 2 + ((N1.Y) - (N2.y)) ^ 2)
        End Function

        Private Function DistanceNodeToScNodePlan(ByRef N1 As HelixPile.sNodeCl, ByRef N2 As HelixPile.sNodeCl) As Double
            Return Math.Sqrt(((N1.x) - (N2.x)) ^ 2 + ((N1.y) - (N2.y)) ^ 2)
        End Function

        ''' <summary>
        ''' Copies the coordinates into a new node, so later changes to the node do not affect the
        ''' item point.
        ''' </summary>
        Public Function scNodeCLtoNode(ByRef NsUp As HelixPile.sNodeCl) As NodeTools.Node
            Dim OndemandNode As NodeTools.Node = New NodeTools.Node(False)
            OndemandNode.X = NsUp.x
            OndemandNode.Y = NsUp.y
            OndemandNode.Z = NsUp.z
            Return OndemandNode
        End Function

        ''' <summary>
        ''' With UseSameSection set, the segment's tag is returned whatever the index; otherwise an
        ''' index outside the point list gives "".
        ''' </summary>
        Public Function GetSectionTagAtItemPoint(ByRef ItemIndex As Integer) As String
            If Me.UseSameSection = True Then Return Me.SECTION_TAG
            If ItemIndex < 0 Or ItemIndex > Me.Items.Count - 1 Then
                Return ""
            Else
                Return Me.Items(ItemIndex).SECTION_TAG
            End If
        End Function

        ''' <summary>
        ''' Sum of the plan leg lengths: points (0,0), (3,4), (3,10) give 5 + 6 = 11, and fewer than
        ''' two points give 0.
        ''' </summary>
        Public Function GetPlanLength() As Double
            Dim RES As Double
            If Items.Count > 1 Then
                For ic = 1 To Items.Count - 1
                    RES = RES + DistanceNodeToScNodePlan(Items(ic).N1, Items(ic - 1).N1)
                Next
            End If
            Return RES
        End Function

        ''' <summary>
        ''' Cumulative plan length up to point PT_IND: 0 for index 0, and for the example above 5 at
        ''' index 1 and 11 at index 2. An index past the last point throws.
        ''' </summary>
        Public Function GetPlanLengthAtPointIndex(ByRef PT_IND As Integer) As Double
            Dim RES As Double
            If Items.Count > 1 Then
                For ic = 1 To PT_IND
                    RES = RES + DistanceNodeToScNodePlan(Items(ic).N1, Items(ic - 1).N1)
                Next
            End If
            Return RES
        End Function

        Public Function GetNodeAtStation(ByRef Station As Double, ByRef ItemIndex As Integer) As HelixPile.sNodeCl
            ' this function calculates plan projector length fron the start of the line and returns node at 
            'a specified station
            If Me.Items.Count > 1 Then
                ' Station_prv and Station_nxt are the cumulative plan stations of the current
                ' leg's start and end.
                Dim Station_prv As Double
                Dim Station_nxt As Double
                For ic As Integer = 1 To Me.Items.Count - 1
                    Station_nxt += DistanceNodeToScNodePlan(Items(ic).N1, Items(ic - 1).N1)
                    ' The first leg whose end station reaches the target is used: with legs of 5
                    ' and 6, station 8 falls in the second leg at 3 of 6, i.e. halfway along it. A
                    ' station beyond the total returns Nothing, and a negative station
                    ' extrapolates backwards from the first point.
                    If Station <= Station_nxt Then
                        ' we know that the required station is between ic and ic-1
                        ' calculate the node between Stations ic-1 (=Station_Prv) and ic (back node) as a percentage where the precentage is the %
                        'of measured distance from Station_prv to Station to the total distance from station_prv to satation_nxt
                        Dim dStation As Double = Station - Station_prv
                        Dim dDist As Double = DistanceNodeToScNodePlan(Items(ic).N1, Items(ic - 1).N1)
                        Dim node As New HelixPile.sNodeCl
                        node.x = Items(ic - 1).N1.x + (Items(ic).N1.x - Items(ic - 1).N1.x) * dStation / dDist
                        node.y = Items(ic - 1).N1.y + (Items(ic).N1.y - Items(ic - 1).N1.y) * dStation / dDist
                        node.z = Items(ic - 1).N1.z + (Items(ic).N1.z - Items(ic - 1).N1.z) * dStation / dDist
                        ' ItemIndex reports the index of the point at the start of the leg used.
                        ItemIndex = ic - 1
                        Return node
                    Else
                        Station_prv = Station_nxt
                    End If
                Next
                Return Nothing
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Same station search as GetNodeAtStation, but it returns an untagged point whose
        ''' position, DIR, SCLX and SCLY are all blended linearly between the leg's end points at
        ''' the same fraction. No lining sections are attached.
        ''' </summary>
        Public Function GetItemLinePointBasicDimensionsAtStation(ByRef Station As Double, ByRef ItemIndex As Integer) As ItemLinePoint
            ' this function calculates plan projector length fron the start of the line and returns node at 
            'a specified station
            If Me.Items.Count > 1 Then
                Dim Station_prv As Double
                Dim Station_nxt As Double
                For ic As Integer = 1 To Me.Items.Count - 1
                    Station_nxt += DistanceNodeToScNodePlan(Items(ic).N1, Items(ic - 1).N1)
                    If Station <= Station_nxt Then
                        ' we know that the required station is between ic and ic-1
                        ' calculate the node between Stations ic-1 (=Station_Prv) and ic (back node) as a percentage where the precentage is the %
                        'of measured distance from Station_prv to Station to the total distance from station_prv to satation_nxt
                        Dim dStation As Double = Station - Station_prv
                        Dim dDist As Double = DistanceNodeToScNodePlan(Items(ic).N1, Items(ic - 1).N1)
                        Dim node As New HelixPile.sNodeCl
                        node.x = Items(ic - 1).N1.x + (Items(ic).N1.x - Items(ic - 1).N1.x) * dStation / dDist
                        node.y = Items(ic - 1).N1.y + (Items(ic).N1.y - Items(ic - 1).N1.y) * dStation / dDist
                        node.z = Items(ic - 1).N1.z + (Items(ic).N1.z - Items(ic - 1).N1.z) * dStation / dDist
                        ItemIndex = ic - 1
                        Dim iItemLinePoint As New ItemLinePoint(False)
                        iItemLinePoint.N1 = node.clone
                        iItemLinePoint.DIR.x = Items(ic - 1).DIR.x + (Items(ic).DIR.x - Items(ic - 1).DIR.x) * dStation / dDist
                        iItemLinePoint.DIR.y = Items(ic - 1).DIR.y + (Items(ic).DIR.y - Items(ic - 1).DIR.y) * dStation / dDist
                        iItemLinePoint.DIR.z = Items(ic - 1).DIR.z + (Items(ic).DIR.z - Items(ic - 1).DIR.z) * dStation / dDist
                        iItemLinePoint.SCLX = Items(ic - 1).SCLX + (Items(ic).SCLX - Items(ic - 1).SCLX) * dStation / dDist
                        iItemLinePoint.SCLY = Items(ic - 1).SCLY + (Items(ic).SCLY - Items(ic - 1).SCLY) * dStation / dDist
                        Return iItemLinePoint
                    Else
                        Station_prv = Station_nxt
                    End If
                Next
                Return Nothing
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Uses the function name as the result variable. It takes the largest stage number from
        ''' the input points, the calculation points and the segment's own stage records; the
        ''' deactivation list is not considered.
        ''' </summary>
        Public Function ReturnMaxNumberOfStages() As Integer
            ReturnMaxNumberOfStages = 0
            For Each iItem In Items
                ReturnMaxNumberOfStages = Math.Max(ReturnMaxNumberOfStages, iItem.ReturnMaxNumberOfStages)
            Next
            For Each iGItem In Me.CalcItemPoints
                ReturnMaxNumberOfStages = Math.Max(ReturnMaxNumberOfStages, iGItem.ReturnMaxNumberOfStages)
            Next
            For Each iStageProp In Me.StageProperties
                ReturnMaxNumberOfStages = Math.Max(ReturnMaxNumberOfStages, iStageProp.StageNumber)
            Next
        End Function

        ''' <summary>
        ''' Copies the input points' positions into new slab points, in polyline order.
        ''' </summary>
        Public Function ReturnNodeList() As List(Of SlabReinforcement.SlabPoint)
            Dim NL As New List(Of SlabReinforcement.SlabPoint)
            For Each iLP In Me.Items
                NL.Add(New SlabReinforcement.SlabPoint With {.X = iLP.N1.x, .Y = iLP.N1.y, .Z = iLP.N1.z})
            Next
            Return NL
        End Function

        ''' <summary>
        ''' Delegates to AlignmentModule to find the station of iNode projected onto the polyline
        ''' NL.
        ''' </summary>
        Public Function GetStationXposAtnode(ByRef iNode As SlabReinforcement.SlabPoint, ByRef NL As List(Of SlabReinforcement.SlabPoint)) As Double
            Return AlignmentModule.Alignment.GetNodeStationAtProjectionGeneral(iNode, NL)
        End Function

        ''' <summary>
        ''' Rebuilds CalcItemPoints: for each leg, a copy of the leg start, then evenly spaced
        ''' intermediate points that reuse a rotated copy of the start's sections; finally, a copy
        ''' of the last input point. Stage sequences are written as the points are created, and each
        ''' call to SetStageSequence may advance ExcavationCount, which is ByRef and so is also
        ''' returned to the caller. RockBolts is appended to, not cleared.
        ''' </summary>
        Public Sub GenerateCalcItems(ByRef DL As Double, ByRef ExcavationCount As Integer, ByVal CalculationType As Integer, ByVal AddVolumeLoss As Boolean,
                                     ByVal KoVL As Double, ByRef AppliedVolumeLoss As Double,
                                     ByRef plx_vol_loss_stage_id As Double, ByRef activeStageID_plx As String, ByRef has_added_plx_vol_loss As Boolean)
            CalcItemPoints.Clear()
            Dim tunneltemplate_exc As TunnelStages.ConstructionStage = Nothing
            ' Only calculation type 1 uses a construction stage template, found by
            ' TunnelInstallTemplateTag; for other types it stays Nothing.
            If CalculationType = 1 Then tunneltemplate_exc = TunnelStages.ConstructionStage.ReturnBasedOnTag(Me.TunnelInstallTemplateTag, CountryLookup.Project3D.ConstructionStages)

            For ic = 0 To Items.Count - 2
                Dim DistL As Double = Node_Distance(Me.Items(ic).N1, Me.Items(ic + 1).N1)
                ' CInt rounds to the nearest integer with halves going to even: a 3D leg of 10
                ' with DL 3 gives 3.33, hence 3 parts of 3.333 each, while DL 2 gives 5 parts of
                ' 2.
                Dim iSEG As Integer = CInt(DistL / DL)
                Dim ActualDL As Double = DistL / iSEG
                Dim iPt0 As New ItemLinePoint(False)
                iPt0 = Me.Items(ic).Clone(False)
                iPt0.TAG = TagCounters.GetNextItemLinePointTag
                ' Fresh copies of the sections replace the cloned ones, so the calculation point
                ' owns its own sections.
                iPt0.TunnelSections = TunnelData.LiningSegment.CloneList(Me.Items(ic).TunnelSections)

                ' When the volume-loss stage has already been added by the caller, points are
                ' created without stage sequences.
                If has_added_plx_vol_loss = False Then
                    iPt0.SetStageSequence(ExcavationCount, CalculationType, AddVolumeLoss, KoVL, AppliedVolumeLoss, plx_vol_loss_stage_id, tunneltemplate_exc)
                End If

                ' The names encode leg start, leg end and step: the start of leg 2 is
                ' "CALCITEM_L2R3EC0000", and its third intermediate point is "CALCITEM_L2R3EC3".
                iPt0.Name = "CALCITEM_L" & ic & "R" & (ic + 1) & "EC" & "0000"

                CalcItemPoints.Add(iPt0)

                ' Target section angle for the leg: its plan direction minus the constant at index
                ' 12, wrapped by the constant at index 397 when negative.
                Dim iAngF As Double = FindAnglefromX(Items(ic).N1, Items(ic + 1).N1) - BinaryResources.GetDouble(12)
                If iAngF < 0 Then iAngF = iAngF + BinaryResources.GetDouble(397)
                Dim iptI As New ItemLinePoint(False)
                iptI = Items(ic).Clone(False)
                Dim ix As Double = 0 : Dim iy As Double = 0
                FindAnglefromX(ix, iy, iptI.DIR.x, iptI.DIR.y)
                ' The sections are rotated and scaled only when the current section direction
                ' differs from the target, judged by |cos| of the difference, rounded to five
                ' decimals, being below 1; dSCLX is that |cos|.
                Dim dSCLX As Double = Math.Abs(Math.Cos(iptI.ReturnSectionDirectionRAD - iAngF))
                If Math.Round(dSCLX, 5) < 1 Then iptI.RotateAndScaleToDirection(iAngF, dSCLX)

                ' Intermediate points sit at iStep × ActualDL along the 3D leg. Steps run from 1
                ' to iSEG − 1 because the leg's ends are covered by the start copies of this leg
                ' and the next one, or by the final point.
                For iStep As Integer = 1 To iSEG - 1
                    Dim iNodeX As New SlabReinforcement.SlabPoint
                    If Find_NodeBetweenNodes3D_FULL(Items(ic).N1, Items(ic + 1).N1, iStep * ActualDL, iNodeX, True) Then
                        Dim iPt As New ItemLinePoint(False)
                        iPt = iptI.Clone(False)
                        iPt.TAG = TagCounters.GetNextItemLinePointTag
                        iPt.N1 = New HelixPile.sNodeCl With {.x = iNodeX.X, .y = iNodeX.Y, .z = iNodeX.Z}
                        iPt.Name = "CALCITEM_L" & ic & "R" & (ic + 1) & "EC" & iStep
                        ' The offset from the leg start is the distance the start's sections must
                        ' be moved to sit at the new point.
                        iNodeX.X = iNodeX.X + -Items(ic).N1.x
                        iNodeX.Y = iNodeX.Y + -Items(ic).N1.y
                        iNodeX.Z = iNodeX.Z + -Items(ic).N1.z
                        For Each iCut In iPt.TunnelSections
                            iCut.Move(iNodeX.X, iNodeX.Y, iNodeX.Z)
                        Next
                        ' This is the stage count before SetStageSequence advances it; bolts
                        ' between this point and the previous one start from this value.
                        Dim CUR_EXCAV_COUNT As Integer = ExcavationCount
                        If has_added_plx_vol_loss = False Then
                            iPt.SetStageSequence(ExcavationCount, CalculationType, AddVolumeLoss, KoVL, AppliedVolumeLoss, plx_vol_loss_stage_id, tunneltemplate_exc)
                        End If
                        CalcItemPoints.Add(iPt)
                        ' Template bolts are generated between the previous calculation point and
                        ' this one, using region types 0 and 1, with their stage pattern running
                        ' up to the current excavation count plus the template's stage count.
                        If CalculationType = 1 AndAlso tunneltemplate_exc IsNot Nothing AndAlso tunneltemplate_exc.Segments.Count > 0 Then
                            Dim iSupportDirections As New List(Of Integer) : iSupportDirections.Add(0) : iSupportDirections.Add(1)
                            Dim TBindS As Integer = 0
                            Dim TBsupportPNTM1 As Integer = CalcItemPoints.Count - 2
                            Dim TBsupportPNT As Integer = CalcItemPoints.Count - 1
                            Dim NewRockBolts As List(Of AnchorModule2.Anchor) = Me.GenerateRockBoltsBetweenTunnelItemsUsingTunnelTemplate(CalcItemPoints(TBsupportPNTM1), CalcItemPoints(TBsupportPNT),
                                                                                 CUR_EXCAV_COUNT, iSupportDirections, TBindS, activeStageID_plx, tunneltemplate_exc,
                                                                                 ExcavationCount + tunneltemplate_exc.Nstages)
                            If NewRockBolts IsNot Nothing Then
                                Me.RockBolts.AddRange(NewRockBolts)
                            End If
                        End If
                    End If
                Next
            Next
            ' Requires at least one input point. With exactly one point there are no legs, and
            ' only this final point is produced.
            Dim iptnew As New ItemLinePoint(False)
            Dim ilast As Integer = Items.Count - 1
            iptnew = Items(ilast).Clone(False)
            iptnew.TAG = TagCounters.GetNextItemLinePointTag
            iptnew.TunnelSections = TunnelData.LiningSegment.CloneList(Me.Items(ilast).TunnelSections)
            If has_added_plx_vol_loss = False Then
                iptnew.SetStageSequence(ExcavationCount, CalculationType, AddVolumeLoss, KoVL, AppliedVolumeLoss, plx_vol_loss_stage_id, tunneltemplate_exc)
            End If
            iptnew.Name = "CALCITEM_L" & ilast & "R" & "0" & "EC" & "LAST"

            CalcItemPoints.Add(iptnew)
        End Sub

        ''' <summary>
        ''' Returns the first calculation point whose plan position matches input point
        ''' DetectedPointPointIndex according to NodesMatchPlan. Returns -1 when none matches or
        ''' there are no calculation points. Despite its name, it looks for a match, not the nearest
        ''' point.
        ''' </summary>
        Public Function FindClosestCalcItemIndex(ByRef DetectedPointPointIndex As Integer) As Integer
            If CalcItemPoints.Count = 0 Then Return -1
            For ic = 0 To CalcItemPoints.Count - 1
                If NodesMatchPlan(Items(DetectedPointPointIndex).N1, CalcItemPoints(ic).N1, True) = True Then
                    Return ic
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Index of the input point nearest to Node in plan. On a tie the lower index is kept,
        ''' because only a strictly smaller distance replaces the best. Returns -1 for no points and
        ''' 0 for one point.
        ''' </summary>
        Public Function FindClosestItemPointIndex(ByRef Node As HelixPile.sNodeCl) As Integer
            If Items.Count = 0 Then Return -1
            If Items.Count = 1 Then Return 0
            Dim ic As Integer = 0
            Dim dit As Double = Node_DistancePlan(Items(0).N1, Node)
            Dim dit2 As Double = 0
            For i = 1 To Items.Count - 1
                dit2 = Node_DistancePlan(Items(i).N1, Node)
                If dit2 < dit Then
                    dit = dit2 : ic = i
                End If
            Next
            Return ic
        End Function

        ''' <summary>
        ''' Generates bolts for every consecutive pair of calculation points and records the pair
        ''' index on each bolt. The angle set is derived once from the section named by the first
        ''' calculation point. If that section is not found, Angles stays Nothing and each pair
        ''' falls back to the fixed angle step of the pair overload.
        ''' </summary>
        Public Function GenerateRockBoltsBetweenTunnelItems(ByRef CalcItemList As List(Of ItemLinePoint), ByRef DH As Double,
                                                      ByVal DIR_List As List(Of Integer), ByRef BoltCount As Integer, ByRef Set_Label As String,
                                                      ByRef TBIndex As Integer, ByRef dLFree As Double, ByRef dLFix As Double,
                                                      ByRef StageIndex As Integer) As List(Of AnchorModule2.Anchor)
            Dim NewBoltList As New List(Of AnchorModule2.Anchor)
            Dim mbAngles As List(Of Double) = Nothing
            If CalcItemList.Count <= 1 Then Return NewBoltList
            Dim deSection As TunnelData.TunnelSection = TunnelData.TunnelSection.ReturnBasedOnTag(CalcItemList(0).SECTION_TAG, CountryLookup.Project3D.Stages2)
            If deSection IsNot Nothing Then
                Dim DEM As New TunnelData.TunnelModel
                DEM.GenerateRegions(deSection, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D.LiningSections)
                Dim MaxX As Double = DEM.GetMaxX
                Dim MinX As Double = DEM.GetMinX
                Dim MaxY As Double = DEM.GetMaxY
                Dim MinY As Double = DEM.GetMinY
                ' The same constant multiplies and divides inside the root, so this reduces to the
                ' square root of the bounding box's width plus its height.
                Dim tunnelWidth As Double = Math.Sqrt(BinaryResources.GetDouble(10) * (MaxX - MinX + (MaxY - MinY)) / BinaryResources.GetDouble(10))
                ' The number of angular steps scales with that size divided by the bolt spacing
                ' DH, and AngSt divides the full range (the constant at index 397) into that many
                ' parts.
                Dim stepCount As Integer = CInt(BinaryResources.GetDouble(397) * tunnelWidth / DH)
                Dim AngSt As Double = BinaryResources.GetDouble(397) / stepCount
                mbAngles = New List(Of Double)
                'up segment
                Dim aSTep As Double = -AngSt
                ' Angles run downward from the constant at index 12 to 0, then upward from one
                ' step past it to the constant at index 10, so the starting angle appears only
                ' once.
                For ang As Double = BinaryResources.GetDouble(12) To 0 Step aSTep
                    mbAngles.Add(ang)
                Next
                Dim a1 As Double = BinaryResources.GetDouble(12) + AngSt
                For ang As Double = a1 To BinaryResources.GetDouble(10) Step AngSt
                    mbAngles.Add(ang)
                Next
            End If
            For ic = 0 To CalcItemList.Count - 2
                Dim nNewList As New List(Of AnchorModule2.Anchor)
                nNewList = Me.GenerateRockBoltsBetweenTunnelItems(CalcItemList(ic), CalcItemList(ic + 1), DH, DIR_List, BoltCount, Set_Label, TBIndex, dLFree, dLFix, StageIndex, mbAngles)
                If nNewList.Count > 0 Then
                    AnchorModule2.Anchor.SetTunnelCalcItemIndexToList(nNewList, ic)
                    NewBoltList.AddRange(nNewList)
                End If
            Next
            Return NewBoltList
        End Function

        ''' <summary>
        ''' For each angle, finds the outermost crossing of a ray at that angle on the listed
        ''' section types of both calculation points; when both crossings exist, it generates bolts
        ''' along the line between them. All bolts are then tagged with this segment's tag, the
        ''' first point's tag and Set_Label.
        ''' </summary>
        Public Function GenerateRockBoltsBetweenTunnelItems(ByRef CalcPnt1 As ItemLinePoint, ByRef CalcPnt2 As ItemLinePoint,
                                                            ByRef DH As Double, ByVal DIR_List As List(Of Integer), ByRef BoltCount As Integer,
                                                            ByRef Set_Label As String, ByRef TBIndex As Integer, ByRef dLFree As Double, ByRef dLFix As Double,
                                                            ByRef StageIndex As Integer, Optional Angles As List(Of Double) = Nothing) As List(Of AnchorModule2.Anchor)
            Dim NewBoltList As New List(Of AnchorModule2.Anchor)
            Dim AngleStep As Double = BinaryResources.GetDouble(3058)
            Dim mAngles As New List(Of Double)
            If Angles IsNot Nothing Then
                mAngles.AddRange(Angles)
            Else
                For ang As Double = BinaryResources.GetDouble(12) To 0 Step -AngleStep
                    mAngles.Add(ang)
                Next
                For ang As Double = BinaryResources.GetDouble(12) + AngleStep To BinaryResources.GetDouble(10) Step AngleStep
                    mAngles.Add(ang)
                Next
            End If
            For Each iA As Double In mAngles
                Dim stPoint1 As New SlabReinforcement.SlabPoint
                Dim stIndex1 As Integer = -1
                Dim edIndex1 As Integer = -1

                Dim spnt1 As SlabReinforcement.SlabPoint = CalcPnt1.LocateOutsideNodeAtDirectionalAngle(DIR_List, iA, stPoint1, stIndex1)
                If spnt1 IsNot Nothing Then
                    Dim edPoint1 As New SlabReinforcement.SlabPoint
                    Dim epnt1 As SlabReinforcement.SlabPoint = CalcPnt2.LocateOutsideNodeAtDirectionalAngle(DIR_List, iA, edPoint1, edIndex1)
                    If edPoint1 IsNot Nothing And epnt1 IsNot Nothing Then
                        ' The start point's stage index is passed to the bolt generator as the
                        ' start stage and StageIndex as the end stage; the angle is passed in
                        ' degrees, rounded to three decimals.
                        Dim rotated_bolts As List(Of AnchorModule2.Anchor) = Me.GenerateRockBoltsBetweenNodesWithDirection(spnt1, epnt1, stPoint1, edPoint1,
                                                DH, BoltCount, dLFree, dLFix,
                                                TBIndex, stIndex1, StageIndex, Math.Round(DEG(iA), 3))
                        NewBoltList.AddRange(rotated_bolts)
                    End If
                End If
            Next
            AnchorModule2.Anchor.SetTunnelLineSegTagsToList(NewBoltList, Me.TAG)
            AnchorModule2.Anchor.SetTunnelCaclItemTagsToList(NewBoltList, CalcPnt1.TAG)
            AnchorModule2.Anchor.SetTunnelTagsToList(NewBoltList, Set_Label)
            Return NewBoltList
        End Function

        ''' <summary>
        ''' Places bolts at regular offsets along the line stPoint1–edPoint1, each pointing along a
        ''' blend of the two direction nodes dstPoint1 and dedPoint1. BoltCount is ByRef and
        ''' increases with each bolt, so numbering continues across calls. Returns an empty list
        ''' when either end is Nothing.
        ''' </summary>
        Public Function GenerateRockBoltsBetweenNodesWithDirection(ByRef stPoint1 As SlabReinforcement.SlabPoint, ByRef edPoint1 As SlabReinforcement.SlabPoint,
                                                                   ByRef dstPoint1 As SlabReinforcement.SlabPoint, ByRef dedPoint1 As SlabReinforcement.SlabPoint,
                                                                   ByRef BoltDistance As Double, ByRef BoltCount As Integer,
                                                                   ByRef dLFree As Double, ByRef dLFix As Double, ByRef TBIndex As Integer,
                                                                   ByRef stIndex1 As Integer, ByRef edIndex1 As Integer,
                                                                   ByRef dangl As Double) As List(Of AnchorModule2.Anchor)
            Dim NewBoltList As New List(Of AnchorModule2.Anchor)
            Dim DIr1 As Double
            Dim StartStage As Integer

            If stPoint1 Is Nothing Or edPoint1 Is Nothing Then
                Return NewBoltList
            End If
            DIr1 = Node_Distance(stPoint1, edPoint1)
            ' StartStage starts at 0, so a start stage index of -1 (no stage found) becomes 0.
            StartStage = Math.Max(stIndex1, StartStage)

            Dim D1 As Double = BoltDistance / 2
            Dim D2 As Double = DIr1 - BoltDistance / BinaryResources.GetDouble(15)
            ' Offsets start half a spacing in: with a spacing of 2 the bolts sit at 1, 3, 5 and so
            ' on, up to D2.
            For i As Double = D1 To D2 Step BoltDistance
                Dim NodeX As New SlabReinforcement.SlabPoint
                If Find_NodeBetweenNodes3D(stPoint1, edPoint1, i, NodeX, True) = True Then
                    ' The tags come from the project's counter, not from TagCounters; connection
                    ' kind 4 is also forced on bolts when they are read back from XML.
                    Dim MyNewBolt As New AnchorModule2.Anchor With {.StartConnectionKind = 4}
                    MyNewBolt.Tag = CountryLookup.Project3D.GetNextTunnelBoltTag()
                    MyNewBolt.StartOffset = i
                    BoltCount = BoltCount + 1
                    MyNewBolt.EndConnectionKind = 0
                    ' Names carry the running count and the offset rounded to three decimals, e.g.
                    ' "TB7_3".
                    MyNewBolt.Name = "TB" & BoltCount & "_" & Math.Round(MyNewBolt.StartOffset, 3)
                    MyNewBolt.X_START = New NodeTools.Node(True) With {.X = NodeX.X, .Y = NodeX.Y, .Z = NodeX.Z}
                    MyNewBolt.TB_Index = TBIndex
                    MyNewBolt.Lfix = dLFix
                    MyNewBolt.Lfree = dLFree
                    ' Rat is the fraction of the way along the line, so the direction shifts
                    ' linearly from dstPoint1 at the start towards dedPoint1 at the end.
                    Dim Rat As Double = i / DIr1
                    MyNewBolt.DIR = dstPoint1 + (dedPoint1 * Rat - dstPoint1 * Rat)
                    If MyNewBolt.DIR.Z < 0 And Math.Round(Math.Sin(Math.Round(ToRadians(dangl), 3) >= 0)) Then MyNewBolt.DIR = MyNewBolt.DIR * BinaryResources.GetDouble(3)
                    MyNewBolt.X_END = MyNewBolt.GetEndNodeFromDirectionVector(BinaryResources.GetDouble(3))
                    ' There are three draw nodes: the bolt start, the point at the free length
                    ' along its direction, and the end.
                    MyNewBolt.DrawNodes = New SlabReinforcement.SlabPoint(2) {}
                    MyNewBolt.DrawNodes(0) = New SlabReinforcement.SlabPoint(MyNewBolt.X_START.X, MyNewBolt.X_START.Y, MyNewBolt.X_START.Y)
                    ' The bolt is given the end stage and is made active from StartStage through
                    ' edIndex1.
                    MyNewBolt.AddStage(edIndex1)
                    MyNewBolt.SetActive(StartStage, edIndex1)
                    MyNewBolt.angleZ = dangl
                    Dim nodL As NodeTools.Node = MyNewBolt.GetEndNodeFromDirectionVector(dLFree)
                    MyNewBolt.DrawNodes(1) = New SlabReinforcement.SlabPoint(nodL.X, nodL.Y, nodL.Y)
                    MyNewBolt.DrawNodes(2) = New SlabReinforcement.SlabPoint(MyNewBolt.X_END.X, MyNewBolt.X_END.Y, MyNewBolt.X_END.Y)
                    NewBoltList.Add(MyNewBolt)
                End If
            Next
            Return NewBoltList
        End Function

        ''' <summary>
        ''' Template-driven bolts. Each segment of the construction stage template supplies an
        ''' angle, a spacing, free and fixed lengths and a support index. The generated bolts get a
        ''' stage-by-stage active pattern from the support's IsActive array.
        ''' </summary>
        Public Function GenerateRockBoltsBetweenTunnelItemsUsingTunnelTemplate(ByRef CalcPnt1 As ItemLinePoint, ByRef CalcPnt2 As ItemLinePoint,
                                                          ByRef EXCAV_NUM As Integer, ByVal DIR_List As List(Of Integer), ByRef BoltCount As Integer,
                                                          ByRef Set_Label As String, ByVal template_TB_exc As TunnelStages.ConstructionStage,
                                                          ByRef lining_support_stage_id As Integer) As List(Of AnchorModule2.Anchor)
            Dim NewBoltList As New List(Of AnchorModule2.Anchor)

            For Each iTB In template_TB_exc.Segments
                ' The template angle is in degrees; the constant at index 90 is added before
                ' conversion to radians.
                Dim iA As Double = ToRadians(iTB.Angle + BinaryResources.GetDouble(90))
                Dim stPoint1 As New SlabReinforcement.SlabPoint
                Dim stIndex1 As Integer = -1
                Dim edIndex1 As Integer = -1

                Dim spnt1 As SlabReinforcement.SlabPoint = CalcPnt1.LocateOutsideNodeAtDirectionalAngle(DIR_List, iA, stPoint1, stIndex1)
                If spnt1 IsNot Nothing Then
                    Dim edPoint1 As New SlabReinforcement.SlabPoint
                    Dim epnt1 As SlabReinforcement.SlabPoint = CalcPnt2.LocateOutsideNodeAtDirectionalAngle(DIR_List, iA, edPoint1, edIndex1)
                    If edPoint1 IsNot Nothing And epnt1 IsNot Nothing Then
                        ' instead of one bolt, we should generate as many as required by the template
                        Dim rotated_bolts As List(Of AnchorModule2.Anchor) = Me.GenerateRockBoltsBetweenNodesWithDirection(spnt1, epnt1, stPoint1, edPoint1,
                                                iTB.Spacing, BoltCount, iTB.Lfree, iTB.Lfix, iTB.MySupport.Index, stIndex1, lining_support_stage_id,
                                                Math.Round(DEG(iA), 3))
                        ' Stage EXCAV_NUM + stpi takes the flag at position stpi, capped at
                        ' lining_support_stage_id. With EXCAV_NUM 5, three flags and lining stage
                        ' 10, stages 5, 6 and 7 follow the flags. With lining stage 6, the last
                        ' two flags both write stage 6 and the last one wins.
                        For stpi = 0 To iTB.MySupport.IsActive.GetUpperBound(0)
                            Dim is_enabled As Boolean = iTB.MySupport.IsActive(stpi)
                            Dim sel_stage_index As Integer = Math.Min(EXCAV_NUM + stpi, lining_support_stage_id)
                            For boltIndex = 0 To rotated_bolts.Count - 1
                                If is_enabled = True Then
                                    rotated_bolts(boltIndex).SetActive(sel_stage_index, sel_stage_index)
                                Else
                                    rotated_bolts(boltIndex).SetInActive(sel_stage_index, sel_stage_index)
                                End If
                            Next
                        Next
                        ' Stages after the flag array, up to the lining stage, copy the last flag:
                        ' in the first example above, stages 8, 9 and 10 take the flag used for
                        ' stage 7. Nothing is filled when the array already reaches the lining
                        ' stage.
                        Dim last_support_index As Integer = iTB.MySupport.IsActive.GetUpperBound(0)
                        Dim last_support_active As Boolean = iTB.MySupport.IsActive(last_support_index)
                        If (EXCAV_NUM + last_support_index + 1) < lining_support_stage_id Then
                            For stpi = EXCAV_NUM + last_support_index + 1 To lining_support_stage_id
                                For boltIndex = 0 To rotated_bolts.Count - 1
                                    If last_support_active = True Then
                                        rotated_bolts(boltIndex).SetActive(stpi, stpi)
                                    Else
                                        rotated_bolts(boltIndex).SetInActive(stpi, stpi)
                                    End If
                                Next
                            Next
                        End If
                        NewBoltList.AddRange(rotated_bolts)
                    End If
                End If
            Next
            AnchorModule2.Anchor.SetTunnelLineSegTagsToList(NewBoltList, Me.TAG)
            AnchorModule2.Anchor.SetTunnelCaclItemTagsToList(NewBoltList, CalcPnt1.TAG)
            AnchorModule2.Anchor.SetTunnelTagsToList(NewBoltList, Set_Label)
            Return NewBoltList
        End Function

        ''' <summary>
        ''' Segment-level stage edits touch only the rock bolts; points and calculation points keep
        ''' their stage records.
        ''' </summary>
        Public Sub AddStage(ByRef StageIndex As Integer)
            For Each iG In Me.RockBolts
                iG.AddStage(StageIndex)
            Next
        End Sub

        Public Sub DeleteStage(ByRef StageIndex As Integer)
            For Each iG In Me.RockBolts
                iG.DeleteStage(StageIndex)
            Next
        End Sub

        Public Sub InsertStage(ByRef StartindgStage As Integer, ByRef EndingStage As Integer)
            For Each iG In Me.RockBolts
                iG.InsertStage(StartindgStage, EndingStage)
            Next
        End Sub

        ''' <summary>
        ''' Converts the bolts, input points and calculation points with the same conversion and
        ''' rounding flag.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            For Each iBolt In Me.RockBolts
                iBolt.ModifyUnits(u, DoRound)
            Next
            For Each iItem In Me.Items
                iItem.ModifyUnits(u, DoRound)
            Next
            For Each iItem In Me.CalcItemPoints
                iItem.ModifyUnits(u, DoRound)
            Next
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' One station of a polyline, either input or generated. It holds the position N1, the
    ''' alternate coordinates GLOB, the plan direction DIR with section scales SCLX and SCLY, the
    ''' lining sections placed there and its own stage records.
    ''' </summary>
    Public Class ItemLinePoint
        Public Name As String
        Public TAG As String
        Public N1 As New HelixPile.sNodeCl
        ''' <summary>
        ''' Alternate coordinate set, filled by SetFromListOfLatLongNodes and converted by
        ''' ModifyUnits along with N1.
        ''' </summary>
        Public GLOB As New HelixPile.sNodeCl
        Public SECTION_TAG As String
        Public Radius As Double
        Public SCLX As Double = 1.0 'direction scale x
        Public SCLY As Double = 1.0 'direction scale y
        ''' <summary>
        ''' Orientation vector; SetFromTunnelSection and RotateAndScaleToDirection set it as a unit
        ''' vector in plan.
        ''' </summary>
        Public DIR As New HelixPile.sNodeCl 'direction
        Public TunnelSections As New List(Of TunnelData.LiningSegment)
        Public StageProperties As New List(Of StageFunctions.Stage)
        Public ConnectedWallPerimeterTag As String = ""
        Public Sub New(ByVal ASSIGN_TAG As Boolean)
            ' The default direction (1, 1) is not unit length; it stands until a method sets DIR.
            DIR.x = 1.0 : DIR.y = 1.0
            If ASSIGN_TAG = True Then TAG = TagCounters.GetNextItemLinePointTag
        End Sub

        ''' <summary>
        ''' Copies fields into v, which is the second argument. TunnelSections are not copied; Clone
        ''' carries them.
        ''' </summary>
        Public Sub CopyTo(ByVal CopyTag As Boolean, ByRef v As ItemLinePoint)
            If CopyTag = True Then v.TAG = Me.TAG
            v.Name = Me.Name
            v.N1 = Me.N1.clone
            v.GLOB = Me.GLOB.clone
            v.SECTION_TAG = Me.SECTION_TAG
            v.Radius = Me.Radius
            v.SCLX = Me.SCLX
            v.SCLY = Me.SCLY
            v.DIR = Me.DIR.clone
            v.StageProperties = StageFunctions.Stage.CloneList(Me.StageProperties)
            v.ConnectedWallPerimeterTag = Me.ConnectedWallPerimeterTag
        End Sub

        ''' <summary>
        ''' Deep copy that includes the positions, direction, stage records and each lining section,
        ''' with the tag copied only when RetainTag is set.
        ''' </summary>
        Public Function Clone(ByVal RetainTag As Boolean) As ItemLinePoint

            Dim dummy As New ItemLinePoint(False)
            If RetainTag = True Then
                dummy.TAG = TAG
            End If
            dummy.Name = Name
            dummy.N1 = N1.clone
            dummy.GLOB = GLOB.clone
            dummy.SECTION_TAG = SECTION_TAG
            dummy.Radius = Radius
            dummy.SCLX = SCLX
            dummy.SCLY = SCLY
            dummy.DIR = DIR.clone
            dummy.ConnectedWallPerimeterTag = Me.ConnectedWallPerimeterTag
            dummy.StageProperties = StageFunctions.Stage.CloneList(Me.StageProperties)
            For Each imodelR In Me.TunnelSections
                dummy.TunnelSections.Add(imodelR.Clone())
            Next
            Return dummy
        End Function

        ''' <summary>
        ''' DIR is saved under "ED", and each lining section as a "TunnelModelRegion" element
        ''' indexed from 0.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "ItemLinePoint")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("Tag", TAG)
            w.WriteElementString("SectionTag", SECTION_TAG)
            w.WriteElementString("R", Radius)
            w.WriteElementString("SCLX", SCLX)
            w.WriteElementString("SCLY", SCLY)
            WriteNodeCLtoXML(w, "N1", N1)
            WriteNodeCLtoXML(w, "GLOB", GLOB)
            WriteNodeCLtoXML(w, "ED", DIR)
            Dim ic As Integer = -1
            For Each iSec In Me.TunnelSections
                ic = ic + 1 : iSec.WriteToXML(w, ic, "TunnelModelRegion")
            Next
            w.WriteElementString("ConnectedWallPerimeterTag", Me.ConnectedWallPerimeterTag)
            StageFunctions.Stage.WriteXMLlist(w, Me.StageProperties, "StageProperties")
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears only the lining sections before reading. Other fields without a matching element
        ''' keep their values, and numbers are converted implicitly.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As System.Xml.XmlNodeList)
            Me.TunnelSections.Clear()
            For Each xn As System.Xml.XmlNode In xl
                Select Case xn.LocalName
                    Case "Name"
                        Name = xn.InnerText
                    Case "Tag"
                        TAG = xn.InnerText
                    Case "SectionTag"
                        SECTION_TAG = xn.InnerText
                    Case "R"
                        Radius = xn.InnerText
                    Case "SCLX"
                        SCLX = xn.InnerText
                    Case "SCLY"
                        SCLY = xn.InnerText
                    Case "N1"
                        ReadNodeCLFromXml(xn.ChildNodes, N1)
                    Case "GLOB"
                        ReadNodeCLFromXml(xn.ChildNodes, GLOB)
                    Case "ED"
                        ReadNodeCLFromXml(xn.ChildNodes, DIR)
                    Case "ConnectedWallPerimeterTag"
                        Me.ConnectedWallPerimeterTag = xn.InnerText
                    Case "TunnelModelRegion"
                        Dim curreg As New TunnelData.LiningSegment
                        curreg.ReadXML(xn.ChildNodes)
                        Me.TunnelSections.Add(curreg)
                    Case "StageProperties"
                        StageFunctions.Stage.ReadXMLlist(xn.ChildNodes, Me.StageProperties)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The ID attribute is the node's name, or "na" when the name is empty or Nothing, since VB
        ''' compares Nothing equal to "".
        ''' </summary>
        Public Sub WriteNodeCLtoXML(ByRef w As System.Xml.XmlWriter, ByRef Name As String, ByRef Nx As HelixPile.sNodeCl)
            w.WriteStartElement(Name)
            Dim NodeName As String = "na"
            If Nx.name <> "" Then NodeName = Nx.name
            w.WriteAttributeString("ID", NodeName)
            w.WriteElementString("X", Nx.x)
            w.WriteElementString("Y", Nx.y)
            w.WriteElementString("Z", Nx.z)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Reads X, Y and Z into the existing node; a missing coordinate keeps its previous value.
        ''' </summary>
        Public Sub ReadNodeCLFromXml(ByRef xl As System.Xml.XmlNodeList, ByRef Nx As HelixPile.sNodeCl)
            For Each xn As System.Xml.XmlNode In xl
                Select Case xn.LocalName
                    Case "X"
                        Nx.x = xn.InnerText
                    Case "Y"
                        Nx.y = xn.InnerText
                    Case "Z"
                        Nx.z = xn.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Replaces the sections with copies of the model's regions, placed at N1 along DIR with
        ''' the point's scales: each region's boundary, its lining centre line when it has points,
        ''' and each cut. With ExcludeList Nothing all regions are used; otherwise regions whose
        ''' type is listed are skipped.
        ''' </summary>
        Public Sub SetSectionFromTunnelInstance(ByRef MyRegGen As TunnelData.TunnelModel, ByVal ExcludeList As List(Of Integer))
            TunnelSections.Clear()
            If ExcludeList Is Nothing Then
                For Each iReg In MyRegGen.Regions
                    Dim newregion As New TunnelData.LiningSegment
                    newregion.Type = iReg.Type
                    newregion.MatIndex = iReg.MatIndex
                    newregion.Outline.Plan.GenerateAndPosition(iReg.Boundary, Me.N1.y, DIR, N1, SCLX, SCLY)
                    If iReg.CenterLine IsNot Nothing Then
                        If iReg.CenterLine.Points.Count > 0 Then
                            newregion.LiningCenterLine = New TunnelData.PlanPath
                            newregion.LiningCenterLine.GenerateAndPosition(iReg.CenterLine, Me.N1.y, Me.DIR, Me.N1, Me.SCLX, Me.SCLY)
                        End If
                    End If
                    For Each iCut In iReg.Cuts
                        Dim Cut As New TunnelData.ExtractionPerimeter()
                        Cut.Plan.GenerateAndPosition(iCut, Me.N1.y, DIR, Me.N1, SCLX, SCLY)
                        newregion.Cuts.Add(Cut)
                    Next
                    Me.TunnelSections.Add(newregion)
                Next
            Else
                For Each iReg In MyRegGen.Regions
                    If ExcludeList.Contains((iReg.Type)) = False Then
                        Dim newregion As New TunnelData.LiningSegment
                        newregion.Type = iReg.Type
                        newregion.MatIndex = iReg.MatIndex
                        newregion.Outline.Plan.GenerateAndPosition(iReg.Boundary, Me.N1.y, DIR, N1, SCLX, SCLY)
                        If iReg.CenterLine IsNot Nothing Then
                            If iReg.CenterLine.Points.Count > 0 Then
                                newregion.LiningCenterLine = New TunnelData.PlanPath
                                newregion.LiningCenterLine.GenerateAndPosition(iReg.CenterLine, Me.N1.y, Me.DIR, Me.N1, Me.SCLX, Me.SCLY)
                                newregion.LiningSectionIndex = iReg.LiningSectionIndex
                            End If
                        End If
                        For Each iCut In iReg.Cuts
                            Dim Cut As New TunnelData.ExtractionPerimeter()
                            Cut.Plan.GenerateAndPosition(iCut, Me.N1.y, DIR, Me.N1, SCLX, SCLY)
                            newregion.Cuts.Add(Cut)
                        Next
                        Me.TunnelSections.Add(newregion)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Picks the section whose outline has the longest perimeter and returns that outline's
        ''' plan object itself, not a copy, so changes to the result reach the section. Returns
        ''' Nothing when there are no sections or every perimeter is 0.
        ''' </summary>
        Public Function ReturnOuterCutSectionClone() As TunnelData.PlanPath
            Dim EX As New List(Of Double)
            For Each iReg In Me.TunnelSections
                EX.Add(iReg.Outline.Plan.ReturnPerimeterLength(True))
            Next
            Dim msi As Integer = -1
            Dim ms As Double
            For i = 0 To EX.Count - 1
                If EX(i) > ms Then
                    msi = i
                    ms = EX(i)
                End If
            Next
            If msi >= 0 Then
                Return Me.TunnelSections(msi).Outline.Plan
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Active unless the stage record found for this stage sets StageActiveState to 0 or below;
        ''' no record means active.
        ''' </summary>
        Public Function IsActive(ByRef Stage As Integer) As Boolean
            Dim curStagePRop = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithDefinedActiveState(Me.StageProperties, Stage)
            If curStagePRop Is Nothing Then
                Return True
            ElseIf curStagePRop.StageActiveState > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Lining form of IsActive: no record means the lining is inactive.
        ''' </summary>
        Public Function IsActive_lining(ByRef Stage As Integer) As Boolean
            Dim curStagePRop = StageFunctions.Stage.ReturnItemFromStageAndBeyondWithDefinedActiveState_lining(Me.StageProperties, Stage)
            If curStagePRop Is Nothing Then
                Return False
            ElseIf curStagePRop.StageActiveState_Lining > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Largest of the point's own stage numbers and the stage count its sections report; with
        ''' no stage records, only the sections count.
        ''' </summary>
        Public Function ReturnMaxNumberOfStages() As Integer
            Dim mxN As Integer = 0
            If Me.StageProperties.Count = 0 Then
                mxN = TunnelData.LiningSegment.ReturnMaxNumberOfStages(TunnelSections)
                Return mxN
            Else
                For Each [iS] In Me.StageProperties
                    mxN = Math.Max([iS].StageNumber, mxN)
                Next
                mxN = Math.Max(mxN, TunnelData.LiningSegment.ReturnMaxNumberOfStages(TunnelSections))
                Return mxN
            End If
        End Function

        ''' <summary>
        ''' Builds one closed trapezoid section for an embankment: top half-width Btop at y 0,
        ''' widening by e × SLOPE_LEFT_H / SLOPE_LEFT_V at depth e on both sides. TOP_WIDTH 10, e 2
        ''' and a slope of 1.5/1 give Btop 5 and tw 8, with points (-8,-2), (-5,0), (5,0), (8,-2)
        ''' and back to (-8,-2).
        ''' </summary>
        Public Sub SetSectionFromEmbankmentTemplate(ByRef Template As EmbankmentTemplateModule.EmbankmentTemplate, ByRef e As Double)
            TunnelSections.Clear()
            Dim TES As New TunnelData.Path2
            'rectangular to begin with
            Dim Btop As Double = Template.TOP_WIDTH / 2
            Dim tw As Double = Btop + e * Template.SLOPE_LEFT_H / Template.SLOPE_LEFT_V
            TES.Points.Add(New GraphDrawing2.DataPoint With {.X = -tw, .Y = -e})
            TES.Points.Add(New GraphDrawing2.DataPoint With {.X = -Btop, .Y = 0})
            TES.Points.Add(New GraphDrawing2.DataPoint With {.X = Btop, .Y = 0})
            TES.Points.Add(New GraphDrawing2.DataPoint With {.X = tw, .Y = -e})
            TES.Points.Add(New GraphDrawing2.DataPoint With {.X = -tw, .Y = -e})
            Dim CenterLine As New TunnelData.PlanPath
            CenterLine.GenerateAndPosition(TES, Me.N1.y, Me.DIR, Me.N1, Me.SCLX, Me.SCLY)

            Dim R2 As New TunnelData.LiningSegment
            R2.Outline.Plan.GenerateAndPosition(TES, Me.N1.y, Me.DIR, Me.N1, Me.SCLX, Me.SCLY)
            Me.TunnelSections.Add(R2)
        End Sub

        ''' <summary>
        ''' Scales every section about the point's own position, so that anchor stays fixed.
        ''' </summary>
        Public Sub Resize(ByRef scaleX As Double, ByRef scaleY As Double)
            Dim MyTAnchor As New SlabReinforcement.SlabPoint With {.X = Me.N1.x, .Y = Me.N1.y, .Z = Me.N1.z}
            For Each iRegion In Me.TunnelSections
                iRegion.Resize(scaleX, scaleY, MyTAnchor)
            Next
        End Sub

        ''' <summary>
        ''' Writes stage records for this point's sections and advances currentSTageN, which is
        ''' ByRef. With one section, the section sets its own stages; when either flag is set, the
        ''' point also gets an excavation record one stage before currentSTageN as it stands after
        ''' that call. With several sections, type 3 regions are excavated and type 0 and 1 regions
        ''' are lined, by elevation for calculation type 0 or by template for type 1.
        ''' </summary>
        Public Sub SetStageSequence(ByRef currentSTageN As Integer, ByVal CalculationType As Integer, ByRef UseSameSection As Boolean,
                                    ByRef KoVL As Double, ByRef DO_EXCAV_PER_stage As Boolean, ByRef AppliedVolumeLoss As Double,
                                    Optional tunnel_template_exc As TunnelStages.ConstructionStage = Nothing)
            If Me.TunnelSections.Count = 1 Then
                Dim NOF_C_STAGES As Integer = 0
                If tunnel_template_exc IsNot Nothing Then NOF_C_STAGES = tunnel_template_exc.Nstages
                For ig = 0 To Me.TunnelSections.Count - 1
                    Me.TunnelSections(ig).SetStageSequence(currentSTageN, CalculationType, UseSameSection, KoVL,
                                              DO_EXCAV_PER_stage, AppliedVolumeLoss, NOF_C_STAGES, tunnel_template_exc)
                Next
                If UseSameSection Or DO_EXCAV_PER_stage Then
                    AddExcavationStage(currentSTageN - 1, UseSameSection, KoVL, DO_EXCAV_PER_stage, AppliedVolumeLoss)
                End If
            Else
                Dim extype As New List(Of Integer)
                extype.Add(3)
                ' Type 3 regions are excavated; type 0 and 1 regions take lining activations.
                Dim excrs As List(Of TunnelData.LiningSegment) = TunnelData.LiningSegment.ReturnListOfMatchingType(Me.TunnelSections, extype, True)
                extype.Clear()
                extype.Add(0) : extype.Add(1)
                Dim intrs As List(Of TunnelData.LiningSegment) = TunnelData.LiningSegment.ReturnListOfMatchingType(Me.TunnelSections, extype, True)
                Dim RecordedStage As Integer = currentSTageN
                Select Case CalculationType
                    Case 0
                        For Each iExRS In excrs
                            iExRS.AddExcavationStage(RecordedStage, iExRS.Outline, False, False, 0, False, 0)
                            iExRS.Return_OuterRegionCentroidElevation()
                            Dim maxperimeterElevation As Double = iExRS.Outline.FindMaxElevation
                            Dim minperimeterElevation As Double = iExRS.Outline.FindMinElevation
                            RecordedStage = RecordedStage + 1
                            For Each iInRS In intrs
                                Dim iMax As Double = iInRS.Return_OuterRegionCentroidElevation
                                ' Regions whose centroid lies above a fraction (the constant at
                                ' index 16) of the excavation's elevation band get an activation
                                ' at the next stage if they have none yet. Regions level with the
                                ' band's bottom, to two decimals, are activated and then
                                ' deactivated one stage later.
                                If iMax > (minperimeterElevation + BinaryResources.GetDouble(16) * (maxperimeterElevation - minperimeterElevation)) Then
                                    'if it is not floor region then set it to 1 always
                                    If iInRS.Outline.StageProperties.Count = 0 Then iInRS.AddOuterLiningActivation(RecordedStage, iInRS.Outline, False)
                                ElseIf Math.Round(iMax, 2) = Math.Round(minperimeterElevation, 2) Then
                                    If iInRS.Outline.StageProperties.Count = 0 Then
                                        iInRS.AddOuterLiningActivation(RecordedStage, iInRS.Outline, False)
                                        iInRS.AddOuterLiningInactive(RecordedStage + 1, iInRS.Outline, False)
                                    End If
                                End If
                            Next
                            ' Each excavation region uses two stages, excavation then lining, but
                            ' currentSTageN itself advances by only one when any excavation region
                            ' exists.
                            RecordedStage = RecordedStage + 1
                        Next
                        If excrs.Count > 0 Then currentSTageN = currentSTageN + 1 : Exit Sub
                    Case 1
                        Dim StartStage As Integer = currentSTageN
                        For ig = 0 To Me.TunnelSections.Count - 1
                            ' The template's geometry regions are matched to sections by position,
                            ' so the template must not be Nothing and must have at least as many
                            ' regions as the point has sections.
                            Me.TunnelSections(ig).AddStagesFromTunnelInstallTemplate(currentSTageN, tunnel_template_exc, 1, tunnel_template_exc.Geometry.Regions(ig))
                        Next
                        currentSTageN = StartStage + 1
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Appends an inactive record (StageActiveState 0) at StageIndex, with optional internal
        ''' pressure and volume loss.
        ''' </summary>
        Public Sub AddExcavationStage(ByRef StageIndex As Integer, ByVal UseInternalPressure As Boolean, ByVal InternalPressure As Double,
                                      ByRef DO_EXCAV_PER_stage As Boolean, ByRef LinePointVolumeLoss As Double)
            Dim NewStageProp As New StageFunctions.Stage
            NewStageProp.StageActiveState = 0
            NewStageProp.StageNumber = StageIndex
            If UseInternalPressure Then
                NewStageProp.UseInternalPressure = True
                NewStageProp.InternalPressure = InternalPressure
            End If
            If DO_EXCAV_PER_stage = True Then
                NewStageProp.UseVolumeLoss = True
                NewStageProp.VolumeLossPercent = LinePointVolumeLoss
            End If
            Me.StageProperties.Add(NewStageProp)
        End Sub

        ''' <summary>
        ''' Projects each section to the given direction, anchored at the point's position.
        ''' </summary>
        Public Sub ProjectToDirectionAngle(ByVal LONG_DIR_RAD As Double)
            For Each iReg In Me.TunnelSections
                Dim MyTAnchor As New SlabReinforcement.SlabPoint With {.X = Me.N1.x, .Y = Me.N1.y, .Z = Me.N1.z}
                iReg.ProjectToDirectionAngle(LONG_DIR_RAD, MyTAnchor)
            Next
        End Sub

        ''' <summary>
        ''' Takes the plan angle of the first section whose outline has points; if there is none, it
        ''' falls back to FindAnglefromX on DIR.x and DIR.z.
        ''' </summary>
        Public Function ReturnSectionDirectionRAD() As Double
            For Each iReg In Me.TunnelSections
                If iReg.Outline.Plan.Points.Count > 0 Then
                    Return iReg.Outline.Plan.ReturnAngleXY
                End If
            Next
            Return FindAnglefromX(Me.DIR.x, Me.DIR.z, 0, 0)
        End Function

        ''' <summary>
        ''' Sets DIR to the unit plan vector of ND_DIREC, then rotates and scales each section about
        ''' the point's position.
        ''' </summary>
        Public Sub RotateAndScaleToDirection(ByVal ND_DIREC As Double, ByRef SCL As Double)
            Dim MyTAnchor As New SlabReinforcement.SlabPoint With {.X = Me.N1.x, .Y = Me.N1.y, .Z = Me.N1.z}
            Me.DIR.x = Math.Cos(ND_DIREC)
            Me.DIR.y = Math.Sin(ND_DIREC)
            For Each iREg In Me.TunnelSections
                iREg.RotateAndScaleToDirection(ND_DIREC, SCL, MyTAnchor)
            Next
        End Sub

        ''' <summary>
        ''' Casts a ray from N1 at Angle against the outlines of sections whose type is listed and
        ''' keeps the farthest crossing. That crossing's point is returned, the second point
        ''' FindIntersectionTraditional reports goes to OnDemandNode, and SectionStageIndex takes
        ''' the first stage number of that outline. Returns Nothing when no section matches or none
        ''' is crossed.
        ''' </summary>
        Public Function LocateOutsideNodeAtDirectionalAngle(ByVal ActiveRegionIndexList As List(Of Integer), ByRef Angle As Double,
                                                            ByRef OnDemandNode As SlabReinforcement.SlabPoint, ByRef SectionStageIndex As Integer) As SlabReinforcement.SlabPoint
            Dim LocatedRegionsList As List(Of TunnelData.LiningSegment) = TunnelData.LiningSegment.ReturnListOfMatchingType(Me.TunnelSections, ActiveRegionIndexList, True)
            If LocatedRegionsList.Count = 0 Then Return Nothing
            Dim IntPt As New SlabReinforcement.SlabPoint
            Dim myOrigN As New SlabReinforcement.SlabPoint(Me.N1.x, Me.N1.y, Me.N1.z)
            Dim dist As Double = 0
            Dim SuccessfullLocation As Boolean = False
            SectionStageIndex = -1
            For Each iRegion In LocatedRegionsList
                Dim intPt2 As New SlabReinforcement.SlabPoint
                Dim IntPt1 As SlabReinforcement.SlabPoint = iRegion.Outline.Plan.FindIntersectionTraditional(myOrigN, Angle, intPt2)
                If IntPt1 IsNot Nothing Then
                    Dim dist1 As Double = Node_Distance(myOrigN, IntPt1)
                    ' Only a strictly farther crossing replaces the current one, so a crossing at
                    ' distance 0 is not accepted and the first of several equal distances wins.
                    If dist1 > dist Then
                        dist = dist1
                        OnDemandNode = intPt2.Clone()
                        IntPt = IntPt1.Clone
                        SuccessfullLocation = True
                        ' SectionStageIndex changes only when the chosen outline has stage
                        ' records, so it may still hold an earlier region's value or -1.
                        If iRegion.Outline.StageProperties.Count > 0 Then
                            SectionStageIndex = iRegion.Outline.StageProperties(0).StageNumber
                        End If
                    End If
                End If
            Next
            If SuccessfullLocation = True Then
                Return IntPt
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' The radius and both coordinate sets are scaled by u.L and optionally rounded to u.h
        ''' decimals. DIR and the scales are ratios and stay unchanged, and the sections convert
        ''' themselves.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Me.Radius = Me.Radius * u.L
            N1.x *= u.L
            N1.y *= u.L
            N1.z *= u.L
            GLOB.x *= u.L
            GLOB.y *= u.L
            GLOB.z *= u.L
            If DoRound = True Then
                N1.x = Math.Round(N1.x, u.h)
                N1.y = Math.Round(N1.y, u.h)
                N1.z = Math.Round(N1.z, u.h)
                GLOB.x = Math.Round(GLOB.x, u.h)
                GLOB.y = Math.Round(GLOB.y, u.h)
                GLOB.z = Math.Round(GLOB.z, u.h)
            End If
            For Each iT In Me.TunnelSections
                iT.ModifyUnits(u, DoRound)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One crossed segment of one item: ItemIndex is the item's position, and Points holds its
    ''' crossings.
    ''' </summary>
    Public Class IntersectionItem
        Public ItemIndex As Integer
        Public Points As New List(Of IntersectionPoint)
        Public GeoSectionTag As String
        ''' <summary>
        ''' True when IList has an entry for item ItemIndex with a crossing on segment LiSIndex;
        ''' False for Nothing or an empty list.
        ''' </summary>
        Public Shared Function ContainsMatch(ByRef ItemIndex As Integer,
                                            ByRef LiSIndex As Integer, ByRef IList As List(Of IntersectionItem)) As Boolean
            If IList Is Nothing Then Return False
            If IList.Count = 0 Then Return False
            For Each iMainIndex In IList
                If iMainIndex.ItemIndex = ItemIndex Then
                    For Each iSubIndex In iMainIndex.Points
                        If iSubIndex.ItemIndex = LiSIndex Then
                            Return True
                        End If
                    Next
                End If
            Next
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Crossing data for one segment: ItemIndex is the segment's position in its item, Nodes holds
    ''' the crossing points, and ItemPointIndices holds the leg-start index of each.
    ''' </summary>
    Public Class IntersectionPoint
        Public ItemIndex As Integer
        Public Nodes As New List(Of NodeTools.Node)
        Public ItemPointIndices As New List(Of Integer)
    End Class

#End Region
End Module
