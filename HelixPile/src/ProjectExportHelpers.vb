Imports DeepExLink
Imports dxSectionTriangulator
Imports ObbeNiaMark2

Module ProjectExportHelpers

    ''' <summary>
    ''' Turns the in-memory ProjectModel, together with the global CountryLookup.Project3D state,
    ''' into a new DeepExProject. ExtractProject is the entry point: it sets mDB to the new
    ''' project's database and then runs every export step in a fixed order. Most steps are Shared
    ''' and receive both models as arguments, so they can also run on their own. The private steps
    ''' depend on mDB and mDesignSections, so they only work through an instance created by New and
    ''' driven by ExtractProject.
    ''' </summary>
    Public Class ModelExporter

        Private mWallPerimeters As List(Of WallModel.WallPerimeter)
        ''' <summary>
        ''' Index 0 drives both stage creation and the surface-section export. Project3D must
        ''' therefore contain at least one design section whose first wall has stage data.
        ''' </summary>
        Private mDesignSections As SummaryTableBuilder.DesignSection()
        Private mWalls As WallDesign.Wall()
        ''' <summary>
        ''' Set only by ExtractProject. ExportGlobalSettingsToProject, ExportLegacySurfacesToModel,
        ''' ExportWallTemplatesToProject and ExportWaleSectionsToProject write through it, so
        ''' calling them before ExtractProject fails on a Nothing reference.
        ''' </summary>
        Private mDB As DeepExRefTypeDatabase
        ''' <summary>
        ''' Shared, so setting it affects every exporter in the process until it is reset. When
        ''' True, the generated 3D surfaces are skipped, but the per-stage surface sections from
        ''' ExportLegacySurfacesToModel are still exported.
        ''' </summary>
        Public Shared SkipSimpleSurfaces As Boolean = False

        ''' <summary>
        ''' Each call reads GeneralInfo from Project3D again, so the Span conversions below always
        ''' use the current project's value.
        ''' </summary>
        Private Shared Function MyI() As ProjectInfoHelper.ProjectInfo2
            Return CountryLookup.Project3D.GeneralInfo
        End Function

        ''' <summary>
        ''' Reads the three Project3D collections once, at construction; later replacement of those
        ''' Project3D members is not seen by this exporter.
        ''' </summary>
        Public Sub New()
            Me.mWallPerimeters = CountryLookup.Project3D.WallPerimeters
            Me.mDesignSections = CountryLookup.Project3D.DesignSections
            Me.mWalls = CountryLookup.Project3D.Walls
        End Sub

        ''' <summary>
        ''' mDB must be assigned before the export sequence, because the first step already writes
        ''' extents and the unit system through it.
        ''' </summary>
        Public Function ExtractProject(ByRef dxMain As ProjectModel) As DeepExProject
            Dim oDeepExPro As New DeepExProject
            Me.mDB = oDeepExPro.GlobalProjectDB

            GenerateHoloProjectFromDeepFrame(oDeepExPro, dxMain)

            Return oDeepExPro
        End Function

        ''' <summary>
        ''' Order matters. Beam, hydraulic and wale sections and wall templates reach the database
        ''' before objects that refer to them by tag. Nodes come before perimeters and surfaces,
        ''' which resolve node tags. Stages come before every step that counts model.StagesList or
        ''' assigns active stages. Hydraulic sections precede wales, whose width is read from them.
        ''' Wales precede results, which look wale segments up by tag. The surface sections always
        ''' come from design section 0.
        ''' </summary>
        Private Sub GenerateHoloProjectFromDeepFrame(ByRef dxPro As DeepExProject, ByRef deepMAin As ProjectModel)

            ExportGlobalSettingsToProject(dxPro)
            ExportBeamSectionsToProject(dxPro, deepMAin)
            ExportConcreteSectionsToProject(dxPro, deepMAin)
            ExportHydraulicSectionsToProject(dxPro, deepMAin)
            ExportWaleSectionsToProject(dxPro, deepMAin)

            ExportWallTemplatesToProject(dxPro)

            ExportNodesToProject(dxPro, deepMAin)
            ExportStagesToModel(dxPro.CurrentModel, deepMAin)
            ExportPerimetersToProject(dxPro, deepMAin)
            ExportWalesToModel(dxPro, deepMAin)
            ExportSupportsToModel(dxPro.CurrentModel, deepMAin)
            ExportTopoPointsToModel(dxPro, deepMAin)

            If Not SkipSimpleSurfaces Then
                ExportSimple3dSurfacesToModel(dxPro, deepMAin)
            End If
            ExportLegacySurfacesToModel(dxPro.CurrentModel, 0)

            ExportFootingsToModel(dxPro.CurrentModel, deepMAin)

            ExportBuildingsToModel(dxPro.CurrentModel, deepMAin)
            ExportResultsToModel(dxPro, deepMAin)
            ExportBoringsToModel(dxPro, deepMAin)

            ExportTunnelsToModel(dxPro, deepMAin)
        End Sub

        ''' <summary>
        ''' Plain nodes and connector nodes go into one node database. GetNodeTag gets False for
        ''' plain nodes and True for connectors, the same flag that ExtractNodeTagsFromPerimeter3D
        ''' passes from IsVAR, so perimeter tags rebuilt later resolve to the nodes added here.
        ''' </summary>
        Public Shared Sub ExportNodesToProject(ByRef dxPro As DeepExProject, ByRef deepMAin As ProjectModel)
            If deepMAin.Nodes IsNot Nothing Then
                For ni As Integer = 0 To deepMAin.Nodes.Count - 1
                    Dim ndHolo As NodeTools.Node = deepMAin.Nodes(ni)
                    Dim node As New DeepExLink.NodeDx() With {.Name = ndHolo.Name, .Tag = LegacyProjectImporter.ProjectHelpers.GetNodeTag(ni, False)}
                    node.x = ndHolo.X
                    node.y = ndHolo.Y
                    node.z = ndHolo.Z
                    dxPro.GlobalProjectDB.AddNode(node)
                Next
            End If
            ' Connectors are optional. A Nothing list simply adds no connector nodes, as does a
            ' Nothing node list above.
            If deepMAin.Connectors IsNot Nothing Then
                For ni As Integer = 0 To deepMAin.Connectors.Count - 1
                    ' Each connector is cloned before use, and only its first Z entry becomes the
                    ' node height, matching NodeVarToVertexDX.
                    Dim ndVAR As GeometryHelpers.NodeWithLayers = deepMAin.Connectors(ni).Clone(True)
                    Dim node As New DeepExLink.NodeDx() With {.Name = ndVAR.Name, .Tag = LegacyProjectImporter.ProjectHelpers.GetNodeTag(ni, True)}
                    node.x = ndVAR.X
                    node.y = ndVAR.Y
                    node.z = ndVAR.Z(0)
                    dxPro.GlobalProjectDB.AddNode(node)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Segments are converted one by one and linked back to their perimeter by tag. The
        ''' perimeter is added to the model only after all its segments are in place.
        ''' </summary>
        Public Shared Sub ExportPerimetersToProject(ByRef dxPro As DeepExProject, ByRef deepMAin As ProjectModel)
            Dim pindex As Integer = 0
            For Each perHolo As WallModel.WallPerimeter In deepMAin.WallPerimeters
                Dim perDx As New DeepExLink.WallPerimeterDx With {.Tag = perHolo.Tag, .Name = perHolo.Name}

                ' Segment conversion also receives the parent perimeter and the whole project
                ' model, so it can read data beyond the segment itself.
                For si As Integer = 0 To perHolo.SEGS.Count - 1
                    Dim segHolo As WallModel.WallSegment = perHolo.SEGS(si)
                    Dim segDX As DeepExLink.WallSegmentDx = HelixPile.DxLinkWrapperClass.ConvertersToDxLink.WallSegmentToDx(segHolo, perHolo, deepMAin)
                    ' A True result from UpdateSegmentFromCachedString only writes a console line;
                    ' the segment is added to the perimeter either way.
                    If segHolo.UpdateSegmentFromCachedString(segDX, True) Then
                        System.Console.WriteLine("Equality Issue in segment " & segHolo.Tag & "H-distance")
                    End If
                    ' Set after conversion and the cached update, so whatever those produced, the
                    ' segment ends up pointing at its own perimeter's tag.
                    segDX.ParentPerimeterTag = perHolo.Tag
                    perDx.AddSegment(segDX)
                Next

                dxPro.CurrentModel.AddWallPerimeter(perDx)
                pindex += 1
            Next
        End Sub

        ''' <summary>
        ''' Stage indexes run from 0 up to the smaller of the section's stage count and
        ''' MaxNumberOfStages, both ends included, and take their names from the first wall of
        ''' design section 0. If MaxNumberOfStages is larger, the remaining indexes get generated
        ''' names. For example, a section stage count of 4 with a maximum of 6 creates stages 0 to 4
        ''' from the section and 5 and 6 generated, seven in all.
        ''' </summary>
        Private Sub ExportStagesToModel(ByRef model As SiteModelDx, ByRef dxMain As ProjectModel)
            Dim NumberSelectedStage As Integer = dxMain.MaxNumberOfStages
            ' Stages(si) is read up to index GetNumberOfStages, so that wall's stage array must
            ' reach that index.
            For si As Integer = 0 To Math.Min(mDesignSections(0).GetNumberOfStages, NumberSelectedStage)
                Dim stHolo As StageListHelpers.StageSettings = mDesignSections(0).Walls(0).Stages(si)
                Dim stTag As String = CStr(LegacyProjectImporter.ProjectHelpers.GetStageTagByIndex(si))
                model.CreateNewStage(stTag, stHolo.Name)
            Next
            If NumberSelectedStage > mDesignSections(0).GetNumberOfStages Then
                For si As Integer = mDesignSections(0).GetNumberOfStages + 1 To NumberSelectedStage
                    Dim stTag As String = CStr(LegacyProjectImporter.ProjectHelpers.GetStageTagByIndex(si))
                    model.CreateNewStage(stTag, "Satge" & CStr(si))
                Next
            End If
        End Sub

        ''' <summary>
        ''' nStages is the last stage index, taken from the model that ExportStagesToModel has
        ''' already filled. It goes to each element's ReturnListOfActiveStages so the returned list
        ''' fits the model's stages.
        ''' </summary>
        Public Shared Sub ExportSupportsToModel(ByRef model As SiteModelDx, ByRef DxMain As ProjectModel)
            Dim perimList As List(Of WallModel.WallPerimeter) = DxMain.WallPerimeters
            Dim dsList As SummaryTableBuilder.DesignSection() = DxMain.DesignSections

            ' Read once before any support is added; supports never add stages, so the count stays
            ' valid for the whole method.
            Dim nStages As Integer = model.StagesList.Count - 1
            Dim scount As Integer = 0
            For Each StrHolo As StrutHelpers.Strut In DxMain.Struts
                Dim stDx As SupportDx = GetSupportDXfromStrut3D(StrHolo, DxMain.Nodes, DxMain.Connectors, perimList, DxMain.Walers, DxMain)
                ' Struts the converter cannot place, because it did not get exactly two end nodes,
                ' come back as Nothing and are skipped.
                If stDx IsNot Nothing Then
                    model.AddSupport(stDx)
                    ' The active-stage list is applied by stage index; struts pass True as the
                    ' first argument, while anchors and slabs pass -1.
                    model.SetSupportActiveStagesByIndex(stDx, StrHolo.ReturnListOfActiveStages(True, nStages))
                    scount += 1
                End If
            Next

            For Each ancHOlo As AnchorModule2.Anchor In DxMain.Anchors
                ' Each anchor is converted inside its own Try, so an anchor that throws is dropped
                ' and the loop goes on with the next one.
                Try
                    Dim ancdX As SupportDx = GetSupportDXfromAnchor3D(ancHOlo, DxMain.Nodes, dsList, DxMain.Walers, perimList, DxMain)
                    If ancdX IsNot Nothing Then
                        ' Lfix is copied here because GetSupportDXfromAnchor3D reads it only for
                        ' the dip angle and does not store it on the support.
                        ancdX.Lfix = ancHOlo.Lfix
                        model.AddSupport(ancdX)
                        model.SetSupportActiveStagesByIndex(ancdX, ancHOlo.ReturnListOfActiveStages(-1, nStages))
                        scount += 1
                    End If
                Catch ex As Exception

                End Try
            Next
            ' GetSupportDXfromSlab3D always returns a support, so slab links need no Nothing
            ' check. The list itself may be Nothing, in which case it is skipped.
            If DxMain.DesignSectionLinks IsNot Nothing Then
                For Each slbHolo As SlabHelpers.Slab In DxMain.DesignSectionLinks
                    Dim slDx As SupportDx = GetSupportDXfromSlab3D(slbHolo, DxMain)
                    model.AddSupport(slDx)
                    model.SetSupportActiveStagesByIndex(slDx, slbHolo.ReturnListOfActiveStages(-1, nStages))
                    scount += 1
                Next
            End If
        End Sub

        ''' <summary>
        ''' Runs in two passes. The first converts each waler, copies tag links to neighbouring
        ''' walers and to its wall segment, and adds it to the model. The second needs every wale
        ''' already in the model, because it asks the model for neighbouring wales and the angles
        ''' between them. It uses these to set the horizontal end angles and offsets, then trims the
        ''' end joints by those offsets.
        ''' </summary>
        Public Shared Sub ExportWalesToModel(ByRef DxMain As DeepExLink.DeepExProject, ByRef DeepMain As ProjectModel)
            Dim model As SiteModelDx = DxMain.CurrentModel
            Dim perimList As List(Of WallModel.WallPerimeter) = DeepMain.WallPerimeters
            Dim nstages As Integer = model.StagesList.Count - 1
            ' Walers are visited by index because neighbour links are stored as indexes into this
            ' same list.
            For li As Integer = 0 To DeepMain.Walers.Count - 1
                Dim walHolo As WalerAnalysis.Waler = DeepMain.Walers(li)
                Dim WaleDX As DeepExLink.WaleSegmentDx
                Dim waleWidth As Double = 0
                ' Hydraulic walers read the hydraulic section added earlier by
                ' ExportHydraulicSectionsToProject (family 0, index WL_Index). Half its maximum
                ' width becomes the lateral position of every hydraulic component of the wale.
                If walHolo.WalerSectionType = 1 Then
                    Dim tagWaleSection As String = LegacyProjectImporter.ProjectHelpers.GetHydraulicSectionTag(walHolo.WL_Index, 0)
                    Dim phydDxSection As HydraulicSectionDx = DxMain.GlobalProjectDB.GetHydraulicSectionByTag(tagWaleSection)
                    waleWidth = phydDxSection.GetMaxWidth(walHolo.UseCustomAngle) / 2.0
                End If
                ' Cap-beam walers (section type 2) come back as Nothing and get no links, angles
                ' or stages.
                WaleDX = GetWaleSegmentDXfromWale3D(walHolo, DeepMain.Nodes, DeepMain.Connectors, perimList, DeepMain.Walers, waleWidth, DeepMain)
                If WaleDX IsNot Nothing Then
                    WaleDX.Tag = walHolo.Tag
                    ' -1 means no neighbour; any other value is used directly as an index into
                    ' Walers, so it must be in range.
                    If walHolo.StartWalerIndex > -1 Then
                        WaleDX.ConnectionTagStart = DeepMain.Walers(walHolo.StartWalerIndex).Tag
                    End If
                    If walHolo.EndWalerIndex > -1 Then
                        WaleDX.ConnectionTagEnd = DeepMain.Walers(walHolo.EndWalerIndex).Tag
                    End If
                    ' The wall link needs both a perimeter index and a segment index; if either is
                    ' -1, ConnectionTagWall keeps its default.
                    If (walHolo.WP_Index > -1) And (walHolo.WS_Index > -1) Then
                        WaleDX.ConnectionTagWall = DeepMain.WallPerimeters(walHolo.WP_Index).SEGS(walHolo.WS_Index).Tag
                    End If
                    WaleDX.ConnectionTypeStart = walHolo.ConnectionTypeToStartWaler
                    WaleDX.ConnectionTypeEnd = walHolo.ConnectionTypeToEndWaler
                    ' Rotation.y receives the azimuth the waler computes from design loads, design
                    ' sections and wall perimeters.
                    WaleDX.Transform.Rotation.y = walHolo.WaleSegment_AzAngle(DeepMain.DesignLoads, DeepMain.DesignSections, DeepMain.WallPerimeters)
                    model.AddWale(WaleDX)
                    model.SetWaleActiveStagesByIndex(WaleDX, walHolo.ReturnListOfActiveStages(-1, nstages))
                End If

            Next

            ' limitAngle bounds a band of normalized angles, from limitAngle up to a
            ' BinaryResources value minus limitAngle. Connection types 1 and 3 change an end angle
            ' only when the angle's magnitude lies in that band, and leave it unchanged otherwise.
            Dim limitAngle As Double = BinaryResources.GetDouble(96)
            For j As Integer = 0 To model.WalesList.Count - 1
                Dim WaleDx As WaleSegmentDx = model.WalesList(j)

                'Horizontal Projection
                Select Case WaleDx.ConnectionTypeStart

                    ' Type 1 shifts the end angle by a BinaryResources constant. If a previous
                    ' wale exists, the start offset becomes that wale's width measured at the new
                    ' angle.
                    Case 1
                        ' The angle is measured from the previous wale, so this needs the wale
                        ' connected at the start to be in the model already.
                        Dim ang As Double = model.GetWaleAngleFromPreviousNormalized(WaleDx)
                        If Math.Abs(ang) >= limitAngle And Math.Abs(ang) <= BinaryResources.GetDouble(90) - limitAngle Then
                            WaleDx.AngleStartHor = ang - BinaryResources.GetDouble(198)
                            Dim prevWale As WaleSegmentDx = model.GetWaleConnectedAtStart(WaleDx)
                            If prevWale IsNot Nothing Then
                                WaleDx.OffsetStart = prevWale.GetAngledWidth(WaleDx.AngleStartHor)
                            End If

                        End If

                    ' Type 2 splits the angle to the previous wale in half; for example, a
                    ' normalized angle of 30 gives AngleStartHor 15. No offset is set.
                    Case 2

                        Dim ang As Double = model.GetWaleAngleFromPreviousNormalized(WaleDx)
                        Dim waleangle As Double = ang / 2.0
                        WaleDx.AngleStartHor = waleangle
                        Dim prevWale As WaleSegmentDx = model.GetWaleConnectedAtStart(WaleDx)
                    ' Type 3 shifts the angle like type 1 but sets no offset; type 0 leaves the
                    ' start unchanged.
                    Case 3
                        Dim ang As Double = model.GetWaleAngleFromPreviousNormalized(WaleDx)
                        If Math.Abs(ang) >= limitAngle And Math.Abs(ang) <= BinaryResources.GetDouble(90) - limitAngle Then
                            WaleDx.AngleStartHor = ang - BinaryResources.GetDouble(198)
                        End If
                    Case 0

                End Select


                ' The end side repeats the start rules, using the angle to the next wale and the
                ' wale connected at the end.
                Select Case WaleDx.ConnectionTypeEnd
                    Case 1
                        ' Same band test as the start, so a wale can have one end adjusted and the
                        ' other left at its default.
                        Dim ang As Double = model.GetWaleAngleToNextNormalized(WaleDx)
                        If Math.Abs(ang) >= limitAngle And Math.Abs(ang) <= BinaryResources.GetDouble(90) - limitAngle Then
                            WaleDx.AngleEndHor = ang - BinaryResources.GetDouble(198)
                            Dim nextWale As WaleSegmentDx = model.GetWaleConnectedAtEnd(WaleDx)
                            If nextWale IsNot Nothing Then
                                WaleDx.OffsetEnd = nextWale.GetAngledWidth(WaleDx.AngleEndHor)
                            End If

                        End If
                    Case 2
                        Dim ang As Double = model.GetWaleAngleToNextNormalized(WaleDx)
                        Dim waleangle As Double = ang / 2.0
                        WaleDx.AngleEndHor = waleangle
                    Case 3
                        Dim ang As Double = model.GetWaleAngleToNextNormalized(WaleDx)
                        If Math.Abs(ang) >= limitAngle And Math.Abs(ang) <= BinaryResources.GetDouble(90) - limitAngle Then
                            WaleDx.AngleEndHor = ang - BinaryResources.GetDouble(198)
                        End If
                    Case 0

                End Select
                ' Called only after both ends are settled, because it reads OffsetStart and
                ' OffsetEnd.
                AdjustJointOffsets(WaleDx)

            Next

        End Sub

        ''' <summary>
        ''' Only type-4 hydraulic components are trimmed: the first one met loses OffsetStart, and
        ''' every later one loses OffsetEnd. GetWaleSegmentDXfromWale3D adds a type-4 pin joint
        ''' first and last. If the component list keeps that order, the start joint shrinks by the
        ''' start offset and the end joint by the end offset; for example, joints of 0.5 and 0.5
        ''' with offsets 0.1 and 0.2 become 0.4 and 0.3. A wale with no type-4 components is left
        ''' unchanged.
        ''' </summary>
        Public Shared Sub AdjustJointOffsets(walePart As WaleSegmentDx)
            Dim hydrComponentsList As List(Of HydraulicComponentDx) = walePart.Components.GetHydraulicComponents
            Dim first As Boolean = True

            ' Components are visited in the order GetHydraulicComponents returns them, which
            ' decides which joint counts as first.
            For Each hydcmp As HydraulicComponentDx In hydrComponentsList
                If hydcmp.Type = 4 Then

                    If first Then
                        hydcmp.Length -= walePart.OffsetStart
                    Else
                        hydcmp.Length -= walePart.OffsetEnd
                    End If
                    first = False
                End If
            Next
        End Sub


        ''' <summary>
        ''' Maps the 2D extents into 3D with y fixed at 0: Left and Bottom become the minimum
        ''' corner's x and z, and Right and Top the maximum corner's. The section's vertical axis
        ''' therefore lands on z.
        ''' </summary>
        Private Sub ExportGlobalSettingsToProject(ByRef dxPro As DeepExProject)
            mDB.ProjectExtends.ExtendsMin = New Vertex(CountryLookup.Project3D.GeneralInfo.Left, 0, CountryLookup.Project3D.GeneralInfo.Bottom)
            mDB.ProjectExtends.ExtendsMax = New Vertex(CountryLookup.Project3D.GeneralInfo.Right, 0, CountryLookup.Project3D.GeneralInfo.Top)

            ' The unit system is copied as it is; sizes elsewhere are scaled with Span or
            ' convDXtoBig, not converted by this setting.
            mDB.GlobalSettings.UnitSystem = CountryLookup.Project3D.GeneralInfo.UnitSystem
        End Sub

        ''' <summary>
        ''' Builds one surface section per stage from the 2D surface lines of one design section,
        ''' and adds it both to the database and to the matching model stage. ExtractProject passes
        ''' index 0.
        ''' </summary>
        Private Sub ExportLegacySurfacesToModel(ByRef model As SiteModelDx, designsecindex As Integer)
            Dim legacysection As SummaryTableBuilder.DesignSection = mDesignSections(designsecindex)
            Dim LeftWall As WallSegmentDx = LegacyProjectImporter.ProjectHelpers.ExtractLegacyWallData(legacysection.Walls(0).MyWall)
            ' Stored as start z minus length; for example, a wall starting at z 100 with length 30
            ' gives 70.
            Dim leftWallD As Double = LeftWall.GetStartPoint.z - LeftWall.GetLength
            Dim RightWalld As Double
            ' The right-wall value is computed only when the section uses a right wall; otherwise
            ' RightWalld stays 0 and is never written.
            If legacysection.UseRightWall Then
                Dim RightWall As WallSegmentDx = LegacyProjectImporter.ProjectHelpers.ExtractLegacyWallData(legacysection.Walls(1).MyWall)
                RightWalld = RightWall.GetStartPoint.z - RightWall.GetLength
            End If

            ' Runs from 0 to GetNumberOfStages inclusive, but stops once the model has no stage at
            ' that index, so the model's stage count also caps the number of sections.
            For staindex As Integer = 0 To legacysection.GetNumberOfStages
                If staindex > model.StagesList.Count - 1 Then Exit For
                Dim currentstage As StageDx = model.StagesList(staindex)
                ' The tag is the word Surface followed by the stage index formatted with a decoded
                ' format string; Name repeats it.
                Dim sectionTag As String = "Surface" & staindex.ToString(TextDecoder.Decode("", 57982))
                Dim neoSurface As New SurfaceSectionDx With {.Tag = sectionTag, .Name = sectionTag}
                Dim exLayer As SurfaceSectionDx.SurfaceSectionItemDx
                ' First item: the left surface line, capped at its start only, at position 0.
                exLayer = New SurfaceSectionDx.SurfaceSectionItemDx With {.CapStart = True, .CapEnd = False, .Positioning = 0, .SurfaceCategory = 0}
                ' DataPoint X and Y go straight into vertex x and y; no Span scaling is applied
                ' here.
                For Each pt As GraphDrawing2.DataPoint In legacysection.Walls(0).Stages(staindex).LeftSurface
                    exLayer.SurfaceLine.AddVertex(New Vertex(pt.X, pt.Y))
                Next

                neoSurface.SectionItems.Add(exLayer)
                neoSurface.WallDepthLeft = leftWallD


                ' Without a right wall, the second item is the last one, so it gets position 2 and
                ' an end cap. With a right wall it sits in the middle, uncapped at position 1, and
                ' the right wall's own right surface becomes a third, uncapped item at position 2.
                Dim Rightpositioning As Integer = 2
                Dim RightCap As Boolean = True
                If legacysection.UseRightWall Then
                    Rightpositioning = 1
                    RightCap = False
                End If
                ' The second item is always read from the first wall's right surface, even when a
                ' right wall exists.
                exLayer = New SurfaceSectionDx.SurfaceSectionItemDx With {.CapStart = False, .CapEnd = RightCap, .Positioning = Rightpositioning, .SurfaceCategory = 0}
                For Each pt As GraphDrawing2.DataPoint In legacysection.Walls(0).Stages(staindex).RightSurface
                    exLayer.SurfaceLine.AddVertex(New Vertex(pt.X, pt.Y))
                Next
                neoSurface.SectionItems.Add(exLayer)
                If legacysection.UseRightWall Then
                    Dim curRlayer As New SurfaceSectionDx.SurfaceSectionItemDx With {.CapStart = False, .CapEnd = False, .Positioning = 2, .SurfaceCategory = 0}
                    For Each pt As GraphDrawing2.DataPoint In legacysection.Walls(1).Stages(staindex).RightSurface
                        curRlayer.SurfaceLine.AddVertex(New Vertex(pt.X, pt.Y))
                    Next
                    neoSurface.SectionItems.Add(curRlayer)
                    neoSurface.WallDepthRight = RightWalld
                End If
                ' The section is registered in the database and also attached to the current
                ' stage.
                Me.mDB.AddSurfaceSection(neoSurface)
                currentstage.AddSurfaceSection(neoSurface)
            Next
        End Sub

        ''' <summary>
        ''' Wall sections and templates are not built here; they come ready-made from
        ''' Project3D.DxLink and are added through mDB, so ExtractProject must have set it.
        ''' </summary>
        Private Sub ExportWallTemplatesToProject(ByRef dxPro As DeepExProject)
            For Each wSection As WallSectionDx In CountryLookup.Project3D.DxLink.GetSectionsAsList
                mDB.AddWallSection(wSection)
            Next

            For Each wTemp As WallTemplateDx In CountryLookup.Project3D.DxLink.GetTemplatesAsList
                mDB.AddWallTemplate(wTemp)
            Next
        End Sub

        ''' <summary>
        ''' Two families of hydraulic sections share GetHydraulicSectionTag: Connectors2 entries use
        ''' family 0 and Hangers use family 1. Wales look up family 0 by WL_Index and struts look up
        ''' family 1 by SP_Index, so positions in these lists must line up with those indexes.
        ''' </summary>
        Public Shared Sub ExportHydraulicSectionsToProject(ByRef dxPro As DeepExProject, ByRef deepMain As ProjectModel)

            ' Connectors2 must not be Nothing; an empty list adds no family-0 sections.
            For si As Integer = 0 To deepMain.Connectors2.Count - 1
                Dim hydHolo As BeamJackModule.JackBeam = deepMain.Connectors2(si)
                Dim sectionTAG As String = LegacyProjectImporter.ProjectHelpers.GetHydraulicSectionTag(si, 0)
                Dim hydraulicDX As New HydraulicSectionDx
                hydraulicDX.Tag = sectionTAG

                ' For Connectors2 entries, each of the four beams comes from its own source
                ' section, with sizes scaled by Span in DeepEXBeamToHoloBeamSection.
                Dim mainDX As BeamSectionDx = DeepEXBeamToHoloBeamSection(hydHolo.PrimaryBeam)
                Dim innerDX As BeamSectionDx = DeepEXBeamToHoloBeamSection(hydHolo.JackBeamA)
                Dim outerDX As BeamSectionDx = DeepEXBeamToHoloBeamSection(hydHolo.JackBeamB)
                Dim transDX As BeamSectionDx = DeepEXBeamToHoloBeamSection(hydHolo.SecondaryBeam)
                ' The same four fixed tags are used in every hydraulic section, one per beam role,
                ' so they are unique only within one section.
                mainDX.Tag = "BeamMain" : innerDX.Tag = "BeamInner"
                outerDX.Tag = "BeamOuter" : transDX.Tag = "BeamTransition"
                hydraulicDX.BeamMain = mainDX : hydraulicDX.BeamInner = innerDX
                hydraulicDX.BeamOuter = outerDX : hydraulicDX.BeamTransition = transDX
                dxPro.GlobalProjectDB.AddHydraulicSection(hydraulicDX)
            Next

            ' Hangers are visited by index so the family-1 tag matches the SP_Index a strut later
            ' uses to find its section.
            For si As Integer = 0 To deepMain.Hangers.Count - 1
                Dim kickHolo As StrutModel.Strut = deepMain.Hangers(si)
                Dim sectionTAG As String = LegacyProjectImporter.ProjectHelpers.GetHydraulicSectionTag(si, 1)
                Dim hydraulicDX As New HydraulicSectionDx
                hydraulicDX.Tag = sectionTAG

                ' For hangers, all four beams start from the same main strut section. Inner and
                ' outer then get square sizes, with H and Bf both equal to their multiplier times
                ' Span; for example, DhydInner 0.2 and Span 1000 give an inner beam of 200 by 200.
                ' The transition beam keeps the main section's sizes.
                Dim mainDX As BeamSectionDx = DeepEXBeamToHoloBeamSection(kickHolo.MainStrutSection.BeamData)
                Dim innerDX As BeamSectionDx = DeepEXBeamToHoloBeamSection(kickHolo.MainStrutSection.BeamData)
                'Inner Compartment Dimensions
                innerDX.H = kickHolo.DhydInner * MyI().Span
                innerDX.Bf = innerDX.H
                Dim outerDX As BeamSectionDx = DeepEXBeamToHoloBeamSection(kickHolo.MainStrutSection.BeamData)
                outerDX.H = kickHolo.Dhydraulic * MyI().Span
                outerDX.Bf = outerDX.H
                Dim transDX As BeamSectionDx = DeepEXBeamToHoloBeamSection(kickHolo.MainStrutSection.BeamData)
                mainDX.Tag = "BeamMain" : innerDX.Tag = "BeamInner"
                outerDX.Tag = "BeamOuter" : transDX.Tag = "BeamTransition"
                hydraulicDX.BeamMain = mainDX : hydraulicDX.BeamInner = innerDX
                hydraulicDX.BeamOuter = outerDX : hydraulicDX.BeamTransition = transDX
                ' Connector plates are first scaled by Span from the hanger's connector data. D
                ' and B are then overwritten with innerDX.H times a BinaryResources factor, so the
                ' connector follows the inner compartment, not the stored width and depth.
                Dim ConStart As New StrutConnector With {.B = kickHolo.StartConnector.Width * MyI().Span, .D = kickHolo.StartConnector.Depth * MyI().Span, .Id = kickHolo.StartConnector.ID, .tP = kickHolo.StartConnector.PlateThickness * MyI().Span, .Type = kickHolo.StartConnector.Type, .PlateCountStrut = kickHolo.StartConnector.Npl_Strut, .PlateCountWall = kickHolo.StartConnector.Npl_Start}

                ConStart.D = innerDX.H * BinaryResources.GetDouble(17) : ConStart.B = ConStart.D
                Dim constop As New StrutConnector With {.B = kickHolo.EndConnector.Width * MyI().Span, .D = kickHolo.EndConnector.Depth * MyI().Span, .Id = kickHolo.EndConnector.ID, .tP = kickHolo.EndConnector.PlateThickness * MyI().Span, .Type = kickHolo.EndConnector.Type, .PlateCountStrut = kickHolo.EndConnector.Npl_Strut, .PlateCountWall = kickHolo.EndConnector.Npl_Start}
                ' The end connector follows the same rule, so both ends are sized from the inner
                ' compartment.
                constop.D = innerDX.H * BinaryResources.GetDouble(17) : constop.B = constop.D
                hydraulicDX.ConnectorStart = ConStart
                hydraulicDX.ConnectorEnd = constop
                dxPro.GlobalProjectDB.AddHydraulicSection(hydraulicDX)
            Next


        End Sub

        ''' <summary>
        ''' Writes three families of beam sections. Corners entries go under family 1 by list index,
        ''' steel design loads (type 0) under family 2 by design-load index, and covered walls from
        ''' Project3D under family 3 by wall Tag. Struts, wale sections and GetBeamsFromWallSection
        ''' build the same tags, so those indexes and tags must agree.
        ''' </summary>
        Public Shared Sub ExportBeamSectionsToProject(ByRef dxPro As DeepExProject, ByRef deepMain As ProjectModel)
            For bi As Integer = 0 To deepMain.Corners.Count - 1
                Dim beamHolo As SteelBeamXml.SteelBeamSection = deepMain.Corners(bi).BeamData
                Dim tag As String = LegacyProjectImporter.ProjectHelpers.GetBeamSectionTag(bi, 1)
                Dim _BeamSecDx As BeamSectionDx = DeepEXBeamToHoloBeamSection(beamHolo)
                _BeamSecDx.Tag = tag
                ' Every family is written through UpdateBeamSection, not an add call.
                dxPro.GlobalProjectDB.UpdateBeamSection(_BeamSecDx)
            Next
            ' The family-2 index is the design-load position, not a count of steel loads, so
            ' concrete loads leave gaps in the numbering.
            For wi As Integer = 0 To deepMain.DesignLoads.Count - 1
                If deepMain.DesignLoads(wi).Type = 0 Then
                    Dim beamHolo As SteelBeamXml.SteelBeamSection = deepMain.DesignLoads(wi).BM
                    Dim tag As String = LegacyProjectImporter.ProjectHelpers.GetBeamSectionTag(wi, 2)
                    Dim _BeamSecDx As BeamSectionDx = DeepEXBeamToHoloBeamSection(beamHolo)
                    _BeamSecDx.Tag = tag
                    dxPro.GlobalProjectDB.UpdateBeamSection(_BeamSecDx)
                End If
            Next
            ' Walls come from Project3D, not from deepMain, and only wall type classes flagged
            ' HasCover get a section.
            For bi As Integer = 0 To CountryLookup.Project3D.Walls.Length - 1
                If WallTypeCatalog.WallTypeClasses(CountryLookup.Project3D.Walls(bi).WallTypeClassIndex).HasCover Then
                    Dim beamHolo As SteelBeamXml.SteelBeamSection = CountryLookup.Project3D.Walls(bi).Beam
                    Dim tag As String = LegacyProjectImporter.ProjectHelpers.GetBeamSectionTag(CountryLookup.Project3D.Walls(bi).Tag, 3)
                    Dim _BeamSecDx As BeamSectionDx = DeepEXBeamToHoloBeamSection(beamHolo)
                    _BeamSecDx.Tag = tag
                    dxPro.GlobalProjectDB.UpdateBeamSection(_BeamSecDx)
                End If
            Next


        End Sub

        Private Sub ExportConcreteSectionsToProject(ByRef dxPro As DeepExProject, ByRef deepMain As ProjectModel)
            For ci As Integer = 0 To deepMain.DesignLoads.Count - 1
                If deepMain.DesignLoads(ci).Type = 1 Then
                    Dim conHolo As SectionModule.ConcreteSection = deepMain.DesignLoads(ci).SL
                    Dim tag As String = LegacyProjectImporter.ProjectHelpers.GetConcreteSectionTag(ci, 2)
                    Dim conDX As ConcreteTypeDx = DeepEXConcSectionToHoloConcSection(conHolo)
                    conDX.Tag = tag
                End If
            Next

        End Sub

        ''' <summary>
        ''' Every design load becomes a wale section tagged by its index, whatever its type.
        ''' Clearance is scaled by Span; BeamCount, the cap-beam flag, name, type and Beta are
        ''' copied unchanged.
        ''' </summary>
        Private Sub ExportWaleSectionsToProject(ByRef dxPro As DeepExProject, ByRef deepMain As ProjectModel)
            For wi As Integer = 0 To deepMain.DesignLoads.Count - 1
                Dim walHolo As WaleSectionModule.WaleSection = deepMain.DesignLoads(wi)
                ' The wale tag comes from the design-load index, the same index
                ' GetWaleSegmentDXfromWale3D later reads from WL_Index.
                Dim waleSecDX As New WaleSectionDx With {.Tag = LegacyProjectImporter.ProjectHelpers.GetWaleSectionTag(wi), .BeamCount = walHolo.nBeams, .Clearance = walHolo.Cclear * MyI().Span, .isCapBeam = walHolo.IsCapBeam, .Name = walHolo.Name, .Type = walHolo.Type, .VerticalRotation = walHolo.Beta}

                Select Case deepMain.DesignLoads(wi).Type
                    ' Steel points at the family-2 beam tag from ExportBeamSectionsToProject and
                    ' sets a fixed transverse angle from BinaryResources.
                    Case 0
                        waleSecDX.BeamSectionTag = LegacyProjectImporter.ProjectHelpers.GetBeamSectionTag(wi, 2)
                        waleSecDX.useMultipleBeams = walHolo.UseMultipleBeams
                        waleSecDX.TransverseAngle = BinaryResources.GetDouble(198)

                    ' Concrete points at the family-2 concrete tag, forces single-beam mode and
                    ' embeds a converted concrete component.
                    Case 1
                        waleSecDX.ConcreteSectionTag = LegacyProjectImporter.ProjectHelpers.GetConcreteSectionTag(wi, 2)
                        waleSecDX.useMultipleBeams = False

                        Dim conSecDx As ConcreteTypeDx = DeepEXConcSectionToHoloConcSection(deepMain.DesignLoads(wi).SL)
                        waleSecDX.Components.AddComponent(conSecDx)
                    ' Type 2 keeps only the fields set in the initializer above.
                    Case 2
                End Select
                'Add the Wale Template To the Database
                Me.mDB.AddWaleSection(waleSecDX)
            Next
        End Sub

        ''' <summary>
        ''' Copies x, y and z of each vertex in polyline order; bulge data is dropped, and an empty
        ''' polyline gives an empty list.
        ''' </summary>
        Public Shared Function GetVectorListFromPolyline(ByRef holoPolyline As ObbeNia.sPolylineType) As List(Of ObbeNiaMark2.sVector3)
            Dim VectorList As New List(Of ObbeNiaMark2.sVector3)
            For Each vert As ObbeNia.sPolylineVertexType In holoPolyline.vertex
                Dim vtx As New ObbeNiaMark2.sVector3(vert.x, vert.y, vert.z)
                VectorList.Add(vtx)
            Next
            Return VectorList
        End Function

        ''' <summary>
        ''' Only the first topo surface contributes points, and only when it has a point collection;
        ''' the other topo surfaces feed the surface export.
        ''' </summary>
        Public Shared Sub ExportTopoPointsToModel(ByRef dxPro As DeepExProject, ByRef deepMain As ProjectModel)
            Dim model As SiteModelDx = dxPro.CurrentModel
            ' AndAlso keeps TopoSurfaces(0) from being read when the list is empty.
            If deepMain.TopoSurfaces.Count > 0 AndAlso (deepMain.TopoSurfaces(0).TopoPoints IsNot Nothing) Then

                Dim TopoCollection As ObbeNiaMark2.TopoPointCollection = deepMain.TopoSurfaces(0).TopoPoints
                model.AddTopoPointCollection(TopoCollection.Points)
            End If

        End Sub

        ''' <summary>
        ''' Rebuilds every surface from scratch. It clears existing surfaces, takes an outer
        ''' perimeter from topo surface 0 and, for each stage, inner perimeters from the later topo
        ''' surfaces of type 1. It then makes one initial terrain surface and one category-2 surface
        ''' per stage, and finally gives each stage the initial surface plus its own. TopoSurfaces
        ''' must hold at least one entry.
        ''' </summary>
        Public Shared Sub ExportSimple3dSurfacesToModel(ByRef dxPro As DeepExProject, ByRef deepMain As ProjectModel)
            Dim model As SiteModelDx = dxPro.CurrentModel
            ' Both the database and the model's surfaces are cleared, so calling this twice does
            ' not pile up surfaces.
            dxPro.GlobalProjectDB.ResetSurfaces()
            dxPro.CurrentModel.ClearAllSurfaces()

            ' The outer perimeter is read before the count check below, which is why topo surface
            ' 0 must exist.
            Dim IniOuterperimeter As SurfacePerimeter = Extract3dSurfaceOuterPerimeter(deepMain.TopoSurfaces(0), deepMain.Perimeters)
            Dim listinnerPerimeters As New List(Of SurfacePerimeter)
            ' Filled stage by stage and, within a stage, in topo-surface order. Entry i equals
            ' stage i's perimeter only when exactly one type-1 surface exists; entry 0 is always
            ' stage 0 of the first type-1 surface.
            If deepMain.TopoSurfaces.Count > 1 Then
                For si As Integer = 0 To model.StagesList.Count - 1
                    For pj As Integer = 1 To deepMain.TopoSurfaces.Count - 1
                        If deepMain.TopoSurfaces(pj).Type = 1 Then
                            listinnerPerimeters.Add(Extract3dSurfaceInnerPerimeterAtStage(deepMain.TopoSurfaces(pj), deepMain.Perimeters, si))
                        End If
                    Next

                Next
            End If

            'A-create initial surface
            Dim SurfaceCounter As Integer = 0
            ' Stays Nothing when neither path below produces an initial surface, and stages then
            ' receive only their own surface. SurfaceCounter, declared above, gives each new
            ' surface the next GetSurfaceTagByIndex tag.
            Dim initialSurface As SurfaceDx = Nothing
            Dim initialOffset As Double = 0
            ' initialOffset is minus the y dimension of the first segment of the first wall
            ' perimeter; if that lookup throws, it stays 0.
            Try
                initialOffset = -model.GetWallPerimeterByIndex(0).GetWallSegmentByIndex(0).Dimension.y
            Catch ex As Exception

            End Try
            ' One entry per edge of the inner perimeter, holding the vertices where the initial
            ' terrain is cut along that edge. The stage loop later stitches entry vi onto edge vi
            ' of each wall surface.
            Dim tins As New List(Of List(Of ObbeNiaMark2.Dtm.sDtmVertexL))
            ' Nothing is built unless the model has a stage 0.
            If model.GetStageByIndex(0) IsNot Nothing Then
                Dim iniOutlineDTM As ObbeNiaMark2.Dtm.sDtmLite = Nothing
                ' Terrain-point path, taken when OptionFlagA is set and the model has point
                ' collections. Otherwise the triangulator path builds the initial surface from
                ' perimeter nodes.
                If CountryLookup.Project3D.OptionFlagA And dxPro.CurrentModel.PointCollections.Count > 0 Then
                    deepMain.TopoSurfaces(0).GetDtm()
                    Dim terrainPoints As List(Of ObbeNiaMark2.Entities.sTopoPoint) = dxPro.CurrentModel.ActivePoints.Points
                    Dim iniPPerimeter As ObbeNia.sPolylineType = Nothing
                    If listinnerPerimeters IsNot Nothing AndAlso listinnerPerimeters.Count > 0 Then
                        ' Only the first inner perimeter, which is stage 0 of the first type-1
                        ' surface, shapes the initial terrain.
                        iniPPerimeter = GeneratePolylineFromSurfacePerimeter(dxPro, listinnerPerimeters(0))
                        iniPPerimeter.closed = True
                    End If
                    Dim iniOffsetPerimet As ObbeNia.sPolylineType = Nothing
                    If iniPPerimeter IsNot Nothing Then
                        ' The offset is applied only when its magnitude exceeds a BinaryResources
                        ' threshold; below it, the unshifted perimeter is used.
                        If Math.Abs(initialOffset) > BinaryResources.GetDouble(480) Then
                            iniOffsetPerimet = iniPPerimeter.calcOffset(initialOffset)
                        Else
                            iniOffsetPerimet = iniPPerimeter
                        End If
                        iniOffsetPerimet.closed = True

                    End If
                    Dim iniDTM As ObbeNiaMark2.Dtm.sDtm
                    ' With a stored initial surface, topo surface 0's own DTM is used; otherwise a
                    ' new one is triangulated from the model's active topo points.
                    If deepMain.InitialSurface IsNot Nothing Then
                        iniDTM = deepMain.TopoSurfaces(0).GetDtm
                    Else
                        iniDTM = New ObbeNiaMark2.Dtm.sDtm
                        iniDTM.importFromTopoPoints(terrainPoints)
                        iniDTM.Triangulate()
                    End If

                    ' Each offset edge, wrapping from the last vertex back to the first through
                    ' Mod, splits the DTM along that line. The returned cut vertices go into tins
                    ' at the edge's index.
                    If iniOffsetPerimet IsNot Nothing Then
                        Dim offsetVerticesList As List(Of ObbeNiaMark2.sVector3) = GetVectorListFromPolyline(iniOffsetPerimet)
                        For si As Integer = 0 To offsetVerticesList.Count - 1
                            Dim nv1 As New ObbeNiaMark2.Dtm.sDtmVertexL
                            nv1.x = offsetVerticesList(si).x : nv1.y = offsetVerticesList(si).y : nv1.Name = "Cut" & CStr(si)
                            Dim nv2 As New ObbeNiaMark2.Dtm.sDtmVertexL
                            nv2.x = offsetVerticesList((si + 1) Mod offsetVerticesList.Count).x : nv2.y = offsetVerticesList((si + 1) Mod offsetVerticesList.Count).y : nv2.Name = "Cut" & CStr(si + 1)
                            tins.Add(iniDTM.SplitByLine(nv1, nv2, True, True, False))
                        Next
                        ' After the edge splits, the whole offset polygon is split into the DTM as
                        ' well.
                        iniDTM.SplitByPolygon(GetVectorListFromPolyline(iniOffsetPerimet), True)
                    End If
                    ' This copy has triangles inside the offset perimeter switched off and those
                    ' outside switched on, and becomes the initial surface.
                    Dim iniDTMlite As ObbeNiaMark2.Dtm.sDtmLite = iniDTM.generateDTMlite
                    iniDTMlite.normalizeTriangles(True)
                    If iniOffsetPerimet IsNot Nothing Then
                        SetTriangleActivationInsidePerimeter(iniDTMlite, iniOffsetPerimet, False)
                    End If

                    'add initial surface
                    Dim NewSurface As New SurfaceDx With {.Tag = CStr(LegacyProjectImporter.ProjectHelpers.GetSurfaceTagByIndex(SurfaceCounter)), .SurfaceCategory = 0, .Terrain = iniDTMlite}
                    NewSurface.Name = NewSurface.Tag
                    initialSurface = NewSurface
                    SurfaceCounter += 1 : dxPro.GlobalProjectDB.AddSurface(initialSurface)

                    ' A second copy of the same DTM gets the opposite activation, inside on and
                    ' outside off; the stage loop uses it as stage 0's category-2 surface.
                    iniOutlineDTM = iniDTM.generateDTMlite
                    iniOutlineDTM.normalizeTriangles(True)

                    If iniOffsetPerimet IsNot Nothing Then
                        SetTriangleActivationInsidePerimeter(iniOutlineDTM, iniOffsetPerimet, True)
                    End If
                Else
                    ' Triangulator path: the outer bound comes from the outer perimeter's nodes,
                    ' and an initial surface is made only when the first inner perimeter has at
                    ' least two node tags.
                    Dim GeneratorInit As New HelixPile.ObbeNia.deepSectionGenerator

                    'Create Outer perimeter Polyline
                    Dim IniOuterExtrusion As ObbeNia.sPolylineType = AddNodesToTriangleGenerator(dxPro, GeneratorInit, IniOuterperimeter)
                    ' The outer polyline is used as returned, without closing or offset.
                    GeneratorInit.outerBound = IniOuterExtrusion
                    'Create Inner Offset Perimeter Polyline
                    If listinnerPerimeters.Count > 0 AndAlso listinnerPerimeters(0).NodeTags.Count > 1 Then

                        ' The inner perimeter is offset by initialOffset; its generator points
                        ' keep their node tag names at the offset positions.
                        Dim IniinerExtrusion As ObbeNia.sPolylineType = AddNodesWithOffsetToTriangleGenerator(dxPro, GeneratorInit, listinnerPerimeters(0), initialOffset)
                        IniinerExtrusion.closed = True

                        ' Simple-DTM mode is switched on only in this branch, so without an inner
                        ' perimeter the generator is built but never triangulated.
                        GeneratorInit.generateSimpleDTM = True
                        Dim iniDTMvisual As ObbeNiaMark2.Dtm.sDtmLite = GenerateDTM(GeneratorInit, SurfaceCounter)

                        iniDTMvisual.normalizeTriangles(True)

                        ' Here tins gets only the two end points of each offset edge, without
                        ' elevation, instead of cut vertices from a split.
                        For pi As Integer = 0 To IniinerExtrusion.vertex.Count - 1
                            Dim nv1 As New ObbeNiaMark2.Dtm.sDtmVertexL
                            nv1.x = IniinerExtrusion.vertex(pi).x : nv1.y = IniinerExtrusion.vertex(pi).y
                            Dim nv2 As New ObbeNiaMark2.Dtm.sDtmVertexL
                            nv2.x = IniinerExtrusion.vertex((pi + 1) Mod IniinerExtrusion.vertex.Count).x : nv2.y = IniinerExtrusion.vertex((pi + 1) Mod IniinerExtrusion.vertex.Count).y
                            tins.Add(New List(Of ObbeNiaMark2.Dtm.sDtmVertexL)(New ObbeNiaMark2.Dtm.sDtmVertexL() {nv1, nv2}))
                        Next

                        ' Triangles inside the inner offset perimeter are switched off, leaving
                        ' the ring between the outer and inner bounds active.
                        SetTriangleActivationInsidePerimeter(iniDTMvisual, IniinerExtrusion, False)

                        Dim NewSurface As New SurfaceDx With {.Tag = CStr(LegacyProjectImporter.ProjectHelpers.GetSurfaceTagByIndex(SurfaceCounter)), .SurfaceCategory = 0, .Terrain = iniDTMvisual}
                        NewSurface.Name = NewSurface.Tag
                        initialSurface = NewSurface
                        SurfaceCounter += 1 : dxPro.GlobalProjectDB.AddSurface(initialSurface)
                    End If
                End If

                ' Builds one category-2 surface per existing stage. Stage 0 reuses iniOutlineDTM
                ' from the terrain-point path. Any other stage, and stage 0 on the triangulator
                ' path, gets a new DTM. Its inner boundary is the inner perimeter offset by
                ' initialOffset times one BinaryResources factor, and its outer boundary is offset
                ' from that by initialOffset times another.
                Dim SurfaceList As New List(Of SurfaceDx)
                For i As Integer = 0 To model.StagesList.Count - 1
                    If model.GetStageByIndex(i) IsNot Nothing Then

                        Dim wallSurface As SurfaceDx
                        ' iniOutlineDTM is set only on the terrain-point path, so on the
                        ' triangulator path stage 0 also gets a newly generated surface.
                        If i = 0 And iniOutlineDTM IsNot Nothing Then
                            Dim NewSurface As New SurfaceDx With {.Tag = CStr(LegacyProjectImporter.ProjectHelpers.GetSurfaceTagByIndex(SurfaceCounter)), .SurfaceCategory = 2, .Terrain = iniOutlineDTM}
                            NewSurface.Name = NewSurface.Tag
                            wallSurface = NewSurface
                        Else
                            Dim GeneratorOuter As New HelixPile.ObbeNia.deepSectionGenerator

                            'Create Inner Offset Perimeter Polyline
                            Dim IniinerExtrusion As ObbeNia.sPolylineType
                            ' Once any inner perimeter exists, listinnerPerimeters(i) is read for
                            ' every stage i, so the list must hold at least one entry per stage.
                            If listinnerPerimeters.Count > 0 Then
                                ' The offset perimeter is also kept as an auxiliary polyline of
                                ' the generator, alongside the outer bound derived from it.
                                IniinerExtrusion = AddNodesWithOffsetToTriangleGenerator(dxPro, GeneratorOuter, listinnerPerimeters(i), initialOffset * BinaryResources.GetDouble(247))
                                If IniinerExtrusion IsNot Nothing Then
                                    GeneratorOuter._auxPolylines.Add(IniinerExtrusion)
                                    GeneratorOuter.outerBound = IniinerExtrusion.calcOffset(initialOffset * BinaryResources.GetDouble(16))
                                    GeneratorOuter.generateSimpleDTM = True
                                End If
                            End If

                            ' GenerateDTM never returns Nothing, so the stitching below always has
                            ' a vertex and triangle list to extend.
                            Dim wallDTM As ObbeNiaMark2.Dtm.sDtmLite = GenerateDTM(GeneratorOuter, SurfaceCounter)
                            ' Stitches the cut curves into the wall DTM one inner edge at a time.
                            ' For edge vi, both end points are appended at the stage perimeter's
                            ' elevation, followed by clones of the cut vertices stored for edge
                            ' vi. Triangles then fan from the edge's first end point: one per
                            ' consecutive pair of cut vertices, plus a closing triangle from that
                            ' end point through the last appended vertex to the edge's second end
                            ' point. Each new vertex and triangle takes the current list count as
                            ' its id.
                            If tins.Count > 0 And IniinerExtrusion IsNot Nothing Then
                                For vi As Integer = 0 To IniinerExtrusion.vertex.Count - 1
                                    Dim v1 As New ObbeNiaMark2.Dtm.sDtmVertexL
                                    v1.x = IniinerExtrusion.vertex(vi).x : v1.y = IniinerExtrusion.vertex(vi).y : v1.z = listinnerPerimeters(i).Elevation
                                    v1.id = wallDTM.vertexList.Count
                                    Dim v1A As ObbeNiaMark2.Dtm.sDtmVertexL = v1
                                    wallDTM.vertexList.Add(v1A)
                                    Dim nextVertexIndex As Integer = (vi + 1) Mod IniinerExtrusion.vertex.Count
                                    Dim v2 As New ObbeNiaMark2.Dtm.sDtmVertexL
                                    v2.x = IniinerExtrusion.vertex(nextVertexIndex).x : v2.y = IniinerExtrusion.vertex(nextVertexIndex).y : v2.z = listinnerPerimeters(i).Elevation
                                    v2.id = wallDTM.vertexList.Count
                                    Dim v2A As ObbeNiaMark2.Dtm.sDtmVertexL = v2
                                    wallDTM.vertexList.Add(v2A)

                                    'cut curve
                                    Dim oldcount As Integer = wallDTM.vertexList.Count
                                    ' Example: with the edge end points at positions n and n+1 and
                                    ' three cut vertices at n+2 to n+4, the fan adds (n+2, n+3, n)
                                    ' and (n+3, n+4, n), and the closing triangle is (n, n+4,
                                    ' n+1). Edges beyond the number of tins entries get no cut
                                    ' vertices.
                                    If vi < tins.Count Then
                                        For Each cutVertex As ObbeNiaMark2.Dtm.sDtmVertexL In tins(vi)
                                            Dim cutVert As ObbeNiaMark2.Dtm.sDtmVertexL = cutVertex.getClone
                                            cutVert.id = wallDTM.vertexList.Count
                                            wallDTM.vertexList.Add(cutVert)
                                        Next
                                    End If

                                    For vci As Integer = oldcount + 1 To wallDTM.vertexList.Count - 1
                                        Dim nTri As New ObbeNiaMark2.Dtm.sDtmTriangleL With {.v0 = vci - 1, .v1 = vci, .v2 = v1A.id, .id = wallDTM.triangleList.Count, .isActive = True}
                                        wallDTM.triangleList.Add(nTri)

                                    Next
                                    'Last Triangle
                                    Dim nTri2 As New ObbeNiaMark2.Dtm.sDtmTriangleL With {.v0 = v1A.id, .v1 = wallDTM.vertexList.Count - 1, .v2 = v2A.id, .id = wallDTM.triangleList.Count, .isActive = True}
                                    wallDTM.triangleList.Add(nTri2)


                                Next

                            End If

                            ' Triangles inside the outer offset bound are switched on and those
                            ' outside off, trimming anything produced beyond it.
                            If IniinerExtrusion IsNot Nothing Then
                                Dim IniZerpOutfset As ObbeNia.sPolylineType = IniinerExtrusion.calcOffset(initialOffset * BinaryResources.GetDouble(16))
                                SetTriangleActivationInsidePerimeter(wallDTM, IniZerpOutfset, True)
                            End If

                            ' Normalized after stitching, so the added fan triangles are
                            ' normalized along with the generated ones.
                            wallDTM.normalizeTriangles(True)
                            Dim NewSurface As New SurfaceDx With {.Tag = CStr(LegacyProjectImporter.ProjectHelpers.GetSurfaceTagByIndex(SurfaceCounter)), .SurfaceCategory = 2, .Terrain = wallDTM}
                            NewSurface.Name = NewSurface.Tag
                            wallSurface = NewSurface
                        End If

                        SurfaceList.Add(wallSurface)
                        ' Each stage surface goes into the database and into SurfaceList, and
                        ' SurfaceCounter advances only for stages that exist.
                        dxPro.GlobalProjectDB.AddSurface(wallSurface)
                        SurfaceCounter += 1

                    End If
                Next


                ' Each stage gets the shared initial surface, when there is one, and the wall
                ' surface at its own position in SurfaceList. Stages beyond SurfaceList's length
                ' get neither.
                For i As Integer = 0 To model.StagesList.Count - 1
                    Dim stg As StageDx = model.StagesList(i)
                    If SurfaceList.Count > i Then
                        If initialSurface IsNot Nothing Then
                            stg.AddSurface(initialSurface)
                        End If
                        If SurfaceList(i) IsNot Nothing Then
                            stg.AddSurface(SurfaceList(i))
                        End If
                    End If

                Next
            End If
        End Sub

        Public Shared Sub ExportFull3dSurfacesToModel(ByRef dxPro As DeepExProject, ByRef deepMain As ProjectModel)

        End Sub

        ''' <summary>
        ''' Expects every tag to resolve to a node; AddNodesToTriangleGenerator, by contrast, skips
        ''' tags without one. All vertices share the perimeter's elevation, and callers set closed
        ''' themselves.
        ''' </summary>
        Public Shared Function GeneratePolylineFromSurfacePerimeter(ByRef dxPro As DeepExProject, ByRef perimeter As SurfacePerimeter) As ObbeNia.sPolylineType
            Dim newPline As New ObbeNia.sPolylineType
            For i As Integer = 0 To perimeter.NodeTags.Count - 1
                Dim node As Vertex = dxPro.GlobalProjectDB.GetNodeByTag(perimeter.NodeTags(i))
                Dim nVertex As New ObbeNia.sVertexType(node.x, node.y, perimeter.Elevation)
                newPline.addVertex(nVertex)
            Next

            Return newPline
        End Function

        ''' <summary>
        ''' Each resolved node is added twice: as a vertex of the returned boundary polyline, and as
        ''' a topo point named by its tag in the generator. Both use the perimeter's elevation.
        ''' </summary>
        Public Shared Function AddNodesToTriangleGenerator(ByRef DxPro As DeepExProject, ByRef generator As ObbeNia.deepSectionGenerator, ByRef perimeter As SurfacePerimeter) As ObbeNia.sPolylineType
            Dim polybound As New ObbeNia.sPolylineType
            For i As Integer = 0 To perimeter.NodeTags.Count - 1
                ' Tags with no node in the database are skipped, so the polyline and the generator
                ' points stay the same length.
                Dim node As Vertex = DxPro.GlobalProjectDB.GetNodeByTag(perimeter.NodeTags(i))
                If node IsNot Nothing Then
                    Dim name As String = perimeter.NodeTags(i)
                    Dim v As ObbeNia.sVertexType = New ObbeNia.sVertexType(node.x, node.y, perimeter.Elevation)
                    Dim startingPOint As New ObbeNia.sTopoPointType With {.name = name, .position = v}
                    polybound.addVertex(v)
                    generator.pointArray.Add(startingPOint)
                End If
            Next
            Return polybound
        End Function

        ''' <summary>
        ''' Two passes over the same tags, with the same skip rule, keep vertexcounter aligned with
        ''' the offset polygon. Each generator point thus keeps its node's tag name but sits at the
        ''' offset position. The pairing holds only if calcOffset returns one vertex per input
        ''' vertex, in the same order. A Nothing offset returns Nothing before any point is added.
        ''' </summary>
        Public Shared Function AddNodesWithOffsetToTriangleGenerator(ByRef DxPro As DeepExProject, ByRef generator As ObbeNia.deepSectionGenerator, ByRef perimeter As SurfacePerimeter, offset As Double) As ObbeNia.sPolylineType
            Dim polybound As New ObbeNia.sPolylineType
            For i As Integer = 0 To perimeter.NodeTags.Count - 1
                Dim node As Vertex = DxPro.GlobalProjectDB.GetNodeByTag(perimeter.NodeTags(i))
                If node IsNot Nothing Then
                    Dim v As ObbeNia.sVertexType = New ObbeNia.sVertexType(node.x, node.y, perimeter.Elevation)
                    polybound.addVertex(v)
                End If
            Next
            ' Closed before offsetting, so the offset is computed for a closed ring.
            polybound.closed = True

            Dim offsetPerimeter As ObbeNia.sPolylineType = polybound.calcOffset(offset)
            If offsetPerimeter Is Nothing Then Return Nothing

            offsetPerimeter.closed = True
            Dim vertexcounter As Integer = -1
            For i As Integer = 0 To perimeter.NodeTags.Count - 1
                Dim name As String = perimeter.NodeTags(i)
                If DxPro.GlobalProjectDB.GetNodeByTag(perimeter.NodeTags(i)) IsNot Nothing Then
                    vertexcounter += 1
                    Dim startingPOint As New ObbeNia.sTopoPointType With {.name = name, .position = New ObbeNia.sVertexType(offsetPerimeter.vertex(vertexcounter).x, offsetPerimeter.vertex(vertexcounter).y, perimeter.Elevation)}
                    generator.pointArray.Add(startingPOint)
                End If
            Next
            Return offsetPerimeter
        End Function

        ''' <summary>
        ''' Converts the generator to the triangulator's own classes and triangulates unattended. A
        ''' Nothing result or any exception leaves the empty DTM created at the start, so callers
        ''' always receive an object, possibly with no triangles.
        ''' </summary>
        Public Shared Function GenerateDTM(ByRef generator As ObbeNia.deepSectionGenerator, ByVal suffix As Integer) As ObbeNiaMark2.Dtm.sDtmLite
            Dim nDtmLite As New ObbeNiaMark2.Dtm.sDtmLite
            Dim TrigenDemoConnection As New dxSectionTriangulator.ObbeNiaExtras.TriangulatorConnector
            Dim convertedGenerator As dxSectionTriangulator.ObbeNiaExtras.deepSectionGenerator = DeepSectionConverter.ConvertTrigenClasses(generator)
            Try
                Dim generatedDTM As dxSectionTriangulator.ObbeNiaExtras.sDtmLite = TrigenDemoConnection.TriangulateUnattended(convertedGenerator)
                If generatedDTM IsNot Nothing Then
                    nDtmLite = ConvertDtmToDeepExLinkDtm(generatedDTM)
                End If
            Catch ex As Exception

            End Try

            Return nDtmLite
        End Function

        ''' <summary>
        ''' Moves a DTM between two class families by an in-memory XML round trip: it is serialized
        ''' as the triangulator's type, the stream is rewound, and it is read back as the
        ''' ObbeNiaMark2 type. Only members whose XML names and shapes match survive.
        ''' </summary>
        Public Shared Function ConvertDtmToDeepExLinkDtm(ByRef arxSect As dxSectionTriangulator.ObbeNiaExtras.sDtmLite) As ObbeNiaMark2.Dtm.sDtmLite
            Dim xmlser As New System.Xml.Serialization.XmlSerializer(GetType(dxSectionTriangulator.ObbeNiaExtras.sDtmLite))
            Dim stream As New IO.MemoryStream
            Dim xmlConv As New IO.StreamWriter(stream)
            xmlser.Serialize(xmlConv, arxSect)
            stream.Position = 0
            Dim xmlSer2 As New System.Xml.Serialization.XmlSerializer(GetType(ObbeNiaMark2.Dtm.sDtmLite))
            Dim xmlreader As New IO.StreamReader(stream)
            Return CType(xmlSer2.Deserialize(xmlreader), ObbeNiaMark2.Dtm.sDtmLite)
        End Function

        ''' <summary>
        ''' File-based route to the same result. Stale input and output files are deleted, the
        ''' generator is written as XML, and an external generator program runs hidden while this
        ''' call waits. The .DTMlite.xml output it leaves next to the input is then read back. The
        ''' file name carries suffix as three digits, so suffix 7 gives 007 and different suffixes
        ''' use different files. Any exception beeps and returns Nothing, unlike GenerateDTM.
        ''' </summary>
        Private Function GenerateDTMwithFilesObsolete(ByRef generator As ObbeNia.deepSectionGenerator, ByVal suffix As Integer) As ObbeNiaMark2.Dtm.sDtmLite
            Dim docsFolder As String = FileUtilities.GetDeepEXDocumentsFolder
            Dim inputFile As String = docsFolder & "\Surface3dGen" & UnitConversions.FileNameZ & TextDecoder.Decode("", 61355) & suffix.ToString("000") & ".XML"
            If My.Computer.FileSystem.FileExists(inputFile) Then My.Computer.FileSystem.DeleteFile(inputFile)
            If My.Computer.FileSystem.FileExists(inputFile & ".DTMlite.xml") Then My.Computer.FileSystem.DeleteFile(inputFile & ".DTMlite.xml")
            Dim nDtmLite As New ObbeNiaMark2.Dtm.sDtmLite
            generator.exportToXML(inputFile)
            Dim executeString As String = UnitConversions.ProjectFolder & "\Trigen\deepExLink\deepexlink surface generator.exe"""
            Try
                Shell(executeString & " """ & inputFile & """ """ & inputFile & """", AppWinStyle.Hide, True, -1)
                nDtmLite = ObbeNiaMark2.Dtm.sDtmLite.importFromXML(inputFile & ".DTMlite.xml")
            Catch ex As Exception
                Beep()
                Return Nothing
            End Try

            Return nDtmLite
        End Function

        ''' <summary>
        ''' Sets every triangle: a centroid inside the polygon gets value, and one outside gets Not
        ''' value, so all earlier activation is overwritten. Only x and y are tested.
        ''' </summary>
        Public Shared Sub SetTriangleActivationInsidePerimeter(ByRef dtm2d As ObbeNiaMark2.Dtm.sDtmLite, ByRef outerBound As ObbeNia.sPolylineType, ByVal value As Boolean)
            For Each tn As ObbeNiaMark2.Dtm.sDtmTriangleL In dtm2d.triangleList
                Dim tCentroid As ObbeNiaMark2.Dtm.sDtmVertexL = tn.GetCentroid2D(dtm2d.vertexList)
                Dim pTest As New ObbeNia.sVertexType(tCentroid.x, tCentroid.y, 0)
                'Set Polygon
                Dim pnx(outerBound.vertex.Count - 1) As Double
                Dim pny(outerBound.vertex.Count - 1) As Double
                For vi As Integer = 0 To outerBound.vertex.Count - 1
                    pnx(vi) = outerBound.vertex(vi).x : pny(vi) = outerBound.vertex(vi).y
                Next
                ' The test uses each triangle's 2D centroid, so a triangle straddling the boundary
                ' is switched as a whole, by where its centroid falls.
                If ObbeNiaMark2.Dtm.sDtm.pointInPolygon(pnx, pny, tCentroid.x, tCentroid.y) Then
                    tn.isActive = value
                Else
                    tn.isActive = Not value

                End If

            Next
        End Sub

        ''' <summary>
        ''' Additive version: only triangles whose centroid lies inside are set to value, and those
        ''' outside keep their state, so several polygons can be applied in turn.
        ''' </summary>
        Public Shared Sub SetTriangleActivationInsidePerimeterAdditive(ByRef dtm2d As ObbeNiaMark2.Dtm.sDtmLite, ByRef outerBound As ObbeNia.sPolylineType, ByVal value As Boolean)
            For Each tn As ObbeNiaMark2.Dtm.sDtmTriangleL In dtm2d.triangleList
                Dim tCentroid As ObbeNiaMark2.Dtm.sDtmVertexL = tn.GetCentroid2D(dtm2d.vertexList)
                Dim pTest As New ObbeNia.sVertexType(tCentroid.x, tCentroid.y, 0)
                'Set Polygon
                Dim pnx(outerBound.vertex.Count - 1) As Double
                Dim pny(outerBound.vertex.Count - 1) As Double
                For vi As Integer = 0 To outerBound.vertex.Count - 1
                    pnx(vi) = outerBound.vertex(vi).x : pny(vi) = outerBound.vertex(vi).y
                Next
                If ObbeNiaMark2.Dtm.sDtm.pointInPolygon(pnx, pny, tCentroid.x, tCentroid.y) Then
                    tn.isActive = value
                End If

            Next
        End Sub

        ''' <summary>
        ''' Elevation always comes from Zuser(0). Node tags are filled only when the surface uses a
        ''' perimeter and ReturnFromIndex finds it; otherwise the result has no tags, and the
        ''' triangulator path gets an empty outer bound.
        ''' </summary>
        Public Shared Function Extract3dSurfaceOuterPerimeter(ByRef surfHolo As SurfaceModel.Surface3D, ByRef perimeters3D As List(Of Perimeters2.Perimeter)) As SurfacePerimeter
            Dim nSurfacePerim As New SurfacePerimeter
            nSurfacePerim.Elevation = surfHolo.Zuser(0)
            If surfHolo.UsePerimeter Then
                ' PerimeterIndex is resolved through ReturnFromIndex, and a Nothing result is
                ' tolerated.
                Dim perimeterHolo As Perimeters2.Perimeter = Perimeters2.Perimeter.ReturnFromIndex(perimeters3D, surfHolo.PerimeterIndex)
                If perimeterHolo IsNot Nothing Then
                    Dim TagList As List(Of String) = ExtractNodeTagsFromPerimeter3D(perimeterHolo)
                    For Each pTag As String In TagList
                        nSurfacePerim.NodeTags.Add(pTag)
                    Next
                End If
            End If
            Return nSurfacePerim

        End Function

        ''' <summary>
        ''' Clamps the stage first to IsActive's upper bound and then to Zuser's; for example, stage
        ''' 5 with IsActive up to 3 and Zuser up to 2 reads Zuser(2). Without UserZ, the elevation
        ''' is 0.
        ''' </summary>
        Public Shared Function Extract3dSurfaceInnerPerimeterAtStage(ByRef surfHolo As SurfaceModel.Surface3D, ByRef perimeters3D As List(Of Perimeters2.Perimeter), ByRef stage As Integer) As SurfacePerimeter
            Dim nSurfacePerim As New SurfacePerimeter
            ' Clamping lets callers ask for any stage index, including ones past the surface's
            ' stored stages.
            Dim activestage As Integer = Math.Min(stage, surfHolo.IsActive.GetUpperBound(0))
            nSurfacePerim.Elevation = 0
            If surfHolo.UserZ Then
                Dim activeZstage As Integer = Math.Min(activestage, surfHolo.Zuser.GetUpperBound(0))
                nSurfacePerim.Elevation = surfHolo.Zuser(activeZstage)
            End If
            If surfHolo.UsePerimeter Then
                Dim perimeterHolo As Perimeters2.Perimeter = Perimeters2.Perimeter.ReturnFromIndex(perimeters3D, surfHolo.PerimeterIndex)
                If perimeterHolo IsNot Nothing Then
                    Dim TagList As List(Of String) = ExtractNodeTagsFromPerimeter3D(perimeterHolo)
                    For Each pTag As String In TagList
                        nSurfacePerim.NodeTags.Add(pTag)
                    Next
                End If
            End If

            Return nSurfacePerim
        End Function

        ''' <summary>
        ''' Rebuilds each point's node tag with the same IsVAR flag that ExportNodesToProject used,
        ''' so the tags match nodes in the database.
        ''' </summary>
        Public Shared Function ExtractNodeTagsFromPerimeter3D(ByRef perimeterHolo As Perimeters2.Perimeter) As List(Of String)
            Dim nodeTagList As List(Of String) = New List(Of String)
            For pi As Integer = 0 To perimeterHolo.Points.Count - 1
                ' NodeIndexAt gives the position in the plain-node or connector list, depending on
                ' IsVAR.
                Dim tag As String = LegacyProjectImporter.ProjectHelpers.GetNodeTag(perimeterHolo.NodeIndexAt(pi), perimeterHolo.IsVAR(pi))
                nodeTagList.Add(tag)
            Next
            Return nodeTagList


        End Function

        ''' <summary>
        ''' Converts each bearing plate and adds it to the model in list order.
        ''' </summary>
        Public Shared Sub ExportBearingPlateTypesToModel(ByRef model As SiteModelDx, ByRef DxMain As ProjectModel)
            Dim bearTypes As List(Of SlopeStability2.BearingPlate) = DxMain.BearingPlates
            For Each brgHolo As SlopeStability2.BearingPlate In bearTypes
                Dim bearDx As BearingPlateDX = GetBearingPlateTypeDXfromBearingPlate(brgHolo)
                model.AddBearingPlate(bearDx)
            Next
        End Sub

        ''' <summary>
        ''' Exports standalone footings first, then the footings of foundation elements whose
        ''' UseBaseSlab is False. Active stages are limited to the model's last stage index.
        ''' </summary>
        Public Shared Sub ExportFootingsToModel(ByRef model As SiteModelDx, ByRef DxMain As ProjectModel)
            Dim nStages As Integer = model.StagesList.Count - 1
            Dim scount As Integer = 0
            For Each fTypHolo As FootingModule.Footing In DxMain.Footings
                Dim fDx As FootingsDx = GetFootingDXfromFooting3D(fTypHolo, DxMain)
                If fDx IsNot Nothing Then
                    model.AddFooting(fDx)
                    model.SetFootingActiveStagesByIndex(fDx, fTypHolo.ReturnListOfActiveStages(nStages))
                    scount += 1
                End If
            Next

            'export slab baseslabs
            For Each sTyp As BuildingModel.Building In DxMain.FoundationElements
                ' Footings of elements that use a base slab are not exported individually.
                If Not sTyp.UseBaseSlab Then
                    For Each ftholo As FootingModule.Footing In sTyp.Foot
                        Dim FdX As FootingsDx = GetFootingDXfromFooting3D(ftholo, DxMain)
                        If FdX IsNot Nothing Then
                            model.AddFooting(FdX)
                            model.SetFootingActiveStagesByIndex(FdX, ftholo.ReturnListOfActiveStages(nStages))
                            scount += 1
                        End If
                    Next
                End If
            Next

        End Sub

        ''' <summary>
        ''' OptionFlagB chooses between two export forms. When it is set, each foundation element
        ''' becomes a single-section segment on wall perimeter 0, which must exist, and no active
        ''' stages are set. Otherwise each becomes a BuildingDx with its own perimeter and active
        ''' stages. Extruded structures are exported in both cases.
        ''' </summary>
        Public Shared Sub ExportBuildingsToModel(ByRef model As SiteModelDx, ByRef DxMain As ProjectModel)
            Dim nstages As Integer = model.StagesList.Count - 1
            ' The flag is read from Project3D, not from DxMain.
            If CountryLookup.Project3D.OptionFlagB Then
                Dim sfBuilding As WallPerimeterDx = model.GetWallPerimeterByIndex(0)
                Dim segcount As Integer = 0
                For Each bTyp As BuildingModel.Building In DxMain.FoundationElements
                    Dim aSeg As New WallSegmentDx
                    ' Tags are Bui followed by a three-digit counter, so the eighth element gets
                    ' Bui007.
                    aSeg.Tag = String.Format("Bui{0:000}", segcount)
                    aSeg.Dimension = New Vertex(bTyp.Xwidth, bTyp.Ywidth, bTyp.GetBuildingHeight)
                    aSeg.useSingleSection = True
                    aSeg.Transform.Position = bTyp.GetBaseNode
                    aSeg.Transform.Rotation.x = bTyp.GetAzimuth
                    sfBuilding.AddSegment(aSeg)
                    segcount += 1

                Next
            Else
                Dim bcount As Integer = 0
                ' The counter restarts at 0 here, so tags follow the order of FoundationElements.
                For Each bTyp As BuildingModel.Building In DxMain.FoundationElements
                    Dim neoBuilding As New BuildingDx With {.BuildingType = bTyp.BuildingType}
                    neoBuilding.Name = bTyp.Name
                    neoBuilding.Tag = String.Format("Bui{0:000}", bcount)
                    neoBuilding.Dimension = New Vertex(bTyp.Xwidth, bTyp.Ywidth, bTyp.GetBuildingHeight)
                    With neoBuilding
                        ' Position is the base node raised by the building height. The perimeter
                        ' nodes are rotated by minus the azimuth that Rotation.z receives.
                        .Transform.Position = bTyp.GetBaseNode
                        .Transform.Position.z += bTyp.GetBuildingHeight
                        Dim perimeterNodes As List(Of Vertex) = bTyp.GeneratePerimeterNodes(True)
                        .Transform.Rotation.z = bTyp.GetAzimuth
                        .AddPerimeterByVertexList(RotateVertexList(perimeterNodes, -.Transform.Rotation.z))
                    End With
                    model.AddBuilding(neoBuilding)
                    model.SetBuildingActiveStagesByIndex(neoBuilding, bTyp.ReturnListOfActiveStages(nstages))
                    bcount += 1
                Next
            End If


            ExportExtrudedStructuresToModel(model, DxMain)
        End Sub

        ''' <summary>
        ''' Runs only when AllSectionsReset is set. One graph is built per waler and stage result,
        ''' tagged as the waler tag, a dash and the stage index, and placed at the wale segment's
        ''' position and rotation. Each waler must therefore already be a segment in the model under
        ''' the same tag. The loop stops at the first waler without results, so later walers are not
        ''' exported.
        ''' </summary>
        Public Shared Sub ExportResultsToModel(ByRef dxMain As DeepExProject, ByRef deepMain As ProjectModel)
            dxMain.CurrentModel.ResetResultGraphs()
            If deepMain.AllSectionsReset Then
                For rindex As Integer = 0 To deepMain.Walers.Count - 1
                    Dim walHolo As WalerAnalysis.Waler = deepMain.Walers(rindex)
                    Dim WalHoloRes As WalerAnalysis.Waler.AnalysisData = walHolo.Results
                    ' Exit For, not a skip: walers after the first one without results get no
                    ' graphs.
                    If WalHoloRes.RES Is Nothing Then Exit For
                    ' Looked up by the tag ExportWalesToModel copied from the waler.
                    Dim DWaler As WaleSegmentDx = dxMain.CurrentModel.GetWaleSegmentByTag(walHolo.Tag)
                    For si As Integer = 0 To WalHoloRes.RES.Length - 1
                        Dim stageRes As WalerAnalysis.Waler.WalerBeamStageResults = WalHoloRes.RES(si)

                        Dim graph As New GraphDx() With {.MainAxisIndex = 0}
                        graph.Tag = String.Format("{0}-{1}", walHolo.Tag, si)
                        graph.StageIndex = si
                        graph.ParentTag = walHolo.Tag
                        With graph
                            .Transform.Position = DWaler.Transform.Position.Clone
                            .Transform.Rotation = DWaler.Transform.Rotation
                        End With

                        Dim ydistax As New GraphAxisDx With {.Name = "H-distance", .UnitName = CountryLookup.Project3D.GeneralInfo.Panel, .Direction = 0,
                                                             .hasUniqueValues = True, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.L}
                        ' The distance axis is set from the waler-level SpanLength, so every stage
                        ' graph of a waler shares the same positions.
                        ydistax.SetValues(WalHoloRes.SpanLength)
                        graph.Axes.Add(ydistax)

                        ' Unit labels are joined from GeneralInfo names; nothing is converted
                        ' here.
                        Dim yWaxis As New GraphAxisDx With {.Name = "w", .UnitName = CountryLookup.Project3D.GeneralInfo.Material & "/" & CountryLookup.Project3D.GeneralInfo.Panel, .hasBeforeAfterValues = True, .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.W}
                        yWaxis.SetValues(stageRes.WeightI, stageRes.WeightJ)
                        graph.Axes.Add(yWaxis)

                        Dim yQLaxis As New GraphAxisDx With {.Name = "Ql", .UnitName = CountryLookup.Project3D.GeneralInfo.Material, .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.QL}
                        yQLaxis.SetValues(stageRes.QL)
                        graph.Axes.Add(yQLaxis)

                        Dim yMaxis As New GraphAxisDx With {.Name = "M", .UnitName = CountryLookup.Project3D.GeneralInfo.Packaging, .hasBeforeAfterValues = True, .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.M}
                        yMaxis.SetValues(stageRes.MI, stageRes.MJ)
                        graph.Axes.Add(yMaxis)

                        Dim yVaxis As New GraphAxisDx With {.Name = "V", .UnitName = CountryLookup.Project3D.GeneralInfo.Material, .hasBeforeAfterValues = True, .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.V}
                        yVaxis.SetValues(stageRes.VI, stageRes.VJ)
                        graph.Axes.Add(yVaxis)

                        Dim yPaxis As New GraphAxisDx With {.Name = "P", .UnitName = CountryLookup.Project3D.GeneralInfo.Material, .hasBeforeAfterValues = True, .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.P}
                        yPaxis.SetValues(stageRes.PI, stageRes.PJ)
                        graph.Axes.Add(yPaxis)

                        Dim yDYaxis As New GraphAxisDx With {.Name = "Dy", .UnitName = CountryLookup.Project3D.GeneralInfo.Finish, .hasBeforeAfterValues = True, .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.DY}
                        yDYaxis.SetValues(stageRes.DYI, stageRes.DYJ)
                        graph.Axes.Add(yDYaxis)

                        Dim yMcapAxis As New GraphAxisDx With {.Name = "Mcap", .UnitName = CountryLookup.Project3D.GeneralInfo.Packaging, .hasBeforeAfterValues = True, .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.Mcap}
                        yMcapAxis.SetValues(stageRes.McapL, stageRes.McapR)
                        graph.Axes.Add(yMcapAxis)

                        Dim yVcapAxis As New GraphAxisDx With {.Name = "Vcap", .UnitName = CountryLookup.Project3D.GeneralInfo.Material, .hasBeforeAfterValues = True, .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.Vcap}
                        yVcapAxis.SetValues(stageRes.VcapL, stageRes.VcapR)
                        graph.Axes.Add(yVcapAxis)

                        ' The three stress-check axes all carry the name Stress Check and the unit
                        ' [%], and differ only in GraphType.
                        Dim yStressCheckAxis As New GraphAxisDx With {.Name = "Stress Check", .UnitName = "[%]", .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.StrChk}
                        yStressCheckAxis.SetValues(stageRes.StressCheck)
                        graph.Axes.Add(yStressCheckAxis)

                        Dim yStressCheckMAxis As New GraphAxisDx With {.Name = "Stress Check", .UnitName = "[%]", .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.StrChkM}
                        yStressCheckMAxis.SetValues(stageRes.StressCheckM)
                        graph.Axes.Add(yStressCheckMAxis)

                        Dim yStressCheckVAxis As New GraphAxisDx With {.Name = "Stress Check", .UnitName = "[%]", .Direction = 1, .Style = 1, .GraphType = GraphDx.GraphAxisDefinitions.WalesResults.StrChkV}
                        Dim newStressCheckVList As New List(Of Double())
                        newStressCheckVList.Add(stageRes.StressCheckV)
                        yStressCheckVAxis.SetValues(stageRes.StressCheckV)
                        graph.Axes.Add(yStressCheckVAxis)

                        dxMain.CurrentModel.AddResultsGraph(graph)
                    Next

                Next
            End If
        End Sub

        ''' <summary>
        ''' Clears existing tunnels first. Each group becomes a network, each item a line and each
        ''' point a node. SetPositionReference runs after all lines of a network are in, before the
        ''' network is added.
        ''' </summary>
        Public Shared Sub ExportTunnelsToModel(ByRef dxmain As DeepExProject, ByRef deepMain As ProjectModel)
            dxmain.CurrentModel.ResetTunnels()
            For tunind As Integer = 0 To deepMain.ItemLineGroups.Count - 1
                Dim tunHolo As ItemLineModel.ConstructionItem = deepMain.ItemLineGroups(tunind)
                Dim tunDX As New TunnelNetworkDx With {.Name = tunHolo.NAME, .Tag = tunHolo.TAG}
                For tarindex As Integer = 0 To tunHolo.Items.Count - 1
                    Dim tarHolo As ItemLineModel.ItemLineSegment = tunHolo.Items(tarindex)
                    Dim tarDx As New TunnelLineDx With {.Name = tarHolo.NAME, .Tag = tarHolo.TAG}
                    'add nodes
                    For tnodeIndex As Integer = 0 To tarHolo.Items.Count - 1
                        Dim nodeHolo As ItemLineModel.ItemLinePoint = tarHolo.Items(tnodeIndex)
                        tarDx.tunnelNodes.Add(ExtractTunnelSections(nodeHolo))
                    Next
                    tunDX.TunnelLines.Add(tarDx)
                Next
                ' Called after the lines are added, so the reference covers every node of the
                ' network.
                tunDX.SetPositionReference()
                dxmain.CurrentModel.AddTunnelNetwork(tunDX)
            Next


        End Sub

        ''' <summary>
        ''' The node position comes from N1. Each lining segment becomes one extracted section whose
        ''' outer perimeter is the outline plan's points and whose inner perimeters are the cut
        ''' plans, in order.
        ''' </summary>
        Public Shared Function ExtractTunnelSections(ByVal nodeHolo As ItemLineModel.ItemLinePoint) As TunnelNodeDx
            Dim nodeDX As New TunnelNodeDx

            nodeDX.Position = NodeClToVertexDX(nodeHolo.N1)

            For si As Integer = 0 To nodeHolo.TunnelSections.Count - 1
                Dim sectionHolo As TunnelData.LiningSegment = nodeHolo.TunnelSections(si)
                Dim extractedSec As New TunnelExtractedSection
                Dim holoOuter As New DeepExLink.Polyline3D

                ' Plan points keep their z, so outlines stay 3D.
                For Each nHolo As SlabReinforcement.SlabPoint In sectionHolo.Outline.Plan.Points
                    holoOuter.AddVertex(Node3DToVertexDX(nHolo))
                Next
                extractedSec.OuterPerimeter = holoOuter

                For Each holocut As TunnelData.ExtractionPerimeter In sectionHolo.Cuts
                    Dim holePolyline As New DeepExLink.Polyline3D
                    For Each nHolo As SlabReinforcement.SlabPoint In holocut.Plan.Points
                        holePolyline.AddVertex(Node3DToVertexDX(nHolo))
                    Next
                    extractedSec.InnerPerimeters.Add(holePolyline)
                Next
                nodeDX.extractedSectionList.Add(extractedSec)
            Next

            Return nodeDX
        End Function

        ''' <summary>
        ''' Soils are exported first and tagged Soil plus a three-digit list index. Boring layers
        ''' refer to them in the same format through SoilTypeIndex, so those indexes must match
        ''' positions in Sleeves. Boring tags use the same pattern, for example Bor003.
        ''' </summary>
        Public Shared Sub ExportBoringsToModel(ByRef dxMain As DeepExProject, ByRef DeepMain As ProjectModel)
            For si As Integer = 0 To DeepMain.Sleeves.Count - 1
                Dim soilHolo As EarthPressure.SoilLayer2 = DeepMain.Sleeves(si)
                ' The colour is stored as an HTML colour string through ColorTranslator.ToHtml.
                Dim soilDx As New SoilTypeDx With {.Name = soilHolo.Name, .Tag = String.Format("Soil{0:000}", si), .Type = soilHolo.SoilType,
                                           .Color = System.Drawing.ColorTranslator.ToHtml(soilHolo.Color)}
                dxMain.CurrentModel.AddSoil(soilDx)
            Next
            dxMain.CurrentModel.ResetBorings()
            ' Borings start at index 1, so the first entry of Borings is not exported.
            For bi As Integer = 1 To DeepMain.Borings.Count - 1
                Dim borHolo As BoringHelpers.Boring = DeepMain.Borings(bi)
                Dim boringDX As New BoringDx With {.Name = borHolo.Name, .Tag = String.Format("Bor{0:000}", bi)}
                With boringDX
                    .Transform.Position = New Vertex(borHolo.X, borHolo.Y, borHolo.Z)
                    ' Layers also start at index 1, so each boring's first layer is not exported;
                    ' Distance takes the layer's EL unchanged.
                    For li As Integer = 1 To borHolo.Layers.Count - 1
                        Dim lenSoil As BoringHelpers.SoilLayer = borHolo.Layers(li)
                        Dim boringLayerDX As New BoringDx.BoringLayerItemDx With {.SoilTag = String.Format("Soil{0:000}", lenSoil.SoilTypeIndex), .Distance = lenSoil.EL}
                        boringDX.Layers.Add(boringLayerDX)
                    Next
                    ' An SPT index past the end of SptRecords is reset to -1 on the source boring
                    ' itself, so the bad link is cleared in the model as well as skipped here.
                    If borHolo.SPTindex > DeepMain.SptRecords.Count - 1 Then
                        borHolo.SPTindex = -1
                    End If
                    If borHolo.SPTindex > -1 Then
                        Dim SptHolo As SptAnalysis.BoringRecord = DeepMain.SptRecords(borHolo.SPTindex)
                        Dim SptDX As New SptRecordDx With {.Name = SptHolo.Name, .OperatorName = SptHolo.MyOperator, .CompanyName = SptHolo.MyCompany, .WaterElevation = SptHolo.WaterEL, .Efficiency = SptHolo.nEfficiency, .TopElevation = SptHolo.TopEL}

                        For pi As Integer = 0 To SptHolo.Points.Length - 1
                            Dim pointHolo As SptAnalysis.SPT_Point = SptHolo.Points(pi)
                            ' SptN goes through CInt, which rounds to the nearest integer with
                            ' ties to even; the three partial counts and RQD are copied unchanged.
                            Dim sptPointdX As New SptPointDx With {.Z = pointHolo.Z, .SptN = CInt(pointHolo.SPT), .Spt1 = pointHolo.SPT1, .Spt2 = pointHolo.SPT2, .Spt3 = pointHolo.SPT3, .RQD = pointHolo.RQD}
                            SptDX.SptData.Add(sptPointdX)
                        Next
                        .Spt = SptDX
                    End If
                End With
                dxMain.CurrentModel.AddBoring(boringDX)
            Next
        End Sub

        ''' <summary>
        ''' Rotates each vertex with sVertexType.rotateDeg into a new list; the input vertices are
        ''' not modified.
        ''' </summary>
        Public Shared Function RotateVertexList(ByRef verticesList As List(Of Vertex), ByVal angleDeg As Double) As List(Of Vertex)
            Dim rotatedList As New List(Of Vertex)
            For Each vert As Vertex In verticesList
                Dim v As New ObbeNia.sVertexType(vert.x, vert.y, vert.z)
                v.rotateDeg(angleDeg)
                Dim nVert As New Vertex(v.X, v.Y, v.Z)
                rotatedList.Add(nVert)
            Next
            Return rotatedList
        End Function

        ''' <summary>
        ''' Extruded structures become buildings tagged Hel plus a three-digit counter. Dimension
        ''' uses Radius for both plan sizes and ReturnHeight for the third.
        ''' </summary>
        Public Shared Sub ExportExtrudedStructuresToModel(ByRef model As SiteModelDx, ByRef DxMain As ProjectModel)
            Dim nstages As Integer = model.StagesList.Count - 1
            Dim bcount As Integer = 0
            For Each bTyp As BuildingDamageAnalysis.Building In DxMain.ExtrudedStructures
                Dim neoBuilding As New BuildingDx With {.BuildingType = bTyp.BuildingType}
                neoBuilding.Name = bTyp.Name
                neoBuilding.Tag = String.Format("Hel{0:000}", bcount)
                neoBuilding.Dimension = New Vertex(bTyp.Radius, bTyp.Radius, bTyp.ReturnHeight)
                With neoBuilding
                    ' Position is the average location at BaseEL, raised by the height below; no
                    ' rotation is applied, so perimeter nodes are stored as generated.
                    .Transform.Position = New Vertex With {.x = bTyp.AveLocation.X, .y = bTyp.AveLocation.Y, .z = bTyp.BaseEL}
                    .Transform.Position.z += bTyp.ReturnHeight
                    Dim perimeterNodes As List(Of Vertex) = bTyp.GeneratePerimeterNodes(True)
                    .Transform.Rotation.z = 0
                    .AddPerimeterByVertexList(perimeterNodes)
                End With
                model.AddBuilding(neoBuilding)
                model.SetBuildingActiveStagesByIndex(neoBuilding, bTyp.ReturnListOfActiveStages(nstages))
                bcount += 1
            Next
        End Sub

        ''' <summary>
        ''' Works out where a lagging element sits in the wall template. LagType picks the thickness
        ''' source, and -1 means no lagging. Top, middle and bottom elevation candidates are derived
        ''' from sZ for each wall type class. LagPosition chooses one of them as Ytip and also sets
        ''' the horizontal position. The result's transform puts the local Y into x and the local X
        ''' into y.
        ''' </summary>
        Public Shared Function GetLagging(ByRef wallholo As WallDesign.Wall, ByRef deepMain As ProjectModel) As LaggingTypeDx
            Dim beamHolo As New SectionRenderer2(wallholo.Beam)
            Dim nodePositionOrigin As New ObbeNia.sVertexType()
            ' Section sizes are converted with convDXtoBig before use.
            Dim Bf As Double = LegacyProjectImporter.ProjectHelpers.convDXtoBig(beamHolo.Section.D)
            Dim Tf As Double = LegacyProjectImporter.ProjectHelpers.convDXtoBig(beamHolo.Section.tf)
            Dim sZ As Double = wallholo.S
            Dim nodePositionLocal As New ObbeNia.sVertexType
            ' Default Ytip, used when LagPosition matches none of the cases below.
            Dim Ytip As Double = sZ - LegacyProjectImporter.ProjectHelpers.convDXtoBig(beamHolo.Section.tw) * BinaryResources.GetDouble(43)
            Dim Lagthickness As Double
            Dim LagEdgeX As Double
            ' LagType 0 is timber, 1 concrete and 2 steel, each with its own thickness source.
            Select Case wallholo.LagType
                Case -1
                    Return Nothing

                Case 0
                    ' Timber thickness comes from TimberLaggings at LagIndex_Timber, which must be
                    ' a valid index.
                    Lagthickness = LegacyProjectImporter.ProjectHelpers.convDXtoBig(deepMain.TimberLaggings(wallholo.LagIndex_Timber).Thickness)

                Case 1
                    Dim concres As LaggingDesign.ConcreteLagging
                    ' A negative concrete index falls back to the first concrete lagging.
                    If wallholo.LagIndex_Conc < 0 Then
                        concres = deepMain.ConcreteLaggings(0)
                    Else
                        concres = deepMain.ConcreteLaggings(wallholo.LagIndex_Conc)
                    End If

                    Lagthickness = LegacyProjectImporter.ProjectHelpers.convDXtoBig(concres.Section.Height)

                Case 2
                    Lagthickness = LegacyProjectImporter.ProjectHelpers.convDXtoBig(wallholo.Lag_SteelT)

            End Select

            Dim CorrectedElevationTop As Double = wallholo.S
            Dim CorrectedElevationMid As Double = wallholo.S
            Dim CorrectedElevationBot As Double = wallholo.S
            ' LoffVert is a BinaryResources factor times Beam.tf times Span. It drops to 0 for
            ' concrete lagging, so concrete lagging gets no vertical offset.
            Dim LoffVert As Double = BinaryResources.GetDouble(43) * wallholo.Beam.tf * CountryLookup.Project3D.GeneralInfo.Span

            If wallholo.LagType = 1 Then
                LoffVert = 0

            End If

            CorrectedElevationTop -= LoffVert

            ' Each wall type class lowers the middle and bottom candidates in its own way. Classes
            ' 1 and 4 move the middle candidate down by Beam.bf times Span (class 4 adds
            ' ChannelOffset first) and back up by LoffVert. Classes with no case keep both at sZ.
            Select Case wallholo.WallTypeClassIndex
                Case 0
                    CorrectedElevationMid -= LoffVert
                    CorrectedElevationBot -= wallholo.Diaphragm(0).FlangeWidth * CountryLookup.Project3D.GeneralInfo.Span
                Case 1
                    CorrectedElevationMid = CorrectedElevationMid - wallholo.Beam.bf * CountryLookup.Project3D.GeneralInfo.Span + LoffVert
                    CorrectedElevationBot -= wallholo.Beam.tw * CountryLookup.Project3D.GeneralInfo.Span
                Case 2, 3
                    CorrectedElevationMid -= LoffVert
                    CorrectedElevationBot -= wallholo.Beam.D * CountryLookup.Project3D.GeneralInfo.Span
                Case 4
                    CorrectedElevationMid = CorrectedElevationMid - (wallholo.Beam.bf + wallholo.ChannelOffset) * CountryLookup.Project3D.GeneralInfo.Span + LoffVert
                    CorrectedElevationBot -= wallholo.Beam.tw * CountryLookup.Project3D.GeneralInfo.Span
                Case 6
                    CorrectedElevationMid -= LoffVert
                    CorrectedElevationBot -= wallholo.Width
                Case BinaryResources.GetInt(78)
                    CorrectedElevationMid -= LoffVert
                    CorrectedElevationBot -= wallholo.Width
                Case BinaryResources.GetInt(37)
                    CorrectedElevationMid -= LoffVert
                    CorrectedElevationBot -= wallholo.Width
                Case BinaryResources.GetInt(172)
                    CorrectedElevationMid -= LoffVert
                    CorrectedElevationBot -= wallholo.Width
            End Select

            ' LagPosition is matched against a BinaryResources base plus 0 to 4. The two outer
            ' values use the top candidate, the next ones inward use the middle candidate, and the
            ' centre value uses the bottom candidate.
            Select Case wallholo.LagPosition
                Case BinaryResources.GetInt(176)
                    Ytip = CorrectedElevationTop
                Case BinaryResources.GetInt(176) + 1
                    Ytip = CorrectedElevationMid
                Case BinaryResources.GetInt(176) + 2
                    Ytip = CorrectedElevationBot
                Case BinaryResources.GetInt(176) + 3
                    Ytip = CorrectedElevationMid
                Case BinaryResources.GetInt(176) + 4
                    Ytip = CorrectedElevationTop
            End Select
            ' Local Y is halfway between sZ and Ytip; for example, sZ 2.0 and Ytip 1.6 put it 0.2
            ' from the origin.
            nodePositionLocal.Y = nodePositionOrigin.Y + (sZ - Ytip) / 2.0

            'spread wall half width also for passive concrete
            Dim symetricRound As Boolean = (wallholo.Width > Bf)
            ' symetricRound is True when the wall is wider than the converted size Bf. For the two
            ' outer positions, the lagging is placed against the wall width, not the beam, except
            ' for the listed wall classes. The three inner positions place it within the beam,
            ' measured from its centre.
            Select Case wallholo.LagPosition
                Case BinaryResources.GetInt(176)
                    If symetricRound And Not (wallholo.WallTypeClassIndex = 1 Or wallholo.WallTypeClassIndex = 2 Or wallholo.WallTypeClassIndex = 4 Or wallholo.WallTypeClassIndex = BinaryResources.GetInt(258) Or wallholo.WallTypeClassIndex = 5) Then
                        'I
                        nodePositionLocal.X = nodePositionOrigin.X - wallholo.Width / 2.0 - Lagthickness / 2.0
                        LagEdgeX = nodePositionOrigin.X - wallholo.Width / 2.0
                    Else
                        LagEdgeX = nodePositionOrigin.X - Bf / 2.0 - Lagthickness / 2.0
                        nodePositionLocal.X = nodePositionOrigin.X - Bf / 2.0 - Lagthickness / 2.0
                    End If
                Case BinaryResources.GetInt(176) + 1
                    ' Inner positions go half Bf out from the centre, Tf back in, then the lagging
                    ' thickness; the node sits at the lagging's mid-thickness.
                    LagEdgeX = nodePositionOrigin.X - Bf / 2.0 + Tf + Lagthickness
                    nodePositionLocal.X = nodePositionOrigin.X - Bf / 2.0 + Tf + Lagthickness / 2.0
                Case BinaryResources.GetInt(176) + 2
                    LagEdgeX = nodePositionOrigin.X
                    nodePositionLocal.X = nodePositionOrigin.X
                Case BinaryResources.GetInt(176) + 3
                    LagEdgeX = nodePositionOrigin.X + Bf / 2.0 - Tf - Lagthickness
                    nodePositionLocal.X = nodePositionOrigin.X + Bf / 2.0 - Tf - Lagthickness / 2.0
                Case BinaryResources.GetInt(176) + 4
                    If symetricRound And Not (wallholo.WallTypeClassIndex = 1 Or wallholo.WallTypeClassIndex = 2 Or wallholo.WallTypeClassIndex = 4 Or wallholo.WallTypeClassIndex = 5) Then
                        nodePositionLocal.X = nodePositionOrigin.X + wallholo.Width / 2.0 + Lagthickness / 2.0
                        LagEdgeX = nodePositionOrigin.X + wallholo.Width / 2.0
                    Else
                        LagEdgeX = nodePositionOrigin.X + Bf / 2.0 + Lagthickness / 2.0
                        nodePositionLocal.X = nodePositionOrigin.X + Bf / 2.0 + Lagthickness / 2.0
                    End If
            End Select

            'Add Circular Support prerequisite
            If symetricRound And Not (wallholo.WallTypeClassIndex = 1) Then
                ' For wide walls outside class 1, the lagging is placed using a circle whose
                ' radius is the hypotenuse of half the wall width and the edge's horizontal
                ' distance. For example, width 1.0 and distance 0.5 give a radius of about 0.707,
                ' so local Y becomes origin Y plus 1.0 minus 0.707, about 0.293. The Y change is
                ' skipped when LagPosition's magnitude is 2.
                Dim offsetCircle As Double = Math.Abs(LagEdgeX - nodePositionOrigin.X)
                Dim circRadius As Double = Math.Sqrt(((wallholo.Width / 2.0) ^ 2.0) + offsetCircle ^ 2.0)
                If Math.Abs(wallholo.LagPosition) <> 2 Then
                    nodePositionLocal.Y = nodePositionOrigin.Y + wallholo.Width - circRadius
                End If
            End If
            ' x and y are swapped here, and z gets a fixed BinaryResources offset; Length is Ytip
            ' and Thickness the converted lagging thickness.
            Dim nGlobalTransform As New TransformDx With {.Position = New Vertex(nodePositionLocal.Y, nodePositionLocal.X, nodePositionLocal.Z + BinaryResources.GetDouble(69))}
            Dim nLagging As New DeepExLink.LaggingTypeDx With {.Type = wallholo.LagType, .Length = Ytip, .Thickness = Lagthickness}
            nLagging.Transform = nGlobalTransform

            Return nLagging
        End Function

        ''' <summary>
        ''' Builds one template per wall, or two for secant piles, according to WallType. Components
        ''' built around the origin are shifted by half the wall width, or by half of S along x for
        ''' diaphragm and mix walls. Dimension x is S for most types, the sheet width for sheet
        ''' piles, and the pile size for secant templates.
        ''' </summary>
        Public Shared Function GenerateFullWallTemplate(ByRef WallHolo As WallDesign.Wall, ByRef dxMain As ProjectModel) As List(Of WallTemplateDx)

            Dim WallTemplate As New List(Of DeepExLink.WallTemplateDx)
            Dim wallTypeClassIndex As WallTypeCatalog.WallTypeClass = GetWallTypeClass(WallHolo)

            Dim Bwall As Double = WallHolo.Width

            Select Case WallHolo.WallType
                Case 0 'Main Pile
                    Dim nTemplate As New DeepExLink.WallTemplateDx
                    Dim addCoreConcrete As Boolean = True
                    If wallTypeClassIndex.HasTopPlate Then addCoreConcrete = False
                    ' Core concrete is left out for classes with a top plate, and for slender
                    ' classes whose width does not exceed Beam.D times Span.
                    If wallTypeClassIndex.IsSlender AndAlso Bwall <= WallHolo.Beam.D * MyI().Span Then addCoreConcrete = False
                    If addCoreConcrete Then
                        Dim ConcItem As DeepExLink.ConcreteTypeDx = GetConcreteFromCircular(Bwall)
                        ConcItem.Tag = "ConcreteWallCore"
                        ConcItem.Transform.Position = New Vertex(ConcItem.H / 2.0, ConcItem.H / 2.0, 0)
                        nTemplate.Components.AddComponent(ConcItem)
                    End If
                    Dim beamList As List(Of DeepExLink.BeamTypeDx) = GetBeamsFromWallSection(WallHolo, wallTypeClassIndex)
                    For Each BeamItem As FlexibleComponentDx In beamList
                        ' Beams and rebars are generated around the origin, so both are shifted by
                        ' half the width to centre them on the reference point.
                        BeamItem.Transform.Position += New Vertex(Bwall / 2.0, Bwall / 2.0, 0)
                        nTemplate.Components.AddComponent(BeamItem)
                    Next

                    For Each RItem As FlexibleComponentDx In GenerateRebarItemsDXfromWall(WallHolo, wallTypeClassIndex, dxMain)
                        RItem.Transform.Position += New Vertex(Bwall / 2.0, Bwall / 2.0, 0)
                        nTemplate.Components.AddComponent(RItem)
                    Next

                    ' The lagging is shifted in x only and marked secondary; GetLagging has
                    ' already set its y.
                    Dim lagItem As DeepExLink.LaggingTypeDx = GetLagging(WallHolo, dxMain)
                    If lagItem IsNot Nothing Then
                        lagItem.Transform.Position += New Vertex(Bwall / 2.0, 0, 0)
                        lagItem.IsSecondary = True
                        nTemplate.Components.AddComponent(lagItem)
                    End If
                    nTemplate.Dimension.x = WallHolo.S
                    nTemplate.Dimension.y = Bwall
                    nTemplate.ReferencePoint = New Vertex(Bwall / 2.0, Bwall / 2.0)
                    WallTemplate.Add(nTemplate)

                Case 1 'Sheetpile Wall
                    Dim nTemplate As New DeepExLink.WallTemplateDx
                    For Each sheet As FlexibleComponentDx In AddSheetFromWallSection(WallHolo, wallTypeClassIndex)
                        nTemplate.Components.AddComponent(sheet)
                    Next
                    ' Sheet pile templates alternate flipped, and their width is the converted
                    ' sheet width; the sheet components are not shifted.
                    nTemplate.AlternateIsFlipped = True
                    nTemplate.Dimension.x = LegacyProjectImporter.ProjectHelpers.convDXtoBig(WallHolo.Sheet.FlangeWidth)
                    nTemplate.Dimension.y = Bwall
                    WallTemplate.Add(nTemplate)
                Case 2 'SecantPile
                    Dim nTemplate As New DeepExLink.WallTemplateDx
                    Dim ConcItem As DeepExLink.ConcreteTypeDx = GetConcreteFromCircular(Bwall)
                    ConcItem.Tag = "PrimarySecantPile"
                    ConcItem.Transform.Position = New Vertex(ConcItem.H / 2.0, ConcItem.H / 2.0, 0)
                    nTemplate.Components.AddComponent(ConcItem)
                    Dim beamList As List(Of DeepExLink.BeamTypeDx) = GetBeamsFromWallSection(WallHolo, wallTypeClassIndex)
                    For Each BeamItem As FlexibleComponentDx In beamList
                        BeamItem.Transform.Position += New Vertex(Bwall / 2.0, Bwall / 2.0, 0)
                        nTemplate.Components.AddComponent(BeamItem)
                    Next
                    For Each RItem As FlexibleComponentDx In GenerateRebarItemsDXfromWall(WallHolo, wallTypeClassIndex, dxMain)
                        RItem.Transform.Position += New Vertex(Bwall / 2.0, Bwall / 2.0, 0)
                        nTemplate.Components.AddComponent(RItem)
                    Next
                    ' The primary template is square, with both sizes equal to the wall width.
                    nTemplate.Dimension.x = Bwall
                    nTemplate.Dimension.y = Bwall
                    nTemplate.ReferencePoint = New Vertex(Bwall / 2.0, Bwall / 2.0)

                    WallTemplate.Add(nTemplate)
                    Dim nTemplate2 As New DeepExLink.WallTemplateDx
                    Dim ConcItem2 As DeepExLink.ConcreteTypeDx
                    ' The secondary secant pile uses its own size when Secant_EmptyPile_Different
                    ' is set, is marked secondary, and goes into a second template sized to that
                    ' pile.
                    If WallHolo.Secant_EmptyPile_Different Then
                        ConcItem2 = GetConcreteFromCircular(WallHolo.Secant_EmptyPile_Size)
                    Else
                        ConcItem2 = GetConcreteFromCircular(Bwall)
                    End If
                    ConcItem2.Tag = "SecondarySecantPile"
                    ConcItem2.Transform.Position = New Vertex(ConcItem2.H / 2.0, ConcItem2.H / 2.0, 0)
                    ConcItem2.IsSecondary = True

                    ' The second template's size and reference point follow the secondary pile,
                    ' not the wall width.
                    nTemplate2.Dimension.x = ConcItem2.H
                    nTemplate2.Dimension.y = ConcItem2.H
                    nTemplate2.Components.AddComponent(ConcItem2)
                    nTemplate2.ReferencePoint = New Vertex(ConcItem2.H / 2.0, ConcItem2.H / 2.0)

                    WallTemplate.Add(nTemplate2)

                Case 3 'CFA
                    Dim nTemplate As New DeepExLink.WallTemplateDx
                    Dim ConcItem As DeepExLink.ConcreteTypeDx = GetConcreteFromCircular(WallHolo.Width)
                    ConcItem.Tag = "mainConcreteCore"
                    ConcItem.Transform.Position = New Vertex(ConcItem.H / 2.0, ConcItem.H / 2.0, 0)
                    nTemplate.Components.AddComponent(ConcItem)
                    ' With a pile offset, the alternate template is shifted by PileOffset.
                    If WallHolo.UsePileOffset Then
                        nTemplate.AlternateUsesOffset = True
                        nTemplate.AlternateOffset = WallHolo.PileOffset
                    End If
                    For Each RItem As FlexibleComponentDx In GenerateRebarItemsDXfromWall(WallHolo, wallTypeClassIndex, dxMain)
                        RItem.Transform.Position += New Vertex(Bwall / 2.0, Bwall / 2.0, 0)
                        nTemplate.Components.AddComponent(RItem)
                    Next

                    Dim beamList As List(Of DeepExLink.BeamTypeDx) = GetBeamsFromWallSection(WallHolo, wallTypeClassIndex)
                    For Each BeamItem As FlexibleComponentDx In beamList
                        BeamItem.Transform.Position += New Vertex(Bwall / 2.0, Bwall / 2.0, 0)
                        nTemplate.Components.AddComponent(BeamItem)
                    Next
                    nTemplate.Dimension.x = WallHolo.S
                    nTemplate.Dimension.y = Bwall
                    nTemplate.ReferencePoint = New Vertex(Bwall / 2.0, Bwall / 2.0)
                    WallTemplate.Add(nTemplate)
                Case 4 'Diaphragm Wall Case
                    Dim nTemplate As New DeepExLink.WallTemplateDx
                    ' The diaphragm template takes its concrete, unshifted, from the first
                    ' diaphragm section and has no reference point set.
                    Dim nConc As DeepExLink.ConcreteTypeDx = DeepEXConcSectionToHoloConcSection(WallHolo.Diaphragm(0))
                    nConc.Tag = "ConcreteCoreI"
                    nTemplate.Components.AddComponent(nConc)
                    For Each RItem As FlexibleComponentDx In GenerateRebarItemsDXfromWall(WallHolo, wallTypeClassIndex, dxMain)
                        RItem.Transform.Position += New Vertex(WallHolo.S / 2.0, Bwall / 2.0, 0)
                        nTemplate.Components.AddComponent(RItem)
                    Next
                    nTemplate.Dimension.x = WallHolo.S
                    nTemplate.Dimension.y = Bwall
                    WallTemplate.Add(nTemplate)
                Case 5 'Mix Wall - assume rectangular sheet pile and lagging
                    Dim nTemplate As New DeepExLink.WallTemplateDx

                    ' Mix wall: a rectangular core of Width by S, marked secondary, with its
                    ' rebars also secondary; beams shift only along y.
                    Dim conc As DeepExLink.ConcreteTypeDx = AddConcreteFromRect(WallHolo.Width, WallHolo.S)
                    conc.Tag = "ConcretePileCore"
                    conc.IsSecondary = True
                    nTemplate.Components.AddComponent(conc)
                    For Each RItem As FlexibleComponentDx In GenerateRebarItemsDXfromWall(WallHolo, wallTypeClassIndex, dxMain)
                        RItem.Transform.Position = RItem.Transform.Position + New Vertex(WallHolo.S / 2.0, Bwall / 2.0, 0)
                        RItem.IsSecondary = True
                        nTemplate.Components.AddComponent(RItem)
                    Next

                    Dim beamList As List(Of DeepExLink.BeamTypeDx) = GetBeamsFromWallSection(WallHolo, wallTypeClassIndex)
                    For Each BeamItem As FlexibleComponentDx In beamList
                        BeamItem.Transform.Position = BeamItem.Transform.Position + New Vertex(0, Bwall / 2.0, 0)
                        nTemplate.Components.AddComponent(BeamItem)
                    Next

                    nTemplate.Dimension.x = WallHolo.S
                    nTemplate.Dimension.y = Bwall
                    WallTemplate.Add(nTemplate)


                ' Box layout: beams shift along y by half the width, and expandFactor keeps the
                ' last beam's Bf. BoxDimension starts at S minus the width and loses each
                ' first-row sheet's b. Two passes over fresh sheet lists then place a first row
                ' and a second row one sheet width further. Both rows are offset by half of
                ' expandFactor plus BoxDimension divided by a BinaryResources factor.
                Case 8 'CBox
                    Dim nTemplate As New DeepExLink.WallTemplateDx

                    Dim beamList As List(Of DeepExLink.BeamTypeDx) = GetBeamsFromWallSection(WallHolo, wallTypeClassIndex)
                    Dim expandFactor As Double
                    Dim BoxDimension As Double
                    For Each BeamItem As FlexibleComponentDx In beamList
                        BeamItem.Transform.Position += New Vertex(0, Bwall / 2.0, 0)
                        expandFactor = DirectCast(BeamItem, BeamTypeDx).GetSection.Bf
                        nTemplate.Components.AddComponent(BeamItem)
                    Next
                    BoxDimension = WallHolo.S - Bwall

                    For Each Sheet As FlexibleComponentDx In AddSheetFromWallSection(WallHolo, wallTypeClassIndex)
                        Dim sheetdx As SheetTypeDx = DirectCast(Sheet, SheetTypeDx)
                        BoxDimension -= sheetdx.b
                        ' BoxDimension is reduced before use, so each first-row sheet is placed
                        ' with the box size left after its own width.
                        Sheet.Transform.Position += New Vertex(expandFactor / 2.0 + BoxDimension / BinaryResources.GetDouble(15), -Bwall / 2.0 + sheetdx.h / 2.0, 0)

                        nTemplate.Components.AddComponent(Sheet)
                    Next
                    For Each Sheet As FlexibleComponentDx In AddSheetFromWallSection(WallHolo, wallTypeClassIndex)
                        Dim sheetdx As SheetTypeDx = DirectCast(Sheet, SheetTypeDx)
                        Sheet.Transform.Position += New Vertex(expandFactor / 2.0 + sheetdx.b + BoxDimension / BinaryResources.GetDouble(15), -Bwall / 2.0 + sheetdx.h / 2.0, 0)

                        nTemplate.Components.AddComponent(Sheet)
                    Next

                    nTemplate.Dimension.x = WallHolo.S
                    nTemplate.Dimension.y = Bwall
                    WallTemplate.Add(nTemplate)
                ' Unknown wall types still get a template with dimensions but no components.
                Case Else
                    Dim nTemplate As New DeepExLink.WallTemplateDx

                    nTemplate.Dimension.x = WallHolo.S
                    nTemplate.Dimension.y = Bwall
                    WallTemplate.Add(nTemplate)

            End Select

            Return WallTemplate
        End Function


        ''' <summary>
        ''' WallTypeClassIndex must be a valid index into WallTypeClasses.
        ''' </summary>
        Public Shared Function GetWallTypeClass(ByRef Wall As WallDesign.Wall) As WallTypeCatalog.WallTypeClass
            Return WallTypeCatalog.WallTypeClasses(Wall.WallTypeClassIndex)
        End Function

        ''' <summary>
        ''' Gathers every component kind for a wall into one template: concrete first, then beams,
        ''' rebars and sheets. Circular concrete (type 4) gets DistanceFromStart equal to Beam.D
        ''' times Span.
        ''' </summary>
        Public Shared Function GenerateMainWallTemplateItemDX(ByRef deepMain As ProjectModel, ByRef WallHolo As WallDesign.Wall, ByRef TypeClass As WallTypeCatalog.WallTypeClass, Optional iTemplate As Integer = 0) As WallTemplateDx
            Dim WallTemplateitem As New WallTemplateDx
            WallTemplateitem.Components.ComponentList.Clear()
            For Each item As FlexibleComponentDx In AddConcreteTypesFromWallSection(WallHolo, TypeClass)
                ' TryCast always succeeds here, because the list holds only ConcreteTypeDx items.
                If (TryCast(item, ConcreteTypeDx).Type = 4) Then
                    item.DistanceFromStart = WallHolo.Beam.D * MyI().Span

                End If
                WallTemplateitem.Components.AddComponent(item)
            Next
            For Each item As FlexibleComponentDx In GetBeamsFromWallSection(WallHolo, TypeClass)
                WallTemplateitem.Components.AddComponent(item)
            Next
            For Each item As FlexibleComponentDx In GenerateRebarItemsDXfromWall(WallHolo, TypeClass, deepMain)
                WallTemplateitem.Components.AddComponent(item)
            Next
            For Each item As FlexibleComponentDx In AddSheetFromWallSection(WallHolo, TypeClass)
                WallTemplateitem.Components.AddComponent(item)
            Next
            Return WallTemplateitem
        End Function

        ''' <summary>
        ''' Builds a sheet pile component with sizes converted by convDXtoBig. For the two shapes
        ''' recognised by their decoded names it also builds an outline polyline, assembled from two
        ''' interlock polylines made by WallRenderer.renderLock and joined through intersection
        ''' points of offset construction lines. Any other shape leaves HasPolyline and the outline
        ''' untouched. Drawing constants depend on the unit system.
        ''' </summary>
        Public Shared Function GetSheetPile(ByRef SheeTypeHolo As SheetPileTools.SheetPileSection, ByRef Position As ObbeNia.sVertexType) As SheetTypeDx
            Dim plcontr As ObbeNia.sPolylineType
            Dim sheetThick As Double = LegacyProjectImporter.ProjectHelpers.convDXtoBig(SheeTypeHolo.Height)
            Dim sheetWidth As Double = LegacyProjectImporter.ProjectHelpers.convDXtoBig(SheeTypeHolo.FlangeWidth)
            Dim sheetAlpha As Double = SheeTypeHolo.Alpha
            Dim Tf As Double = LegacyProjectImporter.ProjectHelpers.convDXtoBig(SheeTypeHolo.Tf)
            Dim Tw As Double = LegacyProjectImporter.ProjectHelpers.convDXtoBig(SheeTypeHolo.Tw)
            Dim nSheetItem As New SheetTypeDx With {.Alpha = sheetAlpha, .b = sheetWidth, .Designation = SheeTypeHolo.Designation, .h = sheetThick, .Shape = SheeTypeHolo.Shape, .Tf = Tf, .Tw = Tw, .Interlock = SheeTypeHolo.Interlock}
            Dim oDraw1, oDraw2 As ObbeNia.sVertexType
            Dim unitSystem As Integer = LegacyProjectImporter.ProjectHelpers.getUnitSystem()
            Dim CalcHeigh As Double
            Dim CalcOffset As Double
            ' Construction constants come from BinaryResources, one pair per unit system; the
            ' second shape picks its own pair again below.
            If unitSystem = 1 Then
                CalcHeigh = BinaryResources.GetDouble(2817)
                CalcOffset = BinaryResources.GetDouble(2818)
            Else
                CalcHeigh = BinaryResources.GetDouble(2819)
                CalcOffset = BinaryResources.GetDouble(2820)
            End If
            Select Case SheeTypeHolo.Shape
                Case TextDecoder.Decode("", 62447)
                    ' First shape: lines at both ends and an inclined line through the middle node
                    ' at angle minus Alpha are offset by multiples of Tw and Tf and extended to
                    ' meet each other. The meeting points join the two interlock polylines into
                    ' one closed outline.
                    Dim nodeP1 As New ObbeNia.sVertexType(Position.X, Position.Y + sheetWidth / 2.0, 0)
                    Dim joZa, linea, lineb As ObbeNia.slineType
                    Dim rot1 As Double = BinaryResources.GetDouble(9)
                    oDraw1 = New ObbeNia.sVertexType(Position.X + sheetThick / 2.0, Position.Y, 0)
                    oDraw2 = New ObbeNia.sVertexType(Position.X - sheetThick / 2.0, Position.Y + sheetWidth, 0)

                    joZa = New ObbeNia.slineType(oDraw1.X, oDraw1.Y + sheetWidth / 2.0, oDraw1.X, oDraw1.Y, "HIDDEN", "4")
                    Dim joPa As New ObbeNia.slineType(oDraw2.X, oDraw2.Y - sheetWidth / 2.0, oDraw2.X, oDraw2.Y, "HIDDEN", "4")
                    lineb = New ObbeNia.slineType(oDraw1.X, oDraw1.Y + CalcHeigh, oDraw2.X, oDraw1.Y + CalcHeigh, "HIDDEN", "4")
                    linea = New ObbeNia.slineType(oDraw1.X, oDraw2.Y - CalcHeigh, oDraw2.X, oDraw2.Y - CalcHeigh, "HIDDEN", "4")
                    Dim lineG As New ObbeNia.slineType(nodeP1.themA_deg(-sheetAlpha, sheetThick), nodeP1.themA_deg(BinaryResources.GetDouble(466) - sheetAlpha, sheetThick), "HIDDEN", "4")
                    Dim lineb1 As ObbeNia.slineType = lineG.calcOffset(-Tw * BinaryResources.GetDouble(83))
                    Dim lineb2 As ObbeNia.slineType = lineG.calcOffset(-Tw * BinaryResources.GetDouble(17))
                    Dim lineA1 As ObbeNia.slineType = joPa.calcOffset(Tf)
                    Dim lined1 As ObbeNia.slineType = joZa.calcOffset(Tf)

                    Dim lineaaa As ObbeNia.slineType = joPa.calcExtendtoMeetLines(linea, lineb2)
                    Dim linebbb As ObbeNia.slineType = joZa.calcExtendtoMeetLines(lineb1, lineb)
                    Dim linedddd As ObbeNia.slineType = lineA1.calcExtendtoMeetLines(linea, lineb1)
                    Dim lineeee As ObbeNia.slineType = lined1.calcExtendtoMeetLines(lineb, lineb2)
                    Dim e2 As ObbeNia.sVertexType = lineaaa.Vertices(0)
                    Dim d2 As ObbeNia.sVertexType = linedddd.Vertices(0)
                    Dim c2 As ObbeNia.sVertexType = linebbb.Vertices(1)
                    Dim a2 As ObbeNia.sVertexType = lineeee.Vertices(0)

                    Dim gt As String = SheeTypeHolo.Interlock
                    ' The start interlock is drawn with the interlock name plus a plus sign at
                    ' oDraw1, and the end one with a minus sign at oDraw2. Both use CalcOffset,
                    ' the start one scaled by a further BinaryResources factor.
                    Dim filpInts As ObbeNia.sPolylineType = WallRenderer.renderLock(gt & "+", oDraw1, c2, a2, CalcOffset * rot1 * BinaryResources.GetDouble(3), CalcOffset)
                    Dim PontiPiatInt As ObbeNia.sPolylineType = WallRenderer.renderLock(gt & "-", oDraw2, e2, d2, CalcOffset * rot1, CalcOffset)
                    filpInts.addVertex(lineeee.Vertices(1))
                    filpInts.addVertex(lineaaa.Vertices(1))
                    filpInts.addVertexArray(PontiPiatInt.vertex)
                    filpInts.addVertex(linedddd.Vertices(1))
                    filpInts.addVertex(linebbb.Vertices(0))
                    filpInts.closed = True
                    plcontr = filpInts
                ' Second shape: CalcHeigh is replaced by Tw, and a separate constant kp2 sets a
                ' back line. The interlocks sit at both ends of the sheet width, and the start one
                ' is reversed so the outline runs in one direction.
                Case TextDecoder.Decode("", 58496)
                    Dim p As New ObbeNia.sVertexType(Position.X, Position.Y, 0)
                    Dim joZa, jointoPIERO, lineSOTTO As ObbeNia.slineType
                    Dim kp2 As Double
                    If unitSystem = 1 Then
                        kp2 = BinaryResources.GetDouble(828)
                        CalcOffset = BinaryResources.GetDouble(2818)
                    Else
                        kp2 = BinaryResources.GetDouble(2821)
                        CalcOffset = BinaryResources.GetDouble(2820)
                    End If
                    CalcHeigh = Tw
                    Dim lineb As ObbeNia.slineType
                    Dim rot1 As Double = BinaryResources.GetDouble(9)
                    oDraw1 = New ObbeNia.sVertexType(Position.X, Position.Y + CalcHeigh, 0)
                    oDraw2 = New ObbeNia.sVertexType(Position.X, Position.Y + sheetWidth - CalcHeigh, 0)
                    Dim joCe As New ObbeNia.slineType(Position.X, Position.Y, Position.X, Position.Y + sheetWidth, "HIDDEN", "4")
                    joZa = New ObbeNia.slineType(Position.X - sheetThick / 2.0, Position.Y, Position.X - sheetThick / 2.0, Position.Y + sheetWidth, "HIDDEN", "4")
                    lineb = New ObbeNia.slineType(Position.X - kp2, Position.Y, Position.X - kp2, Position.Y + sheetWidth, "HIDDEN", "4")
                    jointoPIERO = New ObbeNia.slineType(oDraw1, oDraw1.themA_deg(-sheetAlpha, sheetThick), "HIDDEN", "4")
                    lineSOTTO = New ObbeNia.slineType(oDraw2, oDraw2.themA_deg(BinaryResources.GetDouble(466) + sheetAlpha, sheetThick), "HIDDEN", "4")

                    Dim linea2 As ObbeNia.slineType = joZa.calcOffset(Tw)
                    Dim lineb2 As ObbeNia.slineType = jointoPIERO.calcExtendtoMeetLines(joZa, lineb)
                    Dim linec2 As ObbeNia.slineType = lineSOTTO.calcExtendtoMeetLines(joZa, lineb)
                    Dim lineb2b1 As ObbeNia.slineType = jointoPIERO.calcOffset(Tf * rot1)
                    Dim linec2b2 As ObbeNia.slineType = lineSOTTO.calcOffset(-Tf * rot1)

                    Dim lineb1b2 As ObbeNia.slineType = joZa.calcExtendtoMeetLines(jointoPIERO, lineSOTTO)
                    Dim lineb1b3 As ObbeNia.slineType = linea2.calcExtendtoMeetLines(lineb2b1, linec2b2)
                    Dim KA As ObbeNia.slineType = lineb2b1.calcExtendtoMeetLines(linea2, lineb)
                    Dim KD As ObbeNia.slineType = linec2b2.calcExtendtoMeetLines(linea2, lineb)
                    Dim gf3 As ObbeNia.sVertexType = linec2.Vertices(1)
                    Dim gf4 As ObbeNia.sVertexType = KD.Vertices(1)
                    Dim gf1 As ObbeNia.sVertexType = lineb2.Vertices(1)
                    Dim gf2 As ObbeNia.sVertexType = KA.Vertices(1)
                    Dim PontiPiatInt As ObbeNia.sPolylineType = WallRenderer.renderLock(TextDecoder.Decode("", 57746), p, gf1, gf2, CalcOffset * rot1, CalcOffset)
                    PontiPiatInt.reverse()
                    ' The end interlock is drawn with CalcOffset negated.
                    Dim filpInts As ObbeNia.sPolylineType = WallRenderer.renderLock(TextDecoder.Decode("", 58879), New ObbeNia.sVertexType(p.X, p.Y + sheetWidth, 0), gf3, gf4, -CalcOffset * rot1, CalcOffset)

                    PontiPiatInt.addVertex(lineb1b2.Vertices(0))
                    PontiPiatInt.addVertex(lineb1b2.Vertices(1))
                    PontiPiatInt.addVertexArray(filpInts.vertex)
                    PontiPiatInt.addVertex(lineb1b3.Vertices(1))
                    PontiPiatInt.addVertex(lineb1b3.Vertices(0))
                    PontiPiatInt.closed = True
                    plcontr = PontiPiatInt
                Case Else
                    plcontr = Nothing
            End Select

            ' Each vertex's bulge is written to z and also set through SetBulge; x and y carry
            ' over unchanged.
            If plcontr IsNot Nothing Then
                Dim poli3d As New DeepExLink.Polyline3D
                For Each item As ObbeNia.sPolylineVertexType In plcontr.vertex
                    Dim pli As New DeepExLink.PolylineVertexDx With {.x = item.x, .y = item.y, .z = item.bulge}
                    pli.SetBulge(item.bulge)
                    poli3d.AddVertex(pli)
                Next
                poli3d.isClosed = True

                nSheetItem.HasPolyline = True
                nSheetItem.CustomGeneratorLine = poli3d

            End If
            Return nSheetItem
        End Function

        ''' <summary>
        ''' When the class has a cover, steel beams come from the wall's own section and carry the
        ''' family-3 tag that ExportBeamSectionsToProject writes for the wall Tag. Double channels
        ''' get two beams at plus and minus the offset. Reinforced classes add the steel beams
        ''' embedded in every diaphragm section.
        ''' </summary>
        Public Shared Function GetBeamsFromWallSection(ByRef Wall As WallDesign.Wall, ByRef TypeClass As WallTypeCatalog.WallTypeClass) As List(Of BeamTypeDx)
            Dim beamList As New List(Of BeamTypeDx)
            If TypeClass.HasCover Then 'use steel beam
                Dim beamTag As String = LegacyProjectImporter.ProjectHelpers.GetBeamSectionTag(Wall.Tag, 3)
                If Not TypeClass.IsDoubleSteelChannel Then
                    Dim Beamitem As BeamTypeDx = DeepEXBeamToHoloBeam(Wall.Beam)
                    Beamitem.SectionTag = beamTag
                    beamList.Add(Beamitem)
                Else
                    ' The offset starts from Beam.bf, or Beam.D for beam type 1. ChannelOffset is
                    ' added unless WallType equals a BinaryResources value, and the sum is scaled
                    ' by a BinaryResources factor and Span.
                    Dim offsetBeamvalue As Double = Wall.Beam.bf
                    If Wall.Beam.Type = 1 Then offsetBeamvalue = Wall.Beam.D
                    If (Wall.WallType <> BinaryResources.GetInt(19)) Then
                        offsetBeamvalue += Wall.ChannelOffset
                    End If
                    offsetBeamvalue *= BinaryResources.GetDouble(17) * MyI().Span
                    Dim BeamitemR As BeamTypeDx = DeepEXBeamToHoloBeam(Wall.Beam)
                    BeamitemR.Transform.Position.x = offsetBeamvalue
                    BeamitemR.SectionTag = beamTag
                    beamList.Add(BeamitemR)
                    Dim BeamitemL As BeamTypeDx = DeepEXBeamToHoloBeam(Wall.Beam)
                    BeamitemL.Transform.Position.x = -offsetBeamvalue
                    BeamitemL.SectionTag = beamTag
                    beamList.Add(BeamitemL)
                End If
            End If
            If TypeClass.UseReinforcement Then
                ' Every diaphragm section contributes its beams, unlike the rebar export, which
                ' reads only the first section.
                For diapind As Integer = 0 To Wall.Diaphragm.GetUpperBound(0)
                    Dim DiaphragmBeamList As New List(Of BeamTypeDx)
                    DiaphragmBeamList = DeepEXconcSectionToHoloBeamDXlist(Wall.Diaphragm(diapind))
                    If DiaphragmBeamList.Count > 0 Then
                        beamList.AddRange(DiaphragmBeamList)
                    End If
                Next
            End If


            Return beamList
        End Function

        ''' <summary>
        ''' Concrete parts per WallType: soldier piles may get one circular core, secant walls a
        ''' primary and a secondary pile, CFA walls two circular piles, diaphragm walls their first
        ''' section, and mix walls a rectangle. Other types get none.
        ''' </summary>
        Public Shared Function AddConcreteTypesFromWallSection(ByRef Wall As WallDesign.Wall, ByRef TypeClass As WallTypeCatalog.WallTypeClass) As List(Of DeepExLink.ConcreteTypeDx)
            Dim concTypes As New List(Of ConcreteTypeDx)
            Select Case Wall.WallType

                Case 0
                    Dim neoConcrete As DeepExLink.ConcreteTypeDx = GetConcreteFromWallSectionSoldierPile(Wall, TypeClass)
                    If neoConcrete IsNot Nothing Then
                        neoConcrete.Tag = "ConcreteItem2"
                        ' The core is placed with its centre at half its size in both directions.
                        neoConcrete.Transform.Position = New DeepExLink.Vertex(neoConcrete.H / 2.0, neoConcrete.H / 2.0, 0)
                        concTypes.Add(neoConcrete)
                    End If
                Case 2
                    Dim neoconcreteMain As DeepExLink.ConcreteTypeDx = GetConcreteFromCircular(Wall.Width)
                    neoconcreteMain.Tag = "PrimaryPile"
                    neoconcreteMain.Transform.Position = New DeepExLink.Vertex(neoconcreteMain.H / 2.0, neoconcreteMain.H / 2.0, 0)
                    concTypes.Add(neoconcreteMain)
                    Dim neoconcrete As DeepExLink.ConcreteTypeDx

                    If Wall.Secant_EmptyPile_Different Then
                        neoconcrete = GetConcreteFromCircular(Wall.Secant_EmptyPile_Size)
                    Else
                        neoconcrete = GetConcreteFromCircular(Wall.Width)
                    End If

                    neoconcrete.Tag = "SecondaryPile"
                    ' The secondary pile sits centred in the gap after the primary; for example, S
                    ' 1.5 with a primary of size 0.9 places it at 0.3 plus 0.9, that is 1.2.
                    neoconcrete.Transform.Position = New DeepExLink.Vertex((Wall.S - neoconcreteMain.H) / 2.0 + neoconcreteMain.H, neoconcreteMain.H / 2.0, 0)
                    concTypes.Add(neoconcrete)

                Case 3 'CFA
                    Dim neoconcrete As DeepExLink.ConcreteTypeDx = GetConcreteFromCircular(Wall.Width)
                    neoconcrete.Tag = "mainConc"
                    neoconcrete.Transform.Position = New DeepExLink.Vertex(neoconcrete.H / 2.0, neoconcrete.H / 2.0, 0)
                    concTypes.Add(neoconcrete)
                    Dim neoConcrete2 As DeepExLink.ConcreteTypeDx = GetConcreteFromCircular(Wall.Width)

                    neoConcrete2.Tag = "secConc"
                    Dim offsetDisp As Double = 0
                    If Wall.UsePileOffset Then
                        offsetDisp = Wall.PileOffset
                    End If
                    ' The second CFA pile sits one S further along x and is shifted along y by
                    ' PileOffset when that is enabled.
                    neoConcrete2.Transform.Position = New DeepExLink.Vertex(Wall.S + neoconcrete.H / 2.0, neoconcrete.H / 2.0 + offsetDisp, 0)
                    concTypes.Add(neoConcrete2)
                Case 4 'Diaphragm Wall Case
                    Dim nConc As DeepExLink.ConcreteTypeDx = DeepEXConcSectionToHoloConcSection(Wall.Diaphragm(0))
                    nConc.Tag = "ConcreteCoreI"
                    concTypes.Add(nConc)
                Case 5 'Mixed Soldier Wall
                    Dim conc As DeepExLink.ConcreteTypeDx = AddConcreteFromRect(Wall.Width, Wall.S)
                    conc.Tag = "BuriedRectangularCore"
                    concTypes.Add(conc)

            End Select
            Return concTypes
        End Function


        ''' <summary>
        ''' Returns Nothing for classes with a top plate, and for slender classes whose rounded
        ''' width does not exceed the rounded value of Beam.D times Span. Otherwise it returns a
        ''' circular concrete core sized to the wall width.
        ''' </summary>
        Public Shared Function GetConcreteFromWallSectionSoldierPile(ByRef Wall As WallDesign.Wall, ByRef TypeClass As WallTypeCatalog.WallTypeClass) As DeepExLink.ConcreteTypeDx
            If TypeClass.HasTopPlate Then Return Nothing
            Dim Bwall As Double = Wall.Width
            If TypeClass.IsSlender Then
                Dim DiameterBeam As Double = Wall.Beam.D * MyI().Span

                If Math.Round(Wall.Width, 3) <= Math.Round(DiameterBeam) Then
                    Return Nothing
                End If

            End If
            Return New DeepExLink.ConcreteTypeDx With {.Type = 4, .H = Bwall}
        End Function

        ''' <summary>
        ''' Builds at most one rebar collection, from the first diaphragm section, and adds it only
        ''' when the longitudinal rebar list is not Nothing. Shear items are added afterwards to
        ''' that same collection object.
        ''' </summary>
        Public Shared Function GenerateRebarItemsDXfromWall(ByRef Wall As WallDesign.Wall, ByRef TypeClass As WallTypeCatalog.WallTypeClass, ByRef deepMain As ProjectModel) As List(Of RebarCollectionDx)
            Dim RebarItems As New List(Of RebarCollectionDx)
            If TypeClass.UseReinforcement Then
                Dim tRebarCollection As New RebarCollectionDx
                ' Only Diaphragm(0) is read, so reinforced walls need at least one diaphragm
                ' section.
                Dim conRebarItems As List(Of RebarPositionedDx) = GenerateRebarItemsDXfromConcreteSection(Wall.Diaphragm(0), deepMain)
                If conRebarItems IsNot Nothing Then
                    tRebarCollection.RebarItems.AddRange(conRebarItems)
                    RebarItems.Add(tRebarCollection)
                End If
                Dim stirrupitems As List(Of RebarShearPositionedDx) = GenerateShearRebarItemsDXfromConcreteSection(Wall.Diaphragm(0))
                If stirrupitems IsNot Nothing Then
                    tRebarCollection.RebarShearItems.AddRange(stirrupitems)
                End If

            End If
            Return RebarItems
        End Function


        Public Shared Function GenerateShearRebarItemsDXfromConcreteSection(ByRef concrSec As SectionModule.ConcreteSection) As List(Of RebarShearPositionedDx)
            Dim stirrupitems As New List(Of RebarShearPositionedDx)
            Return stirrupitems
        End Function

        ''' <summary>
        ''' Sets up a SectionState from the concrete section with the project's concrete, rebar
        ''' steel and general info. Each rebar then becomes a positioned item whose coordinates and
        ''' diameter are multiplied by Span. No rebars, or a Nothing array, gives an empty list.
        ''' </summary>
        Public Shared Function GenerateRebarItemsDXfromConcreteSection(ByRef concrSec As SectionModule.ConcreteSection, ByRef deepMain As ProjectModel) As List(Of RebarPositionedDx)
            Dim RebarItems As New List(Of RebarPositionedDx)
            Dim ConcMat As New SectionAnalysis.SectionState
            With ConcMat
                .SetFromConcreteSection(concrSec, 0.0, True, False, False, 0, True, 1, deepMain.Concrete, deepMain.RebarSteel, deepMain.GeneralInfo)
            End With
            If ConcMat.Rebars Is Nothing Then
                Return RebarItems
            End If
            ' An empty array has upper bound -1, so this check skips the loop for it.
            If ConcMat.Rebars.GetUpperBound(0) >= 0 Then
                For ci As Integer = 0 To ConcMat.Rebars.GetUpperBound(0)
                    Dim newRebar As New RebarPositionedDx
                    newRebar.Position.x = ConcMat.Rebars(ci).X * MyI().Span
                    newRebar.Position.y = ConcMat.Rebars(ci).Y * MyI().Span
                    newRebar.Diameter = ConcMat.Rebars(ci).NodeMaterial.Diameter * MyI().Span
                    newRebar.Designation = ConcMat.Rebars(ci).NodeMaterial.Name
                    RebarItems.Add(newRebar)
                Next
            End If
            Return RebarItems

        End Function

        ''' <summary>
        ''' Returns at most one sheet, placed at the origin. HasSecondaryPileFlag takes precedence
        ''' over IsBraced, and classes with neither get an empty list.
        ''' </summary>
        Public Shared Function AddSheetFromWallSection(ByRef Wall As WallDesign.Wall, ByRef TypeClass As WallTypeCatalog.WallTypeClass) As List(Of SheetTypeDx)
            Dim sheetList As New List(Of SheetTypeDx)

            Dim neoSheet As SheetTypeDx
            If TypeClass.HasSecondaryPileFlag Then
                neoSheet = New SheetTypeDx
                Dim sheetPosition As New ObbeNia.sVertexType(0, 0, 0)
                neoSheet = GetSheetPile(Wall.Sheet, sheetPosition)
                sheetList.Add(neoSheet)
            ElseIf TypeClass.IsBraced Then
                Dim neoSheet2 As New SheetTypeDx
                Dim sheetPosition2 As New ObbeNia.sVertexType(0, 0, 0)
                neoSheet2 = GetSheetPile(Wall.Sheet, sheetPosition2)
                sheetList.Add(neoSheet2)

            End If
            Return sheetList
        End Function


        ''' <summary>
        ''' Carries only type, name and rotation; the section sizes are reached through the
        ''' SectionTag that callers set.
        ''' </summary>
        Public Shared Function DeepEXBeamToHoloBeam(ByRef BeamHolo As SteelBeamXml.SteelBeamSection) As BeamTypeDx
            Dim BeamItem As New BeamTypeDx With {.Type = BeamHolo.Type}
            BeamItem.Name = BeamHolo.Name
            BeamItem.Transform.Rotation.z = BeamHolo.Rotation
            Return BeamItem
        End Function

        ''' <summary>
        ''' Each size is scaled by Span; for example, Beam.D 0.5 with Span 1000 gives H 500.
        ''' </summary>
        Public Shared Function DeepEXBeamToHoloBeamSection(ByRef BeamHolo As SteelBeamXml.SteelBeamSection) As BeamSectionDx
            Dim holoDx As New BeamSectionDx With {.H = BeamHolo.D * MyI().Span, .Bf = BeamHolo.bf * MyI().Span, .Tf = BeamHolo.tf * MyI().Span, .Tp = BeamHolo.tP * MyI().Span, .Tw = BeamHolo.tw * MyI().Span, .Type = BeamHolo.Type}
            Return holoDx
        End Function

        ''' <summary>
        ''' A section without steel beams returns an empty list; otherwise each beam is placed at
        ''' its centroid with its section's rotation.
        ''' </summary>
        Public Shared Function DeepEXconcSectionToHoloBeamDXlist(ByRef ConcreteSection As SectionModule.ConcreteSection) As List(Of BeamTypeDx)
            Dim beamList As New List(Of BeamTypeDx)
            If Not ConcreteSection.HasSteelBeams Then

                Return beamList
            Else
                If ConcreteSection.SteelBeams.Count > 0 Then
                    For bbj As Integer = 0 To ConcreteSection.SteelBeams.Count - 1
                        Dim beamHolo As SteelBeamXml.SteelBeamSection = ConcreteSection.SteelBeams(bbj).SteelSection

                        Dim BeamItem As DeepExLink.BeamTypeDx = DeepEXBeamToHoloBeam(beamHolo)
                        ' Centroids are copied without Span scaling, unlike the rebar positions.
                        BeamItem.Transform.Position.x = ConcreteSection.SteelBeams(bbj).CentroidX
                        BeamItem.Transform.Position.y = ConcreteSection.SteelBeams(bbj).CentroidY
                        BeamItem.Transform.Rotation.z = ConcreteSection.SteelBeams(bbj).SteelSection.Rotation
                        beamList.Add(BeamItem)
                    Next

                End If
                Return beamList
            End If
        End Function

        ''' <summary>
        ''' Circular concrete is type 4, with H set to the given size; AddConcreteFromRect uses type
        ''' 0 with H and Bf.
        ''' </summary>
        Public Shared Function GetConcreteFromCircular(ByRef a As Double) As ConcreteTypeDx
            Return New ConcreteTypeDx With {.Type = 4, .H = a}
        End Function

        Public Shared Function AddConcreteFromRect(ByRef a As Double, ByRef b As Double) As ConcreteTypeDx
            Return New ConcreteTypeDx With {.Type = 0, .H = a, .Bf = b}
        End Function

        ''' <summary>
        ''' Every size goes through convDXtoBig, unlike the Span scaling used for steel sections.
        ''' </summary>
        Public Shared Function DeepEXConcSectionToHoloConcSection(ByRef concsection As SectionModule.ConcreteSection) As ConcreteTypeDx
            Dim nConTyp As New ConcreteTypeDx With {.Type = concsection.Type, .Tf = LegacyProjectImporter.ProjectHelpers.convDXtoBig(concsection.FlangeThickness), .Bf = LegacyProjectImporter.ProjectHelpers.convDXtoBig(concsection.FlangeWidth), .H = LegacyProjectImporter.ProjectHelpers.convDXtoBig(concsection.Height), .Dinside = LegacyProjectImporter.ProjectHelpers.convDXtoBig(concsection.Dinside), .Tw = LegacyProjectImporter.ProjectHelpers.convDXtoBig(concsection.WebThickness)}

            Return nConTyp
        End Function

        'Strut3D
        '###################################################
        Public Shared Function GetSupportDXfromStrut3D(ByRef StrutHolo As StrutHelpers.Strut, ByRef nodeList As List(Of NodeTools.Node), ByRef VarNodeList As List(Of GeometryHelpers.NodeWithLayers), ByRef perimeterList As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of WalerAnalysis.Waler), ByRef deepMain As ProjectModel) As DeepExLink.SupportDx
            ' Needs exactly two end nodes from the strut; otherwise it returns Nothing. Ends on a
            ' wale take the wale's elevation and an end angle relative to the wale. The support is
            ' placed from the first node by azimuth and distance to the second, and is filled
            ' either with hydraulic components laid end to end or with one linear beam.
            Dim nStrut As New DeepExLink.SupportDx
            Dim nodeI As New DeepExLink.Vertex
            Dim nodeJ As New DeepExLink.Vertex
            Dim b As Double = BinaryResources.GetDouble(9)
            Dim h As Double = BinaryResources.GetDouble(17)
            Dim nodeStartEndList As New List(Of NodeTools.Node)
            With StrutHolo
                nodeStartEndList = .GetStartEndNodes(0, nodeList, CountryLookup.Project3D.GeneralInfo, Walers, False, deepMain, False, False)
            End With
            ' With any other node count the strut is not exported; ExportSupportsToModel skips the
            ' Nothing.
            If nodeStartEndList.Count = 2 Then
                nodeI = NodeToVertexDX(nodeStartEndList(0))
                nodeJ = NodeToVertexDX(nodeStartEndList(1))

                'Support Setup
                If StrutHolo.UseWaleN1 Then
                    ' Angle relative to the wale: the difference between the normalized strut and
                    ' wale angles is shifted by one BinaryResources constant, or mirrored against
                    ' it when the difference exceeds another.
                    nodeI.z = Walers(StrutHolo.WL1_Index).Elevation
                    Dim calcNodeAngle As Double = GeometryHelpers.FindAnglefromX(nodeStartEndList(0), nodeStartEndList(1))
                    Dim WaleClampedAngle As Double = LegacyProjectImporter.ProjectHelpers.Rad2Deg(calcNodeAngle)
                    Dim Waleangle As Double = LegacyProjectImporter.ProjectHelpers.Rad2Deg(Walers(StrutHolo.WL1_Index).GetHorizontalAngleRAD(nodeList, VarNodeList, perimeterList, False))
                    Dim neoAngle As Double = LegacyProjectImporter.ProjectHelpers.NormalizeAngle(WaleClampedAngle)
                    Dim neoWAngle As Double = LegacyProjectImporter.ProjectHelpers.NormalizeAngle(Waleangle)
                    Dim diffW As Double = neoAngle - neoWAngle
                    Dim OffsetW As Double = diffW - BinaryResources.GetDouble(198)
                    If diffW > BinaryResources.GetDouble(90) Then
                        OffsetW = BinaryResources.GetDouble(198) - diffW
                    End If
                    nStrut.AngleStartHor = OffsetW
                End If
                ' The end angle is computed only for GENERALTYPE 0; it is measured from the end
                ' node towards the start and stored negated.
                If StrutHolo.GENERALTYPE = 0 Then
                    If StrutHolo.UseWaleN2 Then

                        nodeJ.z = Walers(StrutHolo.WL2_Index).Elevation

                        Dim calcNodeAngle2 As Double = GeometryHelpers.FindAnglefromX(nodeStartEndList(1), nodeStartEndList(0))
                        Dim WaleClampedAngle2 As Double = LegacyProjectImporter.ProjectHelpers.Rad2Deg(calcNodeAngle2)
                        Dim Waleangle2 As Double = LegacyProjectImporter.ProjectHelpers.Rad2Deg(Walers(StrutHolo.WL2_Index).GetHorizontalAngleRAD(nodeList, VarNodeList, perimeterList, False))
                        Dim neoAngle2 As Double = LegacyProjectImporter.ProjectHelpers.NormalizeAngle(WaleClampedAngle2)
                        Dim neoWAngle2 As Double = LegacyProjectImporter.ProjectHelpers.NormalizeAngle(Waleangle2)
                        Dim diffW2 As Double = neoAngle2 - neoWAngle2
                        Dim OffsetW2 As Double = diffW2 - BinaryResources.GetDouble(198)
                        If diffW2 > BinaryResources.GetDouble(90) Then
                            OffsetW2 = BinaryResources.GetDouble(198) - diffW2
                        End If
                        nStrut.AngleEndHor = -OffsetW2
                    End If
                End If
                Dim nodevertexI As New ObbeNia.sVertexType(nodeI.x, nodeI.y, nodeI.z)
                Dim nodevertexJ As New ObbeNia.sVertexType(nodeJ.x, nodeJ.y, nodeJ.z)
                Dim polarMAin As ObbeNia.sPolar = nodevertexI.ThemBproper(nodevertexJ)
                Dim vAlfaMain As Double = polarMAin.getAngleDeg()
                Dim vDistMain As Double = polarMAin.distance

                ' b and h are fixed BinaryResources sizes, not taken from the strut's section.
                nStrut.SetupSupportByNodesAndAzimuth(nodeI, vAlfaMain, vDistMain, b, h)
                nStrut.Name = StrutHolo.Name
                nStrut.Tag = StrutHolo.Tag
                nStrut.Type = 1
                nStrut.PlateTypeStartTag = StrutHolo.AttachedStartPlateTag
                nStrut.PlateTypeEndTag = StrutHolo.AttachedEndPlateTag
                SetSupportConnections(nStrut, StrutHolo, deepMain)
                ' Hydraulic struts: the total length minus the sum of component lengths is split
                ' into two equal end joints (type 6). Components follow each other from the first
                ' joint on, and a type-1 component becomes a type-2 part of Length minus LengthOut
                ' followed by a type-1 part of LengthOut. For example, a length of 10 with
                ' components of 2 and 3 gives joints of 2.5 at 0 and 7.5, and components at 2.5
                ' and 4.5.
                If StrutHolo.StrutSectionType = 1 Then 'Hydraulic
                    nStrut.isHydraulic = True
                    nStrut.BeamSectionTag = LegacyProjectImporter.ProjectHelpers.GetHydraulicSectionTag(StrutHolo.SP_Index, 1)
                    Dim tSectionDx As StrutModel.Strut = deepMain.Hangers(StrutHolo.SP_Index)
                    Dim sumLength As Double
                    For Each hCompIndex As StrutHelpers.HydraulicComponent In StrutHolo.HYDcomponents
                        sumLength += hCompIndex.Length
                    Next
                    Dim LWithoutJoints As Double = (vDistMain - sumLength) / 2.0
                    Dim currentWidth As Double = 0
                    Dim ncompJoint As New DeepExLink.HydraulicComponentDx With {.Length = LWithoutJoints, .Type = 6}
                    ncompJoint.usePosition = True
                    ncompJoint.Transform.Position.x = currentWidth
                    nStrut.Components.AddComponent(ncompJoint)

                    currentWidth += ncompJoint.Length
                    For Each hCompIndex As StrutHelpers.HydraulicComponent In StrutHolo.HYDcomponents
                        ' The split keeps the original total: the two parts add up to Length, and
                        ' the next position advances by Length.
                        If hCompIndex.Type = 1 Then
                            Dim ncomp2 As New DeepExLink.HydraulicComponentDx With {.Length = hCompIndex.Length - hCompIndex.LengthOut, .LengthFull = hCompIndex.LengthOut, .Type = 2, .isReverse = hCompIndex.isReverse}
                            ncomp2.usePosition = True
                            ncomp2.Transform.Position.x = currentWidth
                            nStrut.Components.AddComponent(ncomp2)
                            Dim ncomp As New DeepExLink.HydraulicComponentDx With {.Length = hCompIndex.LengthOut, .LengthFull = hCompIndex.LengthOut, .Type = 1, .isReverse = hCompIndex.isReverse}
                            ncomp.usePosition = True
                            ncomp.Transform.Position.x = currentWidth + ncomp2.Length
                            nStrut.Components.AddComponent(ncomp)

                        Else
                            Dim ncomp As New DeepExLink.HydraulicComponentDx With {.Length = hCompIndex.Length, .LengthFull = hCompIndex.Length, .Type = hCompIndex.Type, .isReverse = hCompIndex.isReverse}
                            ncomp.usePosition = True
                            ncomp.Transform.Position.x = currentWidth
                            nStrut.Components.AddComponent(ncomp)
                        End If

                        currentWidth += hCompIndex.Length
                    Next
                    Dim ncompJoint2 As New DeepExLink.HydraulicComponentDx With {.Length = LWithoutJoints, .Type = 6}
                    ncompJoint2.usePosition = True
                    ncompJoint2.Transform.Position.x = currentWidth
                    nStrut.Components.AddComponent(ncompJoint2)


                Else  'Beam
                    ' Beam struts reference the family-1 beam section at SP_Index, which
                    ' ExportBeamSectionsToProject writes from Corners, and get one linear beam
                    ' anchored at both ends.
                    nStrut.BeamSectionTag = LegacyProjectImporter.ProjectHelpers.GetBeamSectionTag(StrutHolo.SP_Index, 1)
                    Dim nbeam As New BeamTypeDx
                    nbeam.isLinear = True
                    nbeam.isAnchoredAtStart = True
                    nbeam.isAnchoredAtEnd = True
                    nbeam.SectionTag = LegacyProjectImporter.ProjectHelpers.GetBeamSectionTag(StrutHolo.SP_Index, 1)
                    nStrut.Components.AddComponent(nbeam)
                End If



                Return nStrut
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Each end connects to a wale (type 3, wale tag) when flagged, and otherwise to a node
        ''' (type 1, node tag).
        ''' </summary>
        Friend Shared Sub SetSupportConnections(ByRef sup As SupportDx, ByRef strut As StrutHelpers.Strut, ByRef deepMain As ProjectModel)
            'Setup First Node
            If strut.UseWaleN1 Then
                sup.ConnectionTypeStart = 3
                sup.ConnectionTagStart = HelixPile.DxLinkWrapperClass.IndexGetters.GetWaleFromIndex(strut.WL1_Index, deepMain).Tag
            Else
                sup.ConnectionTypeStart = 1
                sup.ConnectionTagStart = HelixPile.DxLinkWrapperClass.IndexGetters.GetNodeTagFromIndex(strut.StartNodeIndex)
            End If
            'Setup Second Node
            If strut.UseWaleN2 Then
                sup.ConnectionTypeEnd = 3
                sup.ConnectionTagEnd = HelixPile.DxLinkWrapperClass.IndexGetters.GetWaleFromIndex(strut.WL2_Index, deepMain).Tag
            Else
                sup.ConnectionTypeEnd = 1
                sup.ConnectionTagEnd = HelixPile.DxLinkWrapperClass.IndexGetters.GetNodeTagFromIndex(strut.EndNodeIndex)
            End If
        End Sub
        ''' <summary>
        ''' The start connection is chosen in priority order: a wall item tag, then a bracing line,
        ''' then a wale, then a node. The end is a wale or a node only when UseNode2 is True;
        ''' otherwise it is type 0 with an empty tag.
        ''' </summary>
        Friend Shared Sub SetSupportConnections(ByRef sup As SupportDx, ByRef anc As AnchorModule2.Anchor, ByRef deepMain As ProjectModel)
            'Setup First Node

            If anc.AttachToWallItemTag <> "" Then
                ' The wall-item connection type comes from BinaryResources, unlike the literal
                ' types used for the other cases.
                sup.ConnectionTypeStart = BinaryResources.GetInt(18)
                sup.ConnectionTagStart = anc.AttachToWallItemTag
            ElseIf anc.ConnectToBracingLineStart Then
                sup.ConnectionTypeStart = 6
                sup.ConnectionTagStart = anc.ConnectBracingLineTagStart
            ElseIf anc.UseWale1 Then

                sup.ConnectionTypeStart = 3
                sup.ConnectionTagStart = HelixPile.DxLinkWrapperClass.IndexGetters.GetWaleFromIndex(anc.WS_Index1, deepMain).Tag
            Else
                sup.ConnectionTypeStart = 1
                sup.ConnectionTagStart = HelixPile.DxLinkWrapperClass.IndexGetters.GetNodeTagFromIndex(anc.StartNodeIndex)
            End If
            'Setup Second Node
            If anc.UseNode2() Then
                If anc.UseWale2() Then
                    sup.ConnectionTypeEnd = 3
                    sup.ConnectionTagEnd = HelixPile.DxLinkWrapperClass.IndexGetters.GetWaleFromIndex(anc.WS_Index2, deepMain).Tag
                Else
                    sup.ConnectionTypeEnd = 1
                    sup.ConnectionTagEnd = HelixPile.DxLinkWrapperClass.IndexGetters.GetNodeTagFromIndex(anc.EndNodeIndex)

                End If
            Else
                sup.ConnectionTypeEnd = 0
                sup.ConnectionTagEnd = ""
            End If
        End Sub

        ''' <summary>
        ''' Cap beams (section type 2) return Nothing. Section sizes come from the design load at
        ''' WL_Index and end points from the waler, and cap-beam walers are moved sideways off the
        ''' wall. Hydraulic walers get pin joints at both ends and their components laid along x at
        ''' lateral position widthWale; other walers only reference a wale section tag.
        ''' </summary>
        Public Shared Function GetWaleSegmentDXfromWale3D(ByRef waleHolo As WalerAnalysis.Waler, ByRef nodeList As List(Of NodeTools.Node), ByRef VarNodeList As List(Of GeometryHelpers.NodeWithLayers), ByRef perimeterList As List(Of WallModel.WallPerimeter), ByRef Walers As List(Of WalerAnalysis.Waler), widthWale As Double, ByRef deepMain As ProjectModel) As DeepExLink.WaleSegmentDx
            Dim nWale As New DeepExLink.WaleSegmentDx
            Dim nodeI As New DeepExLink.Vertex
            Dim nodeJ As New DeepExLink.Vertex
            If waleHolo.WalerSectionType = 2 Then 'capBeam
                Return Nothing
            End If

            ' A negative WL_Index is reset to 0 on the source waler itself, so the change persists
            ' in the model.
            If waleHolo.WL_Index < 0 Then waleHolo.WL_Index = Math.Max(waleHolo.WL_Index, 0)

            Dim waleSectionHolo As WaleSectionModule.WaleSection = deepMain.DesignLoads(waleHolo.WL_Index)
            ' BinaryResources defaults apply unless the section is steel (type 0) or concrete
            ' (type 1), whose sizes are scaled by Span.
            Dim walerBeamDepth As Double = BinaryResources.GetDouble(9)
            Dim walerBeamTFlangeWidth As Double = BinaryResources.GetDouble(17)
            If waleSectionHolo.Type = 0 Then
                walerBeamDepth = waleSectionHolo.BM.D * MyI().Span
                walerBeamTFlangeWidth = waleSectionHolo.BM.bf * MyI().Span
            Else
                If waleSectionHolo.Type = 1 Then
                    walerBeamDepth = waleSectionHolo.SL.Height * MyI().Span
                    walerBeamTFlangeWidth = waleSectionHolo.SL.FlangeWidth * MyI().Span

                End If

            End If

            Dim NodeStartEndList As List(Of NodeTools.Node) = New List(Of NodeTools.Node)
            With waleHolo
                NodeStartEndList = .GetStartEndNodes(nodeList, VarNodeList, perimeterList, Walers, True)
            End With

            ' GetStartEndNodes must return at least two nodes here.
            nodeI = NodeToVertexDX(NodeStartEndList(0))
            nodeJ = NodeToVertexDX(NodeStartEndList(1))

            ' Cap beams shift both end points by half the wall width plus half walerBeamDepth
            ' along angleWall. If the wall-width lookup throws, only the half depth is used.
            If waleHolo.IsCapBeam Then
                Dim topoffsetDistance As Double = 0
                Try
                    Dim WP_ind As Integer = deepMain.WallPerimeters(waleHolo.WP_Index).SEGS(waleHolo.WS_Index).DSindex
                    Dim DS_ind As Integer = deepMain.WallPerimeters(waleHolo.WP_Index).SEGS(waleHolo.WS_Index).WallIndex
                    topoffsetDistance = deepMain.DesignSections(WP_ind).Walls(DS_ind).MyWall.WallWidth() / 2.0
                Catch ex As Exception

                End Try
                topoffsetDistance += walerBeamDepth / 2.0
                ' angleWall is the line's angle minus a BinaryResources constant.
                Dim angleWall As Double = GeometryHelpers.FindAnglefromX(nodeI.x, nodeI.y, nodeJ.x, nodeJ.y) - BinaryResources.GetDouble(12)
                nodeI.x += topoffsetDistance * Math.Cos(angleWall)
                nodeI.y += topoffsetDistance * Math.Sin(angleWall)
                nodeJ.x += topoffsetDistance * Math.Cos(angleWall)
                nodeJ.y += topoffsetDistance * Math.Sin(angleWall)
            End If
            Dim nodevertexI As New ObbeNia.sVertexType(nodeI.x, nodeI.y, nodeI.z)
            Dim nodevertexJ As New ObbeNia.sVertexType(nodeJ.x, nodeJ.y, nodeJ.z)
            Dim polarMAin As ObbeNia.sPolar = nodevertexI.ThemBproper(nodevertexJ)
            Dim vAlfaMain As Double = polarMAin.getAngleDeg()
            Dim vDistMain As Double = polarMAin.distance
            ' A custom angle swaps the two size arguments and sets Rotation.z to CustomAngle.
            If waleHolo.UseCustomAngle Then
                nWale.isRotated = True
                nWale.SetupByNodesAndAzimuth(nodeI, vAlfaMain, vDistMain, walerBeamTFlangeWidth, walerBeamDepth)
                nWale.Transform.Rotation.z = waleHolo.CustomAngle
            Else
                nWale.SetupByNodesAndAzimuth(nodeI, vAlfaMain, vDistMain, walerBeamDepth, walerBeamTFlangeWidth)
            End If
            nWale.Name = waleHolo.Name


            If waleHolo.WalerSectionType = 1 Then
                nWale.WaleSectionTag = LegacyProjectImporter.ProjectHelpers.GetHydraulicSectionTag(waleHolo.WL_Index, 0)
                Dim aPos As Double = 0
                nWale.Type = 1
                ' Pin joints (type 4) of LpinOffsetStart and LpinOffsetEnd bracket the components;
                ' AdjustJointOffsets later shortens them by the wale's end offsets.
                Dim nCompJoint As New DeepExLink.HydraulicComponentDx With {.Length = waleHolo.LpinOffsetStart, .Type = 4}
                nCompJoint.usePosition = True
                nCompJoint.Transform.Position.x = aPos
                nCompJoint.Transform.Position.y = widthWale
                nWale.Components.AddComponent(nCompJoint)
                aPos += nCompJoint.Length
                For Each hCompIndex As WalerAnalysis.HydComponent In waleHolo.HYDcomponents
                    ' Same split as for struts: a type-2 part of Length minus LengthOut, then a
                    ' type-1 part of LengthOut, with aPos advancing by the full Length.
                    If hCompIndex.Type = 1 Then
                        Dim nodeComp As New DeepExLink.HydraulicComponentDx With {.Length = hCompIndex.Length - hCompIndex.LengthOut, .LengthFull = hCompIndex.LengthOut, .Type = 2, .isReverse = hCompIndex.isReverse}
                        nodeComp.usePosition = True
                        nodeComp.Transform.Position.x = aPos
                        nodeComp.Transform.Position.y = widthWale
                        nWale.Components.AddComponent(nodeComp)

                        Dim nodeComp2 As New DeepExLink.HydraulicComponentDx With {.Length = hCompIndex.LengthOut, .LengthFull = hCompIndex.LengthOut, .Type = 1, .isReverse = hCompIndex.isReverse}
                        nodeComp2.usePosition = True
                        nodeComp2.Transform.Position.x = aPos + nodeComp.Length
                        nodeComp2.Transform.Position.y = widthWale
                        nWale.Components.AddComponent(nodeComp2)

                    Else
                        Dim nodeComp3 As New DeepExLink.HydraulicComponentDx With {.Length = hCompIndex.Length, .LengthFull = hCompIndex.Length, .Type = hCompIndex.Type, .isReverse = hCompIndex.isReverse}
                        nodeComp3.usePosition = True
                        nodeComp3.Transform.Position.x = aPos
                        nodeComp3.Transform.Position.y = widthWale
                        nWale.Components.AddComponent(nodeComp3)

                    End If

                    aPos += hCompIndex.Length
                Next
                Dim nCompJoint2 As New DeepExLink.HydraulicComponentDx With {.Length = waleHolo.LpinOffsetEnd, .Type = 4}
                nCompJoint2.usePosition = True
                nCompJoint2.Transform.Position.x = aPos
                nCompJoint2.Transform.Position.y = widthWale
                nWale.Components.AddComponent(nCompJoint2)

            Else
                nWale.Type = 0
                nWale.WaleSectionTag = LegacyProjectImporter.ProjectHelpers.GetWaleSectionTag(waleHolo.WL_Index)
            End If

            nWale.Name = waleHolo.Name
            nWale.Tag = waleHolo.Tag
            Return nWale
        End Function

        ''' <summary>
        ''' Slab support: placed at the first perimeter node, at the slab's top elevation, and
        ''' carrying one slab component whose outline is the perimeter flattened to z 0.
        ''' </summary>
        Public Shared Function GetSupportDXfromSlab3D(ByRef SlabHolo As SlabHelpers.Slab, ByRef deepMain As ProjectModel) As DeepExLink.SupportDx
            Dim nStrut As New DeepExLink.SupportDx
            Dim nodeI As New DeepExLink.Vertex
            Dim nodeJ As New DeepExLink.Vertex

            'Slab Properties
            Dim slabSStructHOlo As SectionModule.ConcreteSection = deepMain.Slabs(SlabHolo.SL_Index)
            ' Height is the section's Height times Span.
            Dim h As Double = slabSStructHOlo.Height * CountryLookup.Project3D.GeneralInfo.Span
            ' The top elevation is worked out by the slab from topo surfaces, design sections and
            ' the project.
            Dim t As Double = SlabHolo.GetTopElevation(deepMain.TopoSurfaces, deepMain.DesignSections, deepMain)

            Dim perimNodes As List(Of Vertex) = PerimeterToVertexList(deepMain.Perimeters(SlabHolo.PER_Index), deepMain)

            ' The perimeter must have at least one point; its first node fixes the support's plan
            ' position.
            nStrut.Transform.Position = New Vertex(perimNodes(0).x, perimNodes(0).y, t)

            Dim slabPerimeterholo As New DeepExLink.Polyline3D
            For Each vertpt As Vertex In perimNodes
                ' The vertices are fresh objects from PerimeterToVertexList, so zeroing z does not
                ' touch the model's nodes; the position above already took its values.
                vertpt.z = 0
            Next
            slabPerimeterholo.AddVertexList(perimNodes)
            slabPerimeterholo.isClosed = True
            Dim slabType As New DeepExLink.SlabTypeDx : slabType.Transform = New TransformDx

            ' Dimension x is FlangeWidth times Span, y a BinaryResources value, and z the height
            ' computed above.
            slabType.Dimension = New Vertex(slabSStructHOlo.FlangeWidth * CountryLookup.Project3D.GeneralInfo.Span, BinaryResources.GetDouble(9), h)

            slabType.Name = SlabHolo.Name
            slabType.CustomGeneratorLine = slabPerimeterholo
            slabType.Tag = SlabHolo.Tag
            slabType.Type = 3
            Dim componentBOX As FlexibleComponentDx = slabType
            nStrut.Components.AddComponent(componentBOX)
            nStrut.Type = 3

            Return nStrut
        End Function

        ''' <summary>
        ''' IsVAR points take connectors and the others plain nodes, each at the index NodeIndexAt
        ''' gives.
        ''' </summary>
        Public Shared Function PerimeterToVertexList(ByRef Perim As Perimeters2.Perimeter, ByRef deepMain As ProjectModel) As List(Of Vertex)
            Dim polyPoints As New List(Of DeepExLink.Vertex)
            For pi As Integer = 0 To Perim.Points.Count - 1
                If Perim.IsVAR(pi) Then
                    polyPoints.Add(NodeVarToVertexDX(deepMain.Connectors(Perim.NodeIndexAt(pi))))
                Else
                    polyPoints.Add(NodeToVertexDX(deepMain.Nodes(Perim.NodeIndexAt(pi))))
                End If
            Next
            Return polyPoints
        End Function

        ''' <summary>
        ''' Subtracts transVertex from each vertex into a new list.
        ''' </summary>
        Public Shared Function GetTranslatedVertexList(ByRef oVert As List(Of Vertex), ByRef transVertex As Vertex) As List(Of Vertex)
            Dim translatedList As New List(Of Vertex)
            For Each item As Vertex In oVert
                translatedList.Add(item - transVertex)
            Next
            Return translatedList
        End Function


        Public Shared Function NodeToVertexDX(ByRef Node As NodeTools.Node) As DeepExLink.Vertex
            Return New DeepExLink.Vertex With {.x = Node.X, .y = Node.Y, .z = Node.Z}
        End Function

        ''' <summary>
        ''' Only the first Z entry is used, as in ExportNodesToProject.
        ''' </summary>
        Private Shared Function NodeVarToVertexDX(ByRef Node As GeometryHelpers.NodeWithLayers) As DeepExLink.Vertex
            Return New DeepExLink.Vertex With {.x = Node.X, .y = Node.Y, .z = Node.Z(0)}
        End Function

        Private Shared Function Node3DToVertexDX(ByRef Node As SlabReinforcement.SlabPoint) As DeepExLink.Vertex
            Return New DeepExLink.Vertex With {.x = Node.X, .y = Node.Y, .z = Node.Z}
        End Function

        Private Shared Function NodeClToVertexDX(ByRef Node As HelixPile.sNodeCl) As DeepExLink.Vertex
            Return New DeepExLink.Vertex With {.x = Node.x, .y = Node.y, .z = Node.z}
        End Function

        'Anchor3D
        '###################################################
        Public Shared Function GetSupportDXfromAnchor3D(ByRef ancHolo As AnchorModule2.Anchor, ByRef nodeList As List(Of NodeTools.Node), ByRef designSections As SummaryTableBuilder.DesignSection(), ByRef Walers As List(Of WalerAnalysis.Waler), ByRef perimList As List(Of WallModel.WallPerimeter), ByRef deepMain As ProjectModel) As DeepExLink.SupportDx
            ' Needs exactly two end nodes; otherwise it returns Nothing. Azimuth and distance come
            ' from the line between them, and the dip comes from the height difference over the
            ' full anchor length, Lfix plus Lfree.
            Dim nAnc As New DeepExLink.SupportDx
            Dim nodeI As New DeepExLink.Vertex
            Dim nodeJ As New DeepExLink.Vertex
            Dim b As Double = BinaryResources.GetDouble(9)
            Dim h As Double = BinaryResources.GetDouble(17)
            Dim nodeStartEndList As New List(Of NodeTools.Node)
            With ancHolo
                nodeStartEndList = .GetStartEndNodes(designSections, nodeList, 0, Walers, perimList, True, deepMain)
            End With
            If nodeStartEndList.Count = 2 Then
                nodeI = NodeToVertexDX(nodeStartEndList(0))
                nodeJ = NodeToVertexDX(nodeStartEndList(1))

                Dim Os1ptoA1 As New ObbeNia.sVertexType(nodeI.x, nodeI.y, nodeI.z)
                Dim Os2ptoB1 As New ObbeNia.sVertexType(nodeJ.x, nodeJ.y, nodeJ.z)
                Dim lineambda As ObbeNia.sPolar = Os1ptoA1.ThemBproper(Os2ptoB1)
                Dim vAlfa As Double = lineambda.getAngleDeg()
                Dim vDist As Double = lineambda.distance
                If ancHolo.angleB <> 0 Then
                    vAlfa = vAlfa
                End If
                'Get Dip Angle
                Dim DeltaZ As Double = nodeJ.z - nodeI.z
                ' DeltaZ must not exceed the full length in magnitude, or Math.Asin returns NaN;
                ' the radians are converted by a BinaryResources ratio. For example, DeltaZ -5
                ' over a length of 10 gives Asin(-0.5), about -0.524 radians.
                Dim completeLenght As Double = ancHolo.Lfix + ancHolo.Lfree
                Dim betaAngleDeg As Double = Math.Asin(DeltaZ / completeLenght) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)

                nAnc.SetupSupportByNodesAndAzimuth(nodeI, vAlfa, vDist, b, h)
                nAnc.Transform.Rotation.z = betaAngleDeg
                nAnc.Name = ancHolo.Name
                nAnc.Tag = ancHolo.Tag
                nAnc.Type = 0
                ' TB_Index is clamped to the upper bound of Slots and written back to the anchor;
                ' Dfix times Span sets both cross-section sizes.
                ancHolo.TB_Index = Math.Min(ancHolo.TB_Index, deepMain.Slots.GetUpperBound(0))
                nAnc.Dimension.y = deepMain.Slots(ancHolo.TB_Index).Dfix * CountryLookup.Project3D.GeneralInfo.Span
                nAnc.Dimension.z = nAnc.Dimension.y

                SetSupportConnections(nAnc, ancHolo, deepMain)
                Return nAnc
            Else
                Return Nothing
            End If

        End Function

        '###################################################

        Public Sub SetDatabaseWallSectionsAndTemplates(ByRef AddedWall As WallDesign.Wall, ByRef wallSections As List(Of WallSectionDx), ByRef wallTemplates As List(Of WallTemplateDx))
            ' Empties both lists passed in; nothing is added afterwards.
            wallSections.Clear()
            wallTemplates.Clear()
        End Sub

        Public Sub SetWallTemplateDXmainpile(ByRef wallholo As WallDesign.Wall)

        End Sub

        ''' <summary>
        ''' The footing origin is the centre at base elevation plus thickness, with the slab at the
        ''' local origin and rotation THETA about z.
        ''' </summary>
        Public Shared Function GetFootingDXfromFooting3D(ByRef footing As FootingModule.Footing, ByRef deepMain As ProjectModel) As DeepExLink.FootingsDx
            Dim FootDX As New DeepExLink.FootingsDx()
            FootDX.Tag = footing.TAG : FootDX.Name = footing.Name
            FootDX.FootingSlab.Dimension.x = footing.BaseWidthX
            FootDX.FootingSlab.Dimension.y = footing.BaseWidthY
            FootDX.FootingSlab.Dimension.z = footing.Thickness
            FootDX.FootingSlab.Transform.Position = New Vertex(0, 0, 0)
            FootDX.Transform.Position = New Vertex(footing.CenterX, footing.CenterY, footing.BaseElevation + footing.Thickness)
            FootDX.Transform.Rotation.z = footing.THETA
            FootDX.Columns.Clear()
            If footing.Length > 0 Then
                Dim columnItem As New WallItemDx
                ' A column is added only when Length is positive, with both plan sizes equal to
                ' Length times a BinaryResources factor.
                columnItem.Dimension.x = footing.Length * BinaryResources.GetDouble(82)
                columnItem.Dimension.y = footing.Length * BinaryResources.GetDouble(82)
                columnItem.Dimension.z = footing.Length
                columnItem.useLocalDef = True
                columnItem.Transform.Position = New Vertex(0, 0, 0)
                FootDX.Columns.Add(columnItem)
            End If
            If footing.Piles.Count > 0 Then
                For vpoles As Integer = 0 To footing.Piles.Count - 1
                    Dim polItem As New WallItemDx
                    polItem.Dimension.x = footing.Piles(vpoles).Element.MyPile.GetDiameterBasic(0, CountryLookup.Project3D.GeneralInfo)
                    polItem.Dimension.y = polItem.Dimension.x
                    polItem.Dimension.z = footing.Piles(vpoles).Element.GetLength()
                    polItem.useLocalDef = True
                    ' Each pile hangs below the slab: z is minus its length minus the thickness,
                    ' so length 12 and thickness 1.5 give -13.5.
                    polItem.Transform.Position = New Vertex(footing.Piles(vpoles).localX, footing.Piles(vpoles).localY, -footing.Piles(vpoles).Element.GetLength() - footing.Thickness)
                    FootDX.Columns.Add(polItem)

                Next

            End If
            ' Every Pressures entry becomes an axial load; an empty array has upper bound -1 and
            ' adds none.
            Dim maxColLoad As Integer = footing.Pressures.GetUpperBound(0)
            For i As Integer = 0 To maxColLoad
                FootDX.AxialLoad.Add(footing.Pressures(i))
            Next
            Return FootDX
        End Function

        '###################################################

        Public Shared Function GetBearingPlateTypeDXfromBearingPlate(ByRef bearingPlateholo As SlopeStability2.BearingPlate) As BearingPlateDX
            ' h is Width times Span.
            Dim nBearingPlate As New BearingPlateDX
            nBearingPlate.Tag = bearingPlateholo.TAG : nBearingPlate.Name = bearingPlateholo.Name
            nBearingPlate.h = bearingPlateholo.Width * CountryLookup.Project3D.GeneralInfo.Span
            ' Shape 0 makes the plate square; other shapes take b from Btop times Span.
            If bearingPlateholo.ShapeType = 0 Then
                nBearingPlate.b = nBearingPlate.h
            Else
                nBearingPlate.b = bearingPlateholo.Btop * CountryLookup.Project3D.GeneralInfo.Span
            End If
            nBearingPlate.t = bearingPlateholo.Thickness * CountryLookup.Project3D.GeneralInfo.Span
            Return nBearingPlate
        End Function

        ''' <summary>
        ''' Converts between the two DTM class families through an XML string, as
        ''' ConvertDtmToDeepExLinkDtm does through a stream.
        ''' </summary>
        Public Shared Function ConvertDtmLite1to2(oldPlite As HelixPile.ObbeNia.sDtmLite) As ObbeNiaMark2.Dtm.sDtmLite
            Dim xmlOldDtm As String = DeepExLink.Utilities.XML.ExportToXMLstream(oldPlite)
            Return DeepExLink.Utilities.XML.ImportFromXMLstream(Of ObbeNiaMark2.Dtm.sDtmLite)(xmlOldDtm)
        End Function

        ''' <summary>
        ''' A perimeter given as database node tags plus one elevation shared by all its nodes;
        ''' NodeTags starts empty, never Nothing.
        ''' </summary>
        Public Class SurfacePerimeter

            Public NodeTags As List(Of String)
            Public Elevation As Double

            Public Sub New()
                Me.NodeTags = New List(Of String)
            End Sub
        End Class

    End Class
End Module
