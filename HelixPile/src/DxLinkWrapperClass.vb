Imports DeepExLink
Imports HelixPile.ObbeNia

Partial Public Class DxLinkWrapperClass
    Public internalProject As New DeepExLink.DeepExProject
    ''' <summary>
    ''' Reset to False after perimeters are exported, after the project is re-extracted from P3 and
    ''' after a successful load from the save file.
    ''' </summary>
    Public wallPerimetersUpdated As Boolean = False
    ''' <summary>
    ''' Set to True only at the end of updateWallTemplates, whether or not every wall in that run
    ''' converted without error.
    ''' </summary>
    Public wallTemplatesUpdated As Boolean = False

    Sub New()

    End Sub

    ''' <summary>
    ''' Passes the template straight to the global database; the ByRef parameter is never
    ''' reassigned, so the caller's variable is left as it was.
    ''' </summary>
    Public Sub AddWallTemplate(ByRef template As WallTemplateDx)
        internalProject.GlobalProjectDB.AddWallTemplate(template)
    End Sub

    Public Sub AddWallSection(ByRef sect As WallSectionDx)
        internalProject.GlobalProjectDB.AddWallSection(sect)
    End Sub

    ''' <summary>
    ''' Serializes every template held by the global database, in list order, into one XML string
    ''' each through Serializers.WallTemplateToString; AddWallTemplatesFromStrings reads a list of
    ''' such strings back in.
    ''' </summary>
    Public Function GetWallTemplateStrings() As List(Of String)
        Dim returnList As New List(Of String)
        For Each wtmp As DeepExLink.WallTemplateDx In GetTemplatesAsList()
            Dim wtStr As String = Serializers.WallTemplateToString(wtmp)
            returnList.Add(wtStr)
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Same pattern as GetWallTemplateStrings but for wall sections, giving one XML string per
    ''' section in the order of the database list.
    ''' </summary>
    Public Function GetWallsectionStrings() As List(Of String)
        Dim returnList As New List(Of String)
        For Each wsect As DeepExLink.WallSectionDx In GetSectionsAsList()
            Dim wtStr As String = Serializers.WallSectionToString(wsect)
            returnList.Add(wtStr)
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Parses each XML string into a template and adds it to the global database in list order.
    ''' Nothing is cleared first, so calling this twice with the same list hands every template to
    ''' AddWallTemplate twice, and any handling of duplicate tags is left to the database.
    ''' </summary>
    Public Sub AddWallTemplatesFromStrings(ByRef inputStringList As List(Of String))
        For Each wTemplString As String In inputStringList
            Dim templ As DeepExLink.WallTemplateDx = Serializers.WallTemplateFromString(wTemplString)
            internalProject.GlobalProjectDB.AddWallTemplate(templ)
        Next
    End Sub

    ''' <summary>
    ''' Counterpart of AddWallTemplatesFromStrings for sections: strings are parsed and added in
    ''' list order, and the database is not cleared first.
    ''' </summary>
    Public Sub AddWallSectionsFromStrings(ByRef inputStringList As List(Of String))
        For Each wsectstr As String In inputStringList
            Dim sect As DeepExLink.WallSectionDx = Serializers.WallSectionFromString(wsectstr)
            internalProject.GlobalProjectDB.AddWallSection(sect)
        Next
    End Sub

    ''' <summary>
    ''' Hands the internal project and P3 to the exporter's perimeter export, then resets the
    ''' perimeter flag.
    ''' </summary>
    Public Sub UpdateWallPerimeters(ByRef P3)
        ProjectExportHelpers.ModelExporter.ExportPerimetersToProject(internalProject, P3)
        wallPerimetersUpdated = False
    End Sub

    Public Sub UpdateBeamSections(ByRef P3)
        ProjectExportHelpers.ModelExporter.ExportBeamSectionsToProject(internalProject, P3)
    End Sub

    ''' <summary>
    ''' Results are exported before borings, and both calls write into the same internal project.
    ''' </summary>
    Public Sub UpdateResults(ByRef P3)
        ProjectExportHelpers.ModelExporter.ExportResultsToModel(internalProject, P3)
        ProjectExportHelpers.ModelExporter.ExportBoringsToModel(internalProject, P3)
    End Sub

    ''' <summary>
    ''' The current model's points are reset before the exporter is called; the two calls must stay
    ''' in this order.
    ''' </summary>
    Public Sub UpdateTopoPoints(ByRef P3)
        internalProject.CurrentModel.ResetPoints()
        ProjectExportHelpers.ModelExporter.ExportTopoPointsToModel(internalProject, P3)
    End Sub

    Public Sub UpdateSurfaces(ByRef P3)
        ProjectExportHelpers.ModelExporter.ExportSimple3dSurfacesToModel(internalProject, P3)
    End Sub

    ''' <summary>
    ''' Builds a fresh project from P3 through a ModelExporter instance and replaces internalProject
    ''' wholesale, so every template, section and model item added earlier through this wrapper is
    ''' no longer reachable from it.
    ''' </summary>
    Public Sub UpdateFromProject(ByRef P3)
        Dim extr As New ProjectExportHelpers.ModelExporter
        internalProject = extr.ExtractProject(P3)
        wallPerimetersUpdated = False
    End Sub

    ''' <summary>
    ''' Loads the save file only when it exists. Returns True only when both the existence check and
    ''' the import succeed; in every other case internalProject and the perimeter flag are left
    ''' untouched.
    ''' </summary>
    Public Function UpdateFromSaveFile() As Boolean
        If CheckSaveFile() Then
            If ImportProjectFromXML() Then
                wallPerimetersUpdated = False
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The save file is always DeepProjectSave.xml inside SummaryTableBuilder.ProjectFilePath.
    ''' ExportProjectToXML and ImportProjectFromXML build the same path, so all three must change
    ''' together.
    ''' </summary>
    Public Function CheckSaveFile() As Boolean
        If IO.File.Exists(SummaryTableBuilder.ProjectFilePath & "\" & "DeepProjectSave.xml") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rebuilds every wall template and wall section from the wall designs in
    ''' CountryLookup.Project3D.Walls. For each wall the exporter generates a list of templates,
    ''' which are tagged and stored, and then one section is built that places those templates.
    ''' Secant walls get a primary template plus evenly spaced fillers; every other type lays its
    ''' templates end to end along X. A wall that throws anywhere in its block is skipped with a
    ''' beep, but any templates it stored before the failure stay in the database.
    ''' </summary>
    Public Sub updateWallTemplates(ByRef P3)
        ' Definitions are cleared first so that the loop rebuilds them rather than adding to those
        ' left from an earlier run.
        internalProject.GlobalProjectDB.ClearWallDefinitions()
        ' GetUpperBound(0) is the last valid index, so the loop covers the whole array; an empty
        ' array has an upper bound of -1 and runs no iterations.
        For iWall As Integer = 0 To CountryLookup.Project3D.Walls.GetUpperBound(0)
            Dim wColl As WallDesign.Wall = CountryLookup.Project3D.Walls(iWall)
            Try
                Dim generatedTemplates As List(Of WallTemplateDx) = ProjectExportHelpers.ModelExporter.GenerateFullWallTemplate(wColl, P3)
                For iTempl As Integer = 0 To generatedTemplates.Count - 1
                    Dim templ As WallTemplateDx = generatedTemplates(iTempl)
                    ' Tags combine the wall tag with the template's position in the generated
                    ' list. For example, wall tag "W3" gives "Wall_Template_W3_0",
                    ' "Wall_Template_W3_1" and so on; the section items below refer to their
                    ' templates by these tags.
                    templ.Tag = CStr(GetWallTemplateTag(wColl.Tag, iTempl))
                    internalProject.GlobalProjectDB.AddWallTemplate(templ)
                Next
                ' The section reuses the wall's own tag, so there is one section per wall, found
                ' by the same tag the wall carries; WallSegmentToDx relies on this through
                ' c.Walls(sectIndex).Tag.
                Dim wSection As New WallSectionDx() With {
                    .Tag = wColl.Tag,
                    .Name = wColl.Name,
                    .WallType = wColl.WallType
                    }
                ' Depth sums the X extents, because the templates sit one after another in X,
                ' while width and height keep the largest Y and Z. For example, templates with X
                ' of 0.6, 0.6 and 0.8 give a total depth of 2.0. Because the maxima start at 0, a
                ' negative extent never lowers them.
                Dim totalDepth As Double = 0
                Dim maxWidth As Double = 0
                Dim maxHeight As Double = 0

                For Each wtmp As WallTemplateDx In generatedTemplates
                    totalDepth += wtmp.Dimension.X
                    maxWidth = Math.Max(maxWidth, wtmp.Dimension.Y)
                    maxHeight = Math.Max(maxHeight, wtmp.Dimension.Z)
                Next

                ' Running X position of the next template in the end-to-end layout; only the
                ' non-secant branch advances it.
                Dim currentref As Double = 0

                If wSection.WallType = PileType.Secant Then
                    ' For secant walls the nominal X is the wall's spacing S, not the sum of the
                    ' template depths.
                    wSection.DimensionNominal = New DeepExLink.Vertex(wColl.S, maxWidth, maxHeight)
                    ' Index 1 is taken as the primary pile and index 0 as the secondary one, so a
                    ' secant wall needs at least two generated templates. With fewer, the indexing
                    ' throws and the catch below skips the wall.
                    Dim primaryTemplate As WallTemplateDx = generatedTemplates(1)
                    Dim secondaryTemplate As WallTemplateDx = generatedTemplates(0)
                    Dim NsecondaryPiles As Integer
                    ' The extra filler count applies only when the multiple-empty-piles option is
                    ' on; otherwise it is zero, which still yields one filler because the loop
                    ' below runs from 0 to NsecondaryPiles.
                    If wColl.Secant_MultipleEmptyPiles Then
                        NsecondaryPiles = wColl.Secant_NemptyPiles
                    Else
                        NsecondaryPiles = 0
                    End If

                    ' The free length along X left over after the primary pile, to be shared
                    ' between the fillers and the gaps beside them.
                    Dim iSCurrentRef As Double = wSection.DimensionNominal.x - primaryTemplate.Dimension.x
                    Dim newItem As WallSectionItemDx

                    newItem = New WallSectionItemDx With {
                        .Tag = "Main_item",
                        .TemplateTag = primaryTemplate.Tag
                    }

                    ' The primary item keeps its default transform, so it sits at the section
                    ' origin.
                    wSection.AddWallItem(newItem)
                    wSection.isItemsIndependent = False
                    Dim activeIndex As Integer = 1

                    ' Runs NsecondaryPiles + 1 times, giving one more filler than the configured
                    ' empty-pile count.
                    For jj As Integer = 0 To NsecondaryPiles
                        Dim itmp As New WallSectionItemDx() With {
                                .Tag = "Filler_" & activeIndex.ToString,
                                .TemplateTag = secondaryTemplate.Tag
                               }
                        ' Gap size: the leftover length minus the fillers' widths, divided by the
                        ' number of gaps. Example: S = 1.0, primary X = 0.8, secondary X = 0.6 and
                        ' no extra piles give iSCurrentRef = 0.2 and dxOffset = (0.2 − 0) / 1 =
                        ' 0.2.
                        Dim dxOffset As Double = (iSCurrentRef - secondaryTemplate.Dimension.x * NsecondaryPiles) / (NsecondaryPiles + 1)
                        ' Each filler advances by its own width plus one gap, counted from jj − 1.
                        ' With the numbers above, jj = 0 gives 0.8 + 0.2 + (0.6 + 0.2) × (−1) =
                        ' 0.2. With one extra pile, dxOffset becomes (0.2 − 0.6) / 2 = −0.2, and
                        ' the two fillers land at 0.2 and 0.6.
                        itmp.Transform.Position.x = primaryTemplate.Dimension.x + dxOffset + (secondaryTemplate.Dimension.x + dxOffset) * (jj - 1)
                        ' Centres the filler across the primary pile's width; for example, widths
                        ' of 0.8 and 0.6 give a Y offset of 0.1.
                        itmp.Transform.Position.y = (primaryTemplate.Dimension.y - secondaryTemplate.Dimension.y) / 2
                        wSection.AddWallItem(itmp)
                        activeIndex += 1
                    Next

                Else
                    ' Counter used only in the item tags, starting at 1 ("Template_item_1",
                    ' "Template_item_2", …).
                    Dim loc As Integer = 1
                    ' The non-secant nominal X is the summed template depth, which equals the
                    ' point where the end-to-end layout ends.
                    wSection.DimensionNominal = New DeepExLink.Vertex(totalDepth, maxWidth, maxHeight)

                    For iTemplate As Integer = 0 To generatedTemplates.Count - 1
                        Dim newItem As WallSectionItemDx
                        Dim currentTemplate As WallTemplateDx = generatedTemplates(iTemplate)
                        newItem = New WallSectionItemDx With {
                            .Tag = "Template_item_" & loc.ToString,
                            .TemplateTag = currentTemplate.Tag
                            }
                        ' Each item starts where the previous one ended: with X extents of 0.6,
                        ' 0.6 and 0.8, the items sit at 0, 0.6 and 1.2.
                        newItem.Transform.Position.x = currentref
                        wSection.AddWallItem(newItem)
                        currentref += currentTemplate.Dimension.x
                        loc += 1
                    Next
                End If

                ' Tangent and sheet-pile sections are stored without an alternate form; every
                ' other type keeps whatever value the new WallSectionDx already holds.
                If wSection.WallType = PileType.Tangent Or wSection.WallType = PileType.SheetPile Then
                    wSection.hasAlternateForm = False
                End If

                ' The section is stored only after its layout completes, so a wall that throws
                ' earlier adds no section, while the templates it added above remain.
                internalProject.GlobalProjectDB.AddWallSection(wSection)
            Catch ex As Exception
                ' A failure in one wall only beeps and moves on to the next wall; nothing records
                ' which wall failed.
                Beep()
            End Try
        Next
        wallTemplatesUpdated = True
    End Sub

    ''' <summary>
    ''' Returns the list that the global database exposes as WallTemplateList;
    ''' GetWallTemplateStrings iterates exactly this list.
    ''' </summary>
    Public Function GetTemplatesAsList() As List(Of WallTemplateDx)
        Return internalProject.GlobalProjectDB.WallTemplateList
    End Function

    ''' <summary>
    ''' Finds a wall segment of the current model by tag and asks it for the reference points of its
    ''' items, filtered by type and optionally by elevation. Returns Nothing when no segment carries
    ''' the tag, so callers must test for that before iterating.
    ''' </summary>
    Public Function GetSegmentReferencePoints(tag As String, ByRef typeFilter As List(Of Integer), filterByElevation As Boolean, elevation As Double, UseRelativeElevations As Boolean) As List(Of Vertex)
        Dim seg As WallSegmentDx = internalProject.CurrentModel().FindSegmentByTag(tag)
        If seg Is Nothing Then Return Nothing
        ' The shared dbRef is pointed at the global database of the wrapper held by
        ' CountryLookup.Project3D before the segment is queried. That is this instance's database
        ' only when this wrapper is the one the project holds, and because the field is shared,
        ' the assignment stays in effect after the call.
        DeepExEntity.dbRef = CountryLookup.Project3D.DxLink.internalProject.GlobalProjectDB
        Return seg.GetAllItemsReferencePoint(typeFilter, filterByElevation, elevation, UseRelativeElevations)
    End Function

    Public Function GetSectionsAsList() As List(Of WallSectionDx)
        Return internalProject.GlobalProjectDB.WallSectionList
    End Function

    ''' <summary>
    ''' Writes the project to the same DeepProjectSave.xml that CheckSaveFile and
    ''' ImportProjectFromXML read, and returns ExportToXML's result unchanged.
    ''' </summary>
    Public Function ExportProjectToXML() As Boolean
        Dim filename As String = SummaryTableBuilder.ProjectFilePath & "\DeepProjectSave.xml"
        If (internalProject.ExportToXML(filename)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' On success, the loaded project has its dictionaries regenerated and is audited before it
    ''' replaces internalProject; when the import returns Nothing, the current project is kept.
    ''' Serializers.ImportProjectFromXml performs the regeneration but not the audit.
    ''' </summary>
    Public Function ImportProjectFromXML() As Boolean
        Dim project = DeepExProject.ImportFromXML(SummaryTableBuilder.ProjectFilePath & "\DeepProjectSave.xml")
        If Not project Is Nothing Then
            project.RegenerateDictionaries()
            project.AuditAndFix()
            internalProject = project
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The prefix is concatenated into the format string itself, so it must not contain { or }
    ''' characters, which String.Format would read as format items. Example: prefix "W3" and index 2
    ''' give "Wall_Template_W3_2".
    ''' </summary>
    Public Shared Function GetWallTemplateTag(prefix As String, index As Integer)
        Return String.Format("Wall_Template_" & prefix & "_{0}", index)
    End Function

    ''' <summary>
    ''' Produces "Wall_Section_" followed by the index, for example "Wall_Section_4".
    ''' </summary>
    Public Shared Function GetWallSectionTag(index As Integer)
        Return String.Format("Wall_Section_{0}", index)
    End Function

    ''' <summary>
    ''' Static helpers that turn legacy model objects (bracing lines and wall segments) into their
    ''' DeepExLink counterparts.
    ''' </summary>
    Public Class ConvertersToDxLink
        ''' <summary>
        ''' Copies the name, tag and positioning, then each node in order with its Z reduced by b.
        ''' WallSegmentToDx passes the new segment's Z, so a node at Z 10.5 on a segment at Z 12.0
        ''' becomes −1.5.
        ''' </summary>
        Friend Shared Function BracingLineToDx(ByRef a As BracingModel.BracingLine, b As Double) As BracingLineDx
            Dim newline As New BracingLineDx With {
                .Name = a.Name,
                .Tag = a.Tag,
                .Positioning = a.POS
                }
            For Each pnt As NodeTools.Node In a.Nodes
                Dim pnt2 As New Vertex(pnt.X, pnt.Y, pnt.Z - b)
                newline.AddNode(pnt2)
            Next
            Return newline
        End Function

        ''' <summary>
        ''' Converts legacy segment a, which belongs to perimeter b in project model c. Geometry
        ''' comes from the resolved start and end vertices: the bearing and distance between them
        ''' set up the segment, and the width and length come from the perimeter's design section.
        ''' The node tags keep the link to the legacy nodes. The segment then either refers to one
        ''' wall section or carries its own item list, and finally receives its bracing lines.
        ''' </summary>
        Friend Shared Function WallSegmentToDx(ByRef a As WallModel.WallSegment, ByRef b As WallModel.WallPerimeter, ByRef c As CountryLookup.ProjectModel) As WallSegmentDx
            Dim segment As New WallSegmentDx()
            ' Each node tag combines a node id with a variant flag through LegacyProjectImporter;
            ' IndexGetters.GetNodeTagFromIndex calls the same helper with the flag fixed at False.
            Dim n1Tag As String = LegacyProjectImporter.ProjectHelpers.GetNodeTag(a.StartNodeId, a.IsVar1)
            Dim n2Tag As String = LegacyProjectImporter.ProjectHelpers.GetNodeTag(a.EndNodeId, a.IsVar2)
            ' The start and end points are resolved against the model's nodes and connectors
            ' rather than read off the segment directly.
            Dim startVertex As NodeTools.Node = a.GetStartVertexDX(c.Nodes, c.Connectors)
            Dim endVertex As NodeTools.Node = a.GetEndVertexDX(c.Nodes, c.Connectors)
            Dim Vstart As New Vertex(startVertex.X, startVertex.Y, startVertex.Z)
            Dim Vend As New Vertex(endVertex.X, endVertex.Y, endVertex.Z)
            Dim Width As Double = a.ReturnBaseWallWidth(b, c.DesignSections)
            Dim length As Double = a.ReturnBaseWallLength(b, c.DesignSections)
            ' The vertices are copied into ObbeNia's vertex type only to obtain the polar form of
            ' the start-to-end vector, whose angle in degrees and distance are then passed to
            ' SetupWallByNodeAndAzimuth.
            Dim vsStart As New ObbeNia.sVertexType(Vstart.x, Vstart.y, Vstart.z)
            Dim vsEnd As New ObbeNia.sVertexType(Vend.x, Vend.y, Vend.z)
            Dim plrObj As ObbeNia.sPolar = vsStart.ThemBproper(vsEnd)
            Dim az As Double = plrObj.getAngleDeg
            Dim L As Double = plrObj.distance
            segment.SetupWallByNodeAndAzimuth(Vstart, az, L, Width, length)
            segment.SetNodeTags(n1Tag, n2Tag)
            segment.Tag = a.Tag
            segment.Name = a.Name
            ' The index points into c.Walls, and the section is referenced by that wall's tag,
            ' which is the tag updateWallTemplates gives to the section it builds for that wall.
            Dim sectIndex As Integer = a.ReturnWallSegmentWallSectionIndex(b, c.DesignSections)
            Dim sectTag As String = c.Walls(sectIndex).Tag
            ' A single section is used unless individual elements are enabled and more than one
            ' item exists; for example, individual elements with exactly one item still fall back
            ' to the single section.
            If a.UseIndividualElements = False Or (a.Items.ItemList.Count > 1) = False Then
                segment.SetSingleSection(sectTag)
            Else
                ' The segment receives a copy of the legacy item list made through a serialization
                ' round trip, rather than the list reference itself.
                segment.ItemList = DeepExLink.Utilities.XML.CloneThroughSerialization(Of List(Of WallItemDx))(a.Items.ItemList)
            End If
            'Now let's add bracing lines
            For Each lline As BracingModel.BracingLine In a.BracingLines
                ' The bracing nodes are shifted by the new segment's Z, so the bracing lines end
                ' up relative to the segment's base elevation.
                Dim lineAsdx As BracingLineDx = ConvertersToDxLink.BracingLineToDx(lline, segment.Transform.Position.z)
                segment.AddBraceLine(lineAsdx, True)
            Next
            Return segment
        End Function

        ''' <summary>
        ''' Converts every segment of perimeter a in SEGS order, and the returned list keeps that
        ''' order.
        ''' </summary>
        Friend Shared Function WallsegmentsAsListFromPerimeterToDx(ByRef a As WallModel.WallPerimeter, ByRef b As CountryLookup.ProjectModel)
            Dim segmentList As New List(Of DeepExLink.WallSegmentDx)
            For Each wsegment As WallModel.WallSegment In a.SEGS
                Dim wsegDx As DeepExLink.WallSegmentDx = ConvertersToDxLink.WallSegmentToDx(wsegment, a, b)
                segmentList.Add(wsegDx)
            Next
            Return segmentList
        End Function


    End Class

    Public Class ConvertersFromDxLink

    End Class

    Public Class IndexGetters

        Friend Shared Function GetWaleFromIndex(a As Integer, ByRef b As CountryLookup.ProjectModel) As WalerAnalysis.Waler
            Return b.Walers(a)
        End Function

        Friend Shared Function GetNodeFromIndex(a As Integer, ByRef b As CountryLookup.ProjectModel) As NodeTools.Node
            Return b.Nodes(a)
        End Function

        ''' <summary>
        ''' Always uses the non-variant tag form (flag False), unlike WallSegmentToDx, which passes
        ''' each segment end's own flag.
        ''' </summary>
        Friend Shared Function GetNodeTagFromIndex(a As Integer) As String
            Return LegacyProjectImporter.ProjectHelpers.GetNodeTag(a, False)
        End Function


    End Class

    Partial Public Class Serializers

        Public Shared Function WallItemToString(ByRef wItem As DeepExLink.WallItemDx) As String

        End Function

        Public Shared Function WallItemFromString(ByRef wItemString As String) As DeepExLink.WallItemDx

        End Function

        ''' <summary>
        ''' Each ToString/FromString pair uses the same DeepExLink XML utility in both directions;
        ''' the round trip through GetWallTemplateStrings and AddWallTemplatesFromStrings depends on
        ''' that pairing.
        ''' </summary>
        Public Shared Function WallTemplateToString(ByRef wTemplate As DeepExLink.WallTemplateDx) As String
            Return DeepExLink.Utilities.XML.ExportToXMLstring(wTemplate, True)
        End Function

        Public Shared Function WallTemplateFromString(ByRef wTemplateString As String) As DeepExLink.WallTemplateDx
            Return DeepExLink.Utilities.XML.ImportFromXMLString(Of DeepExLink.WallTemplateDx)(wTemplateString)
        End Function

        Public Shared Function WallSectionToString(ByRef wSection As DeepExLink.WallSectionDx) As String
            Return DeepExLink.Utilities.XML.ExportToXMLstring(wSection, True)
        End Function

        Public Shared Function WallSectionFromString(ByRef wSectionString As String) As DeepExLink.WallSectionDx
            Return DeepExLink.Utilities.XML.ImportFromXMLString(Of DeepExLink.WallSectionDx)(wSectionString)
        End Function

        ''' <summary>
        ''' Loads a project from any file name and regenerates its dictionaries when the load
        ''' returns an object. Unlike the wrapper's ImportProjectFromXML, it neither runs
        ''' AuditAndFix nor replaces internalProject, and it returns Nothing when the import does.
        ''' </summary>
        Public Shared Function ImportProjectFromXml(filename As String) As DeepExLink.DeepExProject
            Dim prj As DeepExLink.DeepExProject
            prj = DeepExLink.DeepExProject.ImportFromXML(filename)
            If Not prj Is Nothing Then prj.RegenerateDictionaries()
            Return prj
        End Function


    End Class

    Partial Public Class RenderDxf
        ''' <summary>
        ''' Builds a plan outline for a wall segment: a rectangle of the segment's X by Y with one
        ''' corner at the local origin, turned to the segment's bearing and moved to its position.
        ''' The corners are listed in the order p0, p2, p3, p1, so the outline runs around the
        ''' perimeter instead of across a diagonal.
        ''' </summary>
        Public Shared Function CreateWallSegmentReactor(ByRef wss As DeepExLink.WallSegmentDx) As ObbeNia.sReactor
            Dim p0 As New ObbeNia.sVertexType(0, 0, 0)
            Dim p1 As New ObbeNia.sVertexType(wss.Dimension.x, 0, 0)
            Dim p2 As New ObbeNia.sVertexType(0, wss.Dimension.y, 0)
            Dim p3 As New ObbeNia.sVertexType(wss.Dimension.x, wss.Dimension.y, 0)
            Dim ptColl As New List(Of ObbeNia.sVertexType) From {
               p0, p2, p3, p1
           }
            Dim reactor As New ObbeNia.sReactor(wss.Tag, ptColl)
            ' The rotation is Rotation.x − 180 degrees (so 90 becomes −90), and it is applied
            ' before the move to the segment position.
            reactor.GetInternalHatch().rotateDeg(wss.Transform.Rotation.x - 180)
            reactor.GetInternalHatch().Move(wss.Transform.Position.x, wss.Transform.Position.y, wss.Transform.Position.z)
            Return reactor
        End Function

        ''' <summary>
        ''' Item outline in segment-local coordinates: sized by GetDimensions() and moved to the
        ''' item's own position, with no rotation. CreateWallItemReactorWorld adds the segment's
        ''' rotation and position on top of this.
        ''' </summary>
        Public Shared Function CreateWallItemReactor(ByRef wi As DeepExLink.WallItemDx) As ObbeNia.sReactor
            Dim dims As Vertex = wi.GetDimensions()
            Dim p0 As New ObbeNia.sVertexType(0, 0, 0)
            Dim p1 As New ObbeNia.sVertexType(dims.x, 0, 0)
            Dim p2 As New ObbeNia.sVertexType(0, dims.y, 0)
            Dim p3 As New ObbeNia.sVertexType(dims.x, dims.y, 0)
            Dim ptColl As New List(Of ObbeNia.sVertexType) From {
               p0, p2, p3, p1
           }
            Dim reactor As New ObbeNia.sReactor(wi.Tag, ptColl)
            reactor.GetInternalHatch().Move(wi.Transform.Position.x, wi.Transform.Position.y, wi.Transform.Position.z)
            Return reactor
        End Function

        ''' <summary>
        ''' The item offset is applied first, inside CreateWallItemReactor, followed by the
        ''' segment's rotation and position, using the same order and the same −180 degrees as
        ''' CreateWallSegmentReactor, so the item and segment outlines share one placement.
        ''' </summary>
        Public Shared Function CreateWallItemReactorWorld(ByRef wi As DeepExLink.WallItemDx, ByRef wss As DeepExLink.WallSegmentDx) As ObbeNia.sReactor
            Dim reactor As ObbeNia.sReactor = CreateWallItemReactor(wi)
            reactor.GetInternalHatch().rotateDeg(wss.Transform.Rotation.x - 180)
            reactor.GetInternalHatch().Move(wss.Transform.Position.x, wss.Transform.Position.y, wss.Transform.Position.z)
            Return reactor
        End Function

        ''' <summary>
        ''' Draws a wall segment in plan in its own local frame, with X along the wall and Y across
        ''' it. With a single section, the second item of the list is repeated along the wall at its
        ''' own width, switching form on every copy. Otherwise each item is drawn at its own
        ''' position, with a placeholder box for any item lacking a section, optional red labels,
        ''' and optional lines showing what each item is positioned relative to.
        ''' </summary>
        Public Shared Function RenderWallSegmentBlock(ByRef wss As WallSegmentDx, renderLabels As Boolean, renderConnections As Boolean, renderFrames As Boolean) As classEntitiesCollection
            Dim hsb As New classEntitiesCollection
            Dim insBlockName As String = wss.Tag
            Dim p0 As New ObbeNia.sVertexType(0, 0, 0)
            Dim p1 As New ObbeNia.sVertexType(wss.Dimension.x, 0, 0)
            Dim p2 As New ObbeNia.sVertexType(0, wss.Dimension.y, 0)
            Dim p3 As New ObbeNia.sVertexType(wss.Dimension.x, wss.Dimension.y, 0)
            ' Base line along the wall's X extent; the copy points are taken from it by distance
            ' fraction.
            Dim mline As New ObbeNia.slineType(p0, p1, LayerNames.LayerWallSegment, "TEXT")
            If renderFrames Then
                ' The frame is an open polyline running p0→p2→p3→p1, so the base edge from p1 back
                ' to p0 is left undrawn.
                Dim pLine As New ObbeNia.sPolylineType With {
                    .closed = False,
                    .color = ObbeNia.sColors.Yellow
                }
                pLine.addVertex(p0)
                pLine.addVertex(p2)
                pLine.addVertex(p3)
                pLine.addVertex(p1)
                hsb.addPolyline(pLine)
            End If

            If wss.useSingleSection Then
                Dim wallLength As Double = p0.distanceToVertex(p1)
                ' At least two items are required because ItemList(1), the second item, is the one
                ' repeated along the wall; with one item or none, only the frame is drawn.
                If wss.ItemList.Count > 1 Then
                    Dim wit As DeepExLink.WallItemDx = wss.ItemList(1)
                    Dim sect As DeepExLink.WallSectionDx = wit.GetWallSection()
                    If Not sect Is Nothing Then
                        ' The repeat step is the X size of that item's dimensions.
                        Dim referenceWidth As Double = wit.GetDimensions.X
                        Dim isAlternate As Boolean = False
                        ' The copy count is wallLength / width − 0.5, rounded by CInt, which
                        ' rounds halves to even. For example, length 10 and width 2.4 give 3.67 →
                        ' 4 copies, while length 10 and width 0.8 give 12. A zero-length wall
                        ' gives CInt(−0.5) = 0 and no copies; a zero width makes the bound
                        ' infinite, and CInt throws.
                        For i As Integer = 1 To CInt(wallLength / referenceWidth - 0.5)
                            ' The fraction i × width / length places copy i at a distance of i ×
                            ' width from p0, so the first copy sits one width in from the start
                            ' rather than at 0; with width 2.4 the copies land at 2.4, 4.8, 7.2
                            ' and 9.6.
                            Dim pnt As ObbeNia.sVertexType = mline.getPointAtDistanceFraction((i * referenceWidth) / wallLength)
                            If renderFrames Then
                                ' A white separator runs from the base line across the full wall
                                ' thickness at each copy point.
                                Dim p2a As New ObbeNia.sVertexType(pnt.x, wss.Dimension.y, 0)
                                Dim mline2a As New ObbeNia.slineType(pnt, p2a, LayerNames.LayerWallSegment, "TEXT") With {
                                    .color = ObbeNia.sColors.White
                                }
                                hsb.addLine(mline2a)
                            End If
                            ' Each copy takes the opposite form to the previous one, starting with
                            ' the normal form; RenderWallItem may still force the alternate form
                            ' through the item's flag or a flat-panel section.
                            Dim singleBlock As ObbeNia.sSimpleBlock = RenderWallItem(wss.ItemList(1), pnt, isAlternate, renderFrames)
                            hsb.addSimpleBlock(singleBlock)
                            isAlternate = Not isAlternate
                        Next
                    End If
                End If
            Else
                'No uniform section. Loop thru all items.
                For Each itm As DeepExLink.WallItemDx In wss.ItemList
                    ' Only the X and Y of the item's position are used; the plan view drops Z.
                    Dim itmInsertPoint As New ObbeNia.sVertexType(itm.Transform.Position.x, itm.Transform.Position.y, 0)
                    Dim singleItem As ObbeNia.sSimpleBlock
                    ' The section is tested first because RenderWallItem reads the section's wall
                    ' type without checking it for Nothing.
                    If Not itm.GetWallSection() Is Nothing Then
                        singleItem = DxLinkWrapperClass.RenderDxf.RenderWallItem(itm, itmInsertPoint, False, renderFrames)
                    Else
                        ' An item without a section becomes a light grey rectangle of its X by Y,
                        ' crossed by both diagonals drawn at line weight 80.
                        singleItem = New ObbeNia.sSimpleBlock("OBJ_SOLID", "ACAD_PROXY_ENTITY")
                        Dim rect As ObbeNia.sEntityGeneric = singleItem.addRectangle(itm.Transform.Position.x, itm.Transform.Position.y, itm.Dimension.x, itm.Dimension.y, "OBJ_SOLID")
                        rect.color = sColors.LightGray
                        Dim hseg As New ObbeNia.slineType(itm.Transform.Position.x, itm.Transform.Position.y, itm.Transform.Position.x + itm.Dimension.x, itm.Transform.Position.y + itm.Dimension.y, itm.Dimension.y, "TEXT")
                        hseg.color = sColors.LightGray
                        hseg.lineWeight = 80
                        singleItem.addEntity(hseg, False)
                        Dim vseg As New ObbeNia.slineType(itm.Transform.Position.x + itm.Dimension.x, itm.Transform.Position.y, itm.Transform.Position.x, itm.Transform.Position.y + itm.Dimension.y, itm.Dimension.y, "TEXT")
                        vseg.color = sColors.LightGray
                        vseg.lineWeight = 80
                        singleItem.addEntity(vseg, False)
                    End If
                    hsb.addSimpleBlock(singleItem)
                    If renderLabels Then
                        ' The name is placed 1.2 to the right of and 0.8 above the item's
                        ' position, with text height 1, in red.
                        Dim itmName As New ObbeNia.sTextType(itm.Name, itm.Transform.Position.x + 1.2, itm.Transform.Position.y + 0.8, 0, 1, "OBJ_SOLID", "TEXT")
                        itmName.color = sColors.Red
                        singleItem.addEntity(itmName, False)
                    End If
                    If renderConnections Then
                        ' isRelativeTo 0 draws a green line from the segment start at
                        ' mid-thickness to the item's centre; 1 draws a red line from the segment
                        ' end; any other value draws a yellow line from the centre of the item
                        ' named by RelativeItemTag, and nothing when that tag is not found.
                        If itm.isRelativeTo = 0 Then
                            Dim startLine As New ObbeNia.slineType(0, wss.Dimension.y / 2, itm.Transform.Position.x + itm.Dimension.x / 2, itm.Transform.Position.y + itm.Dimension.y / 2, "OBJ_SOLID", "TEXT")
                            startLine.color = sColors.Green
                            singleItem.addEntity(startLine, False)
                        ElseIf itm.isRelativeTo = 1 Then
                            Dim endLine As New ObbeNia.slineType(wss.Dimension.x, wss.Dimension.y / 2, itm.Transform.Position.x + itm.Dimension.x / 2, itm.Transform.Position.y + itm.Dimension.y / 2, "OBJ_SOLID", "TEXT")
                            endLine.color = sColors.Red
                            singleItem.addEntity(endLine, False)
                        Else
                            Dim referenceItem As DeepExLink.WallItemDx = wss.GetItemByTag(itm.RelativeItemTag)
                            If Not referenceItem Is Nothing Then
                                Dim itemLine As New ObbeNia.slineType(referenceItem.Transform.Position.x + referenceItem.Dimension.x / 2, referenceItem.Transform.Position.y + referenceItem.Dimension.y / 2, itm.Transform.Position.x + itm.Dimension.x / 2, itm.Transform.Position.y + itm.Dimension.y / 2, "OBJ_SOLID", "TEXT")
                                itemLine.color = sColors.Yellow
                                singleItem.addEntity(itemLine, False)
                            End If
                        End If
                    End If
                Next
            End If
            Return hsb
        End Function

        ''' <summary>
        ''' Draws a wall segment in elevation: X runs along the wall and Y is depth, falling from 0
        ''' to −Dimension.z. Items are repeated or listed as in the plan view, but through the
        ''' vertical renderers, which cut their lines by the given clip boxes. Each bracing line is
        ''' then added as a light grey polyline with white point markers, followed by two scale
        ''' lines at the requested elevations and an elevation axis beside the wall.
        ''' </summary>
        Public Shared Function RenderWallSegmentVerticalBlock(ByRef wss As WallSegmentDx, renderLabels As Boolean, renderConnections As Boolean, renderFrames As Boolean, renderSupports As Boolean, minElevation As Double, maxElevation As Double, ByRef rectCUTS As List(Of Object)) As classEntitiesCollection
            Dim hsb As New classEntitiesCollection
            'Renders the wall in vertical plan.
            'Renders the plate cuts if these exist and if the wss corresponds to a guiding edge for a plate.
            'Renders the modelled supports.
            Dim insBlockName As String = wss.Tag
            ' The segment depth; items whose own Z size is negative are drawn at this length
            ' instead (see RenderWallItemVertical).
            Dim BaseWallLength As Double = wss.Dimension.z
            Dim p0 As New ObbeNia.sVertexType(0, 0, 0)
            Dim p1 As New ObbeNia.sVertexType(wss.Dimension.x, 0, 0)
            ' The wall is drawn downward, so its bottom edge sits at Y = −Dimension.z.
            Dim p2 As New ObbeNia.sVertexType(0, -wss.Dimension.z, 0)
            Dim p3 As New ObbeNia.sVertexType(wss.Dimension.x, -wss.Dimension.z, 0)
            Dim mline As New ObbeNia.slineType(p0, p1, LayerNames.LayerSheetPiles, "OBJ_SOLID")
            Dim pLine As New ObbeNia.sPolylineType With {
                .closed = False,
                .color = ObbeNia.sColors.Magenta
            }
            ' A magenta open outline runs top-left → bottom-left → bottom-right → top-right,
            ' leaving the top edge along Y = 0 undrawn.
            If renderFrames Then
                pLine.addVertex(p0)
                pLine.addVertex(p2)
                pLine.addVertex(p3)
                pLine.addVertex(p1)
                hsb.addPolyline(pLine)
            End If
            'Render Sheetpiles
            If wss.useSingleSection Then
                Dim wallLength As Double = p0.distanceToVertex(p1)
                If wss.ItemList.Count > 1 Then
                    Dim sect As DeepExLink.WallSectionDx = wss.ItemList(1).GetWallSection()
                    If Not sect Is Nothing Then
                        ' Unlike the plan view, the step comes from the X size of the template
                        ' behind the section's item 1, not from the segment item's own dimensions.
                        Dim referenceWidth As Double = sect.GetWallItem(1).GetTemplate().Dimension.x
                        Dim isAlternate As Boolean = False
                        ' There is no − 0.5 here. Length 10 gives CInt(4.17) = 4 copies with step
                        ' 2.4 and CInt(12.5) = 12 with step 0.8, because halves round to even;
                        ' step 0.6 gives CInt(16.67) = 17, one more than the plan view's 16.
                        For i As Integer = 1 To CInt(wallLength / referenceWidth)
                            Dim pnt As ObbeNia.sVertexType = mline.getPointAtDistanceFraction((i * referenceWidth) / wallLength)
                            Dim p2a As New ObbeNia.sVertexType(pnt.x, -wss.Dimension.z, 0)
                            Dim mline2a As New ObbeNia.slineType(pnt, p2a, LayerNames.LayerSheetPiles, "OBJ_SOLID") With {
                                .color = ObbeNia.sColors.White
                            }
                            ' The segment depth is passed as the fallback length, and the clip
                            ' boxes are carried down to the template renderer.
                            Dim singleBlock As ObbeNia.sSimpleBlock = RenderWallItemVertical(wss.ItemList(1), pnt, isAlternate, renderFrames, BaseWallLength, rectCUTS)
                            hsb.addSimpleBlock(singleBlock)
                            isAlternate = Not isAlternate
                        Next
                    End If
                End If
            Else
                'No uniform section. Loop thru all items.
                Dim AlternateForm As Boolean = False
                For Each itm As DeepExLink.WallItemDx In wss.ItemList
                    ' Items are inserted at their X and at their Z position, so an item's vertical
                    ' placement in this view comes from Transform.Position.z.
                    Dim itmInsertPoint As New ObbeNia.sVertexType(itm.Transform.Position.x, itm.Transform.Position.z, 0)
                    Dim singleItem As ObbeNia.sSimpleBlock
                    ' Unlike the plan branch, no item is skipped for lacking a section, and the
                    ' alternate flag flips on every item in list order, starting at False.
                    singleItem = DxLinkWrapperClass.RenderDxf.RenderWallItemVertical(itm, itmInsertPoint, AlternateForm, renderFrames, BaseWallLength, rectCUTS)
                    If Not singleItem Is Nothing Then hsb.addSimpleBlock(singleItem)

                    Dim dimv As Vertex = itm.GetDimensions()
                    ' A white frame spans from Z − height up to Z; its size comes from
                    ' GetDimensions, so the box matches the size the item reports.
                    If renderFrames Then hsb.addRectangle(itm.Transform.Position.x, itm.Transform.Position.z - dimv.z, dimv.x, dimv.z, LayerNames.LayerSheetPiles).color = sColors.White
                    AlternateForm = Not AlternateForm
                Next
            End If

            'Now let's add bracing lines
            'As polyline for stations.
            For Each bline As DeepExLink.BracingLineDx In wss.BraceLineList
                Dim bpoly As New ObbeNia.sPolylineType
                bpoly.color = sColors.LightGray
                Dim firstpoint As DeepExLink.Vertex = Nothing
                For Each ptline As DeepExLink.Vertex In bline.PointsList
                    ' Polyline vertices are built from X and Z, with Y passed as the third value,
                    ' matching the elevation frame of the wall; the marker circles use the same
                    ' X/Z pair.
                    bpoly.vertex.Add(New ObbeNia.sPolylineVertexType(ptline.x, ptline.z, ptline.y))
                    Dim pointSym As New ObbeNia.sVertexType(ptline.x, ptline.z, 0)
                    Dim circ As ObbeNia.sCircleType = New ObbeNia.sCircleType(pointSym, 0.1)
                    circ.color = sColors.White
                    hsb.addEntity(circ)
                    If renderLabels Then
                        ' The name is written only at the first point of each bracing line, 0.8
                        ' above it, because firstpoint is still Nothing only on that first pass.
                        If firstpoint Is Nothing Then
                            Dim txt As New ObbeNia.sTextType(bline.Name, ptline.x, ptline.z + 0.8, 0, 2.5, LayerNames.LayerSheetPiles, "OBJ_SOLID")
                            txt.color = sColors.Red
                            hsb.addEntity(txt)
                        End If
                    End If
                    If Not firstpoint Is Nothing Then
                        Dim lin As New ObbeNia.slineType(firstpoint.x, firstpoint.z, ptline.x, ptline.z, LayerNames.LayerSheetPiles, "OBJ_SOLID")
                        lin.color = sColors.Red
                    End If
                    firstpoint = ptline
                Next
                ' Reset so that the next bracing line's first point is labelled again.
                firstpoint = Nothing
                hsb.addEntity(bpoly)
            Next
            'Now let's add elevation scales for each of the defined levels.
            Dim ln_sl1 As New ObbeNia.slineType(p0.x - 9.2, minElevation, p0.x - 0.9, minElevation, DxLinkWrapperClass.RenderDxf.LayerNames.LayerLabels, 0)
            Dim ln_sl2 As New ObbeNia.slineType(p0.x - 9.2, maxElevation, p0.x - 0.9, maxElevation, DxLinkWrapperClass.RenderDxf.LayerNames.LayerLabels, 0)
            ' These two short scale lines, from 9.2 to 0.9 left of the wall start, mark the
            ' requested minimum and maximum elevations.
            hsb.addEntity(ln_sl1)
            hsb.addEntity(ln_sl2)
            ' The axis is placed 6 units left of the wall start, running from Y 0 down to the wall
            ' bottom (p2.y), with text height 0.9 and labels on the right (style 1).
            hsb.addEntity(renderElevationAxis(New ObbeNia.sVertexType(p0.x - 6.0, p0.y, 0), p0.y, p2.y, 0.9, LayerNames.LayerLabels, 1))
            Return hsb

        End Function

        ''' <summary>
        ''' Draws one wall template's plan cross-section into sb at insPt: concrete shapes, rebars,
        ''' beam sections, laggings and sheet piles, in that order, plus an optional reference
        ''' marker. Everything is added to the caller's block.
        ''' </summary>
        Public Shared Function RenderWallTemplate(ByRef sb As ObbeNia.sSimpleBlock, ByRef wt As DeepExLink.WallTemplateDx, ByRef insPt As ObbeNia.sVertexType, isAlternate As Boolean, fl_renderFrames As Boolean)
            'Renders the wall template in horizontal plan
            If wt.AlternateUsesOffset And isAlternate Then
                ' The alternate offset shifts the insertion point itself, and because insPt is
                ' ByRef, the caller's point moves too; every caller passes a point created just
                ' for this call.
                insPt.y += wt.AlternateOffset
            End If
            'First: concrete extensions
            Dim concCol As List(Of DeepExLink.ConcreteTypeDx) = wt.Components.GetConcretes
            For Each conc As DeepExLink.ConcreteTypeDx In concCol
                Select Case conc.Type
                    Case DeepExLink.ConcreteTypeDx.ConcreteType.Generic
                        ' Generic concrete is a Bf by H rectangle placed at the insertion point
                        ' itself; its own transform is not applied.
                        sb.addRectangle(insPt.x, insPt.y, conc.Bf, conc.H, "OBJ_SOLID")
                    Case DeepExLink.ConcreteTypeDx.ConcreteType.Polygon
                        ' Polygon concrete is drawn as a circle of diameter H at the insertion
                        ' point plus its own position.
                        Dim plc As New ObbeNia.sCircleType(New ObbeNia.sVertexType(insPt.x + conc.Transform.Position.x, insPt.y + conc.Transform.Position.y, 0), conc.H / 2) With {
                                   .layer = "WallTemplateConcrete"
                                   }
                        sb.addEntity(plc, False)

                End Select
            Next
            'Then rebar collections
            Dim rebCol As List(Of DeepExLink.RebarCollectionDx) = wt.Components.GetRebars()
            For Each rbc As DeepExLink.RebarCollectionDx In rebCol
                For Each rb As DeepExLink.RebarPositionedDx In rbc.RebarItems
                    ' Bar centre = insertion point + collection position + bar position; the
                    ' radius is half the bar diameter.
                    Dim plc As New ObbeNia.sCircleType(New ObbeNia.sVertexType(insPt.x + rbc.Transform.Position.x + rb.Position.x, insPt.y + rbc.Transform.Position.y + rb.Position.y, 0), rb.Diameter / 2) With {
                       .layer = "WallTemplateConcrete"
                       }
                    sb.addEntity(plc, False)
                Next
            Next

            'Then beam sections
            Dim beamCol As List(Of DeepExLink.BeamTypeDx) = wt.Components.GetBeams()
            For Each bt As DeepExLink.BeamTypeDx In beamCol
                Dim bs As DeepExLink.BeamSectionDx = bt.GetSection()
                Dim itmPoint As New ObbeNia.sVertexType(insPt.x + bt.Transform.Position.x, insPt.y + bt.Transform.Position.y, 0)
                ' The beam cross-section is drawn at angle 0, and its entities are copied one by
                ' one into sb; the temporary block is not added itself.
                Dim bsC As ObbeNia.sSimpleBlock = renderBeam(bs.Type, bs.H, bs.Bf, bs.Tf, bs.Tw, bs.Tp, itmPoint, 0, "BEAM_TYPE")
                For Each btEnt As ObbeNia.sEntityGeneric In bsC.Entities
                    sb.addEntity(btEnt, False)
                Next
            Next
            'Then laggings
            Dim lagCol As List(Of DeepExLink.LaggingTypeDx) = wt.Components.GetLaggings()
            For Each laggs As DeepExLink.LaggingTypeDx In lagCol
                If laggs.Type = DeepExLink.LaggingTypeDx.LaggingType.Generic Then
                    ' Each lagging is centred on the template's mid-depth line: Y = insPt.y −
                    ' position.y + Dimension.y / 2 − thickness / 2. For example, Dimension.y 0.6,
                    ' thickness 0.1 and position.y 0 place it from 0.25 to 0.35 above insPt.y.
                    ' Only the Generic lagging type is drawn.
                    sb.addRectangle(insPt.x + laggs.Transform.Position.x, insPt.y - laggs.Transform.Position.y + wt.Dimension.y / 2 - laggs.Thickness / 2, laggs.Length, laggs.Thickness, "OBJ_SOLID")
                End If
            Next
            'Then sheet piles.
            Dim sheetCOl As List(Of DeepExLink.SheetTypeDx) = wt.Components.GetSheetPiles()
            ' The first sheet pile takes the orientation given by isAlternate, and each further
            ' sheet in the template flips relative to the one before it.
            Dim rev As Boolean = isAlternate
            For Each sh As DeepExLink.SheetTypeDx In sheetCOl
                ' Every sheet is anchored on the template's mid-depth line at insPt.x; the sheet's
                ' own position is added inside renderSheetPile.
                Dim itmPoint As New ObbeNia.sVertexType(insPt.x, insPt.y + wt.Dimension.y / 2, 0)
                Dim shC As ObbeNia.sSimpleBlock = renderSheetPile(sh, itmPoint, rev)
                For Each shEnt As ObbeNia.sEntityGeneric In shC.Entities
                    sb.addEntity(shEnt, False)
                Next
                rev = Not rev
            Next
            If fl_renderFrames Then
                ' The white reference marker sits at the template's reference point, and its
                ' radius scales with template depth; for example, Dimension.y 0.85 gives 0.005.
                Dim circle As New ObbeNia.sCircleType(New ObbeNia.sVertexType(insPt.x + wt.ReferencePoint.x, insPt.y + wt.ReferencePoint.y, 0), wt.Dimension.y / 170) With {
                    .color = ObbeNia.sColors.White
                }
                sb.addEntity(circle, False)
            End If
        End Function

        ''' <summary>
        ''' Draws one wall item in plan: the whole section, or only one template of it when
        ''' SingleTemplateIndex is 1 or more. The alternate form is drawn when the item is flagged,
        ''' when the caller forces it, or when the section is a flat panel.
        ''' </summary>
        Public Shared Function RenderWallItem(ByRef item As DeepExLink.WallItemDx, ByRef insPt As ObbeNia.sVertexType, forceAlternate As Boolean, fl_renderFrames As Boolean) As ObbeNia.sSimpleBlock
            Dim sbReturn As ObbeNia.sSimpleBlock
            Dim drawAlternate As Boolean = (item.isAlternate Or forceAlternate)
            ' The item must have a section here, because its wall type is read without a check for
            ' Nothing.
            If item.GetWallSection.WallType = PileType.FlatPanel Then drawAlternate = True
            ' The threshold here is 1, while RenderWallItemVertical uses 0, so an index of 0 draws
            ' the whole section in plan but only the section's item 0 in elevation.
            If item.SingleTemplateIndex < 1 Then
                sbReturn = DxLinkWrapperClass.RenderDxf.RenderWallSection(item.GetWallSection(), insPt, drawAlternate, fl_renderFrames)
            Else
                sbReturn = New ObbeNia.sSimpleBlock("WALL_TEMPLATE", "BOREHOLE")
                DxLinkWrapperClass.RenderDxf.RenderWallTemplate(sbReturn, item.GetWallSection.GetWallItem(item.SingleTemplateIndex).GetTemplate(), insPt, drawAlternate, fl_renderFrames)
            End If
            Return sbReturn
        End Function

        ''' <summary>
        ''' Renders every item of the section into one block, offsetting each template from insPt by
        ''' its item's position; with ws Nothing, the block is returned empty.
        ''' </summary>
        Public Shared Function RenderWallSection(ByRef ws As WallSectionDx, ByRef insPt As ObbeNia.sVertexType, isAlternate As Boolean, fl_renderFrames As Boolean) As ObbeNia.sSimpleBlock
            Dim hSimpleBlock As New ObbeNia.sSimpleBlock("WALL_SECTION", "TEXT")
            If Not ws Is Nothing Then
                For counter As Integer = 0 To ws.WallItems.Count - 1
                    Dim wi As DeepExLink.WallSectionItemDx = ws.WallItems(counter)
                    Dim wt As DeepExLink.WallTemplateDx = wi.GetTemplate
                    Dim insP As New ObbeNia.sVertexType(insPt.x + wi.Transform.Position.x, insPt.y + wi.Transform.Position.y, insPt.z + wi.Transform.Position.z)
                    RenderWallTemplate(hSimpleBlock, wt, insP, isAlternate, fl_renderFrames)
                Next
            End If
            Return hSimpleBlock
        End Function

        ''' <summary>
        ''' Draws a beam cross-section. Callers pass the section's Type, H, Bf, Tf, Tw and Tp as a
        ''' to f, the centre as g, the drawing angle in degrees as h, and as i the layer given to
        ''' the base lines and circles. a is compared against the BeamTypeDx.BeamType values; any
        ''' other value yields an empty block.
        ''' </summary>
        Friend Shared Function renderBeam(a As Integer, b As Double, c As Double, d As Double, e As Double, f As Double, g As ObbeNia.sVertexType, h As Double, i As String) As ObbeNia.sSimpleBlock
            Dim hSimpleBlock As New ObbeNia.sSimpleBlock("BEAM_TYPE", "TEXT")

            'Calculate plate reference points.
            Dim l1 As ObbeNia.sVertexType = g.themA_deg(h, -b / 2)
            Dim l2 As ObbeNia.sVertexType = g.themA_deg(h, b / 2)
            Dim l1_a As ObbeNia.sVertexType = l1.themA_deg(h - 180, c / 2)
            Dim l1_b As ObbeNia.sVertexType = l1.themA_deg(h + 180, c / 2)
            Dim M As ObbeNia.slineType = New ObbeNia.slineType(l1, l2, "BEAM_TYPE", "TEXT") With {
                .layer = i
            }
            Dim M2 As ObbeNia.slineType = New ObbeNia.slineType(l1_b, l1_a, "BEAM_TYPE", "TEXT") With {
                .layer = i
            }

            Select Case a
                Case DeepExLink.BeamTypeDx.BeamType.IPE
                    ' IPE: M2 and its offset by b bound the depth, offsets by d and b − d give the
                    ' inner flange faces, M offset by ±e/2 gives the web faces, and M offset by
                    ' ±c/2 gives the flange tips. Each face is trimmed to the two lines it meets
                    ' by calcExtendtoMeetLines, so the pieces meet at their corners.
                    Dim ln2 As ObbeNia.slineType = M2.calcOffset(b)
                    Dim ln3 As ObbeNia.slineType = M2.calcOffset(b - d)
                    Dim ln4 As ObbeNia.slineType = M2.calcOffset(d)
                    Dim lnLf As ObbeNia.slineType = M.calcOffset(e / 2)
                    Dim lnRt As ObbeNia.slineType = M.calcOffset(-e / 2)
                    Dim lnTopL As ObbeNia.slineType = M.calcOffset(c / 2)
                    Dim lnBottomL As ObbeNia.slineType = M.calcOffset(-c / 2)
                    hSimpleBlock.addEntity(M2, False)
                    hSimpleBlock.addEntity(ln2, False)
                    hSimpleBlock.addEntity(lnLf.calcExtendtoMeetLines(ln3, ln4), False)
                    hSimpleBlock.addEntity(lnRt.calcExtendtoMeetLines(ln3, ln4), False)
                    hSimpleBlock.addEntity(ln3.calcExtendtoMeetLines(lnBottomL, lnRt), False)
                    hSimpleBlock.addEntity(ln3.calcExtendtoMeetLines(lnTopL, lnLf), False)
                    hSimpleBlock.addEntity(ln4.calcExtendtoMeetLines(lnBottomL, lnRt), False)
                    hSimpleBlock.addEntity(ln4.calcExtendtoMeetLines(lnTopL, lnLf), False)
                    hSimpleBlock.addEntity(lnBottomL.calcExtendtoMeetLines(M2, ln4), False)
                    hSimpleBlock.addEntity(lnBottomL.calcExtendtoMeetLines(ln3, ln2), False)
                    hSimpleBlock.addEntity(lnTopL.calcExtendtoMeetLines(M2, ln4), False)
                    hSimpleBlock.addEntity(lnTopL.calcExtendtoMeetLines(ln3, ln2), False)
                Case DeepExLink.BeamTypeDx.BeamType.Circular
                    ' Circular: outer radius b/2 and inner radius b/2 − f; for example, b 0.3 and
                    ' f 0.01 give radii of 0.15 and 0.14.
                    Dim c2 As New ObbeNia.sCircleType(g, b / 2) With {
                        .layer = i
                    }
                    Dim c3 As New ObbeNia.sCircleType(g, b / 2 - f) With {
                        .layer = i
                    }
                    hSimpleBlock.addEntity(c2, False)
                    hSimpleBlock.addEntity(c3, False)
                Case DeepExLink.BeamTypeDx.BeamType.Rectangular
                    ' Rectangular hollow: every wall has thickness e, with inner lines at offsets
                    ' e and b − e across the depth and at c/2 − e either side across the width.
                    Dim ln2 As ObbeNia.slineType = M2.calcOffset(b)
                    Dim ln3 As ObbeNia.slineType = M2.calcOffset(b - e)
                    Dim ln4 As ObbeNia.slineType = M2.calcOffset(e)
                    Dim lnLf As ObbeNia.slineType = M.calcOffset(c / 2)
                    Dim lnRt As ObbeNia.slineType = M.calcOffset(-c / 2)
                    Dim lnTopL As ObbeNia.slineType = M.calcOffset(c / 2 - e)
                    Dim lnBottomL As ObbeNia.slineType = M.calcOffset(-c / 2 + e)
                    hSimpleBlock.addEntity(M2, False)
                    hSimpleBlock.addEntity(ln2, False)
                    hSimpleBlock.addEntity(lnLf, False)
                    hSimpleBlock.addEntity(lnRt, False)
                    hSimpleBlock.addEntity(lnTopL.calcExtendtoMeetLines(ln3, ln4), False)
                    hSimpleBlock.addEntity(lnBottomL.calcExtendtoMeetLines(ln3, ln4), False)
                    hSimpleBlock.addEntity(ln3.calcExtendtoMeetLines(lnBottomL, lnTopL), False)
                    hSimpleBlock.addEntity(ln4.calcExtendtoMeetLines(lnBottomL, lnTopL), False)
                Case DeepExLink.BeamTypeDx.BeamType.UNP
                    ' UNP: M3 is the base line; wpc2, wpc3 and wpc4 are offsets of it by d, b and
                    ' b − d (the last via wpc2), lnFlange is M offset by c/2, and wpc1 is that
                    ' line moved back by e. The trimmed pieces form the channel outline.
                    Dim M3 As New ObbeNia.slineType(l1_b, l1, "BEAM_TYPE", "TEXT") With {
                        .layer = i
                    }
                    Dim lnFlange As ObbeNia.slineType = M.calcOffset(c / 2)
                    Dim wpc1 As ObbeNia.slineType = lnFlange.calcOffset(-e)
                    Dim wpc2 As ObbeNia.slineType = M3.calcOffset(d)
                    Dim wpc3 As ObbeNia.slineType = M3.calcOffset(b)
                    Dim wpc4 As ObbeNia.slineType = wpc2.calcOffset(b - 2 * d)
                    hSimpleBlock.addEntity(M3, False)
                    hSimpleBlock.addEntity(lnFlange, False)
                    hSimpleBlock.addEntity(M.calcExtendtoMeetLines(wpc3, wpc4), False)
                    hSimpleBlock.addEntity(M.calcExtendtoMeetLines(wpc2, M3), False)
                    hSimpleBlock.addEntity(wpc1.calcExtendtoMeetLines(wpc2, wpc4), False)
                    hSimpleBlock.addEntity(wpc2.calcExtendtoMeetLines(wpc1, M), False)
                    hSimpleBlock.addEntity(wpc3, False)
                    hSimpleBlock.addEntity(wpc4.calcExtendtoMeetLines(wpc1, M), False)
            End Select
            Return hSimpleBlock
        End Function

        ''' <summary>
        ''' Draws a sheet profile from its custom generator polyline only; a sheet without one
        ''' yields an empty block. Generator X becomes drawn Y and generator Y becomes drawn X, so
        ''' the profile runs across the wall, and c selects the mirrored form.
        ''' </summary>
        Friend Shared Function renderSheetPile(ByRef a As DeepExLink.SheetTypeDx, ByRef b As ObbeNia.sVertexType, c As Boolean) As ObbeNia.sSimpleBlock
            Dim hSimpleBlock As New ObbeNia.sSimpleBlock("SHEET_PILE", "OBJ_SOLID")
            Dim Pshape As ObbeNia.sPolylineType
            If a.HasPolyline Then
                Dim p3d As DeepExLink.Polyline3D = a.CustomGeneratorLine
                Pshape = New ObbeNia.sPolylineType()
                For Each p3dvertex As DeepExLink.PolylineVertexDx In p3d.VertexList
                    ' The normal mapping (x, y) → (y, −x) is a quarter turn and keeps each bulge,
                    ' while the mirrored mapping (x, y) → (y, x) is a reflection, which reverses
                    ' arc direction, hence the negated bulge. Example: vertex (0.2, 0.05) at b =
                    ' (1, 0) with zero sheet offset gives (1.05, −0.2) normally and (1.05, 0.2)
                    ' mirrored.
                    If c Then
                        Dim pv As New ObbeNia.sPolylineVertexType With {
                            .x = p3dvertex.y + b.x,
                            .y = p3dvertex.x + b.y,
                            .bulge = -p3dvertex.GetBulge()
                            }
                        ' The sheet's own offset is added after the axis swap, so its X and Y are
                        ' in drawing axes, not generator axes.
                        pv.X += a.Transform.Position.x
                        pv.Y += a.Transform.Position.y
                        Pshape.addVertex(pv)
                    Else
                        Dim pv As New ObbeNia.sPolylineVertexType With {
                            .x = p3dvertex.y + b.x,
                            .y = -p3dvertex.x + b.y,
                            .bulge = p3dvertex.GetBulge()
                            }
                        pv.X += a.Transform.Position.x
                        pv.Y += a.Transform.Position.y
                        Pshape.addVertex(pv)
                    End If
                Next
                Pshape.closed = False
                hSimpleBlock.addEntity(Pshape, False)
            End If
            Return hSimpleBlock
        End Function

        ''' <summary>
        ''' Draws a full sheet-pile profile selected by shape name. "ROUND" inserts an imported
        ''' block when a matching .pcs file exists and otherwise builds interlocks and flanges from
        ''' offset lines; "U-Pile" builds the profile from trimmed flange and filler lines; "TEXT"
        ''' writes only the designation. d selects the mirrored form.
        ''' </summary>
        Friend Shared Function renderSheetPileFull(ByRef a As SectionRenderer, ByRef b As DeepExLink.SheetTypeDx, ByRef c As ObbeNia.sVertexType, d As Boolean) As ObbeNia.sSimpleBlock
            Dim hSimpleBlock As New ObbeNia.sSimpleBlock("SHEET_PILE", "TEXT")
            Dim layerSSP As String = LayerNames.LayerSheetPiles
            Dim hLength As Double = b.h
            Dim bLength As Double = b.b
            Dim aPhi As Double = b.Alpha
            Dim aT1 As Double = b.Tf
            Dim aT2 As Double = b.Tw
            Dim p1 As ObbeNia.sVertexType
            Dim unitOffset As Double
            Dim unitScale As Double
            ' Unit system 0 selects offset 0.25 and scale 1, and every other value selects 1/12
            ' and 3.283595; the scale also decides which branch the U-Pile settings take below.
            Select Case a.getUnitSystem
                Case 0
                    unitOffset = 0.25
                    unitScale = 1
                Case Else
                    unitOffset = 1 / 12
                    unitScale = 3.283595
            End Select
            Select Case b.Shape
                Case "ROUND"
                    p1 = New ObbeNia.sVertexType(c.x, c.y + bLength / 2, 0)
                    Dim round_txtHt As Double = 8
                    Dim _PrjPath As String = a.getParentDirectory()
                    Dim dd As String = b.Designation
                    ' The block file is looked up as <parent directory>\defs\<designation>.pcs;
                    ' when it exists, it is imported into the owner project with the designation
                    ' as its block name.
                    Dim blockFilePath As String = _PrjPath & "\defs\" & dd & ".pcs"
                    Dim autoSteelBlockPresent As Boolean = False
                    If IO.File.Exists(blockFilePath) Then
                        Dim SteelBlock As New DxfConverter
                        SteelBlock.importAsBlock(a.Project.Owner.getProject(), blockFilePath, dd)
                        autoSteelBlockPresent = True
                    End If
                    Dim p2 As ObbeNia.sVertexType
                    Dim p3 As ObbeNia.sVertexType
                    Dim lineFlange1 As ObbeNia.slineType
                    Dim lineWeb As ObbeNia.slineType
                    Dim lineFlange2 As ObbeNia.slineType
                    Dim lineFlange3 As ObbeNia.slineType
                    Dim leftLock As ObbeNia.slineType
                    Dim rightLock As ObbeNia.slineType
                    ' Normal orientation. The Else branch swaps the X of p2 and p3, reverses the
                    ' line directions, negates the interlock angle, and swaps which lock offset is
                    ' 3 × Tw and which is Tw / 2.
                    If d = False Then
                        p2 = New ObbeNia.sVertexType(c.x + hLength / 2, c.y, 0)
                        p3 = New ObbeNia.sVertexType(c.x - hLength / 2, c.y + bLength, 0)
                        lineFlange1 = New ObbeNia.slineType(p2.x, p2.y + bLength / 2, p2.x, p2.y, layerSSP, "TEXT")
                        lineWeb = New ObbeNia.slineType(p3.x, p3.y - bLength / 2, p3.x, p3.y, layerSSP, "TEXT")
                        lineFlange2 = New ObbeNia.slineType(p2.x, p2.y + unitOffset, p3.x, p2.y + unitOffset, "OBJ_CIRCLE", "TEXT")
                        lineFlange3 = New ObbeNia.slineType(p2.x, p3.y - unitOffset, p3.x, p3.y - unitOffset, "OBJ_CIRCLE", "TEXT")
                        Dim lIntlck As New ObbeNia.slineType(p1.themA_deg(-aPhi, hLength), p1.themA_deg(-aPhi + 180.0, hLength), "OBJ_CIRCLE", "TEXT")
                        leftLock = lIntlck.calcOffset(-aT2 * 3)
                        rightLock = lIntlck.calcOffset(-aT2 / 2)
                    Else
                        p2 = New ObbeNia.sVertexType(c.x - hLength / 2, c.y, 0)
                        p3 = New ObbeNia.sVertexType(c.x + hLength / 2, c.y + bLength, 0)
                        ' An X scale of −1 (times unitScale) mirrors the inserted block; the
                        ' normal case uses 8.
                        round_txtHt = -1
                        aPhi = -aPhi
                        lineFlange1 = New ObbeNia.slineType(p2.x, p2.y, p2.x, p2.y + bLength / 2, layerSSP, "TEXT")
                        lineWeb = New ObbeNia.slineType(p3.x, p3.y, p3.x, p3.y - bLength / 2, layerSSP, "TEXT")
                        lineFlange2 = New ObbeNia.slineType(p2.x, p2.y + unitOffset, p3.x, p2.y + unitOffset, "OBJ_CIRCLE", "TEXT")
                        lineFlange3 = New ObbeNia.slineType(p2.x, p3.y - unitOffset, p3.x, p3.y - unitOffset, "OBJ_CIRCLE", "TEXT")
                        Dim lIntlck As New ObbeNia.slineType(p1.themA_deg(-aPhi, hLength), p1.themA_deg(-aPhi + 180.0, hLength), "OBJ_CIRCLE", "TEXT")
                        leftLock = lIntlck.calcOffset(aT2 / 2)
                        rightLock = lIntlck.calcOffset(aT2 * 3)
                    End If
                    If autoSteelBlockPresent Then
                        ' When the block is present, the reference is added straight to the owner
                        ' project's entities rather than to hSimpleBlock, so the returned block
                        ' holds nothing for this shape.
                        Dim insertedSteel As New ObbeNia.sBlockReference() With {
                            .Origin = p2,
                            .BlockName = dd,
                            .ScaleFactor = New ObbeNia.sVertexType(unitScale * round_txtHt, unitScale, 0)
                        }
                        insertedSteel.BlockName = dd
                        a.Project.Owner.getProject().Entities.addBlockRef(insertedSteel)
                    Else
                        Dim flangeOffset1 As ObbeNia.slineType = lineFlange1.calcOffset(aT1)
                        Dim webOffset As ObbeNia.slineType = lineWeb.calcOffset(aT1)
                        ' Lock tips: each flange or web line is extended to meet a flange-offset
                        ' line and a lock line, and the mirrored orientation swaps which tips feed
                        ' the left and right lock points below.
                        Dim lockTip11 As ObbeNia.slineType = lineFlange1.calcExtendtoMeetLines(lineFlange3, rightLock)
                        Dim lockTip12 As ObbeNia.slineType = lineWeb.calcExtendtoMeetLines(lineFlange2, leftLock)
                        Dim lockTip21 As ObbeNia.slineType = flangeOffset1.calcExtendtoMeetLines(lineFlange3, leftLock)
                        Dim lockTip22 As ObbeNia.slineType = webOffset.calcExtendtoMeetLines(lineFlange2, rightLock)
                        Dim leftLockP1 As ObbeNia.sVertexType
                        Dim leftLockP2 As ObbeNia.sVertexType
                        Dim rightLockP1 As ObbeNia.sVertexType
                        Dim rightLockP2 As ObbeNia.sVertexType
                        If d = False Then
                            leftLockP1 = lockTip11.Vertices(1)
                            leftLockP2 = lockTip12.Vertices(1)
                            rightLockP1 = lockTip21.Vertices(0)
                            rightLockP2 = lockTip22.Vertices(1)
                        Else
                            rightLockP1 = lockTip11.Vertices(1)
                            rightLockP2 = lockTip12.Vertices(1)
                            leftLockP1 = lockTip21.Vertices(0)
                            leftLockP2 = lockTip22.Vertices(1)
                        End If
                        Dim leftLockPolyline As ObbeNia.sPolylineType = WallRenderer.renderLock(b.Interlock & "_LEFT", p1, leftLockP1, leftLockP2, -aT2 * 3, unitScale)
                        Dim rightLockPolyline As ObbeNia.sPolylineType = WallRenderer.renderLock(b.Interlock & "_RIGHT", p2, rightLockP1, rightLockP2, -aT2, unitScale)
                        ' All the pieces end up in one open polyline: the left lock, tips, the
                        ' right lock's vertices appended, and then the remaining tips. The
                        ' mirrored case walks the tips in the opposite order.
                        If d = False Then
                            leftLockPolyline.addVertex(lockTip21.Vertices(0))
                            leftLockPolyline.addVertex(lockTip11.Vertices(0))
                            leftLockPolyline.addVertexArray(rightLockPolyline.vertex)
                            leftLockPolyline.addVertex(lockTip12.Vertices(0))
                            leftLockPolyline.addVertex(lockTip22.Vertices(1))
                        Else
                            leftLockPolyline.addVertex(lockTip12.Vertices(0))
                            leftLockPolyline.addVertex(lockTip22.Vertices(1))
                            leftLockPolyline.addVertexArray(rightLockPolyline.vertex)
                            leftLockPolyline.addVertex(lockTip21.Vertices(0))
                            leftLockPolyline.addVertex(lockTip11.Vertices(0))
                        End If
                        leftLockPolyline.closed = False
                        leftLockPolyline.layer = layerSSP
                        hSimpleBlock.addEntity(leftLockPolyline, False)
                    End If
                Case "U-Pile"
                    Dim txtLocation As New ObbeNia.sVertexType(c.x, c.y, 0)
                    Dim vscale As Double
                    Dim unitYoffset As Double
                    ' Scale 1 uses 0.4 and 0.2; any other scale divides both by 2.54.
                    If unitScale = 1 Then
                        vscale = 0.4
                        unitYoffset = 0.2
                    Else
                        vscale = 0.4 / 2.54
                        unitYoffset = 0.2 / 2.54
                    End If
                    Dim ly As Double = aT2
                    ' Unmirrored U-Pile: the filler and pile-head locks are built from trimmed
                    ' flange lines, and the filler polyline is reversed before the other pieces
                    ' are appended to it, all forming one open polyline on the sheet-pile layer.
                    If d = False Then
                        Dim p10 As New ObbeNia.sVertexType(c.x, c.y + ly, 0)
                        Dim p20 As New ObbeNia.sVertexType(c.x, c.y + bLength - ly, 0)
                        Dim lnLf As New ObbeNia.slineType(c.x - aT1 / 3, c.y, c.x - aT1 / 3, c.y + bLength, layerSSP, "TEXT")
                        Dim ln_FromLf As ObbeNia.slineType = New ObbeNia.slineType(c.x - vscale, c.y, c.x - vscale, c.y + bLength, "OBJ_CIRCLE", "TEXT")
                        ln_FromLf.color = ObbeNia.sColors.Red
                        Dim tempFlange1 As ObbeNia.slineType = New ObbeNia.slineType(p10, p10.themA_deg(-aPhi, aT1), layerSSP, "TEXT")
                        Dim tempFlange2 As ObbeNia.slineType = New ObbeNia.slineType(p20, p20.themA_deg(-aPhi + 180.0, aT1), layerSSP, "TEXT")
                        Dim LfFiller As ObbeNia.slineType = lnLf.calcOffset(aT2)
                        Dim Flange2CrossIntoLnLf As ObbeNia.slineType = tempFlange2.calcExtendtoMeetLines(lnLf, ln_FromLf)
                        Dim webFromRow1 As ObbeNia.slineType = tempFlange1.calcOffset(bLength * unitYoffset)
                        Dim webFromRow2 As ObbeNia.slineType = tempFlange2.calcOffset(-bLength * unitYoffset)
                        Dim Flange1CrossIntoLfFiller As ObbeNia.slineType = lnLf.calcExtendtoMeetLines(tempFlange1, tempFlange2)
                        Dim FllerCrossIntoLnLf As ObbeNia.slineType = LfFiller.calcExtendtoMeetLines(webFromRow1, webFromRow2)
                        Dim RowOneCrossIntoLnLf As ObbeNia.slineType = webFromRow1.calcExtendtoMeetLines(LfFiller, ln_FromLf)
                        Dim RowTwoCrossIntoLnLf As ObbeNia.slineType = webFromRow2.calcExtendtoMeetLines(LfFiller, ln_FromLf)
                        Dim rOneP As ObbeNia.sVertexType = FllerCrossIntoLnLf.Vertices(0)
                        Dim rTwoP As ObbeNia.sVertexType = RowTwoCrossIntoLnLf.Vertices(0)
                        Dim rFirst As ObbeNia.sVertexType = FllerCrossIntoLnLf.Vertices(0)
                        Dim rSecond As ObbeNia.sVertexType = RowOneCrossIntoLnLf.Vertices(0)
                        Dim lFiller As ObbeNia.sPolylineType = WallRenderer.renderLock(LayerNames.LayerSheetPiles & "_FILLER", txtLocation, rFirst, rSecond, vscale * aT2, unitScale)
                        lFiller.reverse()
                        Dim lPileHead As ObbeNia.sPolylineType = WallRenderer.renderLock(LayerNames.LayerSheetPiles, New ObbeNia.sVertexType(txtLocation.x, txtLocation.y + bLength, 0), rOneP, rTwoP, -vscale * aT2, unitScale)
                        lFiller.addVertex(Flange1CrossIntoLfFiller.Vertices(1))
                        lFiller.addVertex(Flange1CrossIntoLfFiller.Vertices(0))
                        lFiller.addVertexArray(lPileHead.vertex)
                        lFiller.addVertex(Flange2CrossIntoLnLf.Vertices(0))
                        lFiller.addVertex(Flange2CrossIntoLnLf.Vertices(1))
                        lFiller.closed = False
                        lFiller.layer = layerSSP
                        hSimpleBlock.addEntity(lFiller, False)
                    Else
                        ' Mirrored U-Pile, built around p2shape at c; the two unit branches set
                        ' the same p10 and p20 and differ only in txtOff (16/12 or 25).
                        Dim p2shape As New ObbeNia.sVertexType(c.x, c.y, 0)
                        Dim p10 As ObbeNia.sVertexType
                        Dim p20 As ObbeNia.sVertexType
                        Dim txtOff As Double
                        If unitScale = 1 Then
                            p10 = New ObbeNia.sVertexType(c.x, c.y + aT2, 0)
                            p20 = New ObbeNia.sVertexType(c.x, c.y + bLength - aT2, 0)
                            txtOff = 16 / 12
                        Else
                            p10 = New ObbeNia.sVertexType(c.x, c.y + aT2, 0)
                            p20 = New ObbeNia.sVertexType(c.x, c.y + bLength - aT2, 0)
                            txtOff = 25
                        End If
                        Dim refLN As New ObbeNia.slineType(c.x, c.y, c.x, c.y + bLength, layerSSP, "TEXT")
                        Dim lnLf As ObbeNia.slineType
                        Dim lnRt As New ObbeNia.slineType(c.x + aT1 / 3, c.y + bLength, c.x + aT1 / 3, c.y, layerSSP, "TEXT")
                        Dim lnRt_Fillerold As New ObbeNia.slineType(c.x + txtOff, c.y, c.x + txtOff, c.y + bLength, layerSSP, "TEXT")
                        lnLf = New ObbeNia.slineType(p10, p10.themA_deg(-aPhi, aT1), layerSSP, "TEXT")
                        Dim tempFlange2 As ObbeNia.slineType = New ObbeNia.slineType(p20, p20.themA_deg(-aPhi + 180.0, aT1), layerSSP, "TEXT")
                        Dim lnRt_Filler As ObbeNia.slineType = lnRt.calcOffset(aT2)
                        Dim p2CrossIntoLnRt As ObbeNia.slineType = lnRt.calcExtendtoMeetLines(lnLf, tempFlange2)
                        Dim tempFlange11 As ObbeNia.slineType = lnLf.calcOffset(aT1 * unitYoffset)
                        Dim tempFlange12 As ObbeNia.slineType = tempFlange2.calcOffset(-aT1 * unitYoffset)
                        Dim lnRtCrossIntoLnLf2 As ObbeNia.slineType = lnRt.calcExtendtoMeetLines(lnLf, tempFlange2)
                        Dim fll11CrossIntoLnRt As ObbeNia.slineType = lnRt_Filler.calcExtendtoMeetLines(tempFlange11, tempFlange12)
                        Dim fll12CrossIntoLnLf As ObbeNia.slineType = tempFlange11.calcExtendtoMeetLines(lnRt_Fillerold, lnRt)
                        Dim fll_m_CrossIntoLnLf As ObbeNia.slineType = tempFlange12.calcExtendtoMeetLines(lnRt_Fillerold, lnRt)
                        Dim rOneP As ObbeNia.sVertexType = p2CrossIntoLnRt.Vertices(0)
                        Dim rTwoP As ObbeNia.sVertexType = fll11CrossIntoLnRt.Vertices(0)
                        Dim rFirst As ObbeNia.sVertexType = fll12CrossIntoLnLf.Vertices(0)
                        Dim rSecond As ObbeNia.sVertexType = fll_m_CrossIntoLnLf.Vertices(0)
                        Dim lPileHead As ObbeNia.sPolylineType = WallRenderer.renderLock(layerSSP, p2shape, rOneP, rTwoP, vscale * aT2, unitScale)
                        lPileHead.reverse()
                        Dim lfiller As ObbeNia.sPolylineType = WallRenderer.renderLock(".SSP_F", New ObbeNia.sVertexType(p2shape.x, p2shape.y + bLength, 0), rFirst, rSecond, -vscale * aT2, unitScale)
                        lPileHead.addVertex(lnRtCrossIntoLnLf2.Vertices(1))
                        lPileHead.addVertex(lnRtCrossIntoLnLf2.Vertices(0))
                        lPileHead.addVertexArray(lfiller.vertex)
                        lPileHead.addVertex(fll11CrossIntoLnRt.Vertices(0))
                        lPileHead.addVertex(lnRt_Filler.calcExtendtoMeetLines(refLN, lnRt).Vertices(1))
                        lPileHead.closed = False
                        lPileHead.layer = layerSSP
                        hSimpleBlock.addEntity(lPileHead, False)
                    End If
                Case "TEXT"
                    ' Only the designation text is drawn, at c with height 2.5.
                    Dim SheetText As ObbeNia.sTextType = New ObbeNia.sTextType(b.Designation, c.x, c.y, 2.5, 2, "TEXT", "TEXT")
                    hSimpleBlock.addEntity(SheetText, False)
            End Select
            Return hSimpleBlock
        End Function
        ''' <summary>
        ''' Renders elevation axis for a wall segment on side view.
        ''' </summary>
        ''' <param name="insPnt">The point to insert the base of axis (real-world coords)</param>
        ''' <param name="maxZ">The maximum elevation of the side display</param>
        ''' <param name="minZ">The minimum elevation of the side display</param>
        ''' <param name="txtHt">The text height (user-scale)</param>
        ''' <param name="layerName">The layer name. (Layer must be defined at this point.)</param>
        ''' <param name="style">0 = labels on the left of the axis; 1 = labels on the right.</param>
        ''' <returns>A simpleblock renamed "ELEVATION_AXIS" containing all geometric information created. Does not insert in the background.</returns>
        Public Shared Function renderElevationAxis(ByRef insPnt As ObbeNia.sVertexType, maxZ As Double, minZ As Double, txtHt As Double, ByVal layerName As String, ByVal style As Integer) As ObbeNia.sSimpleBlock
            Dim hsb As New ObbeNia.sSimpleBlock("ELEVATION_AXIS", "TEXT")
            ' Any style other than 0 or 1 falls back to 0, with labels on the left.
            If style < 0 Or style > 1 Then
                style = 0
            End If
            'Dimensions should be in meters.
            Dim elevationmax As Double = maxZ
            Dim elevationMin As Double = minZ

            'First thing: generate elevation axis.
            Dim verticalAxis As ObbeNia.sVertexType = New ObbeNia.sVertexType(insPnt.x, elevationmax, 0)
            Dim verticalAxisBottom As ObbeNia.sVertexType = New ObbeNia.sVertexType(verticalAxis.X, elevationMin, 0)
            Dim v1 As New ObbeNia.slineType(verticalAxis, verticalAxisBottom, layerName, "TEXT")
            Dim conversionScaleH As Double = 1
            ' Scaling by 20/11.8 (about 1.695) is used only to centre labels vertically on their
            ' ticks; with txtHt 0.9, each label drops by about 0.76. Tick lengths use 2 × txtHt,
            ' so a long tick is 1.8 and a short one 0.9.
            Dim conversionScaleT As Double = 20.0 / 11.8
            Dim txtHtconverted As Double = 2 * txtHt * conversionScaleH
            Dim txtHtTextConverted As Double = txtHt * conversionScaleT
            Dim unitText As String
            ' The axis title follows the project's unit system: "Zm", "Zf", or plain "Z" for any
            ' other value.
            Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
                Case eUnitSystem.Metric
                    unitText = "Zm"
                Case eUnitSystem.IMP
                    unitText = "Zf"
                Case Else
                    unitText = "Z"
            End Select
            Select Case style
                Case 0
                    Dim elevationAxis As ObbeNia.sEntityGeneric = v1.calcOffset(-txtHtconverted * 6)
                    hsb.addEntity(elevationAxis, False)
                    ' One tick per whole unit from the top down, with the Double bounds converted
                    ' to Integer (halves rounding to even). Every value divisible by 20, negative
                    ' ones included since −40 Mod 20 = 0, gets a long tick and a label. Example:
                    ' maxZ 0 and minZ −45 give 46 ticks, labelled at 0, −20 and −40.
                    For i As Integer = verticalAxis.Y To verticalAxisBottom.Y Step -1
                        Dim dimVal As Double
                        If i Mod 20 = 0 Then
                            dimVal = txtHtconverted
                            ' Str adds a leading space to non-negative numbers; labels sit 1.7 ×
                            ' txtHt left of the axis, and Alignment 20 is set only in style 0.
                            Dim elevationText As New ObbeNia.sTextType(Str(i), verticalAxis.X - txtHt * 1.7, i - txtHtTextConverted / 2, txtHt, 2, layerName, "TEXT") With {
                                .Alignment = 20
                            }
                            hsb.addEntity(elevationText, False)
                        Else
                            dimVal = txtHtconverted / 2
                        End If
                        Dim elevationLine As New ObbeNia.slineType(verticalAxis.X, i, verticalAxis.X + dimVal, i, layerName, "TEXT")
                        hsb.addEntity(elevationLine, False)
                    Next
                    ' The title sits at the mid-height of the axis, 1.5 × txtHt to its left.
                    Dim realAxisLabel As New ObbeNia.sTextType(unitText, verticalAxis.X - txtHt * 1.5, verticalAxis.Y + (elevationMin - elevationmax) / 2, txtHt, 9, layerName, "TEXT") With {
                        .Alignment = 19
                    }
                    hsb.addEntity(realAxisLabel, False)
                Case 1
                    Dim elevationAxis As ObbeNia.sEntityGeneric = v1.calcOffset(+txtHtconverted * 6)
                    hsb.addEntity(elevationAxis, False)
                    For i As Integer = verticalAxis.Y To verticalAxisBottom.Y Step -1
                        Dim dimVal As Double
                        If i Mod 20 = 0 Then
                            dimVal = txtHtconverted
                            Dim elevationText As New ObbeNia.sTextType(Str(i), verticalAxis.X + txtHt * 1.7, i - txtHtTextConverted / 2, txtHt, 2, layerName, "TEXT")
                            hsb.addEntity(elevationText, False)
                        Else
                            dimVal = txtHtconverted / 2
                        End If
                        Dim elevationLine As New ObbeNia.slineType(verticalAxis.X, i, verticalAxis.X - dimVal, i, layerName, "TEXT")
                        hsb.addEntity(elevationLine, False)
                    Next
                    ' In style 1, the title sits 12.5 × txtHt to the right of the axis instead.
                    Dim realAxisLabel As New ObbeNia.sTextType(unitText, verticalAxis.X + txtHt * 12.5, verticalAxis.Y + (elevationMin - elevationmax) / 2, txtHt, 70, layerName, "TEXT") With {
                        .Alignment = 19
                    }
                    hsb.addEntity(realAxisLabel, False)
            End Select
            Return hsb
        End Function

        ''' <summary>
        ''' Elevation counterpart of RenderWallItem: the item's Z size is its drawn length, and the
        ''' section or a single template is drawn with that length and the clip boxes. The
        ''' flat-panel override of the plan view is not applied here.
        ''' </summary>
        Public Shared Function RenderWallItemVertical(ByRef item As DeepExLink.WallItemDx, ByRef insPt As ObbeNia.sVertexType, forceAlternate As Boolean, fl_renderFrames As Boolean, ByRef BaseWallLength As Double, ByRef rectCUTS As List(Of Object)) As ObbeNia.sSimpleBlock
            Dim sbReturn As ObbeNia.sSimpleBlock
            Dim drawAlternate As Boolean = (item.isAlternate Or forceAlternate)
            Dim itemLength As Double = item.Dimension.z
            ' A negative Z size means the segment depth is used instead; for example, −1 on a
            ' segment 12 deep draws 12. A Z size of zero is kept as zero.
            If itemLength < 0 Then itemLength = BaseWallLength
            ' An index below 0 draws the whole section, so an index of 0 here draws only the
            ' section's item 0.
            If item.SingleTemplateIndex < 0 Then
                sbReturn = DxLinkWrapperClass.RenderDxf.RenderWallSectionVertical(item.GetWallSection(), insPt, drawAlternate, fl_renderFrames, itemLength, rectCUTS)
            Else
                sbReturn = New ObbeNia.sSimpleBlock("WALL_TEMPLATE", "BOREHOLE")
                DxLinkWrapperClass.RenderDxf.RenderWallTemplateVertical(sbReturn, item.GetWallSection.GetWallItem(item.SingleTemplateIndex).GetTemplate(), insPt, drawAlternate, fl_renderFrames, itemLength, rectCUTS)
            End If
            Return sbReturn
        End Function

        ''' <summary>
        ''' Uses the same per-item offsetting as RenderWallSection, passing the shared length and
        ''' clip boxes to every template.
        ''' </summary>
        Public Shared Function RenderWallSectionVertical(ByRef ws As WallSectionDx, ByRef insPt As ObbeNia.sVertexType, isAlternate As Boolean, fl_renderFrames As Boolean, ByRef tempL As Double, ByRef rectCUTS As List(Of Object)) As ObbeNia.sSimpleBlock
            Dim hSimpleBlock As New ObbeNia.sSimpleBlock("WALL_SECTION_VERTICAL", "WALL_TEMPLATE")
            If Not ws Is Nothing Then
                For counter As Integer = 0 To ws.WallItems.Count - 1
                    Dim wi As DeepExLink.WallSectionItemDx = ws.WallItems(counter)
                    Dim wt As DeepExLink.WallTemplateDx = wi.GetTemplate
                    Dim insP As New ObbeNia.sVertexType(insPt.x + wi.Transform.Position.x, insPt.y + wi.Transform.Position.y, insPt.z + wi.Transform.Position.z)
                    RenderWallTemplateVertical(hSimpleBlock, wt, insP, isAlternate, fl_renderFrames, tempL, rectCUTS)
                Next
            End If
            Return hSimpleBlock
        End Function

        ''' <summary>
        ''' Draws concrete, beams and sheet piles as vertical lines falling from insPt.y by ItemL,
        ''' closed by top and bottom lines. Each group is split by the clip boxes and then added to
        ''' sb on its own layer: SP_CONCRETE, SP_BEAMS_unscaled or SP_SHEETLINES.
        ''' </summary>
        Public Shared Function RenderWallTemplateVertical(ByRef sb As ObbeNia.sSimpleBlock, ByRef wt As DeepExLink.WallTemplateDx, ByRef insPt As ObbeNia.sVertexType, isAlternate As Boolean, fl_renderFrames As Boolean, ByRef ItemL As Double, ByRef rectCUTS As List(Of Object))
            'Renders the wall template in vertical plan
            If wt.AlternateUsesOffset And isAlternate Then
                insPt.y += wt.AlternateOffset
            End If
            'So, what kind of geometry do we use here?
            'We use beams, concrete, rebars and sheet piles.
            'We will use wale geometries and beams, and template tied beams as well, but only for drawing the axis.
            'Get a list of wale sections and place them accordingly.

            Dim rectangleCutList As New List(Of LineCutter.ClipBox)
            ' Clip boxes are used only when more than one is given, so a single box leaves the cut
            ' list empty and nothing is cut. Each element must be a LineCutter.ClipBox, or CType
            ' throws.
            If (Not rectCUTS Is Nothing) AndAlso (rectCUTS.Count > 1) Then
                For counter As Integer = 0 To rectCUTS.Count - 1
                    rectangleCutList.Add(CType(rectCUTS(counter), LineCutter.ClipBox))
                Next
            End If

            Dim wtBeams As List(Of DeepExLink.BeamTypeDx) = wt.Components.GetBeams
            Dim wtConcretes As List(Of DeepExLink.ConcreteTypeDx) = wt.Components.GetConcretes
            'Do we have concrete caps?????
            Dim lineList As New List(Of LineCutter.CutLine)
            ' The number of vertical lines used to shade a round concrete pile when the template
            ' has at most one beam.
            Dim NpointsBeam As Integer = 14
            Dim rebCol As List(Of DeepExLink.RebarCollectionDx) = wt.Components.GetRebars()
            ' Concrete is drawn only when the export's EnabledFlag is on, apart from the
            ' first-polygon override below.
            Dim renderConcrete As Boolean = False
            ' This local shadows the renderBeam function within this method; it only gates the
            ' first-polygon override and needs both more than one concrete and the DebugFlag.
            Dim renderBeam As Boolean = False
            If ExportFlags.FlagValues.EnabledFlag Then
                renderConcrete = True
            End If
            If (wtConcretes.Count > 1) AndAlso ExportFlags.FlagValues.DebugFlag Then
                renderBeam = True
            End If
            Dim concIndex As Integer = -1
            'First concrete....
            For Each conc As DeepExLink.ConcreteTypeDx In wtConcretes
                Dim renderThisOne As Boolean = renderConcrete
                Select Case conc.Type
                    Case ConcreteTypeDx.ConcreteType.Polygon
                        concIndex += 1
                        ' Only the first polygon concrete (concIndex 0) can be forced on, and only
                        ' when there is exactly one rebar collection or exactly one beam.
                        If concIndex < 1 And renderBeam = True And (rebCol.Count = 1 Or wtBeams.Count = 1) Then
                            renderThisOne = True
                        End If
                        If renderThisOne Then
                            Dim linrL As New LineCutter.CutLine
                            Dim LinrR As New LineCutter.CutLine
                            Dim itPNT As New ObbeNia.sVertexType(insPt.x + conc.Transform.Position.x, insPt.y + conc.Transform.Position.y, 0)
                            linrL.X1 = itPNT.x - conc.H / 2
                            linrL.X2 = linrL.X1
                            linrL.Y1 = insPt.y
                            linrL.Y2 = insPt.y - ItemL

                            LinrR.X1 = itPNT.x + conc.H / 2
                            LinrR.X2 = LinrR.X1
                            LinrR.Y1 = insPt.y
                            LinrR.Y2 = insPt.y - ItemL
                            ' With more than one beam, only the two edges are drawn. Otherwise the
                            ' circle is shaded by 14 lines at x − H/2 · cos(πj/14) for j = 1…14,
                            ' crowding towards the edges as a cylinder does seen side-on. Example
                            ' with H 0.6: j = 1 gives x − 0.2925, j = 7 the centre, and j = 14
                            ' gives x + 0.3.
                            If wtBeams.Count > 1 Then
                                lineList.Add(linrL)
                                lineList.Add(LinrR)
                            Else
                                For j As Integer = 1 To NpointsBeam
                                    Dim Linnr As New LineCutter.CutLine
                                    Linnr.X1 = itPNT.x - conc.H / 2 * Math.Cos(Math.PI * j / NpointsBeam)
                                    Linnr.X2 = Linnr.X1
                                    Linnr.Y1 = insPt.y
                                    Linnr.Y2 = insPt.y - ItemL
                                    lineList.Add(Linnr)
                                Next
                            End If
                            ' LineLf is the top line and LineRt the bottom line joining the two
                            ' edge positions; both are added even when the edge lines themselves
                            ' were not.
                            Dim LineLf As New LineCutter.CutLine
                            Dim LineRt As New LineCutter.CutLine
                            LineLf.X1 = linrL.X1
                            LineLf.Y1 = linrL.Y1
                            LineLf.X2 = LinrR.X1
                            LineLf.Y2 = LinrR.Y1
                            LineRt.X1 = linrL.X2
                            LineRt.Y1 = linrL.Y2
                            LineRt.X2 = LinrR.X2
                            LineRt.Y2 = LinrR.Y2
                            lineList.Add(LineLf)
                            lineList.Add(LineRt)
                        End If
                    Case ConcreteTypeDx.ConcreteType.Generic
                        Dim LineUp As New LineCutter.CutLine
                        Dim LineDown As New LineCutter.CutLine
                        ' Generic concrete starts at insPt.x, ignoring its own X position; its Y
                        ' from the transform is not used by the lines either.
                        Dim itCPNT As New ObbeNia.sVertexType(insPt.x, insPt.y + conc.Transform.Position.y, 0)
                        ' The side edges are drawn only when the template has no beams; the top
                        ' and bottom lines are always drawn.
                        If wtBeams.Count = 0 Then
                            LineUp.X1 = itCPNT.x
                            LineUp.X2 = LineUp.X1
                            LineUp.Y1 = insPt.y
                            LineUp.Y2 = insPt.y - ItemL

                            LineDown.X1 = itCPNT.x + conc.Bf
                            LineDown.X2 = LineDown.X1
                            LineDown.Y1 = insPt.y
                            LineDown.Y2 = insPt.y - ItemL
                            lineList.Add(LineUp)
                            lineList.Add(LineDown)
                        End If
                        Dim hShort As New LineCutter.CutLine
                        Dim hLong As New LineCutter.CutLine
                        hShort.X1 = itCPNT.x
                        hShort.Y1 = insPt.y
                        hShort.X2 = itCPNT.x + conc.Bf
                        hShort.Y2 = insPt.y
                        lineList.Add(hShort)

                        hLong.X1 = itCPNT.x
                        hLong.Y1 = insPt.y - ItemL
                        hLong.X2 = itCPNT.x + conc.Bf
                        hLong.Y2 = hLong.Y1
                        lineList.Add(hLong)
                End Select
            Next
            'Then the beams.
            If lineList.Count > 1 Then
                ' Cutting needs more than one line, and every concrete case above adds at least
                ' two, so any concrete that was rendered gets cut.
                GenSplit2DlinesFromRectCut(sb, lineList, rectangleCutList, "SP_CONCRETE")
            End If
            Dim wtBeamLines As New List(Of LineCutter.CutLine)
            ' Each beam contributes four lines: flange edges at ±Bf/2 about its X position, plus
            ' the top and bottom lines joining them.
            For Each bt As DeepExLink.BeamTypeDx In wtBeams
                Dim bs As DeepExLink.BeamSectionDx = bt.GetSection()
                Dim BeamLine As New LineCutter.CutLine
                Dim BeamLine2 As New LineCutter.CutLine
                Dim itPNT As New ObbeNia.sVertexType(insPt.x + bt.Transform.Position.x, insPt.y + bt.Transform.Position.y, 0)
                BeamLine.X1 = itPNT.x - bs.Bf / 2
                BeamLine.X2 = BeamLine.X1
                BeamLine.Y1 = insPt.y
                BeamLine.Y2 = insPt.y - ItemL
                BeamLine2.X1 = itPNT.x + bs.Bf / 2
                BeamLine2.X2 = BeamLine2.X1
                BeamLine2.Y1 = insPt.y
                BeamLine2.Y2 = insPt.y - ItemL
                wtBeamLines.Add(BeamLine)
                wtBeamLines.Add(BeamLine2)
                'now lets add the bottom part of the beam
                Dim udTipline As New LineCutter.CutLine
                Dim udTipline2 As New LineCutter.CutLine
                udTipline.X1 = BeamLine.X1
                udTipline.Y1 = BeamLine.Y1
                udTipline.X2 = BeamLine2.X1
                udTipline.Y2 = BeamLine2.Y1
                udTipline2.X1 = BeamLine.X2
                udTipline2.Y1 = BeamLine.Y2
                udTipline2.X2 = BeamLine2.X2
                udTipline2.Y2 = BeamLine2.Y2
                wtBeamLines.Add(udTipline)
                wtBeamLines.Add(udTipline2)

            Next

            If wtBeamLines.Count > 1 Then
                GenSplit2DlinesFromRectCut(sb, wtBeamLines, rectangleCutList, "SP_BEAMS_unscaled")
            End If
            'Then the rebars.
            Dim rebarLineList As New List(Of LineCutter.CutLine)
            'We cannot determine the elevation coordinate.
            'We will only show the sections.

            'Then sheet piles.
            Dim sheetCOl As List(Of DeepExLink.SheetTypeDx) = wt.Components.GetSheetPiles()
            ' Each sheet contributes lines at its X position and at X + b, plus top and bottom
            ' lines; they are collected in rebarLineList and drawn on the sheet layer.
            For Each sh As DeepExLink.SheetTypeDx In sheetCOl
                Dim sheetLine As New LineCutter.CutLine
                Dim sheetLine2 As New LineCutter.CutLine
                Dim itPNT As New ObbeNia.sVertexType(insPt.x + sh.Transform.Position.x, insPt.y + sh.Transform.Position.y, 0)
                sheetLine.X1 = itPNT.x
                sheetLine.X2 = sheetLine.X1
                sheetLine.Y1 = insPt.y
                sheetLine.Y2 = insPt.y - ItemL
                sheetLine2.X1 = itPNT.x + sh.b
                sheetLine2.X2 = sheetLine2.X1
                sheetLine2.Y1 = insPt.y
                sheetLine2.Y2 = insPt.y - ItemL
                rebarLineList.Add(sheetLine)
                rebarLineList.Add(sheetLine2)
                'now lets add the bottom part of the sheet pile
                Dim udTipline As New LineCutter.CutLine
                Dim udTipline2 As New LineCutter.CutLine
                udTipline.X1 = sheetLine.X1
                udTipline.Y1 = sheetLine.Y1
                udTipline.X2 = sheetLine2.X1
                udTipline.Y2 = sheetLine2.Y1
                udTipline2.X1 = sheetLine.X2
                udTipline2.Y1 = sheetLine.Y2
                udTipline2.X2 = sheetLine2.X2
                udTipline2.Y2 = sheetLine2.Y2
                rebarLineList.Add(udTipline)
                rebarLineList.Add(udTipline2)
            Next
            If rebarLineList.Count > 1 Then
                GenSplit2DlinesFromRectCut(sb, rebarLineList, rectangleCutList, "SP_SHEETLINES")
            End If
        End Function
        ''' <summary>
        ''' Cuts the input line list from a list of rectangular cuts bounded to horizontal lines, then adds the split lines to the input.
        ''' </summary>
        Private Shared Sub GenSplit2DlinesFromRectCut(ByRef a As ObbeNia.sSimpleBlock, ByRef b As List(Of LineCutter.CutLine), ByRef c As List(Of LineCutter.ClipBox), ByRef d As String)
            ' Each line is cut separately against all the boxes, and its pieces are added to a on
            ' layer d, in input order.
            For j As Integer = 0 To b.Count - 1
                Dim listBeamLRS As List(Of LineCutter.CutLine) = b(j).CutLineFromHorizontalBlocks(c)
                AddSplit2DLinesToSentity(a, listBeamLRS, d)
            Next
        End Sub

        ''' <summary>
        ''' The pieces are built in a temporary block first, and its entities are then copied into
        ''' a, each carrying layer c.
        ''' </summary>
        Private Shared Sub AddSplit2DLinesToSentity(ByRef a As ObbeNia.sSimpleBlock, ByRef b As List(Of LineCutter.CutLine), ByRef c As String)
            Dim hsb As New ObbeNia.sSimpleBlock("SP_SPLIT_LINES", "TEXT")
            For ij As Integer = 0 To b.Count - 1
                Dim hline As New ObbeNia.slineType(b(ij).X1, b(ij).Y1, b(ij).X2, b(ij).Y2, "SP_SPLIT_LINES", "TEXT") With {
                    .layer = c
                }
                hsb.addEntity(hline, False)
            Next
            For Each entt1 As ObbeNia.sEntityGeneric In hsb.Entities
                a.addEntity(entt1, False)
            Next
        End Sub

        ''' <summary>
        ''' Shared layer names used by every renderer here; they are mutable fields, so changing one
        ''' affects every later render.
        ''' </summary>
        Public Class LayerNames
            Public Shared LayerWallSegment As String = "WALL"
            Public Shared LayerWallItem As String = "WALL_ITEM"
            Public Shared LayerBeams As String = "BEAMS"
            Public Shared LayerSheetPiles As String = "SHEET_PILES"
            Public Shared LayerSupports As String = "SUPPORTS"
            Public Shared LayerWales As String = "WALES"
            Public Shared LayerLabels As String = "ACAD"
        End Class

        Partial Public Class Beams
            ' Side view of a steel section running along +Y from y to y + length, centred on x, as wide
            ' as the section's height (its flange width when it lies flat), its two ends cut at the
            ' callers' angles: 180 is a square cut, as the straight members pass (180, 180).
            Public Shared Function renderWithCutsLegacy(ByVal bs As DeepExLink.BeamSectionDx, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal length As Double, ByVal rotation As Double, ByVal layerName As String, ByVal isRotated As Boolean, ByVal tailAngle As Double, ByVal headAngle As Double) As ObbeNia.sSimpleBlock
                Dim block As New ObbeNia.sSimpleBlock(layerName)
                If bs Is Nothing Then Return block
                Dim halfW As Double = If(isRotated, bs.Bf, bs.H) / 2
                ' Each end corner is shifted along Y by halfW · tan(angle − 180°), one side up and
                ' the other down. For example, halfW 0.15 with a tail angle of 225 gives a shift
                ' of 0.15, a 45° bevel; angles of 90 or 270 make the tangent unbounded.
                Dim tailShift As Double = halfW * Math.Tan((tailAngle - 180) * Math.PI / 180)
                Dim headShift As Double = halfW * Math.Tan((headAngle - 180) * Math.PI / 180)
                Dim yHead As Double = y + length
                ' The four lines trace the tail, right side, head and left side in order; the
                ' block is rotated only when rotation is non-zero.
                block.addEntity(New ObbeNia.slineType(x - halfW, y - tailShift, x + halfW, y + tailShift, layerName), True)
                block.addEntity(New ObbeNia.slineType(x + halfW, y + tailShift, x + halfW, yHead + headShift, layerName), True)
                block.addEntity(New ObbeNia.slineType(x + halfW, yHead + headShift, x - halfW, yHead - headShift, layerName), True)
                block.addEntity(New ObbeNia.slineType(x - halfW, yHead - headShift, x - halfW, y - tailShift, layerName), True)
                If rotation <> 0 Then block.rotateAll(rotation)
                Return block
            End Function
        End Class

        Public Class Supports
            ''' <summary>
            ''' Draws a support in plan in its own local frame. Beam struts (type 1) are drawn
            ''' either component by component from a hydraulic section, or as one beam of the fixed
            ''' length with cut ends. Type 0 and every other type get an open rectangle of the
            ''' support's X by Y centred on the axis, in green or yellow. Frames add a green band
            ''' and a marker circle at the origin.
            ''' </summary>
            Public Shared Function RenderSupportBlock(ByRef dp As DeepExLink.DeepExProject, ByRef sup As DeepExLink.SupportDx, RenderLabels As Boolean, renderFrames As Boolean) As classEntitiesCollection
                Dim hsb As New classEntitiesCollection
                ' The height of the frame band; it stays at the support's Y size unless the
                ' hydraulic branch replaces it with half the section's maximum width.
                Dim beamElev As Double = sup.Dimension.y
                Dim renderType As Integer = sup.Type
                Select Case renderType
                    Case 1 'Beam strut
                        If sup.isHydraulic Then
                            ' The hydraulic section must exist, because its maximum width is read
                            ' without a check for Nothing.
                            Dim hsect As DeepExLink.HydraulicSectionDx = dp.GlobalProjectDB.GetHydraulicSectionByTag(sup.BeamSectionTag)
                            beamElev = hsect.GetMaxWidth(sup.isFlat) / 2
                            Dim hydComp As List(Of DeepExLink.HydraulicComponentDx) = sup.Components.GetHydraulicComponents()
                            Dim currentLength As Double = 0
                            ' Components run in list order from 0. A component with usePosition is
                            ' drawn at its own X and does not advance the running length; any
                            ' other is drawn at the running length, which then grows by its
                            ' Length. Example: two sequential parts of lengths 1.0 and 0.5 start
                            ' at 0 and 1.0, and the next one starts at 1.5.
                            For Each cmp As DeepExLink.HydraulicComponentDx In hydComp
                                If cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.Fix Then
                                    ' Each component type takes its beam section from the
                                    ' hydraulic section by a fixed index: Fix uses 1, type 3 uses
                                    ' 3, Rigid uses 0 and Adjustable uses 2.
                                    Dim bsection As DeepExLink.BeamSectionDx = hsect.GetBeamSectionByType(1)
                                    Dim compSimpleBlock As ObbeNia.sSimpleBlock
                                    If cmp.usePosition Then
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, cmp.Transform.Position.x, cmp.Length, 0, sup.isFlat, 0, 0)
                                    Else
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, currentLength, cmp.Length, 0, sup.isFlat, 0, 0)
                                    End If
                                    hsb.addSimpleBlock(compSimpleBlock)
                                ElseIf cmp.Type = 3 Then
                                    'RLJ jack
                                    Dim bsection As DeepExLink.BeamSectionDx = hsect.GetBeamSectionByType(3)
                                    Dim compSimpleBlock As ObbeNia.sSimpleBlock
                                    If cmp.usePosition Then
                                        ' This type is drawn at LengthFull, but the running length
                                        ' below still advances by Length.
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, cmp.Transform.Position.x, cmp.LengthFull, 0, sup.isFlat, 0, 0)
                                    Else
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, currentLength, cmp.LengthFull, 0, sup.isFlat, 0, 0)
                                    End If
                                    hsb.addSimpleBlock(compSimpleBlock)
                                ElseIf cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.Rigid Then
                                    'Beam RigidPart
                                    Dim bsection As DeepExLink.BeamSectionDx = hsect.GetBeamSectionByType(0)
                                    Dim compSimpleBlock As ObbeNia.sSimpleBlock
                                    If cmp.usePosition Then
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, cmp.Transform.Position.x, cmp.Length, 0, sup.isFlat, 0, 0)
                                    Else
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, currentLength, cmp.Length, 0, sup.isFlat, 0, 0)
                                    End If
                                    hsb.addSimpleBlock(compSimpleBlock)
                                ElseIf cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.Adjustable Then
                                    'Beam AdjustablePart
                                    Dim bsection As DeepExLink.BeamSectionDx = hsect.GetBeamSectionByType(2)
                                    Dim compSimpleBlock As ObbeNia.sSimpleBlock
                                    If cmp.usePosition Then
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, cmp.Transform.Position.x, cmp.Length, 0, sup.isFlat, 0, 0)
                                    Else
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, currentLength, cmp.Length, 0, sup.isFlat, 0, 0)
                                    End If
                                    hsb.addSimpleBlock(compSimpleBlock)
                                ElseIf cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.JackConnector Then
                                    'Connector
                                    Dim JackConnector As StrutConnector = hsect.ConnectorStart
                                    ' Every JackConnector component is drawn from the section's
                                    ' start connector.
                                    Dim connSimpleBlock As ObbeNia.sSimpleBlock
                                    If cmp.usePosition Then
                                        connSimpleBlock = ConnectorToSimpleblock(cmp, JackConnector, cmp.Transform.Position.x)
                                    Else
                                        connSimpleBlock = ConnectorToSimpleblock(cmp, JackConnector, currentLength)
                                    End If
                                    hsb.addSimpleBlock(connSimpleBlock)

                                End If
                                If Not cmp.usePosition Then currentLength += cmp.Length
                            Next
                        Else
                            Dim bsection As DeepExLink.BeamSectionDx = dp.GlobalProjectDB.GetBeamSectionByTag(sup.BeamSectionTag)
                            If Not bsection Is Nothing Then
                                ' The start cut is (180 − AngleStartHor) Mod 360, and the end cut
                                ' is 180 + (AngleEndHor Mod 360), because Mod binds tighter than
                                ' +. For example, a start angle of 30 gives 150 and an end angle
                                ' of 390 gives 210. The block is then turned 180°.
                                Dim compSB As ObbeNia.sSimpleBlock = DxLinkWrapperClass.RenderDxf.Beams.renderWithCutsLegacy(bsection, 0, 0, 0, sup.getLfix, 0, LayerNames.LayerBeams, sup.isFlat, (180 - sup.AngleStartHor) Mod 360, 180 + sup.AngleEndHor Mod 360)
                                compSB.rotateAll(180)
                                hsb.addSimpleBlock(compSB)
                            End If
                        End If

                    Case 0
                        Dim poly As New ObbeNia.sPolylineType() With {
                            .closed = False,
                            .color = ObbeNia.sColors.Green,
                            .layer = LayerNames.LayerSupports
                        }
                        ' An open outline running bottom-left, up, across and down, leaving the
                        ' bottom edge at −Y/2 undrawn.
                        Dim ln1 As New ObbeNia.sVertexType(0, -sup.Dimension.y / 2, 0)
                        Dim ln2 As New ObbeNia.sVertexType(sup.Dimension.x, -sup.Dimension.y / 2, 0)
                        Dim ln3 As New ObbeNia.sVertexType(0, sup.Dimension.y / 2, 0)
                        Dim ln4 As New ObbeNia.sVertexType(sup.Dimension.x, sup.Dimension.y / 2, 0)
                        poly.addVertex(ln1)
                        poly.addVertex(ln3)
                        poly.addVertex(ln4)
                        poly.addVertex(ln2)
                        hsb.addPolyline(poly)
                    Case Else
                        Dim poly As New ObbeNia.sPolylineType() With {
                            .closed = False,
                            .color = ObbeNia.sColors.Yellow,
                            .layer = LayerNames.LayerSupports
                        }
                        Dim ln1 As New ObbeNia.sVertexType(0, -sup.Dimension.y / 2, 0)
                        Dim ln2 As New ObbeNia.sVertexType(sup.Dimension.x, -sup.Dimension.y / 2, 0)
                        Dim ln3 As New ObbeNia.sVertexType(0, sup.Dimension.y / 2, 0)
                        Dim ln4 As New ObbeNia.sVertexType(sup.Dimension.x, sup.Dimension.y / 2, 0)
                        poly.addVertex(ln1)
                        poly.addVertex(ln3)
                        poly.addVertex(ln4)
                        poly.addVertex(ln2)
                        hsb.addPolyline(poly)
                End Select
                If renderFrames Then
                    ' The band spans from +beamElev/2 down to −beamElev/2 along the support
                    ' length, with a circle of radius 1.6 at the origin.
                    hsb.addRectangle(0, beamElev / 2, sup.Dimension.x, -beamElev, LayerNames.LayerBeams).color = ObbeNia.sColors.Green
                    Dim circ As New ObbeNia.sCircleType(New ObbeNia.sVertexType(0, 0, 0), 1.6)
                    hsb.addCircle(circ)
                End If
                Return hsb
            End Function
            ''' <summary>
            ''' Draws a jack connector in side view as two mirrored six-point outlines overlapping
            ''' in the middle third, plus a centre circle. With D 0.6, Length 0.9 and StartLength 0,
            ''' the X stations are 0, 0.3, 0.6 and 0.9, the full height spans ±0.3 and the narrowed
            ''' part ±0.1; the circle sits at 0.45 with radius 0.09.
            ''' </summary>
            Public Shared Function ConnectorToSimpleblock(comp As DeepExLink.HydraulicComponentDx, scon As DeepExLink.StrutConnector, StartLength As Double) As ObbeNia.sSimpleBlock
                'Converts a strut connector into a simpleblock.
                Dim hsb As New ObbeNia.sSimpleBlock("CONNECTORS", "TEXT")
                Dim conn_Y As Double = -scon.D / 2
                'CNHydraulic section
                Dim pY1 As Double = scon.D / 3 - scon.D / 2
                Dim pY2 As Double = scon.D * 2 / 3 - scon.D / 2

                Dim pY5 As Double = scon.D / 2
                Dim pX1 As Double = StartLength
                Dim pX2 As Double = StartLength + comp.Length / 3
                Dim pX3 As Double = StartLength + comp.Length * 2 / 3
                Dim pX4 As Double = StartLength + comp.Length
                Dim P0base As New ObbeNia.sVertexType(pX1, conn_Y, 0)
                Dim P1base As New ObbeNia.sVertexType(pX2, conn_Y, 0)
                Dim P2base As New ObbeNia.sVertexType(pX3, pY1, 0)
                Dim P3base As New ObbeNia.sVertexType(pX3, pY2, 0)
                Dim P4base As New ObbeNia.sVertexType(pX2, pY5, 0)
                Dim P5base As New ObbeNia.sVertexType(pX1, pY5, 0)
                Dim conLnBaseO1 As New ObbeNia.sPolylineType
                conLnBaseO1.closed = False
                conLnBaseO1.layer = LayerNames.LayerSupports
                conLnBaseO1.addVertex(P0base)
                conLnBaseO1.addVertex(P1base)
                conLnBaseO1.addVertex(P2base)
                conLnBaseO1.addVertex(P3base)
                conLnBaseO1.addVertex(P4base)
                conLnBaseO1.addVertex(P5base)
                hsb.addEntity(conLnBaseO1, False)
                'CN cylinder
                P0base = New ObbeNia.sVertexType(pX4, conn_Y, 0)
                P1base = New ObbeNia.sVertexType(pX3, conn_Y, 0)
                P2base = New ObbeNia.sVertexType(pX2, pY1, 0)
                P3base = New ObbeNia.sVertexType(pX2, pY2, 0)
                P4base = New ObbeNia.sVertexType(pX3, pY5, 0)
                P5base = New ObbeNia.sVertexType(pX4, pY5, 0)
                Dim conLnBasel02 As New ObbeNia.sPolylineType
                conLnBasel02.closed = False
                conLnBasel02.layer = LayerNames.LayerSupports
                conLnBasel02.addVertex(P0base)
                conLnBasel02.addVertex(P1base)
                conLnBasel02.addVertex(P2base)
                conLnBasel02.addVertex(P3base)
                conLnBasel02.addVertex(P4base)
                conLnBasel02.addVertex(P5base)
                hsb.addEntity(conLnBasel02, False)
                'Add a circle at jack center....
                Dim Jackcenter As New ObbeNia.sCircleType(New ObbeNia.sVertexType(StartLength + comp.Length / 2, 0, 0), comp.Length / 10)
                Jackcenter.layer = LayerNames.LayerSupports
                hsb.addEntity(Jackcenter, False)

                Return hsb
            End Function

            ''' <summary>
            ''' Draws one component as a beam of the given length starting at startL along Y, with
            ''' end cuts of 180 minus the start angle and 180 plus the end angle. The side offset is
            ''' applied only when its size exceeds 1.5 (1.0 is ignored, while −2.0 moves the beam by
            ''' −2.0 in X), and the result is turned 180°.
            ''' </summary>
            Public Shared Function ComponentToSimpleBlock(bs As DeepExLink.BeamSectionDx, startL As Double, length As Double, sideOffset As Double, isRotated As Boolean, AngleStartHor As Double, AngleEndHor As Double) As ObbeNia.sSimpleBlock
                'Converts a hydraulic component to a simpleBlock.
                'We create a side view here with all the geometry of the support at horizontal position.
                Dim transferBeam As ObbeNia.sSimpleBlock = DxLinkWrapperClass.RenderDxf.Beams.renderWithCutsLegacy(bs, 0, startL, 0, length, 0, LayerNames.LayerBeams, isRotated, 180.0 - AngleStartHor, 180.0 + AngleEndHor)
                If Math.Abs(sideOffset) > 1.5 Then transferBeam.moveAll(sideOffset, 0, 0)
                transferBeam.rotateAll(180.0)
                Return transferBeam
            End Function
            ''' <summary>
            ''' A plan reference to the block named after the support's tag, at its plan position,
            ''' with rotation 180 − Rotation.x; for example, 30 gives 150.
            ''' </summary>
            Public Shared Function CreateSupportReference(ByRef sup As DeepExLink.SupportDx, blockName As String)
                Dim refPoint As New ObbeNia.sVertexType(sup.Transform.Position.x, sup.Transform.Position.y, 0)
                Dim suppRef As New ObbeNia.sBlockReference() With {
                    .BlockName = sup.Tag,
                    .Origin = refPoint,
                    .Rotation = -sup.Transform.Rotation.x + 180
                    }
                Return suppRef
            End Function
            ''' <summary>
            ''' Renders the support on side view.
            ''' </summary>
            ''' <param name="dp">The project database instance. The access to the wall template for the vertical concrete walls is demanded to this dataset.</param>
            ''' <param name="sup">Support instance</param>
            ''' <param name="RenderLabels">Determines wether to render labels or not. Not used.</param>
            ''' <param name="renderFrames">Renders the frames of the support placement.</param>
            ''' <param name="BaseItemTransform">The transform of the gphe.</param>
            ''' <param name="ShowingStartPT">Determines whether the start of end plate will be rendered.</param>
            Public Shared Function RenderSupportBlockSide(ByRef dp As DeepExLink.DeepExProject, ByRef sup As DeepExLink.SupportDx, RenderLabels As Boolean, renderFrames As Boolean, renderDisabled As Boolean, BaseItemTransform As TransformDx, ByRef ShowingStartPT As Boolean) As classEntitiesCollection
                Dim hsb As New classEntitiesCollection
                Dim renderType As Integer = sup.Type
                Select Case renderType
                    Case 0
                        'Waler support.
                        Dim pWidth As Double = sup.Dimension.y * 13
                        ' The default plate is a square of 13 × the support's Y size, replaced by
                        ' the start plate's b by h when that plate type is found; the marker
                        ' circle has radius 2 × Y.
                        Dim pHeight As Double = pWidth
                        Dim wp As DeepExLink.BearingPlateDX = dp.CurrentModel.GetBearingPlateType(sup.PlateTypeStartTag)
                        If Not wp Is Nothing Then
                            pHeight = wp.h
                            pWidth = wp.b
                        End If
                        'Create Rectangle
                        hsb.addRectangle(-pWidth / 2, -pHeight / 2, pWidth, pHeight, "SUPPORT_BEARING_PLATE")
                        Dim supportLocation As New ObbeNia.sVertexType()
                        hsb.addCircle(New ObbeNia.sCircleType(supportLocation, sup.Dimension.y * 2))
                    Case SupportDx.SupportType.Beam
                        Dim angleBeamZ As Double = BaseItemTransform.Rotation.z - sup.Transform.Rotation.z
                        'first: Is it beam or hydraulic?
                        Dim supSection As DeepExLink.BeamSectionDx = dp.GlobalProjectDB.GetBeamSectionByTag(sup.BeamSectionTag)
                        'process: render end plates. 
                        Dim insertP As New ObbeNia.sVertexType(0, 0, 0)
                        ' ShowingStartPT selects the start plate, and otherwise the end plate is
                        ' used; a plate type that is not found only omits the rectangle.
                        Dim plateType As String = sup.PlateTypeStartTag
                        If Not ShowingStartPT Then plateType = sup.PlateTypeEndTag
                        Dim bp As DeepExLink.BearingPlateDX = dp.CurrentModel.GetBearingPlateType(plateType)
                        If Not bp Is Nothing Then
                            hsb.addRectangle(-bp.b / 2, -bp.h / 2, bp.b, bp.h, "SUPPORT_BEARING_PLATE")
                        End If
                        If Not supSection Is Nothing Then
                            ' The cross-section is drawn at the origin with angle 0 and then
                            ' turned 180°.
                            Dim pBeam As ObbeNia.sSimpleBlock = DxLinkWrapperClass.RenderDxf.renderBeam(supSection.Type, supSection.H, supSection.Bf, supSection.Tf, supSection.Tw, supSection.Tp, insertP, 0, "SUPPORT_SECTION")
                            pBeam.rotateAll(180)
                            hsb.addSimpleBlock(pBeam)

                        End If
                    Case SupportDx.SupportType.SegmentToSegment
                        'do nothing
                End Select

                Return hsb
            End Function

            ''' <summary>
            ''' Returns a new plate carrying only the b and h of the support's plate type, placed at
            ''' the support's Z and at the side-view X of the chosen end. Returns Nothing when the
            ''' plate type is not found or the support links two segments. Waler supports always use
            ''' the start plate tag.
            ''' </summary>
            Public Shared Function GetSupportBearingPlateDX(ByRef dp As DeepExLink.DeepExProject, ByRef sup As SupportDx, ByRef seg As WallSegmentDx, BaseItemTransform As TransformDx, ByRef startPTN As Vertex, ByRef ShowingStartPT As Boolean) As BearingPlateDX

                'This function returns the support's bearing plate at the specific side and the specific support's location in the wall segment coordinate system.
                Dim V As Vertex = DxLinkWrapperClass.RenderDxf.Supports.CreateSupportReferenceVertexSide(sup, seg, startPTN, ShowingStartPT)
                Select Case sup.Type
                    Case 0
                        Dim wp As DeepExLink.BearingPlateDX = dp.CurrentModel.GetBearingPlateType(sup.PlateTypeStartTag)
                        If Not wp Is Nothing Then
                            Dim newWp As New BearingPlateDX With {
                                .h = wp.h,
                                .b = wp.b
                            }
                            newWp.Transform.Position.z = sup.Transform.Position.z
                            newWp.Transform.Position.x = V.X

                            Return newWp
                        End If
                    Case SupportDx.SupportType.Beam
                        Dim angleBeamZ As Double = BaseItemTransform.Rotation.z - sup.Transform.Rotation.z
                        'First: Determine the rotation of the gphe vs the supports transform.

                        Dim insertP As New ObbeNia.sVertexType(0, 0, 0)
                        Dim plateType As String = sup.PlateTypeStartTag
                        If Not ShowingStartPT Then plateType = sup.PlateTypeEndTag
                        Dim bp As DeepExLink.BearingPlateDX = dp.CurrentModel.GetBearingPlateType(plateType)
                        If Not bp Is Nothing Then
                            Dim newp As New BearingPlateDX With {
                                .h = bp.h,
                                .b = bp.b
                            }
                            newp.Transform.Position.z = sup.Transform.Position.z
                            newp.Transform.Position.x = V.X

                            Return newp
                        End If
                    Case SupportDx.SupportType.SegmentToSegment
                        Return Nothing
                End Select
                Return Nothing
            End Function

            ''' <summary>
            ''' Block reference for a support in the wall's side view: the chosen end (start
            ''' position or end point) is converted to segment-local coordinates and mapped so that
            ''' local X plus startPnt.X is horizontal and local Z plus startPnt.Y is vertical.
            ''' </summary>
            Public Shared Function CreateSupportReferenceSide(ByRef sup As SupportDx, ByRef wallseg As WallSegmentDx, ByRef startPnt As Vertex, IsStartPT As Boolean) As ObbeNia.sBlockReference
                'Resets the point in the wallsegment coordinate system.

                Dim startPTN As Vertex = wallseg.Transform.Position.Clone
                Dim endPTN As Vertex = wallseg.GetEndPoint().Clone
                Dim supportStart As Vertex
                If IsStartPT Then
                    supportStart = wallseg.TransformWorldCoordsToLocal(sup.Transform.Position).Clone
                Else
                    supportStart = wallseg.TransformWorldCoordsToLocal(sup.GetEndPoint()).Clone
                End If
                Dim project As Vertex
                'now we will calculate the projection of supportstart to the starPTN, end PTN
                GeometryHelpers.FindProjectionPointToLine(startPTN, endPTN, supportStart, project)

                'We provide distance of support origin from start PT.
                Dim distance As Double = Math.Sqrt((Math.Pow((project.X - supportStart.X), 2)) + (Math.Pow((project.y - supportStart.Y), 2)))
                'startpnt is the reference coordinates to get the real world's reference point.
                'This code might go wrong if Z is not coincident with 0.
                Dim refPoint As New ObbeNia.sVertexType(supportStart.X + startPnt.X, supportStart.z + startPnt.Y, 0)
                Dim suppRef As New ObbeNia.sBlockReference() With {
                    .BlockName = sup.Tag,
                    .Origin = refPoint
                    }
                Return suppRef
            End Function

            ''' <summary>
            ''' Same mapping as CreateSupportReferenceSide, returned as a vertex: startPnt.X is
            ''' added to local X and startPnt.Y to local Z, while local Y is kept as it is. The
            ''' input point is cloned before conversion.
            ''' </summary>
            Public Shared Function CreateSupportReferenceVertexSide(ByRef sup As SupportDx, ByRef wallseg As WallSegmentDx, ByRef startPnt As Vertex, IsStartPT As Boolean) As Vertex
                'Resets the point in the wallsegment coordinate system.

                Dim supportStart As Vertex
                If IsStartPT Then
                    supportStart = wallseg.TransformWorldCoordsToLocal(sup.Transform.Position.Clone)
                Else
                    supportStart = wallseg.TransformWorldCoordsToLocal(sup.GetEndPoint().Clone)
                End If
                supportStart.X += startPnt.X
                supportStart.z += startPnt.Y
                Return supportStart
            End Function
        End Class

        Public Class Wales
            ''' <summary>
            ''' Draws a wale in plan in its local frame. The frame shows one rectangle per hydraulic
            ''' component when there are two or more, or otherwise the whole wale with its start and
            ''' end offsets. The body is a beam with cut ends for line braces with beam or
            ''' one-distance sections, component beams for hydraulic sections, and each component
            ''' beam with square cuts for any other wale type.
            ''' </summary>
            Public Shared Function RenderWaleBlock(ByRef dp As DeepExLink.DeepExProject, ByRef wale As DeepExLink.WaleSegmentDx, RenderLabels As Boolean, renderFrames As Boolean) As classEntitiesCollection
                Dim hsb As New classEntitiesCollection
                If renderFrames Then
                    ' Components are laid out from OffsetStart onward, each advancing by its
                    ' Length; the band depth is Z/2.1 for Fix, Z/2.2 for Indicator and the full Z
                    ' otherwise, all measured downward from 0.
                    If wale.Components.GetHydraulicComponents().Count > 1 Then
                        Dim hcomp As List(Of DeepExLink.HydraulicComponentDx) = wale.Components.GetHydraulicComponents()
                        Dim currentLocation As Double = wale.OffsetStart
                        For Each cmp As DeepExLink.HydraulicComponentDx In hcomp
                            If cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.Fix Then
                                hsb.addRectangle(currentLocation, 0, cmp.Length, -wale.Dimension.z / 2.1, LayerNames.LayerWales).color = ObbeNia.sColors.Green
                            ElseIf cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.Indicator Then
                                hsb.addRectangle(currentLocation, 0, cmp.Length, -wale.Dimension.z / 2.2, LayerNames.LayerWales).color = ObbeNia.sColors.Green
                            ElseIf cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.JackConnector Then
                                hsb.addRectangle(currentLocation, 0, cmp.Length, -wale.Dimension.z / 1, LayerNames.LayerWales).color = ObbeNia.sColors.Yellow
                            Else
                                hsb.addRectangle(currentLocation, 0, cmp.Length, -wale.Dimension.z / 1, LayerNames.LayerWales).color = ObbeNia.sColors.LightGray
                            End If
                            currentLocation += cmp.Length
                        Next
                    Else
                        hsb.addRectangle(0, 0, wale.Dimension.x, -wale.Dimension.z, LayerNames.LayerWales).color = ObbeNia.sColors.Green
                        ' The start offset is shown in cyan from 0, and the end offset in yellow
                        ' measured back from the far end (negative width).
                        hsb.addRectangle(0, 0, wale.OffsetStart, -wale.Dimension.z, LayerNames.LayerWales).color = ObbeNia.sColors.Cyan
                        hsb.addRectangle(wale.Dimension.x, 0, -wale.OffsetEnd, -wale.Dimension.z, LayerNames.LayerWales).color = ObbeNia.sColors.Yellow
                    End If
                End If

                ' The wale section must exist, because its Type is read without a check for
                ' Nothing.
                Dim waleSection As DeepExLink.WaleSectionDx = dp.GlobalProjectDB.GetWaleSectionByTag(wale.WaleSectionTag)
                If wale.Type = DeepExLink.WaleSegmentDx.WaleType.HorizontalLineBrace Then
                    Select Case waleSection.Type
                        Case DeepExLink.WaleSectionDx.waletype.BeamSection
                            Dim bSection As DeepExLink.BeamSectionDx = dp.GlobalProjectDB.GetBeamSectionByTag(waleSection.BeamSectionTag)
                            Dim sXStart As Double = wale.OffsetStart
                            Dim sXEnd As Double = wale.OffsetEnd
                            ' Half of each extra length is taken off the drawn beam. Example: X
                            ' 10, offsets 0.5 and 0.5, and extra lengths 0.4 and 0.2 give holes of
                            ' −0.2 and −0.1 and a beam length of 10 − 1 − 0.2 − 0.1 = 8.7.
                            Dim waleHoleStart As Double = -wale.GetExtraLengthStart / 2
                            Dim waleHoleEnd As Double = -wale.GetExtraLengthEnd / 2
                            Dim sBeam As ObbeNia.sSimpleBlock = DxLinkWrapperClass.RenderDxf.Beams.renderWithCutsLegacy(bSection, 0, sXStart, 0, wale.Dimension.x - sXStart - sXEnd + waleHoleEnd + waleHoleStart, 0, LayerNames.LayerBeams, wale.isRotated, 180.0 - wale.AngleStartHor, 180.0 + wale.AngleEndHor)
                            ' The beam is moved half the wale's Z across and by the magnitude of
                            ' the start hole along, then turned 180°.
                            sBeam.moveAll(wale.Dimension.z / 2, -waleHoleStart, 0)
                            sBeam.rotateAll(180.0)
                            hsb.addSimpleBlock(sBeam)
                        Case DeepExLink.WaleSectionDx.waletype.OneDistance
                            'Simply render a frame.....
                            Dim beamSection As New DeepExLink.BeamSectionDx
                            ' One-distance sections are drawn with a new rectangular section of H
                            ' and Bf 1, through the same cut-end path as beam sections.
                            beamSection.Type = DeepExLink.BeamSectionDx.SectionType.Rectangular
                            beamSection.H = 1
                            beamSection.Bf = 1
                            Dim sXStart As Double = wale.OffsetStart
                            Dim sXEnd As Double = wale.OffsetEnd
                            Dim waleHoleStart As Double = -wale.GetExtraLengthStart / 2
                            Dim waleHoleEnd As Double = -wale.GetExtraLengthEnd / 2
                            Dim sBeam As ObbeNia.sSimpleBlock = DxLinkWrapperClass.RenderDxf.Beams.renderWithCutsLegacy(beamSection, 0, sXStart, 0, wale.Dimension.x - sXStart - sXEnd + waleHoleEnd + waleHoleStart, 0, LayerNames.LayerBeams, wale.isRotated, 180.0 - wale.AngleStartHor, 180.0 + wale.AngleEndHor)
                            sBeam.moveAll(wale.Dimension.z / 2, -waleHoleStart, 0)
                            sBeam.rotateAll(180.0)
                            hsb.addSimpleBlock(sBeam)
                        Case DeepExLink.WaleSectionDx.waletype.HydraulicSection
                            ' The hydraulic section is looked up with the wale's own section tag,
                            ' the same tag used for the wale section above.
                            Dim hsect As DeepExLink.HydraulicSectionDx = dp.GlobalProjectDB.GetHydraulicSectionByTag(wale.WaleSectionTag)
                            ' Half the section's maximum width is passed as the side offset of
                            ' sequential components, and it moves them only when it exceeds 1.5.
                            Dim hydWidth As Double = hsect.GetMaxWidth(wale.isRotated) / 2
                            Dim hydComp As List(Of DeepExLink.HydraulicComponentDx) = wale.Components.GetHydraulicComponents()
                            ' Placement starts at OffsetStart; positioned components keep their
                            ' own X and Y, while sequential ones follow the running length, which
                            ' advances by Length.
                            Dim currentLength As Double = wale.OffsetStart
                            For Each cmp As DeepExLink.HydraulicComponentDx In hydComp
                                If cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.Fix Then
                                    Dim bsection As DeepExLink.BeamSectionDx = hsect.GetBeamSectionByType(1)

                                    Dim compSimpleBlock As ObbeNia.sSimpleBlock
                                    If cmp.usePosition Then
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, cmp.Transform.Position.x, cmp.Length, cmp.Transform.Position.y, wale.isRotated, wale.AngleStartHor, wale.AngleEndHor)
                                    Else
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, currentLength, cmp.LengthFull, hydWidth, wale.isRotated, wale.AngleStartHor, wale.AngleEndHor)
                                    End If
                                    hsb.addSimpleBlock(compSimpleBlock)
                                ElseIf cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.Indicator Then
                                    Dim bsection As DeepExLink.BeamSectionDx = hsect.GetBeamSectionByType(3)

                                    Dim compSimpleBlock As ObbeNia.sSimpleBlock
                                    If cmp.usePosition Then
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, cmp.Transform.Position.x, cmp.LengthFull, cmp.Transform.Position.y, wale.isRotated, wale.AngleStartHor, wale.AngleEndHor)
                                    Else
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, currentLength, cmp.LengthFull, hydWidth, wale.isRotated, wale.AngleStartHor, wale.AngleEndHor)
                                    End If
                                    hsb.addSimpleBlock(compSimpleBlock)
                                ElseIf cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.Rigid Then
                                    'Beam RigidPart
                                    Dim bsection As DeepExLink.BeamSectionDx = hsect.GetBeamSectionByType(0)
                                    Dim compSimpleBlock As ObbeNia.sSimpleBlock
                                    If cmp.usePosition Then
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, cmp.Transform.Position.x, cmp.Length, cmp.Transform.Position.y, wale.isRotated, wale.AngleStartHor, wale.AngleEndHor)
                                    Else
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, currentLength, cmp.Length, hydWidth, wale.isRotated, wale.AngleStartHor, wale.AngleEndHor)
                                    End If
                                    hsb.addSimpleBlock(compSimpleBlock)
                                ElseIf cmp.Type = DeepExLink.HydraulicComponentDx.SteelComponentType.Adjustable Then
                                    'Beam AdjustablePart
                                    Dim bsection As DeepExLink.BeamSectionDx = hsect.GetBeamSectionByType(2)
                                    Dim compSimpleBlock As ObbeNia.sSimpleBlock
                                    If cmp.usePosition Then
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, cmp.Transform.Position.x, cmp.Length, cmp.Transform.Position.y, wale.isRotated, wale.AngleStartHor, wale.AngleEndHor)
                                    Else
                                        compSimpleBlock = ComponentToSimpleBlock(bsection, currentLength, cmp.Length, hydWidth, wale.isRotated, wale.AngleStartHor, wale.AngleEndHor)
                                    End If
                                    hsb.addSimpleBlock(compSimpleBlock)

                                End If
                                If Not cmp.usePosition Then currentLength += cmp.Length
                            Next
                    End Select

                Else
                    'Regular line brace or RC brace
                    For Each br As DeepExLink.BeamTypeDx In wale.Components.GetBeams
                        ' Every other wale type draws each component beam from the origin with
                        ' square cuts (180, 180), turned 180°.
                        Dim bsection As DeepExLink.BeamSectionDx = br.GetSection()
                        Dim sElemL As ObbeNia.sSimpleBlock = DxLinkWrapperClass.RenderDxf.Beams.renderWithCutsLegacy(bsection, 0, 0, 0, br.GetLength, 0, LayerNames.LayerBeams, False, 180, 180)
                        sElemL.rotateAll(180)
                        hsb.addSimpleBlock(sElemL)
                    Next
                End If
                Return hsb
            End Function

            ''' <summary>
            ''' Converts a beam component to a simpleblock
            ''' </summary>
            Public Shared Function ComponentToSimpleBlock(bs As DeepExLink.BeamSectionDx, startL As Double, length As Double, sideOffset As Double, isRotated As Boolean, AngleStartHor As Double, AngleEndHor As Double) As ObbeNia.sSimpleBlock
                'Converts a hydraulic component to a simpleBlock.
                'We create a side view here with all the geometry of the support at horizontal position.
                Dim transferBeam As ObbeNia.sSimpleBlock = DxLinkWrapperClass.RenderDxf.Beams.renderWithCutsLegacy(bs, 0, startL, 0, length, 0, LayerNames.LayerBeams, isRotated, 180.0 - AngleStartHor, 180.0 + AngleEndHor)
                If Math.Abs(sideOffset) > 1.5 Then transferBeam.moveAll(sideOffset, 0, 0)
                transferBeam.rotateAll(180.0)
                Return transferBeam
            End Function

            ''' <summary>
            ''' Draws a wale in the wall's side view. The frame is drawn when frames are on or the
            ''' wale is disabled, and a disabled wale draws nothing else. For a line brace with
            ''' section type 0, the wale's extent along the wall comes from its plan distance to the
            ''' segment start, shortened at each end by the depth of any wale connected there; the
            ''' extent is then split by the plate clip boxes and drawn piece by piece.
            ''' </summary>
            Public Shared Function RenderWaleBlockSide(ByRef dp As DeepExLink.DeepExProject, ByRef wale As DeepExLink.WaleSegmentDx, RenderLabels As Boolean, renderFrames As Boolean, renderDisabled As Boolean, ByRef rPLATEcuts As List(Of Object), ByRef refWallSegStart As Vertex) As classEntitiesCollection
                'Renders the waleSegment in homogeneous manner.
                'As gphe might have variable elevations, it is passed the world coordinates of the start point of the wall segment.
                Dim rectangleCutList As List(Of LineCutter.ClipBox) = LineCutter.ClipBox.ConvertFromOBJ(rPLATEcuts)
                Dim hsb As New classEntitiesCollection
                If renderFrames Or renderDisabled Then
                    Dim p1 As New ObbeNia.sVertexType(0, wale.Dimension.z / 2, 0)
                    Dim p2 As New ObbeNia.sVertexType(wale.Dimension.x, wale.Dimension.z / 2, 0)
                    Dim p3 As New ObbeNia.sVertexType(0, -wale.Dimension.z / 2, 0)
                    Dim p4 As New ObbeNia.sVertexType(wale.Dimension.x, -wale.Dimension.z / 2, 0)
                    Dim pline As New ObbeNia.sPolylineType With {
                        .closed = False,
                        .color = ObbeNia.sColors.Green,
                        .layer = LayerNames.LayerWales
                    }
                    pline.addVertex(p1)
                    pline.addVertex(p3)
                    pline.addVertex(p4)
                    pline.addVertex(p2)
                    hsb.addPolyline(pline)
                End If

                If Not renderDisabled Then
                    Dim waleSection As DeepExLink.WaleSectionDx = dp.GlobalProjectDB.GetWaleSectionByTag(wale.WaleSectionTag)
                    Dim waleSegmentGeometry As New LineCutter.CutLine()
                    If wale.Type = DeepExLink.WaleSegmentDx.WaleType.HorizontalLineBrace Then
                        Dim wsectionBeam As DeepExLink.BeamSectionDx = dp.GlobalProjectDB.GetBeamSectionByTag(waleSection.BeamSectionTag)
                        Select Case waleSection.Type
                            Case 0
                                Dim offsetStart As Double = 0
                                Dim offsetEnd As Double = 0
                                ' Connection type 0 at an end shortens the wale there by the
                                ' connected wale's Z size, when such a wale exists.
                                If wale.ConnectionTypeStart = 0 Then
                                    Dim connectedSegStart As DeepExLink.WaleSegmentDx = dp.CurrentModel.GetWaleConnectedAtStart(wale)
                                    If Not connectedSegStart Is Nothing Then offsetStart += connectedSegStart.Dimension.z
                                End If
                                If wale.ConnectionTypeEnd = 0 Then
                                    Dim connectedSegEnd As DeepExLink.WaleSegmentDx = dp.CurrentModel.GetWaleConnectedAtEnd(wale)
                                    If Not connectedSegEnd Is Nothing Then offsetEnd += connectedSegEnd.Dimension.z
                                End If
                                'Lets assume the wale is totally horizontal!!!!
                                waleSegmentGeometry.X1 = Math.Sqrt((Math.Pow(refWallSegStart.X - wale.Transform.Position.x, 2)) + (Math.Pow(refWallSegStart.Y - wale.Transform.Position.y, 2))) + offsetStart
                                ' The distance along the wall is the plan distance from the
                                ' segment start to the wale origin. For example, a segment start
                                ' at (0, 0) and a wale at (3, 4) give 5; with both offsets 0.3 and
                                ' a length of 6, the line runs from 5.3 to 10.7 at the wale's
                                ' elevation.
                                waleSegmentGeometry.X2 = waleSegmentGeometry.X1 + wale.Dimension.x - offsetStart - offsetEnd
                                waleSegmentGeometry.Y1 = wale.Transform.Position.z
                                waleSegmentGeometry.Y2 = waleSegmentGeometry.Y1
                                Dim WaleSegments As New List(Of LineCutter.CutLine)
                                WaleSegments = waleSegmentGeometry.CutLineFromHorizontalBlocks(rectangleCutList)
                                ' Pieces are drawn only when the cut yields more than one; each is
                                ' drawn from the block origin, taking only its length, X2 − X1,
                                ' from the piece.
                                If WaleSegments.Count > 1 Then
                                    For Each Segment As LineCutter.CutLine In WaleSegments
                                        Dim xl As Double = Segment.X1
                                        Dim xlf As Double = Segment.X2 - Segment.X1
                                        Dim sElemL As ObbeNia.sSimpleBlock = DxLinkWrapperClass.RenderDxf.Beams.renderWithCutsLegacy(wsectionBeam, 0, 0, 0, xlf, 0, LayerNames.LayerBeams, False, 180.0 - wale.AngleStartHor, 180.0 + wale.AngleEndHor)
                                        sElemL.rotateAll(180)
                                        hsb.addSimpleBlock(sElemL)
                                    Next
                                End If
                        End Select
                    Else
                        'Regular line brace or RC brace
                        'No testing is done here. We assume this is a line brace always...

                        For Each br As DeepExLink.BeamTypeDx In wale.Components.GetBeams
                            Dim bsection As DeepExLink.BeamSectionDx = br.GetSection()
                            Dim sElemL As ObbeNia.sSimpleBlock = DxLinkWrapperClass.RenderDxf.Beams.renderWithCutsLegacy(bsection, 0, 0, 0, br.GetLength, 0, LayerNames.LayerBeams, False, 180, 180)
                            sElemL.rotateAll(180)
                            hsb.addSimpleBlock(sElemL)
                        Next
                    End If

                End If

                Return hsb
            End Function

            ''' <summary>
            ''' Placed like a support reference: the tag is the block name, the origin is the plan
            ''' position, and the rotation is 180 − Rotation.x.
            ''' </summary>
            Public Shared Function CreateWaleReference(ByRef wale As WaleSegmentDx, blockName As String)
                Dim refPoint As New ObbeNia.sVertexType(wale.Transform.Position.x, wale.Transform.Position.y, 0)
                Dim waleRef As New ObbeNia.sBlockReference() With {
                    .BlockName = wale.Tag,
                    .Origin = refPoint,
                    .Rotation = -wale.Transform.Rotation.x + 180
                    }
                Return waleRef
            End Function

            ''' <summary>
            ''' In side view, the wale origin is local X plus startPnt.X horizontally and local Z
            ''' plus startPnt.Y vertically, as for supports.
            ''' </summary>
            Public Shared Function CreateWaleReferenceSide(ByRef wale As WaleSegmentDx, ByRef wallseg As WallSegmentDx, ByRef startPnt As Vertex, blockName As String)
                'Resets the coordinates of the wale segment to the wall segment coordinate systems.

                Dim relativelocation As Vertex = wallseg.TransformWorldCoordsToLocal(wale.Transform.Position)
                Dim waleRef As New ObbeNia.sBlockReference() With {
                    .BlockName = wale.Tag,
                    .Origin = New ObbeNia.sVertexType(relativelocation.x + startPnt.X, relativelocation.z + startPnt.Y, 0)
                    }
                Return waleRef
            End Function
        End Class

        Public Class Footings
            ''' <summary>
            ''' Draws a footing in plan: an optional green frame with a centre circle, the slab as a
            ''' rectangle spanning from half to one and a half times its X and Y size, and one dark
            ''' red rectangle per column at that column's own position and size.
            ''' </summary>
            Public Shared Function RenderFootingBlock(ByRef dp As DeepExLink.DeepExProject, ByRef FT As DeepExLink.FootingsDx, RenderLabels As Boolean, renderFrames As Boolean) As classEntitiesCollection
                Dim hsb As New classEntitiesCollection
                If renderFrames Then
                    'Create frame for footing
                    Dim p1 As New ObbeNia.sVertexType(0.5 * FT.FootingSlab.Dimension.x, 0.5 * FT.FootingSlab.Dimension.y, 0)
                    Dim p2 As New ObbeNia.sVertexType(1.5 * FT.FootingSlab.Dimension.x, 0.5 * FT.FootingSlab.Dimension.y, 0)
                    Dim p3 As New ObbeNia.sVertexType(1.5 * FT.FootingSlab.Dimension.x, 1.5 * FT.FootingSlab.Dimension.y, 0)
                    Dim p4 As New ObbeNia.sVertexType(0.5 * FT.FootingSlab.Dimension.x, 1.5 * FT.FootingSlab.Dimension.y, 0)
                    Dim pline As New ObbeNia.sPolylineType With {
                        .closed = False,
                        .color = ObbeNia.sColors.Green,
                        .layer = LayerNames.LayerWales
                    }
                    pline.addVertex(p1)
                    pline.addVertex(p2)
                    pline.addVertex(p3)
                    pline.addVertex(p4)
                    hsb.addPolyline(pline)

                    'Then centerpoint.
                    Dim circ As New ObbeNia.sCircleType(New ObbeNia.sVertexType(0, 0, 0), 0.75)
                    hsb.addEntity(circ)
                End If
                'Then create the slab.

                Dim simpleFootingBlock As New ObbeNia.sSimpleBlock("FOOTING_SLAB", "CONCRETE")
                ' The concrete object only carries the slab's X and Y into the rectangle's width
                ' and height.
                Dim concrete As New DeepExLink.ConcreteTypeDx
                concrete.Type = 1
                concrete.H = FT.FootingSlab.Dimension.x
                concrete.Bf = FT.FootingSlab.Dimension.y
                simpleFootingBlock.addRectangle(0.5 * FT.FootingSlab.Dimension.x, 0.5 * FT.FootingSlab.Dimension.y, concrete.H, concrete.Bf, "FOOTING_SLAB")
                hsb.addEntity(simpleFootingBlock)

                'Columns
                For Each collt As DeepExLink.WallItemDx In FT.Columns
                    Dim colSlab As New ObbeNia.sSimpleBlock("FOOTING_COL", "TEXT")
                    colSlab.addRectangle(collt.Transform.Position.x, collt.Transform.Position.y, collt.Dimension.x, collt.Dimension.y, "FOOTING_COLUMN")
                    Dim newentity As ObbeNia.sEntityGeneric = hsb.addEntity(colSlab)
                    newentity.color = ObbeNia.sColors.DarkRed
                Next
                Return hsb
            End Function

            ''' <summary>
            ''' Footing references rotate by +Rotation.z, whereas buildings use −Rotation.z, and
            ''' supports, wales and graphs use 180 − Rotation.x.
            ''' </summary>
            Public Shared Function CreateFootingReference(ByRef FT As FootingsDx, blockName As String)
                Dim refPoint As New ObbeNia.sVertexType(FT.Transform.Position.x, FT.Transform.Position.y, 0)
                Dim bdRef As New ObbeNia.sBlockReference() With {
                    .BlockName = FT.Tag,
                    .Origin = refPoint,
                    .Rotation = FT.Transform.Rotation.z
                    }
                Return bdRef
            End Function
        End Class

        Public Class Buildings
            ''' <summary>
            ''' Draws a building in plan: an optional frame from the origin to its X by Y size with
            ''' a centre circle, then each perimeter as an open polyline through its vertices;
            ''' vertex bulges are not carried over.
            ''' </summary>
            Public Shared Function RenderBuildingBlock(ByRef dp As DeepExLink.DeepExProject, ByRef BD As DeepExLink.BuildingDx, RenderLabels As Boolean, renderFrames As Boolean) As classEntitiesCollection
                Dim hsb As New classEntitiesCollection
                If renderFrames Then
                    'Create frame for building
                    Dim p1 As New ObbeNia.sVertexType(0, 0, 0)
                    Dim p2 As New ObbeNia.sVertexType(BD.Dimension.x, 0, 0)
                    Dim p3 As New ObbeNia.sVertexType(BD.Dimension.x, BD.Dimension.y, 0)
                    Dim p4 As New ObbeNia.sVertexType(0, BD.Dimension.y, 0)
                    Dim pline As New ObbeNia.sPolylineType With {
                        .closed = False,
                        .color = ObbeNia.sColors.Green,
                        .layer = LayerNames.LayerWales
                    }
                    pline.addVertex(p1)
                    pline.addVertex(p2)
                    pline.addVertex(p3)
                    pline.addVertex(p4)
                    pline.closed = False
                    hsb.addEntity(pline)

                    'Then centerpoint.
                    Dim circ As New ObbeNia.sCircleType(New ObbeNia.sVertexType(0, 0, 0), 0.75)
                    hsb.addEntity(circ)
                End If
                'Then create the building.

                For Each itm As DeepExLink.Polyline3D In BD.Perimeters
                    Dim pline As New ObbeNia.sPolylineType
                    For Each vtx As DeepExLink.PolylineVertexDx In itm.VertexList
                        pline.addVertex(New ObbeNia.sVertexType(vtx.x, vtx.y, vtx.z))
                    Next
                    pline.closed = False
                    hsb.addEntity(pline)
                Next
                Return hsb
            End Function

            ''' <summary>
            ''' The reference sits at the plan position with rotation −Rotation.z.
            ''' </summary>
            Public Shared Function CreateBuildingReference(ByRef BD As BuildingDx, blockName As String)
                Dim refPoint As New ObbeNia.sVertexType(BD.Transform.Position.x, BD.Transform.Position.y, 0)
                Dim bdRef As New ObbeNia.sBlockReference() With {
                    .BlockName = BD.Tag,
                    .Origin = refPoint,
                    .Rotation = -BD.Transform.Rotation.z
                    }
                Return bdRef
            End Function

        End Class

        Public Class Graphs
            ''' <summary>
            ''' Stacks one diagram per graph axis under a title showing the graph tag. Each diagram
            ''' is drawn against the graph's horizontal axis at width horDim, with height 11.25 and
            ''' text height 11; the first sits at Y 11.25 and each following one 96 higher.
            ''' </summary>
            Public Shared Function RenderGraphBlock(ByRef dp As DeepExLink.DeepExProject, ByRef graph As DeepExLink.GraphDx, horDim As Double, RenderLabels As Boolean, renderFrames As Boolean) As classEntitiesCollection
                Dim titleHeight As Double = 12 * 8
                Dim hsb As New classEntitiesCollection
                Dim headerTxt As New ObbeNia.sTextType(graph.Tag, 0, 1.125, 0, 2, LayerNames.LayerLabels, "TEXT")
                hsb.addEntity(headerTxt)
                Dim currY As Double = 12 * 11.25 / 12
                Dim axis As DeepExLink.GraphAxisDx = graph.GetHorizontalAxis()
                Dim iAxis As Integer
                For iAxis = 0 To graph.Axes.Count - 1
                    Dim currentAxis As DeepExLink.GraphAxisDx = graph.Axes(iAxis)
                    Dim pvrtx As New ObbeNia.sVertexType(0, currY, 0)
                    Dim graphRenderItem As List(Of ObbeNia.sSimpleBlock) = renderDiagram(pvrtx, currentAxis, axis, horDim, 12 * 11.25 / 12, 11, "GRAPH AXIS", True, True, True, True)
                    For Each simpGraphEntity As ObbeNia.sSimpleBlock In graphRenderItem
                        hsb.addEntity(simpGraphEntity)
                    Next
                    If renderFrames Then
                        ' The frame marker is added once per axis, always at the origin.
                        Dim circ As New ObbeNia.sCircleType(New ObbeNia.sVertexType(0, 0, 0), 4)
                        hsb.addEntity(circ)
                    End If
                    currY += titleHeight
                Next
                Return hsb
            End Function

            Public Shared Function RenderAxis(ByRef insPnt As ObbeNia.sVertexType, ByRef axis As GraphAxisDx, ByRef Laxis As GraphAxisDx, horDim As Double, txtHt As Double, layerName As String) As ObbeNia.sSimpleBlock
                Dim hsb As New ObbeNia.sSimpleBlock(layerName, "AXIS_translated")

                'By definition, the main property that enumerates the types of graphs is the horizontal variable.
                'We draw the axis with the specific scale.
                'Now, lets call for the dimensions and delimiters of the variables.
                renderDiagram(insPnt, axis, Laxis, horDim, 12 * 11.25 / 12, txtHt, "GRAPH_AXIS_translated", True, True, True, True)

                Return hsb
            End Function
            ''' <summary>
            ''' Auxiliary function to render graph axis scales. Unit independent.
            ''' </summary>
            ''' <param name="insPnt">Insertion point.</param>
            ''' <param name="minValue">Minimum scale value.</param>
            ''' <param name="maxValue">Maximum scale value.</param>
            ''' <param name="stepValue">Scale step value.</param>
            ''' <param name="horScale">Displayed scale dimension.</param>
            ''' <param name="axisLabel">Scale name.</param>
            ''' <param name="layerName">The layer name where the simpleblock will be rendered.</param>
            ''' <param name="style">Indicates the style of the unit text: 0 = above; 1 = below</param>
            Public Shared Function renderHorizontalScaleAxis(ByRef insPnt As ObbeNia.sVertexType, minValue As Integer, maxValue As Integer, stepValue As Integer, horScale As Double, txtHt As Double, axisLabel As String, layerName As String, style As Integer) As ObbeNia.sSimpleBlock
                Dim genSB As New ObbeNia.sSimpleBlock(layerName, "GRAPH_AXIS")

                Dim MinV As Integer = minValue
                Dim MaxV As Integer = maxValue
                Dim stepV As Integer = stepValue
                Dim axisSTartDim As Double = minValue \ stepValue * stepValue
                If axisSTartDim > minValue Then axisSTartDim -= stepValue
                Dim axisMAXDim As Double = maxValue \ stepValue * stepValue
                ' The baseline sits 11/2.5 × txtHt above insPnt (48.4 for txtHt 11) and spans from
                ' MinV × horScale to MaxV × horScale, measured from insPnt.x.
                Dim unitTranslated As Double = txtHt * 11 / 2.5
                Dim elevationBase As Double = insPnt.Y + unitTranslated
                Dim refPoint As New ObbeNia.sVertexType(insPnt.x, elevationBase, 0)
                Dim lftStartValue As Double = refPoint.x + MinV * horScale
                Dim lftEndValue As Double = refPoint.x + MaxV * horScale
                Dim elevationRef0 As New ObbeNia.slineType(lftStartValue, elevationBase, lftEndValue, elevationBase, "AXIS", "GRAPH_AXIS") 'Axis initialization
                genSB.addEntity(elevationRef0, False)

                'Now we will add the scale name.
                Dim TitlePoint0 As ObbeNia.sVertexType = elevationRef0.getMidPoint()
                ' The axis name is centred above the baseline, raised by 17/4.5 × txtHt, with text
                ' height 23/4.5 × txtHt.
                Dim axistitles0 As New ObbeNia.sTextType(axisLabel, TitlePoint0.x, TitlePoint0.y + txtHt * 17 / 4.5, txtHt * 23 / 4.5, 20, layerName, "GRAPH_AXIS") With {
                    .Alignment = 21
                }
                genSB.addEntity(axistitles0, False)

                'Now loop thru the stepValue
                Dim angelevHt As Double = txtHt * 11 / 11

                ' Ticks start at 1, not at MinV, and step by stepV: with a step of 20 and MaxV
                ' 100, they fall at 1, 21, 41, 61 and 81. Each has length txtHt and is labelled
                ' with its value followed by "m".
                For i As Integer = 1 To MaxV Step stepV
                    Dim stoyX As Double = refPoint.x + i * horScale
                    Dim svStart0 As New ObbeNia.slineType(stoyX, elevationBase, stoyX, elevationBase - angelevHt, "AXIS", "GRAPH_AXIS") 'Axis initialization
                    Dim stoyText As New ObbeNia.sTextType(i.ToString & "m", stoyX, elevationBase + txtHt * 0.8, txtHt, 20, layerName, "GRAPH_AXIS") With {
                        .Alignment = 21
                    }

                    genSB.addEntity(svStart0, False)
                    genSB.addEntity(stoyText, False)

                    If Not i = MaxV Then
                        ' Past every tick except one at MaxV, five small dashes of length txtHt/11
                        ' sit at steptX × j/6 for j = 8…12, where steptX = 2 × horScale × stepV;
                        ' with horScale 1 and step 20, that places them from 53.3 to 80 past the
                        ' tick.
                        Dim steptX As Double = horScale * stepV / 0.5

                        'Draws the small dashes of the scale
                        For j As Integer = 8 To 12
                            Dim stoyDash As New ObbeNia.slineType(stoyX + steptX * j / 6, elevationBase, stoyX + steptX * j / 6, elevationBase - angelevHt / 11, "AXIS", "GRAPH_AXIS")
                            genSB.addEntity(stoyDash, False)
                        Next
                    End If
                Next
                Return genSB
            End Function

            Public Shared Function getScaleWidth(minScale As Integer, maxScale As Integer) As Double
                Return maxScale - minScale
            End Function

            ''' <summary>
            ''' Returns drawing units per scale unit, and 1 when the bounds are equal instead of
            ''' dividing by zero; for example, 0 to 100 over a width of 200 gives 2.
            ''' </summary>
            Public Shared Function getScale(minScale As Integer, maxScale As Integer, availableWidth As Double) As Double
                Dim hWidth As Double = getScaleWidth(minScale, maxScale)
                If hWidth <> 0.0 Then
                    Return availableWidth / hWidth
                End If
                Return 1.0
            End Function

            Public Shared Function CreateGraphBlockReference(ByRef graph As DeepExLink.GraphDx, blockName As String)
                Dim refPoint As New ObbeNia.sVertexType(graph.Transform.Position.x, graph.Transform.Position.y, 0)
                Dim cbRef As New ObbeNia.sBlockReference() With {
                    .BlockName = graph.Tag,
                    .Origin = refPoint,
                    .Rotation = -graph.Transform.Rotation.x + 180
                    }
                Return cbRef
            End Function

            ''' <summary>
            ''' Draws one axis as a curve: an optional scale axis at insPnt, then a polyline through
            ''' the axis values. Wherever a value has a distinct "after" value, the curve gets a
            ''' second vertex and both values are labelled; style 0 adds a hatch under the curve.
            ''' Returns the scale block, when drawn, followed by the curve block.
            ''' </summary>
            Public Shared Function renderDiagram(ByRef insPnt As ObbeNia.sVertexType, ByRef axis As GraphAxisDx, ByRef Laxis As GraphAxisDx, availableWidth As Double, availableHeight As Double, txtHt As Double, layerName As String, flagRenderAxis As Boolean, flagRenderArrows As Boolean, flagRenderNegative As Boolean, flagRenderMinMax As Boolean) As List(Of ObbeNia.sSimpleBlock)
                Dim returnList As New List(Of ObbeNia.sSimpleBlock)
                Dim minScale As Integer = 0
                ' The available width becomes the maximum scale value after conversion to Integer,
                ' so the scale is the width divided by the rounded width: 100 gives exactly 1, and
                ' 100.4 gives 1.004.
                Dim maxScale As Integer = availableWidth
                Dim horStep As Integer = 20
                Dim refScale As Double = availableHeight
                Dim totSimpleBlock As New ObbeNia.sSimpleBlock(layerName, "GRAPHS")

                'Now the container has been created. We need to place the axis, save its location and pass it as reference vertex to the following calculations.
                Dim currentScale As Double = getScale(minScale, maxScale, availableWidth)
                Dim ptR As New ObbeNia.sVertexType(insPnt.x - minScale * currentScale, insPnt.y - refScale, 0)
                Dim pt0 As New ObbeNia.sVertexType(insPnt.x - minScale * currentScale, insPnt.y, 0)
                If flagRenderAxis Then
                    Dim newscaleaxis As ObbeNia.sSimpleBlock = renderHorizontalScaleAxis(pt0, minScale, maxScale, horStep, currentScale, txtHt, axis.Name, "X-GRAPH_AXIS", 0)
                    returnList.Add(newscaleaxis)
                End If

                'Now lets place the graph and calculate the total width.
                'For each defined variable of the axis type.
                'Max and min values are skipped.
                Dim graphAttributesOBJ As New GraphAttributes(Laxis, axis, Nothing, currentScale, availableHeight, refScale, True, flagRenderNegative, True)
                'Then draw its line.
                Dim graphLine As New ObbeNia.sPolylineType
                ' Index 0 is skipped, so the curve starts at value 1.
                For i As Integer = 1 To axis.Values.Count - 1
                    Dim pt1 As New ObbeNia.sVertexType(pt0.x + graphAttributesOBJ.GetXvalue(i), pt0.y + graphAttributesOBJ.GetYvalue(i), 0)
                    graphLine.addVertex(pt1)
                    If axis.hasBeforeAfterValues Then
                        Dim pt2 As New ObbeNia.sVertexType(pt0.x + graphAttributesOBJ.GetXvalue(i), pt0.y + graphAttributesOBJ.GetYvalueAfter(i), 0)
                        ' A step is drawn only when checkCoincidence with tolerance 0.02 reports
                        ' the before and after points as distinct; otherwise one vertex stands for
                        ' both.
                        If Not pt1.checkCoincidence(pt2, True, 0.02) Then
                            graphLine.addVertex(pt2)
                            Dim pleft As ObbeNia.sVertexType
                            Dim pright As ObbeNia.sVertexType
                            Dim leftNumber As String
                            Dim rightNumber As String
                            ' The point with the smaller X gets the left label, set to Alignment
                            ' 22; both labels show two decimals, and a label whose text is "-" is
                            ' left out.
                            If pt1.X < pt2.X Then
                                'pt1 is nearer to X = 0, the scale point is pt1
                                pleft = pt1
                                pright = pt2
                                leftNumber = String.Format("{0:0.00}", axis.GetValue(i))
                                rightNumber = String.Format("{0:0.00}", axis.GetAfterValue(i))
                            Else
                                'pt2 is nearer to X = 0, the scale point is pt2
                                pleft = pt2
                                pright = pt1
                                leftNumber = String.Format("{0:0.00}", axis.GetAfterValue(i))
                                rightNumber = String.Format("{0:0.00}", axis.GetValue(i))
                            End If
                            'render left text number
                            Dim sepHt As Double = txtHt / 2.5
                            Dim leftAx As New ObbeNia.sTextType(leftNumber, pleft.x, pleft.y - sepHt / 2.5, sepHt, 2, "PIPE_SCALE_LABEL", "X-GRAPH_AXIS") With {
                                    .Alignment = 22
                                    }
                            Dim rightAx As New ObbeNia.sTextType(rightNumber, pright.x, pright.y - sepHt / 2.5, sepHt, 2, "PIPE_SCALE_LABEL", "X-GRAPH_AXIS")

                            If Not leftAx.text = "-" Then totSimpleBlock.addEntity(leftAx, False)
                            If Not rightAx.text = "-" Then totSimpleBlock.addEntity(rightAx, False)
                        End If
                    End If
                Next
                totSimpleBlock.addEntity(graphLine, False)
                ' Style 0 closes the curve down to the baseline, from the last X back to pt0, so
                ' the hatch covers the area between the curve and the axis.
                If axis.Style = 0 Then
                    'Draw hatch.
                    Dim gHatch As New ObbeNia.sHatchType(graphLine)
                    gHatch.ShowBorder = True
                    gHatch._patternColorIndex = 54
                    gHatch.exportToDXF = True
                    gHatch.addVertex(New ObbeNia.sVertexType(pt0.x + graphAttributesOBJ.GetLastXvalue, pt0.y, 0))
                    gHatch.addVertex(New ObbeNia.sVertexType(pt0.x, pt0.y, 0))
                    totSimpleBlock.addEntity(gHatch, False)
                End If
                returnList.Add(totSimpleBlock)
                Return returnList
            End Function

        End Class


    End Class

    ' WallSectionDx.WallType holds Wall.WallType (WallDesign's wall type codes): 1 sheet pile,
    ' 2 secant pile, 3 tangent pile walls; the flat panel is the diaphragm (slurry) panel wall, 4.
    Public Enum PileType
        SheetPile = 1
        Secant = 2
        Tangent = 3
        FlatPanel = 4
    End Enum
End Class
