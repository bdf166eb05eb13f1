Partial Module CountryLookup
    Partial Public Class ProjectModel

        ''' <summary>
        ''' Pushes this model into DxLink's internal project in a fixed sequence. The order is
        ''' nodes, wall perimeters, surfaces (skipped when includeSurfaces is False), bearing plate
        ''' types, supports and wales with anchors repositioned, then footings. Last, the strut,
        ''' anchor and waler draw nodes are reset. Each step is a self-contained clear-or-merge
        ''' export, so a caller can run this after any broad edit. It always returns Nothing.
        ''' </summary>
        Public Function UpdateAllInModel(Optional ByVal includeSurfaces As Boolean = True) As Object
            UpdateNodesInModel()
            UpdateWallPerimetersInModel()
            If includeSurfaces Then
                UpdateSurfacesInModel()
            End If
            UpdateBearingPlateTypesInModel()
            ' Passing False repositions anchors attached to wall items against the wall perimeters
            ' before supports and wales are re-exported.
            UpdateSupportsInModel(False)
            UpdateFootingsInModel()
            ResetStrutAnchorWalerDrawNodes()
            Return Nothing
        End Function

        ''' <summary>
        ''' Clears every node in the project's global database, then re-exports this model's nodes,
        ''' so nodes deleted locally do not survive in DxLink. Always returns False, like the other
        ''' Update methods here.
        ''' </summary>
        Public Function UpdateNodesInModel() As Boolean
            DxLink.internalProject.GlobalProjectDB.ResetNodes()
            ProjectExportHelpers.ModelExporter.ExportNodesToProject(DxLink.internalProject, Me)
            Return False
        End Function

        Public Function UpdateWallSectionsInModel() As Boolean
            ' Both refreshes are delegated entirely to DxLink, with wall templates refreshed
            ' before beam sections.
            DxLink.updateWallTemplates(Me)
            DxLink.UpdateBeamSections(Me)
            Return False
        End Function

        Public Function UpdateBuildingsInModel() As Boolean
            ' Clear-then-export on the current DxLink model: buildings removed locally disappear
            ' because the DX list is emptied first.
            DxLink.internalProject.CurrentModel().ResetBuildings()
            ProjectExportHelpers.ModelExporter.ExportBuildingsToModel(DxLink.internalProject.CurrentModel(), Me)
            Return False
        End Function

        Public Function ClearWallPerimetersInModel() As Boolean
            ' Wipes the global nodes as well as the perimeters, so UpdateNodesInModel has to run
            ' again before anything that relies on nodes is exported.
            DxLink.internalProject.GlobalProjectDB.ResetNodes()
            DxLink.internalProject.CurrentModel().ResetWallPerimeters()
            Return False
        End Function

        Public Function UpdateWallPerimetersInModel() As Boolean
            ' Merges rather than rebuilds. Each local perimeter is matched to its DX counterpart
            ' by Tag, and DX perimeters with no local counterpart are left in place.
            For Each perimeterItem As WallModel.WallPerimeter In WallPerimeters
                Dim perimeterDx As DeepExLink.WallPerimeterDx = DxLink.internalProject.CurrentModel().GetWallPerimeter(perimeterItem.Tag)
                ' A missing counterpart is created with the local tag and name; the name of an
                ' existing counterpart is not touched here.
                If perimeterDx Is Nothing Then
                    Dim newPerimeterDx As New DeepExLink.WallPerimeterDx With {.Tag = perimeterItem.Tag, .Name = perimeterItem.Name}
                    DxLink.internalProject.CurrentModel().AddWallPerimeter(newPerimeterDx)
                    perimeterDx = newPerimeterDx
                End If
                Dim segmentsDx As List(Of DeepExLink.WallSegmentDx) = CType(HelixPile.DxLinkWrapperClass.ConvertersToDxLink.WallsegmentsAsListFromPerimeterToDx(perimeterItem, Me), List(Of DeepExLink.WallSegmentDx))
                ' RemoveSegmentsByList works from the tag list of the freshly converted segments.
                ' UpdateSegment is then applied to each converted segment, so the DX perimeter's
                ' segments are reconciled against the local ones by tag.
                Dim segmentTags As List(Of String) = DeepExLink.ListManager.GetListOfTags(Of DeepExLink.WallSegmentDx)(segmentsDx)
                perimeterDx.RemoveSegmentsByList(segmentTags, True)
                For Each segmentDx As DeepExLink.WallSegmentDx In segmentsDx
                    perimeterDx.UpdateSegment(segmentDx, True)
                Next
            Next
            Return False
        End Function

        ''' <summary>
        ''' Nodes and all perimeters are pushed first so the perimeter lookup below finds a DX
        ''' counterpart. Each listed segment is then removed from the current model by tag. When the
        ''' perimeter exists in DX, the segment is re-added from a fresh conversion; otherwise it is
        ''' only removed. Supports are re-exported last with anchors repositioned. The ByRef
        ''' parameters are read, never reassigned.
        ''' </summary>
        Public Function UpdateWallSegmentsInModel(ByRef segmentList As List(Of WallModel.WallSegment), ByRef perimeterItem As WallModel.WallPerimeter, ByRef project As ProjectModel) As Boolean
            UpdateNodesInModel()
            UpdateWallPerimetersInModel()
            For Each segmentItem As WallModel.WallSegment In segmentList
                DxLink.internalProject.CurrentModel().RemoveSegmentByTag(segmentItem.Tag)
            Next
            Dim perimeterDx As DeepExLink.WallPerimeterDx = DxLink.internalProject.CurrentModel().GetWallPerimeter(perimeterItem.Tag)
            If perimeterDx IsNot Nothing Then
                For Each segmentItem As WallModel.WallSegment In segmentList
                    Dim segmentDx As DeepExLink.WallSegmentDx = HelixPile.DxLinkWrapperClass.ConvertersToDxLink.WallSegmentToDx(segmentItem, perimeterItem, project)
                    ' A conversion that yields Nothing is skipped, so that segment stays removed.
                    If segmentDx IsNot Nothing Then
                        perimeterDx.AddSegment(segmentDx)
                    End If
                Next
            End If
            UpdateSupportsInModel(False)
            Return False
        End Function

        Public Function UpdateSupportsInModel(Optional ByVal keepAnchorPositions As Boolean = False) As Boolean
            ' Unless the caller asks to keep them, anchors attached to wall items are moved first,
            ' so the elevation reset and the export below see their new positions.
            If Not keepAnchorPositions Then
                ShoringSupportModule.WalerSupportCalculations.GroundAnchorFactory.RepositionAnchorsAttachedToWallItems(Anchors, WallPerimeters, Me)
            End If
            ' Elevations are reset on every call, whether or not anchors were repositioned.
            ShoringSupportModule.WalerSupportCalculations.GroundAnchorFactory.ResetAllElevations(Anchors, Me)
            ' Supports and wales are both emptied before export, so the DX lists end up mirroring
            ' the local ones. Wales are exported to the project, while supports go to the current
            ' model.
            DxLink.internalProject.CurrentModel().ResetSupports()
            DxLink.internalProject.CurrentModel().ResetWales()
            ProjectExportHelpers.ModelExporter.ExportSupportsToModel(DxLink.internalProject.CurrentModel(), Me)
            ProjectExportHelpers.ModelExporter.ExportWalesToModel(DxLink.internalProject, Me)
            Return False
        End Function

        Public Function UpdateStrutSectionsInModel() As Boolean
            ' Always returns False with no other effect; the same holds for the tieback, slab,
            ' wale section and stage variants below.
            Return False
        End Function

        Public Function UpdateTiebackSectionsInModel() As Boolean
            Return False
        End Function

        Public Function UpdateSlabSectionsInModel() As Boolean
            Return False
        End Function

        Public Function UpdateWaleSectionsInModel() As Boolean
            Return False
        End Function

        Public Function UpdateWaleSegmentsInModel() As Boolean
            ' Delegates to the full supports and wales refresh, with anchors repositioned.
            UpdateSupportsInModel(False)
            Return False
        End Function

        Public Function UpdateStagesInModel() As Boolean
            Return False
        End Function

        Public Function UpdateSurfacesInModel() As Boolean
            ' Unlike the other exports here, no reset precedes this call.
            ProjectExportHelpers.ModelExporter.ExportSimple3dSurfacesToModel(DxLink.internalProject, Me)
            Return False
        End Function

        Public Function UpdateFootingsInModel() As Boolean
            ' Clear-then-export, as for buildings.
            DxLink.internalProject.CurrentModel().ResetFootings()
            ProjectExportHelpers.ModelExporter.ExportFootingsToModel(DxLink.internalProject.CurrentModel(), Me)
            Return False
        End Function

        Public Function UpdateBearingPlateTypesInModel() As Boolean
            ' Clear-then-export; UpdateAllInModel runs this before supports.
            DxLink.internalProject.CurrentModel().ResetBearingPlateTypes()
            ProjectExportHelpers.ModelExporter.ExportBearingPlateTypesToModel(DxLink.internalProject.CurrentModel(), Me)
            Return False
        End Function

        ''' <summary>
        ''' The order matters. Topo points go to DxLink first, then the first topo surface builds
        ''' its DTM without a grid, and DxLink's surfaces are refreshed. The initial surface DTM is
        ''' generated next, and only then is the result exported. TopoSurfaces must hold at least
        ''' one surface or the index below throws.
        ''' </summary>
        Public Sub UpdateInitialSurfaceDTMsAndNodes()
            DxLink.UpdateTopoPoints(Me)
            TopoSurfaces(0).SetSurfaceDTMwithoutGrid()
            DxLink.UpdateSurfaces(Me)
            GenerateInitialSurfaceDTM()
            UpdateSurfacesInModel()
        End Sub

        ''' <summary>
        ''' Scans every perimeter and segment pair and keeps each non-Nothing result of
        ''' GetWallItemDXByTag. A tag found in several segments yields several items, and an empty
        ''' list means no match.
        ''' </summary>
        Public Function GetWallItemsByTag(ByVal itemTag As String) As List(Of DeepExLink.WallItemDx)
            Dim items As New List(Of DeepExLink.WallItemDx)
            For perimeterIndex As Integer = 0 To WallPerimeters.Count - 1
                For segmentIndex As Integer = 0 To WallPerimeters(perimeterIndex).SEGS.Count - 1
                    Dim wallItem As DeepExLink.WallItemDx = GetWallItemDXByTag(itemTag, WallPerimeters, perimeterIndex, segmentIndex, Me)
                    If wallItem IsNot Nothing Then
                        items.Add(wallItem)
                    End If
                Next
            Next
            Return items
        End Function

        ''' <summary>
        ''' Same scan as the overload above, but each hit also appends a selection. The selection
        ''' holds the perimeter index (ItemId), the segment index (StartValue) and the item's
        ''' position inside that segment's DX item list (EndValue). For example, a match that is the
        ''' third item of segment 2 on perimeter 1 records 1, 2 and 2.
        ''' </summary>
        Public Function GetWallItemsByTag(ByVal itemTag As String, ByRef selections As List(Of PairItemModule.PairItemSelection)) As List(Of DeepExLink.WallItemDx)
            Dim items As New List(Of DeepExLink.WallItemDx)
            For perimeterIndex As Integer = 0 To WallPerimeters.Count - 1
                For segmentIndex As Integer = 0 To WallPerimeters(perimeterIndex).SEGS.Count - 1
                    Dim wallItem As DeepExLink.WallItemDx = GetWallItemDXByTag(itemTag, WallPerimeters, perimeterIndex, segmentIndex, Me)
                    If wallItem IsNot Nothing Then
                        Dim selection As New PairItemModule.PairItemSelection()
                        selection.ItemId = perimeterIndex
                        selection.StartValue = segmentIndex
                        ' The DX segment is looked up by the local segment's tag and dereferenced
                        ' without a check, so it must exist whenever a wall item was found.
                        Dim segmentDx As DeepExLink.WallSegmentDx = GetSegmentDxByTag(WallPerimeters(perimeterIndex).SEGS(segmentIndex).Tag)
                        ' The first item whose Tag equals itemTag wins; if none matches, EndValue
                        ' keeps whatever the new selection started with.
                        For itemIndex As Integer = 0 To segmentDx.ItemList.Count - 1
                            If DirectCast(segmentDx.ItemList(itemIndex), DeepExLink.DeepExEntity).Tag = itemTag Then
                                selection.EndValue = itemIndex
                                Exit For
                            End If
                        Next
                        selections.Add(selection)
                        items.Add(wallItem)
                    End If
                Next
            Next
            Return items
        End Function

        Public Function GetWallItemByTag(ByVal itemTag As String, ByRef perimeterIndex As Integer, ByRef segmentIndex As Integer) As DeepExLink.WallItemDx
            ' The caller's indexes go straight to GetWallItemDXByTag as ByRef arguments.
            Return GetWallItemDXByTag(itemTag, WallPerimeters, perimeterIndex, segmentIndex, Me)
        End Function

        Public Sub SetNextSlab3DTag(ByRef slabItem As SlabHelpers.Slab, ByRef nextIndex As Integer)
            ' The tag is a fixed decoded prefix followed by the counter. Incrementing nextIndex
            ' afterwards means consecutive calls yield distinct suffixes, e.g. 4 then 5.
            slabItem.Tag = TextDecoder.Decode("", 58362) & CStr(nextIndex)
            nextIndex += 1
        End Sub

        ''' <summary>
        ''' Keeps design section indexes consistent after the section at sectionIndex is removed.
        ''' Every perimeter and segment index at or above sectionIndex moves down by one and is
        ''' clamped at 0. Deleting 2 turns 3 into 2 and 2 into 1, while deleting 0 leaves 0 at 0.
        ''' Exceptions are swallowed, and the two steps sit in separate Try blocks so slab links are
        ''' still handled if the shift fails.
        ''' </summary>
        Public Shared Sub DeleteDesignSection(ByRef sectionIndex As Integer, ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef project As ProjectModel)
            Try
                If perimeters.Count > 0 Then
                    For i As Integer = 0 To perimeters.Count - 1
                        If perimeters(i).DS_Index >= sectionIndex Then
                            perimeters(i).DS_Index -= 1
                            perimeters(i).DS_Index = Math.Max(perimeters(i).DS_Index, 0)
                        End If
                        For Each segmentItem As WallModel.WallSegment In perimeters(i).SEGS
                            If segmentItem.DSindex >= sectionIndex Then
                                segmentItem.DSindex -= 1
                                segmentItem.DSindex = Math.Max(segmentItem.DSindex, 0)
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception
            End Try
            Try
                ' Slab-side references to the deleted section are handed to the slab helper along
                ' with the project's links and sections.
                SlabHelpers.Slab.RemoveOrMatchDSitemsForDeletedDS(sectionIndex, project.DesignSectionLinks, project.DesignSections)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Renames walers and struts by elevation level. For level i, a letter is made from i plus
        ''' a resource offset and upper-cased. Walers within tolerance of the level are named letter
        ''' plus a suffix plus a running count, and struts letter plus count. Each count restarts
        ''' per level, and an item near two levels keeps the name from the later one. Nothing
        ''' changes when levels is Nothing.
        ''' </summary>
        Public Sub RenameWalersAndSupportsForLevels(ByRef levels As Double(), ByRef strutList As List(Of StrutHelpers.Strut), ByRef walerList As List(Of WalerAnalysis.Waler))
            Dim letter As Char
            Dim tolerance As Double
            If levels IsNot Nothing Then
                For i As Integer = 0 To levels.GetUpperBound(0)
                    letter = ChrW(i + BinaryResources.GetInt(334))
                    Dim walerPrefix As String = letter.ToString().ToUpper() & TextDecoder.Decode("", 57779)
                    Dim walerCounter As Integer = 0
                    For Each walerItem As WalerAnalysis.Waler In walerList
                        tolerance = BinaryResources.GetDouble(ConfirmReplaceOption)
                        If GeometryHelpers.VAL_IsWithinTolerance(walerItem.Elevation, levels(i), tolerance) Then
                            walerCounter += 1
                            walerItem.Name = walerPrefix & CStr(walerCounter)
                        End If
                    Next
                Next
                For i As Integer = 0 To levels.GetUpperBound(0)
                    letter = ChrW(i + BinaryResources.GetInt(334))
                    Dim strutPrefix As String = letter.ToString().ToUpper()
                    Dim strutCounter As Integer = 0
                    For Each strutItem As StrutHelpers.Strut In strutList
                        ' A strut's elevation is derived from the nodes and walers rather than
                        ' stored, and the rename above changes only waler names.
                        Dim strutElevation As Double = strutItem.ReturnMyElevation(Nodes, walerList, strutList)
                        Dim strutTolerance As Double = BinaryResources.GetDouble(ConfirmReplaceOption)
                        If GeometryHelpers.VAL_IsWithinTolerance(strutElevation, levels(i), strutTolerance) Then
                            strutCounter += 1
                            strutItem.Name = strutPrefix & CStr(strutCounter)
                        End If
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Works out which level is current and forwards to the full overload, with ActiveStage as
        ''' the source stage. It does nothing when EdgeLengths is Nothing or ActiveStage is
        ''' negative.
        ''' </summary>
        Public Sub ActivateDeactivateCurrentLevel(ByRef activeState As Boolean, ByVal targetStage As Integer, Optional ByVal onlyIfActive As Boolean = True)
            If EdgeLengths IsNot Nothing Then
                Dim level As Double = BinaryResources.GetDouble(8)
                Dim stageIndex As Integer = ActiveStage
                If stageIndex >= 0 Then
                    ' A negative CurrentLevelIndex means no level is picked, so the lowest 3D
                    ' level for the stage is used instead. Otherwise the level comes from
                    ' EdgeLengths at that index.
                    If CurrentLevelIndex < 0 Then
                        level = Return_3D_LowestLevel(stageIndex, Walers, CurrentLevelIndex, Me)
                    Else
                        level = EdgeLengths(CurrentLevelIndex)
                    End If
                    Dim tolerance As Double = BinaryResources.GetDouble(ConfirmReplaceOption)
                    ActivateDeactivateCurrentLevel(activeState, stageIndex, targetStage, level, tolerance, onlyIfActive)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets IsActive(targetStage) to activeState on every strut, waler and anchor whose
        ''' elevation lies within tolerance of level; anchors use the Z of their start point. With
        ''' onlyIfActive, only items already active in sourceStage are touched, so sourceStage must
        ''' lie inside each IsActive array. A negative targetStage does nothing.
        ''' </summary>
        Public Sub ActivateDeactivateCurrentLevel(ByRef activeState As Boolean, ByRef sourceStage As Integer, ByRef targetStage As Integer, ByRef level As Double, ByRef tolerance As Double, Optional ByVal onlyIfActive As Boolean = True)
            Dim strutElevation As Double
            Dim upperBound As Integer
            If targetStage >= 0 Then
                If onlyIfActive Then
                    For Each strutItem As StrutHelpers.Strut In Struts
                        If strutItem.IsActive(sourceStage) Then
                            strutElevation = strutItem.ReturnMyElevation(Nodes, Walers, Struts)
                            If GeometryHelpers.VAL_IsWithinTolerance(strutElevation, level, tolerance) Then
                                upperBound = strutItem.IsActive.GetUpperBound(0)
                                ' IsActive arrays grow on demand. With upper bound 2 and
                                ' targetStage 4, the array is resized to bound 4, stage 3 becomes
                                ' False and stage 4 gets activeState.
                                If targetStage > upperBound Then
                                    ReDim Preserve strutItem.IsActive(targetStage)
                                End If
                                strutItem.IsActive(targetStage) = activeState
                            End If
                        End If
                    Next
                    For Each walerItem As WalerAnalysis.Waler In Walers
                        If walerItem.IsActive(sourceStage) AndAlso GeometryHelpers.VAL_IsWithinTolerance(walerItem.Elevation, level, tolerance) Then
                            upperBound = walerItem.IsActive.GetUpperBound(0)
                            If targetStage > upperBound Then
                                ReDim Preserve walerItem.IsActive(targetStage)
                            End If
                            walerItem.IsActive(targetStage) = activeState
                        End If
                    Next
                    For Each anchorItem As AnchorModule2.Anchor In Anchors
                        If anchorItem.IsActive(sourceStage) AndAlso GeometryHelpers.VAL_IsWithinTolerance(anchorItem.X_START.Z, level, tolerance) Then
                            upperBound = anchorItem.IsActive.GetUpperBound(0)
                            If targetStage > upperBound Then
                                ReDim Preserve anchorItem.IsActive(targetStage)
                            End If
                            anchorItem.IsActive(targetStage) = activeState
                        End If
                    Next
                Else
                    ' Without onlyIfActive the same matching and growing apply to every item,
                    ' whatever its state in sourceStage.
                    For Each strutItem As StrutHelpers.Strut In Struts
                        strutElevation = strutItem.ReturnMyElevation(Nodes, Walers, Struts)
                        If GeometryHelpers.VAL_IsWithinTolerance(strutElevation, level, tolerance) Then
                            upperBound = strutItem.IsActive.GetUpperBound(0)
                            If targetStage > upperBound Then
                                ReDim Preserve strutItem.IsActive(targetStage)
                            End If
                            strutItem.IsActive(targetStage) = activeState
                        End If
                    Next
                    For Each walerItem As WalerAnalysis.Waler In Walers
                        If GeometryHelpers.VAL_IsWithinTolerance(walerItem.Elevation, level, tolerance) Then
                            upperBound = walerItem.IsActive.GetUpperBound(0)
                            If targetStage > upperBound Then
                                ReDim Preserve walerItem.IsActive(targetStage)
                            End If
                            walerItem.IsActive(targetStage) = activeState
                        End If
                    Next
                    For Each anchorItem As AnchorModule2.Anchor In Anchors
                        If GeometryHelpers.VAL_IsWithinTolerance(anchorItem.X_START.Z, level, tolerance) Then
                            upperBound = anchorItem.IsActive.GetUpperBound(0)
                            If targetStage > upperBound Then
                                ReDim Preserve anchorItem.IsActive(targetStage)
                            End If
                            anchorItem.IsActive(targetStage) = activeState
                        End If
                    Next
                End If
            End If
        End Sub

        Public Sub ResetALLDesignSections()
            ' Every design section is reset with the False flag, so DesignSections must not be
            ' Nothing. AllSectionsReset is then cleared.
            For i As Integer = 0 To DesignSections.GetUpperBound(0)
                SummaryTableBuilder.ResetCalculatedDesignSection(DesignSections(i), False)
            Next
            AllSectionsReset = False
        End Sub

        ''' <summary>
        ''' Propagates a design section's settings to its linked children. The section itself and
        ''' each child are reset. The slope search of the parent's first support is copied to each
        ''' child's first support. Stage g and cv values, plus each wall's stage g, are then copied
        ''' from parent to child.
        ''' </summary>
        Public Sub ExamineAllLinksSlope(ByRef sectionIndex As Integer)
            Dim parentIndex As Integer
            Dim children As Integer() = Nothing
            Dim childIndex As Integer
            Dim stageIndex As Integer
            SummaryTableBuilder.FindAllChildrenIndexes(children, sectionIndex, Me)
            ' Values are copied from the section GetMyDSparent returns, which is looked up from
            ' sectionIndex rather than being sectionIndex itself.
            parentIndex = MOD_DesignSection.GetMyDSparent(DesignSections, sectionIndex)
            SummaryTableBuilder.ResetCalculatedDesignSection(DesignSections(sectionIndex), True)
            If children IsNot Nothing Then
                For i As Integer = 0 To children.GetUpperBound(0)
                    ' Each child has two separate Try blocks, so a failed slope copy still lets
                    ' the stage copy run. A failure on one child does not stop the rest.
                    Try
                        childIndex = children(i)
                        SummaryTableBuilder.ResetCalculatedDesignSection(DesignSections(childIndex), True)
                        SlopeStability2.CopySlopeSearch(DesignSections(parentIndex).Supports(0), DesignSections(childIndex).Supports(0), False)
                    Catch ex As Exception
                    End Try
                    Try
                        ' The stage loop runs from 0 through GetNumberOfStages inclusive, and the
                        ' wall loop from 1 through GetNumberOfWalls.
                        For stageIndex = 0 To DesignSections(parentIndex).GetNumberOfStages()
                            DesignSections(childIndex).Stages(stageIndex).g = DesignSections(parentIndex).Stages(stageIndex).g
                            DesignSections(childIndex).Stages(stageIndex).cv = DesignSections(parentIndex).Stages(stageIndex).cv
                        Next
                        If DesignSections(parentIndex).GetNumberOfWalls() > 0 Then
                            For wallIndex As Integer = 1 To DesignSections(parentIndex).GetNumberOfWalls()
                                For stageIndex = 0 To DesignSections(parentIndex).GetNumberOfStages()
                                    DesignSections(childIndex).Walls(wallIndex).Stages(stageIndex).g = DesignSections(parentIndex).Walls(wallIndex).Stages(stageIndex).g
                                Next
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        End Sub

        ''' <summary>
        ''' Drops the perimeters and surfaces that the Examine checks report, then fixes the
        ''' selection arrays. Indexes to drop are collected first, sorted, and deleted from the
        ''' highest down, so each remaining index still points at the same element. Each pass sits
        ''' in its own Try, so a failure in the perimeter pass still lets the surface pass run.
        ''' skipSurfaces ends the method after perimeters.
        ''' </summary>
        Public Sub Examine3D_Items(ByRef nodeList As List(Of NodeTools.Node), ByRef layerNodeList As List(Of GeometryHelpers.NodeWithLayers), ByVal nodeIndexes As Integer(), ByVal layerIndexes As Integer(), ByRef selectedPerimeterIndexes As Integer(), ByRef selectedStrutIndexes As Integer(), ByRef selectedSurfaceIndexes As Integer(), ByRef selectedWalerIndexes As Integer(), ByRef perimeterList As List(Of Perimeters2.Perimeter), ByRef surfaceList As List(Of SurfaceModel.Surface3D), ByRef strutList As List(Of StrutHelpers.Strut), ByRef wallPerimeterList As List(Of WallModel.WallPerimeter), ByRef walerList As List(Of WalerAnalysis.Waler), Optional ByVal skipPerimeters As Boolean = False, Optional ByVal skipSurfaces As Boolean = False)
            Dim removedIndexes As Integer() = Nothing
            Dim i, j, removedCount As Integer
            Try
                Dim lastNodeIndex As Integer = nodeList.Count - 1
            Catch ex As Exception
            End Try
            removedCount = -1
            Try
                ' Perimeter info indexes are set before the checks run.
                SetPerimeter3DInfoIndexes()
                If Not skipPerimeters Then
                    For i = 0 To perimeterList.Count - 1
                        If Examine_Perimeter3D(nodeList, layerNodeList, perimeterList(i), nodeIndexes, layerIndexes) Then
                            removedCount += 1
                            ReDim Preserve removedIndexes(removedCount)
                            removedIndexes(removedCount) = i
                        End If
                    Next
                    If removedCount >= 0 Then
                        Array.Sort(removedIndexes)
                        For i = removedIndexes.GetUpperBound(0) To 0 Step -1
                            Perimeters2.Perimeter.Delete_Perimeter(perimeterList, removedIndexes(i))
                        Next
                        For i = removedIndexes.GetUpperBound(0) To 0 Step -1
                            ' Each removed index takes out at most one matching entry from the
                            ' selection array.
                            For j = 0 To selectedPerimeterIndexes.GetUpperBound(0)
                                If selectedPerimeterIndexes(j) = removedIndexes(i) Then
                                    GeometryHelpers.Array_RemoveItem(selectedPerimeterIndexes, j)
                                    Exit For
                                End If
                            Next
                        Next
                        ' Removing perimeters shifts positions, so surfaces and wall perimeters
                        ' re-resolve their perimeter indexes from tags.
                        SetItemPerimeterIndexesFromTags()
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                If skipSurfaces Then
                    Exit Sub
                End If
                ' removedIndexes is reused. With the counter back at -1, ReDim Preserve trims it
                ' back to the surface hits as they are found.
                removedCount = -1
                For i = 0 To surfaceList.Count - 1
                    If surfaceList(i).Examine_Surface3D(nodeList, layerNodeList, nodeIndexes, layerIndexes, selectedPerimeterIndexes) Then
                        removedCount += 1
                        ReDim Preserve removedIndexes(removedCount)
                        removedIndexes(removedCount) = i
                    End If
                Next
                If removedCount >= 0 Then
                    Array.Sort(removedIndexes)
                    For i = removedIndexes.GetUpperBound(0) To 0 Step -1
                        surfaceList.RemoveAt(removedIndexes(i))
                    Next
                    For i = removedIndexes.GetUpperBound(0) To 0 Step -1
                        For j = 0 To selectedSurfaceIndexes.GetUpperBound(0)
                            If selectedSurfaceIndexes(j) = removedIndexes(i) Then
                                GeometryHelpers.Array_RemoveItem(selectedSurfaceIndexes, j)
                                Exit For
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Module
