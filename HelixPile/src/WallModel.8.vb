' Converts wall items and vertices to and from XML, and manages the vertical stack of wall
' segments held in SEGS. The stack's extents begin from a base range: the top is the Z of the
' wall's start vertex, and the bottom is that Z minus the base wall length for a stage. The
' extreme-finding methods scan SEGS for segments that reach past that base range and report the
' extreme value and its index. The add methods use those indexes to place a new segment above or
' below the stack. They link it to its neighbour by storing each other's Tag in the TOP_/BOT_
' connection fields, then append it to SEGS.
Imports DeepExLink

Partial Friend Module WallModel
    Partial Public Class WallSegment

        ''' <summary>
        ''' Writes one element named nometag, with optionalnome as its Name attribute. Inside it go
        ''' three nested vertex elements followed by one child element per scalar field.
        ''' ReadWallItemDXtoXML matches children by name, so their order here is free, but the Name
        ''' attribute is never read back.
        ''' </summary>
        Public Shared Sub WriteWallItemDXtoXML(ByRef wr As Xml.XmlWriter, ByRef wid As WallItemDx, ByRef nometag As String, ByRef optionalnome As String)
            wr.WriteStartElement(nometag)
            wr.WriteAttributeString("Name", optionalnome)

            WriteVertexDXtoXML(wr, wid.Dimension, "Dimension", "Tridimensional size")
            WriteVertexDXtoXML(wr, wid.RelativePosition, "RelativePosition", "Tridimensional size")
            WriteVertexDXtoXML(wr, wid.InitialOffsetFromReference, "InitialOffsetFromReference", "Tridimensional size")


            ' Booleans and Integers pass through VB's implicit conversion to String, so the
            ' reader's CBool and CInt must be able to parse that text back, for example "True" or
            ' "3".
            wr.WriteElementString("isAlternate", wid.isAlternate)
            wr.WriteElementString("isDisabled", wid.isDisabled)
            wr.WriteElementString("isLast", wid.isLast)
            wr.WriteElementString("isManuallyModified", wid.isManuallyModified)
            wr.WriteElementString("isRelativeTo", wid.isRelativeTo)
            wr.WriteElementString("LayerTag", wid.LayerTag)
            wr.WriteElementString("LocalIndex", wid.LocalIndex)
            wr.WriteElementString("useLocalDef", wid.useLocalDef)
            wr.WriteElementString("Name", wid.Name)

            wr.WriteElementString("RelativeItemTag", wid.RelativeItemTag)

            wr.WriteElementString("SingleTemplateIndex", wid.SingleTemplateIndex)
            wr.WriteElementString("Tag", wid.Tag)

            wr.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Walks the child nodes of one wall-item element and assigns each recognised name to the
        ''' matching field of wid. Unknown names are skipped, and fields with no element keep
        ''' whatever value wid already had. Text that CBool or CInt cannot parse throws, leaving the
        ''' fields assigned before it already changed. CInt rounds fractional text, so "2.5" becomes
        ''' 2.
        ''' </summary>
        Public Shared Sub ReadWallItemDXtoXML(ByRef nodelist As Xml.XmlNodeList, ByRef wid As WallItemDx)
            For Each chilnodo As Xml.XmlNode In nodelist

                Select Case chilnodo.LocalName
                    Case "Dimension"
                        ' The vertex is passed ByRef, so if it is Nothing, the new Vertex created
                        ' in ReadVertexDXtoXML ends up stored back in wid.
                        ReadVertexDXtoXML(chilnodo.ChildNodes, wid.Dimension)
                    Case "RelativePosition"
                        ReadVertexDXtoXML(chilnodo.ChildNodes, wid.RelativePosition)
                    Case "InitialOffsetFromReference"
                        ReadVertexDXtoXML(chilnodo.ChildNodes, wid.InitialOffsetFromReference)
                    Case "isAlternate"
                        wid.isAlternate = CBool(chilnodo.InnerText)
                    Case "isDisabled"
                        wid.isDisabled = CBool(chilnodo.InnerText)
                    Case "isLast"
                        wid.isLast = CBool(chilnodo.InnerText)
                    Case "isManuallyModified"
                        wid.isManuallyModified = CBool(chilnodo.InnerText)
                    Case "isRelativeTo"
                        wid.isRelativeTo = CInt(chilnodo.InnerText)
                    Case "LayerTag"
                        wid.LayerTag = chilnodo.InnerText
                    Case "LocalIndex"
                        wid.LocalIndex = CInt(chilnodo.InnerText)
                    Case "useLocalDef"
                        wid.useLocalDef = CBool(chilnodo.InnerText)
                    Case "Name"
                        wid.Name = chilnodo.InnerText

                    Case "RelativeItemTag"
                        wid.RelativeItemTag = chilnodo.InnerText

                    Case "SingleTemplateIndex"
                        wid.SingleTemplateIndex = CInt(chilnodo.InnerText)
                    Case "Tag"
                        wid.Tag = chilnodo.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Writes a vertex as an element named nometag holding x, y and z children. Reading
        ''' vertex.x on a Nothing vertex throws, so callers must supply an existing Vertex.
        ''' </summary>
        Public Shared Sub WriteVertexDXtoXML(ByRef wr As Xml.XmlWriter, ByRef vertex As Vertex, ByRef nometag As String, ByRef optionalnome As String)
            wr.WriteStartElement(nometag)
            wr.WriteAttributeString("Name", optionalnome)
            wr.WriteElementString("x", vertex.x)
            wr.WriteElementString("y", vertex.y)
            wr.WriteElementString("z", vertex.z)
            wr.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Creating a Vertex when none is passed lets a caller read into an empty field.
        ''' Coordinates missing from the XML stay at their previous or default values. The writer's
        ''' implicit Double-to-String conversion and CDbl here both follow the current culture, so a
        ''' file written under one decimal separator may not parse under another.
        ''' </summary>
        Public Shared Sub ReadVertexDXtoXML(ByRef nodelist As Xml.XmlNodeList, ByRef vertex As Vertex)
            If vertex Is Nothing Then
                vertex = New Vertex
            End If
            For Each chilnodo As Xml.XmlNode In nodelist
                Select Case chilnodo.LocalName
                    Case "x"
                        vertex.x = CDbl(chilnodo.InnerText)
                    Case "y"
                        vertex.y = CDbl(chilnodo.InnerText)
                    Case "z"
                        vertex.z = CDbl(chilnodo.InnerText)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Picks the drawing offset from AllignWithNodes. For an envelope width of 0.4,
        ''' ArchModeNone gives 0.2, AlignEnd gives 0.4, and ArchModeStart or any other value gives
        ''' 0.
        ''' </summary>
        Public Function ReturnOffSetForDrawing(ByRef envelopewidth As Double) As Double
            Select Case AllignWithNodes
                Case ArchModeNone
                    Return 0.5 * envelopewidth

                Case ArchModeStart
                    Return 0.0#

                Case AlignEnd
                    Return envelopewidth
                Case Else
                    Return 0.0#
            End Select


        End Function


        ''' <summary>
        ''' A user override wins outright. Otherwise the wall section is looked up by
        ''' WallSectionTag, and 1.0 is returned when no section matches. The section's width is
        ''' multiplied by the project scale before being passed, with the beam depth and alignment,
        ''' to the section's wall-type class. For example, a width of 0.6 at scale 2 is passed as
        ''' 1.2.
        ''' </summary>
        Public Function ReturnInterfaceValue(ByRef walltypes As List(Of WallDesign.Wall), ByRef incurver As ProjectInfoHelper.ProjectInfo2) As Double
            If OverrideInterface Then
                Return UserInterface
            End If
            Dim wal = WallDesign.Wall.ReturnFromTag(walltypes, WallSectionTag)
            If wal Is Nothing Then
                Return 1.0#
            End If
            Dim dz As Double = wal.Beam.D
            Dim w As Double = wal.Width * incurver.Scale
            Return WallTypeCatalog.WallTypeClasses(wal.WallTypeClassIndex).ReturnInterfaceR(w, dz, incurver.Alignment)
        End Function

        ''' <summary>
        ''' Array overload with the same steps as the List overload; the two must be changed
        ''' together to keep giving the same result.
        ''' </summary>
        Public Function ReturnInterfaceValue(ByRef walltypes As WallDesign.Wall(), ByRef incurver As ProjectInfoHelper.ProjectInfo2) As Double
            If OverrideInterface Then
                Return UserInterface
            End If
            Dim wal = WallDesign.Wall.ReturnFromTag(walltypes, WallSectionTag)
            If wal Is Nothing Then
                Return 1.0#
            End If
            Dim dz As Double = wal.Beam.D
            Dim w As Double = wal.Width * incurver.Scale
            Return WallTypeCatalog.WallTypeClasses(wal.WallTypeClassIndex).ReturnInterfaceR(w, dz, incurver.Alignment)
        End Function

        ''' <summary>
        ''' Starts from the base bottom and keeps any segment Bottom strictly lower, so on a tie the
        ''' earlier index stays. With a base of -10 and segment bottoms -8, -12, -12, it returns -12
        ''' and sets btmitemindex to 1. If no segment goes below the base, the index stays -1, which
        ''' callers read as the base itself being the bottom.
        ''' </summary>
        Public Function GetBottomElevationWithElements(ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer, Optional ByRef btmitemindex As Integer = -1) As Double
            Dim totbtmelev = GetBottomElevationStart(project, stageindex)
            Dim counter As Integer = -1
            Dim tmpindex As Integer = -1
            For Each segel In SEGS
                counter += 1
                If segel.Bottom < totbtmelev Then
                    totbtmelev = segel.Bottom
                    tmpindex = counter
                End If
            Next
            btmitemindex = tmpindex
            Return totbtmelev
        End Function

        ''' <summary>
        ''' Mirror of the bottom search. The highest Top strictly above the base top wins, and
        ''' TopItemindex is -1 when no segment rises above the base.
        ''' </summary>
        Public Function GetTopElevationWithElements(ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer, Optional ByRef TopItemindex As Integer = -1) As Double
            Dim totTopev = GetTopElevationStart(project, stageindex)
            Dim counter As Integer = -1
            Dim tmpindex As Integer = -1
            For Each segel In SEGS
                counter += 1
                If segel.Top > totTopev Then
                    totTopev = segel.Top
                    tmpindex = counter
                End If
            Next
            TopItemindex = tmpindex
            Return totTopev
        End Function

        ''' <summary>
        ''' Only PositionOption 0 is handled, and any other value adds nothing. The element is
        ''' appended only if its Bottom lies below the current lowest extent or, failing that, its
        ''' Top lies above the current highest extent. An element lying within the current range is
        ''' not added. The extreme values and indexes come from the two extent searches, which must
        ''' run before SEGS changes.
        ''' </summary>
        Public Sub AddWallElementAuto(ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer, ByRef el As WallSegment2)
            Dim pos = el.PositionOption
            Select Case pos
                Case 0
                    ''determine position
                    Dim tpnots As Double
                    Dim bnots As Double
                    Dim topindex As Integer = -1
                    Dim bindex As Integer = -1
                    tpnots = GetTopElevationWithElements(project, stageindex, topindex)
                    bnots = GetBottomElevationWithElements(project, stageindex, bindex)
                    If el.Bottom < bnots Then
                        If bindex >= 0 Then
                            ' Elevations are compared after rounding to 3 decimals, so -12.0004
                            ' and -12.0001 both become -12 and the two segments are linked both
                            ' ways by tag. Values of -12.0004 and -11.9994 round to different
                            ' numbers and stay unlinked.
                            If Math.Round(SEGS(bindex).Bottom, 3) = Math.Round(el.Top, 3) Then
                                el.TOP_CONNECTION_TYPE = WallSegment2.ConnectionTypeItem
                                el.TOP_CONNECTED_ITEM_TAG = SEGS(bindex).Tag
                                SEGS(bindex).BOT_CONNECTED_ITEM_TAG = el.Tag
                                SEGS(bindex).BOT_CONNECTION_TYPE = WallSegment2.ConnectionTypeItem
                            Else
                                el.TOP_CONNECTION_TYPE = 0
                                el.TOP_CONNECTED_ITEM_TAG = ""
                            End If
                        Else
                            ' With no segment below the base, a match against the base bottom
                            ' gives type 1 with an empty tag rather than a link to a segment.
                            If Math.Round(bnots, 3) = Math.Round(el.Top, 3) Then
                                el.TOP_CONNECTION_TYPE = 1
                                el.TOP_CONNECTED_ITEM_TAG = ""
                            Else
                                el.TOP_CONNECTION_TYPE = 0
                                el.TOP_CONNECTED_ITEM_TAG = ""
                            End If
                        End If
                        If el.Name = "" Then
                            ' The default name counts the segments before the add, so with three
                            ' segments already present the new one becomes "wlel4".
                            el.Name = "wlel" & CStr(SEGS.Count + 1)
                        End If
                        SEGS.Add(el)
                    ElseIf el.Top > tpnots Then
                        If topindex >= 0 Then
                            ' Same 3-decimal match as the downward case, but pairing the top
                            ' segment's Top with the new element's Bottom.
                            If Math.Round(SEGS(topindex).Top, 3) = Math.Round(el.Bottom, 3) Then
                                el.BOT_CONNECTION_TYPE = WallSegment2.ConnectionTypeItem
                                el.BOT_CONNECTED_ITEM_TAG = SEGS(topindex).Tag
                                SEGS(topindex).TOP_CONNECTED_ITEM_TAG = el.Tag
                                SEGS(topindex).TOP_CONNECTION_TYPE = WallSegment2.ConnectionTypeItem
                            Else
                                el.BOT_CONNECTION_TYPE = 0
                                el.BOT_CONNECTED_ITEM_TAG = ""
                            End If
                        Else
                            If Math.Round(tpnots, 3) = Math.Round(el.Bottom, 3) Then
                                el.BOT_CONNECTION_TYPE = 1
                                el.BOT_CONNECTED_ITEM_TAG = ""
                            Else
                                el.BOT_CONNECTION_TYPE = 0
                                el.BOT_CONNECTED_ITEM_TAG = ""
                            End If
                        End If
                        If el.Name = "" Then
                            el.Name = "wlel" & CStr(SEGS.Count + 1)
                        End If
                        SEGS.Add(el)
                    End If
            End Select

        End Sub

        ''' <summary>
        ''' Stacks a fresh segment on the highest one. When nothing rises above the base top, the
        ''' new segment starts at the base top with type 1 and this WallSegment's own Tag. Otherwise
        ''' it sits on the top segment's Top, and both are linked by tag. The neighbour keeps
        ''' newitem.Tag as it is right after construction, so that tag must not change later or the
        ''' link breaks.
        ''' </summary>
        Public Sub AddWallElementToTop(ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer, Optional SetHeightManual As Boolean = True, Optional Thickness As Double = 5, Optional ActivateStageIndex As Integer = -1)
            Dim topindex As Integer = TopElementItemIndex(project, stageindex)
            Dim newitem As New WallSegment2(True)
            If topindex < 0 Then
                newitem.BOT_CONNECTION_TYPE = 1
                newitem.BOT_CONNECTED_ITEM_TAG = Tag
                newitem.Bottom = GetTopElevationStart(project, stageindex)
            Else
                newitem.BOT_CONNECTION_TYPE = WallSegment2.ConnectionTypeItem
                newitem.BOT_CONNECTED_ITEM_TAG = SEGS(topindex).Tag
                newitem.Bottom = SEGS(topindex).Top

                SEGS(topindex).TOP_CONNECTION_TYPE = WallSegment2.ConnectionTypeItem
                SEGS(topindex).TOP_CONNECTED_ITEM_TAG = newitem.Tag
            End If

            ' With SetHeightManual, Thickness is a height, so a Bottom of 0 with Thickness 5 gives
            ' a Top of 5. Without it, Thickness is taken as the absolute Top elevation, whatever
            ' the Bottom is.
            If SetHeightManual Then
                newitem.Top = newitem.Bottom + Thickness
            Else
                newitem.Top = Thickness
            End If
            newitem.UseMainWallSection = True

            If ActivateStageIndex >= 0 Then
                StageManager.ActivateFromStage(ActivateStageIndex)
            End If
            newitem.Name = "wlel" & CStr(SEGS.Count + 1)
            ' The section settings are copied from the last segment in the list, not from the top
            ' one, and this replaces the True set just above. The True remains only when SEGS is
            ' empty.
            If SEGS.Count > 0 Then
                Dim indextmp = SEGS.Count - 1
                newitem.WallSectionTag = SEGS(indextmp).WallSectionTag
                newitem.UseMainWallSection = SEGS(indextmp).UseMainWallSection
            End If
            SEGS.Add(newitem)
        End Sub
        ''' <summary>
        ''' Mirror of AddWallElementToTop that hangs a new segment below the lowest one. Without a
        ''' lower segment it starts at the base bottom with type 1 and this WallSegment's Tag.
        ''' </summary>
        Public Sub AddWallElementToBOT(ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer, Optional SetHeightManual As Boolean = True, Optional Thickness As Double = 5, Optional ActivateStageIndex As Integer = -1)
            Dim lowestbotindex As Integer = LowestElementItemIndex(project, stageindex)
            Dim newitem As New WallSegment2(True)
            If lowestbotindex < 0 Then
                newitem.TOP_CONNECTION_TYPE = 1
                newitem.TOP_CONNECTED_ITEM_TAG = Tag
                newitem.Top = GetBottomElevationStart(project, stageindex)
            Else
                newitem.TOP_CONNECTION_TYPE = WallSegment2.ConnectionTypeItem
                newitem.TOP_CONNECTED_ITEM_TAG = SEGS(lowestbotindex).Tag
                newitem.Top = SEGS(lowestbotindex).Bottom
                SEGS(lowestbotindex).BOT_CONNECTION_TYPE = WallSegment2.ConnectionTypeItem
                SEGS(lowestbotindex).BOT_CONNECTED_ITEM_TAG = newitem.Tag

            End If
            ' With SetHeightManual, a Top of -10 and Thickness 5 give a Bottom of -15. Otherwise
            ' Thickness becomes the absolute Bottom elevation.
            If SetHeightManual Then
                newitem.Bottom = newitem.Top - Thickness
            Else
                newitem.Bottom = Thickness
            End If
            newitem.UseMainWallSection = True

            If ActivateStageIndex >= 0 Then
                StageManager.ActivateFromStage(ActivateStageIndex)
            End If
            newitem.Name = "wlel" & CStr(SEGS.Count + 1)
            ' As in the upward case, the last listed segment supplies the section settings,
            ' whatever its position in the stack.
            If SEGS.Count > 0 Then
                Dim indextmp = SEGS.Count - 1
                newitem.WallSectionTag = SEGS(indextmp).WallSectionTag
                newitem.UseMainWallSection = SEGS(indextmp).UseMainWallSection
            End If
            SEGS.Add(newitem)
        End Sub
        ''' <summary>
        ''' The base top is the Z coordinate of the wall's start vertex, found from the project's
        ''' nodes and connectors.
        ''' </summary>
        Public Function GetTopElevationStart(ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer) As Double
            Return GetStartVertexDX(project.Nodes, project.Connectors).Z
        End Function


        ''' <summary>
        ''' The base bottom hangs the base wall length below the start vertex, so a start Z of 100
        ''' with a length of 12 gives 88. stageindex chooses which wall perimeter supplies that
        ''' length.
        ''' </summary>
        Public Function GetBottomElevationStart(ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer) As Double
            Dim totTopev As Double = GetStartVertexDX(project.Nodes, project.Connectors).Z
            Dim walllength = ReturnBaseWallLength(project.WallPerimeters(stageindex), project.DesignSections)
            Return totTopev - walllength
        End Function


        ''' <summary>
        ''' Same scan as GetBottomElevationWithElements but returns only the index. The result is -1
        ''' for an empty SEGS or when no segment goes below the base bottom.
        ''' </summary>
        Public Function LowestElementItemIndex(ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer) As Integer
            If SEGS.Count = 0 Then Return -1
            Dim tmpindex = -1
            Dim topelevation = GetTopElevationStart(project, stageindex)
            Dim bottomelevation = GetBottomElevationStart(project, stageindex)
            For i As Integer = 0 To SEGS.Count - 1
                If SEGS(i).Bottom < bottomelevation Then
                    bottomelevation = SEGS(i).Bottom
                    tmpindex = i
                End If
            Next
            Return tmpindex
        End Function
        ''' <summary>
        ''' Index-only form of GetTopElevationWithElements, returning -1 when SEGS is empty or
        ''' nothing rises above the base top.
        ''' </summary>
        Public Function TopElementItemIndex(ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer) As Integer
            If SEGS.Count = 0 Then Return -1
            Dim tmpindex As Integer = -1
            Dim topelevation As Double = GetTopElevationStart(project, stageindex)
            Dim bottomelevation = GetBottomElevationStart(project, stageindex)
            Dim RefhTot = topelevation
            For i As Integer = 0 To SEGS.Count - 1
                If SEGS(i).Top > RefhTot Then
                    RefhTot = SEGS(i).Top
                    tmpindex = i
                End If
            Next

            Return tmpindex
        End Function

        ''' <summary>
        ''' Hands the segment list and the base top and bottom to WallSegment2, which returns the
        ''' indexes of the items at inElev.
        ''' </summary>
        Public Function ListOfItemsAtElevation(ByRef inElev As Double, ByRef project As CountryLookup.ProjectModel, ByRef stageindex As Integer) As List(Of Integer)
            Dim Telev As Double = GetTopElevationStart(project, stageindex)
            Dim Bottomelev As Double = GetBottomElevationStart(project, stageindex)
            Return WallSegment2.ListOfElementIndexesAtElevation(inElev, SEGS, Telev, Bottomelev)
        End Function

        ''' <summary>
        ''' Casts a line from p2 along the bearing of p1 to p2 and intersects it with the wall's
        ''' start-to-end segment. On a hit, nodeout receives the meeting point and True is returned.
        ''' </summary>
        Public Function IntersectionPointWithInfiniteLine(ByRef p1 As SlabReinforcement.SlabPoint, ByRef p2 As SlabReinforcement.SlabPoint, ByRef nodeout As SlabReinforcement.SlabPoint, ByRef project As CountryLookup.ProjectModel) As Boolean
            Dim tnode As SlabReinforcement.SlabPoint = GetStartVertexNode3D(project.Nodes, project.Connectors)
            Dim tnode1 As SlabReinforcement.SlabPoint = GetEndVertexNode3D(project.Nodes, project.Connectors)
            Dim bear As Double = GeometryHelpers.FindAnglefromX(p1, p2)
            If GeometryHelpers.VectorLineSegmentIntersect(p2, bear, tnode, tnode1, nodeout, False) Then
                ' Z is interpolated along p1 to p2 using whichever of X or Y spans further, which
                ' keeps the divisor away from a small difference. For p1 (0,0,0), p2 (10,2,5) and
                ' a hit at X = 14, X spans 10 against 2, so Z = 5 + 4 × 5 / 10 = 7.
                If Math.Abs(p1.X - p2.X) > Math.Abs(p1.Y - p2.Y) Then
                    nodeout.Z = p2.Z + (nodeout.X - p2.X) * (p2.Z - p1.Z) / (p2.X - p1.X)
                Else
                    nodeout.Z = p2.Z + (nodeout.Y - p2.Y) * (p2.Z - p1.Z) / (p2.Y - p1.Y)
                End If
                Return True
            Else
                Return False
            End If
        End Function

    End Class
End Module
