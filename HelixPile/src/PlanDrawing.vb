Imports System.Drawing.Drawing2D

Partial Module PlanDrawing

    ''' <summary>
    ''' Module-wide overlay switches shared by every caller of the module; both start False.
    ''' </summary>
    Public ShowFirstOverlay As Boolean = False, ShowSecondOverlay As Boolean = False


    Partial Public Class PlanRenderer


        ''' <summary>
        ''' Shared switch read late in Draw_ProjectPlan: while True, the DrawPlan_WalerGenWiz layer
        ''' is painted over the wales. Because it is Shared, setting it affects every renderer call
        ''' until it is cleared.
        ''' </summary>
        Public Shared now As Boolean
        Public Shared ShowLabels As Boolean = False
        Public Shared ShowStruts As Boolean = False
        ''' <summary>
        ''' Gates the perimeter outlines in Draw_ProjectPlan; it starts True, so the dashed red
        ''' perimeters show unless a caller switches them off.
        ''' </summary>
        Public Shared ShowDimensions As Boolean = True


        ''' <summary>
        ''' Paints the whole plan onto gra as a fixed stack of layers from back to front. The order
        ''' is map and plan images, alignments, damage profiles, terrain, surfaces, soil zones,
        ''' slabs, basement walls, perimeters, walls, struts, wales, connections, anchors, support
        ''' groups, surcharges, footings, buildings, loads, contours, settlement and result
        ''' overlays, nodes, borings, pipes, dimensions, results and axes. Moving a call changes
        ''' what covers what. MyDrawingFlag rebuilds the project's cached visible-index lists, and
        ''' DrawObjectsFlagNow makes layers iterate only those lists.
        ''' </summary>
        Public Shared Sub Draw_ProjectPlan(ByRef gra As Graphics, ByVal drvalue As Integer, ByRef walls As List(Of WallModel.WallPerimeter), ByRef sections() As SummaryTableBuilder.DesignSection, ByRef footings As List(Of FootingModule.Footing), ByRef tanks As List(Of BuildingModel.Building), ByRef uniL As ProjectInfoHelper.ProjectInfo2, ByRef PL As GraphDrawing2.GraphSettings, ByRef plotHeight As Integer, ByRef plotWidth As Integer, ByRef originX As Integer, ByRef originY As Integer, ByRef Xmax As Double, ByRef Ymax As Double, ByRef zoom As Double, ByVal IncludeImages As Boolean, ByVal IncludeStructs As Boolean, ByRef SelCount As Integer, ByRef ScaleZoomEandE As Boolean, ByRef SelectedWallsforStructView As Boolean(), ByRef AllTrianglesNotNeeded As Boolean, ByRef DrawSupportZones As Boolean, ByRef DrawSoilLayers3D As Boolean, ByRef DtmConts As ContourState.ContourModel, ByRef prj As CountryLookup.ProjectModel, ByRef DDoffX As Integer, ByRef DDoffY As Integer, ByVal DrawObjectsFlagNow As Boolean, ByVal MyDrawingFlag As Boolean)


            ' With the remote map source the georeferenced image is drawn first, so every later
            ' layer paints over it; other map sources draw no map at this point.
            If prj.MapRef.MapSourceType = MapDataHelpers.MapData.SourceRemote Then
                prj.MapRef.DrawImageWithGeoref(gra, originX, originY, PL, DDoffX, DDoffY, prj.GeneralInfo)
            End If
            ' Plan images from the shared PlanImageList come next, still beneath all model
            ' geometry.
            PlanImages.PlanImage.DrawImages(PlanImages.PlanImageList, gra, PL, 150, originX, originY)
            Dim kladaPen As New Pen(Color.Red)
            Dim ft As New Font("Arial", 15)
            Dim LowestContinuumLevel As Double
            Dim yysComputedNow, yysBefore As Double
            Dim ft2 As New Font("Arial", 25)
            Dim ft3 As New Font("Arial", 30)
            Dim continuumLevel As Double
            Dim i As Integer

            ' Plan_Scales writes zoom into PL.XScale, so reading XScale before and after the call
            ' tells whether the zoom changed since the previous draw.
            yysBefore = PL.XScale
            ' The lowest level is computed once here and reused by the strut, wale, connection and
            ' anchor steps, both for their visibility lists and for drawing.
            LowestContinuumLevel = CountryLookup.ProjectModel.Return_3D_LowestLevel(drvalue, prj.Walers, SelCount, prj)
            PlanRenderer2.Plan_Scales(PL, Xmax, Ymax, zoom, plotWidth, plotHeight)
            yysComputedNow = PL.XScale
            ' When culling is on but MyDrawingFlag is off, the cached lists would still describe
            ' the old view, so a changed scale refreshes the extruded-structure codes and strut
            ' indices. Example: zoom 20 last call and 25 now differ, so both lists are rebuilt; an
            ' unchanged zoom keeps them.
            If DrawObjectsFlagNow And MyDrawingFlag = False Then
                If yysComputedNow <> yysBefore Then
                    prj.Codes = prj.GenerateListOfExtrudedStructuresWithinViewLimits(PL)
                    prj.IndexListA = prj.GenerateListOfStruts3DwithinViewLimits(drvalue, PL, LowestContinuumLevel)
                End If
            End If
            ' The project span times the zoom; this value is handed to the wall, strut and wale
            ' drawing calls. Example: Span 0.5 at zoom 20 gives 10.
            continuumLevel = uniL.Span * zoom
            If MyDrawingFlag Then
                ' Utility network groups are rebuilt only under MyDrawingFlag; a failure is
                ' swallowed and prj.Groups keeps its earlier value.
                Try
                    prj.Groups = prj.GenerateUtilityNetworksVisibleItems(drvalue, PL, prj.ItemLineGroups)
                Catch ex As Exception
                End Try
            End If


            ' Each layer from here on sits in its own Try, so a failure skips only that layer and
            ' painting continues with the next; the exceptions are discarded without trace.
            Try
                ' IndexListF is rebuilt only when MyDrawingFlag is set; with culling on and no
                ' rebuild, the loop below reuses whatever IndexListF held from an earlier call.
                If MyDrawingFlag Then prj.IndexListF = prj.GenerateSubwayLinesNetworkVisibleItems(drvalue, PL, prj.Alignments)
                If prj.Alignments.Count > 0 Then
                    Dim drwpen As New Pen(Color.Blue, 1)
                    Dim agp As Integer
                    drwpen.DashStyle = DashStyle.Solid

                    ' The culled branch draws only the alignments listed in IndexListF, the other
                    ' branch draws every alignment; either way each one gets a one-pixel pen in
                    ' its own colour.
                    If DrawObjectsFlagNow Then
                        For Each agp In prj.IndexListF
                            Dim drwPEn0 As New Pen(prj.Alignments(agp).MyColor, 1)
                            prj.Alignments(agp).Draw(gra, PL, drwPEn0, -1, originX, originY)
                        Next agp
                    Else
                        For agp = 0 To prj.Alignments.Count - 1
                            Dim drwPEn0 As New Pen(prj.Alignments(agp).MyColor, 1)
                            prj.Alignments(agp).Draw(gra, PL, drwPEn0, -1, originX, originY)
                        Next agp
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                If prj.DamageProfiles.Count > 0 Then
                    ' Damage profiles reuse the same visible-item routine as the alignments and
                    ' cache their indices in IndexListG.
                    If MyDrawingFlag Then prj.IndexListG = prj.GenerateSubwayLinesNetworkVisibleItems(drvalue, PL, prj.DamageProfiles)
                    If DrawObjectsFlagNow Then
                        For Each agp In prj.IndexListG
                            Dim drwThick As Integer = 3
                            ' Width starts at 3 pixels and only grows for profiles with DiameterDX
                            ' above 8, becoming DiameterDX times Span when that is larger; the
                            ' Double is converted to Integer on assignment. Example: DiameterDX 10
                            ' and Span 0.5 give 5; DiameterDX 10 and Span 0.2 give 2, so Math.Max
                            ' keeps 3; DiameterDX exactly 8 stays at 3.
                            If prj.DamageProfiles(agp).DiameterDX > 8 Then drwThick = Math.Max(drwThick, prj.DamageProfiles(agp).DiameterDX * uniL.Span)
                            Dim drwPEn As New Pen(prj.DamageProfiles(agp).MyColor, CSng(drwThick))
                            drwPEn.DashStyle = DashStyle.Solid
                            prj.DamageProfiles(agp).Draw(gra, PL, drwPEn, -1, originX, originY)
                        Next agp
                    Else
                        For agp = 0 To prj.DamageProfiles.Count - 1
                            Dim drwThick As Integer = 3
                            ' Same width rule as the culled branch, applied to every profile.
                            If prj.DamageProfiles(agp).DiameterDX > 8 Then drwThick = Math.Max(drwThick, prj.DamageProfiles(agp).DiameterDX * uniL.Span)
                            Dim drwPEn As New Pen(prj.DamageProfiles(agp).MyColor, CSng(drwThick))
                            drwPEn.DashStyle = DashStyle.Solid
                            prj.DamageProfiles(agp).Draw(gra, PL, drwPEn, -1, originX, originY)
                        Next agp
                    End If

                End If
            Catch ex As Exception
            End Try

            Try
                ' Terrain elevation is drawn here, beneath all structural layers.
                DrawElevationDTM(gra, PL, originX, originY, prj)
            Catch ex As Exception
            End Try


            Try
                ' Surface triangles are skipped entirely when AllTrianglesNotNeeded is True; the
                ' same flag is also passed on to the wall, strut, wale and connection calls.
                If AllTrianglesNotNeeded = False Then DrawPlan_3Dsurfaces(drvalue, gra, prj.Nodes, prj.Connectors, prj.Perimeters, prj.TopoSurfaces, originX, originY, PL, uniL, zoom)
            Catch ex As Exception
            End Try
            Try
                DrawSoilZones3D(drvalue, gra, PL, originX, originY, prj)
            Catch ex As Exception
            End Try
            Try
                DrawPlan_3DSlabs(gra, drvalue, prj.DesignSectionLinks, prj.Nodes, prj.Connectors, prj.Perimeters, prj.TopoSurfaces, originX, originY, PL, uniL, zoom, prj)
            Catch ex As Exception
            End Try
            Try
                DrawBasementWallsPlan(prj.BasementWalls, gra, drvalue, PL, originX, originY, True)
            Catch ex As Exception
            End Try
            Try
                If ShowDimensions Then
                    ' The loop starts at index 1, so perimeter 0 is not outlined here. Each other
                    ' perimeter is drawn in red with offset thickness 8 and prj.Connectors in the
                    ' layered-node position, and DrawPlan_Perimeter3D also stores a widened
                    ' hit-test path on it.
                    For i = 1 To prj.Perimeters.Count - 1
                        PlanRenderer2.DrawPlan_Perimeter3D(gra, prj.Perimeters(i), prj.Nodes, prj.Connectors, PL, uniL, originX, originY, zoom, Color.Red, 8)
                    Next i
                End If
            Catch ex As Exception
            End Try
            If MyDrawingFlag Then
                ' Flags holds the indices into prj.WallPerimeters that fall in the current view.
                prj.Flags = prj.GenerateListOfWallPerimetersViewLimits(drvalue, PL)
            End If
            Try
                If DrawObjectsFlagNow Then
                    ' The For Each reuses the method-level i. Culled walls come from
                    ' prj.WallPerimeters through Flags, while the other branch walks the walls
                    ' parameter, so both collections must describe the same walls for the two
                    ' modes to agree.
                    For Each i In prj.Flags
                        Dim curWallPerimeter As WallModel.WallPerimeter = prj.WallPerimeters(i)

                        ' Walls that are not active for drvalue are skipped in both branches.
                        If curWallPerimeter.IsActiveGeneral(drvalue) Then
                            Dim curWallSect As Integer = curWallPerimeter.W_Index
                            ' The wall index is capped at the section's wall count before
                            ' GetWallSection is asked for it. Example: W_Index 5 in a section
                            ' reporting 3 walls requests 3; W_Index 2 stays 2.
                            curWallSect = Math.Min(curWallSect, sections(curWallPerimeter.DS_Index).GetNumberOfWalls)
                            curWallPerimeter.Draw(gra, sections(curWallPerimeter.DS_Index).GetWallSection(curWallSect, prj), prj.Nodes, prj.Connectors, PL, uniL, plotHeight, plotWidth, originX, originY, Xmax, Ymax, zoom, continuumLevel, AllTrianglesNotNeeded, prj, drvalue)
                        End If
                    Next i
                Else
                    For i = 0 To walls.Count - 1
                        If walls(i).IsActiveGeneral(drvalue) Then
                            Dim curWallSect As Integer = walls(i).W_Index
                            curWallSect = Math.Min(curWallSect, sections(walls(i).DS_Index).GetNumberOfWalls)
                            walls(i).Draw(gra, sections(walls(i).DS_Index).GetWallSection(curWallSect, prj), prj.Nodes, prj.Connectors, PL, uniL, plotHeight, plotWidth, originX, originY, Xmax, Ymax, zoom, continuumLevel, AllTrianglesNotNeeded, prj, drvalue)
                        End If
                    Next i
                End If
            Catch ex As Exception
            End Try

            If MyDrawingFlag Then
                ' Strut visibility is rebuilt after the walls and just before the struts, with the
                ' same lowest level computed at the top; DrawPlan_3DStruts receives
                ' DrawObjectsFlagNow like the other culled layers.
                prj.IndexListA = prj.GenerateListOfStruts3DwithinViewLimits(drvalue, PL, LowestContinuumLevel)
            End If
            Try
                DrawPlan_3DStruts(gra, drvalue, prj.Struts, prj.Nodes, PL, uniL, plotHeight, plotWidth, originX, originY, zoom, continuumLevel, prj.Walers, prj.WallPerimeters, prj.Perimeters, prj.Connectors, ScaleZoomEandE, LowestContinuumLevel, SelectedWallsforStructView, AllTrianglesNotNeeded, DrawSupportZones, DrawSoilLayers3D, prj, DrawObjectsFlagNow)
            Catch ex As Exception
            End Try
            If MyDrawingFlag Then
                ' Wale segment indices go into prj.StructureIndices ahead of the wale drawing that
                ' follows.
                prj.StructureIndices = prj.GenerateListOfWaleSegments3DwithinViewLimits(drvalue, PL, LowestContinuumLevel)
            End If

            Try

                Dim ThisPageHasConnections As Boolean
                ' ThisPageHasConnections starts False on every call and becomes True only when
                ' hinge symbols are switched on globally; it is then passed to the wale drawing.
                If UnitConversions.ShowHingeSymbols Then ThisPageHasConnections = True
                DrawPlan_Wales(gra, drvalue, prj.Walers, prj.DesignLoads, walls, sections, prj.Nodes, PL, uniL, plotHeight, plotWidth, originX, originY, zoom, continuumLevel, prj.Connectors, ScaleZoomEandE, LowestContinuumLevel, AllTrianglesNotNeeded, ThisPageHasConnections, DrawSoilLayers3D, prj, DrawObjectsFlagNow)

            Catch ex As Exception
            End Try
            ' Drawn straight after the wales, so this layer lies on top of them whenever the
            ' Shared now flag is set.
            If now Then
                Try
                    DrawPlan_WalerGenWiz(gra, prj, PL, originX, originY)
                Catch ex As Exception
                End Try
            End If

            If MyDrawingFlag Then
                ' IndexListD caches the visible steel connections; both connection layers below
                ' draw after the wales, so they sit over them.
                prj.IndexListD = prj.GenerateListOfSteelConnection3DwithinViewLimits(drvalue, PL, LowestContinuumLevel)
            End If
            Try
                DrawPlan_ConnectionsWalerToWaler(gra, drvalue, prj.Ledgers, prj.Walers, PL, originX, originY, ScaleZoomEandE, LowestContinuumLevel, AllTrianglesNotNeeded, prj.AllSectionsReset, prj, DrawObjectsFlagNow)
            Catch ex As Exception
            End Try
            Try
                DrawPlan_ConnectionsBasePlateWelds(gra, drvalue, prj.Ledgers, prj.Walers, PL, originX, originY, ScaleZoomEandE, LowestContinuumLevel, AllTrianglesNotNeeded, prj, DrawObjectsFlagNow)
            Catch ex As Exception
            End Try
            If MyDrawingFlag Then
                ' Anchor visibility is rebuilt just before the anchors are drawn; drvalue is
                ' passed twice to DrawPlan_3DAnchors, in two parameter positions.
                prj.VisibleAnchors = prj.GenerateListOfAnchors3DwithinViewLimits(drvalue, PL, LowestContinuumLevel)
            End If
            Try
                DrawPlan_3DAnchors(gra, drvalue, prj.Anchors, prj.Slots, sections, walls, prj.Walers, prj.Nodes, drvalue, originX, originY, PL, uniL, prj.Connectors, SelectedWallsforStructView, ScaleZoomEandE, LowestContinuumLevel, prj, DrawObjectsFlagNow)
            Catch ex As Exception
            End Try
            If MyDrawingFlag Then
                ' Culled mode hands the cached IndexListE to DrawSupportElementGroups; otherwise
                ' Nothing is passed in the index-list position.
                prj.IndexListE = prj.GenerateSupportElementGroupsVisible(PL, prj.Excavations, drvalue)
            End If
            Try
                If DrawObjectsFlagNow Then
                    DrawSupportElementGroups(gra, prj, drvalue, PL, originX, originY, SelectedWallsforStructView, prj.IndexListE)
                Else
                    DrawSupportElementGroups(gra, prj, drvalue, PL, originX, originY, SelectedWallsforStructView, Nothing)
                End If
            Catch ex As Exception
            End Try


            Try
                ' With no surcharge list the GoTo jumps to the label after the Try and skips the
                ' whole layer; an empty list simply runs zero iterations.
                If prj.UniformSurcharges Is Nothing Then GoTo KZouKZ
                For i = 0 To prj.UniformSurcharges.Count - 1
                    UniformSurchargeTools.UniformSurcharge_DrawPlan(gra, prj.UniformSurcharges(i), drvalue, PL, originX, originY, Xmax, Ymax, 8, uniL)
                Next i
            Catch ex As Exception
            End Try
KZouKZ:


            Try
                For i = 0 To footings.Count - 1
                    Dim curFtX As Double = footings(i).CenterX
                    Dim curFtY As Double = footings(i).CenterY


                    ' A footing is drawn only when its centre lies inside the view bounds, edges
                    ' included, so a footing centred just off-screen is not drawn even if part of
                    ' it would show.
                    If curFtX >= PL.Xmin And curFtX <= PL.Xmax Then
                        If curFtY <= PL.Ymax And curFtY >= PL.Ymin Then
                            ' Each footing gets light gray, the first design section and fixed
                            ' flag values rather than the caller's display settings.
                            footings(i).DrawPlan(gra, Color.LightGray, drvalue, PL, originX, originY, zoom, IncludeImages, IncludeStructs, uniL, False, 0, prj.DesignSections(0), 0, False, False, False, 0, False, False)
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try


            Try
                For i = 0 To tanks.Count - 1
                    ' Each building has its own Try so one failing building does not stop the
                    ' rest; the outer Try guards only the loop itself.
                    Try
                        tanks(i).DrawPlan(gra, drvalue, PL, originX, originY, zoom, uniL, IncludeStructs, Xmax, Ymax, prj)
                    Catch ex As Exception
                    End Try
                Next i
            Catch ex As Exception
            End Try


            ' Point loads are not wrapped in a Try, so an exception here leaves Draw_ProjectPlan
            ' and none of the later layers are painted.
            LoadCalculator.Pointloads_DrawPlan(drvalue, prj.PointLoads, gra, PL, originX, originY, Xmax, Ymax, 8, uniL)


            Try
                LoadCalculator.DrawPlan_Vehicles(gra, prj.Vehicles, drvalue, PL, originX, originY, Xmax, Ymax, uniL)
            Catch ex As Exception
            End Try

            Dim mydtm As ObbeNiaMark2.Dtm.sDtmLite
            Dim MyColorGrad As HelixPile.ColorGradient
            Dim barX, barY, barWidth As Double
            Dim barStep, triangleIndex As Integer
            If Not DtmConts Is Nothing Then
                If DtmConts.IsVisible Then
                    mydtm = DtmConts.GetDtm(False)
                    If mydtm IsNot Nothing Then
                        ' Fill colours have alpha 45, so the terrain tint lets the layers beneath
                        ' show through; the gradient takes its range from DtmConts' MinValue and
                        ' MaxValue and its step from ValueStep.
                        MyColorGrad = New ColorGradient With {
                        .MinColor = Color.FromArgb(45, 0, 45, 255),
                        .MaxColor = Color.FromArgb(45, 255, 255, 0),
                        .ContourColor = Color.Brown,
                        .PerimeterColor = Color.Gray,
                        .ValueStep = DtmConts.ValueStep
                                    }
                        With DtmConts
                            MyColorGrad.MinValue = .MinValue
                            MyColorGrad.MaxValue = .MaxValue
                        End With
                        ' Every triangle of the DTM is drawn; contours get no view culling.
                        For triangleIndex = 0 To mydtm.triangleList.Count - 1
                            ContourState.ContourModel.DrawTriangle(gra, PL, mydtm, triangleIndex, MyColorGrad, False, True, True, originX, originY)
                        Next triangleIndex

                        ' The colour bar is placed in pixels, 54 right of and below the plot
                        ' origin, 288 wide with step 16.
                        barX = originX + 54
                        barY = originY + 54
                        barWidth = 288
                        barStep = 16
                        DtmConts.DrawGradientBarPixel(gra, 44, MyColorGrad, barWidth, barStep, barX, barY)
                    End If

                    ' DrawPTpoint runs whenever the contours are visible, even when GetDtm
                    ' returned Nothing and no triangles were drawn.
                    DtmConts.DrawPTpoint(gra, ft2, originX, originY, PL)
                End If
            End If
            ' Settlement point visibility is rebuilt only when a settlement display is on, culling
            ' is active and MyDrawingFlag is set; the two settlement draw calls below receive
            ' DrawObjectsFlagNow as well.
            If UnitConversions.MemberFlags(70) Or Settlements.GlobalSettlementSettings.IsEnabled Then
                If DrawObjectsFlagNow Then
                    If MyDrawingFlag Then Settlements.ScaleOffsets.ActiveIndices = prj.GenerateSettlementPTSvisible(drvalue, PL, Settlements.ScaleOffsets)
                End If
            End If
            If UnitConversions.MemberFlags(70) Then Settlements.ScaleOffsets.DrawSettlementPointPlan_DV(gra, PL, originX, originY, drvalue, True, DrawObjectsFlagNow)
            If Settlements.GlobalSettlementSettings.IsEnabled Then Settlements.ScaleOffsets.DrawSettlementPointPlan_DXY_Arrows(gra, PL, originX, originY, drvalue, True, DrawObjectsFlagNow)
            ' Exactly one colouring is drawn, chosen by the shared OwnerResult.SharedCounter; a
            ' value matching none of the six codes draws none, and the displacement arrows below
            ' are independent of this choice.
            Select Case ResultModels.OwnerResult.SharedCounter
                Case Is = ColorCodings.Displacements_V
                    SettlementDrawingModule.PointDrawer.DrawSettlements_Coloring(prj.OwnerResults, drvalue, gra, PL, originX, originY, True)
                Case Is = ColorCodings.AxialStrains
                    SettlementDrawingModule.PointDrawer.DrawAxialStrains_Coloring(prj.OwnerResults, drvalue, gra, PL, originX, originY, True)
                Case Is = ColorCodings.ShearStrainsV
                    SettlementDrawingModule.PointDrawer.DrawShearStrainsV_Coloring(prj.OwnerResults, drvalue, gra, PL, originX, originY, True)
                Case Is = ColorCodings.ShearStrainsH
                    SettlementDrawingModule.PointDrawer.DrawShearStrainsH_Coloring(prj.OwnerResults, drvalue, gra, PL, originX, originY, True)
                Case Is = ColorCodings.ShearStrainsC
                    SettlementDrawingModule.PointDrawer.DrawShearStrainsC_Coloring(prj.OwnerResults, drvalue, gra, PL, originX, originY, True)
                Case Is = ColorCodings.DamageScores
                    SettlementDrawingModule.PointDrawer.DamageScorePoints_Coloring(prj.OwnerResults, drvalue, gra, PL, originX, originY, prj.GeneralInfo, True)
            End Select
            If ResultModels.OwnerResult.IsEnabled Then
                SettlementDrawingModule.PointDrawer.DrawSettlementPointsDXY_Arrow(prj.OwnerResults, drvalue, gra, PL, originX, originY, True)
            End If
            ' Because XScale equals the zoom set above, node markers appear only above zoom 130;
            ' at 130 or less they are omitted.
            If PL.XScale > 130 Then PlanRenderer2.DrawNodes3D(prj.Nodes, gra, PL, originX, originY)
            If MyDrawingFlag Then
                ' VisibleBorings is rebuilt under MyDrawingFlag; culled mode passes it as the
                ' extra argument, otherwise the overload without it is called, and both use the
                ' global cutoff depth.
                prj.VisibleBorings = prj.GenerateBoringsVisible(PL, prj.Borings)
            End If
            If DrawObjectsFlagNow Then
                BoringHelpers.Boring.DrawPlanBorings(prj.Borings, gra, PL, originX, originY, False, UnitConversions.CutoffDepth, prj.GeneralInfo, prj.VisibleBorings)
            Else
                BoringHelpers.Boring.DrawPlanBorings(prj.Borings, gra, PL, originX, originY, False, UnitConversions.CutoffDepth, prj.GeneralInfo)
            End If
            ' Each pipe gets a new orange dashed pen and its own Try, so one failing pipe does not
            ' stop the others; the loop itself is unguarded, so a Nothing prj.Pipes throws out of
            ' the method.
            For Each lp In prj.Pipes
                Dim pipePen As New Pen(Color.Orange)
                pipePen.DashStyle = DashStyle.Dash
                Try
                    lp.DrawPlan(pipePen, gra, PL, originX, originY)
                Catch ex As Exception
                End Try
            Next
            ' Waler dimensions appear only while IsCalibrated is set, and this call is unguarded
            ' like the point loads.
            If UnitConversions.IsCalibrated Then DrawPlan_WalerDimensions(drvalue, gra, PL, prj.Walers, originX, originY, ScaleZoomEandE, SelCount, SelectedWallsforStructView, prj, DrawObjectsFlagNow)
            ' Results are drawn only once prj.AllSectionsReset is True, and their failure is
            ' swallowed.
            If prj.AllSectionsReset Then
                Try
                    DrawPlan_Results(drvalue, gra, prj.Walers, PL, uniL, originX, originY, SelectedWallsforStructView, ScaleZoomEandE, SelCount, prj, DrawObjectsFlagNow)
                Catch ex As Exception
                End Try
            End If
            Try
                ' Axes come last so they sit over every layer, and only while
                ' UnitConversions.HasChanges is True.
                If UnitConversions.HasChanges Then
                    GraphDrawing2.DrawGraphAxesGR(gra, plotWidth, plotHeight, originX, originY, PL, ft2, ft2)
                End If
            Catch ex As Exception

            End Try


        End Sub





        ''' <summary>
        ''' The largest support reaction of any stage that the plan's reaction diagrams draw: the start
        ''' and end forces of the struts and the start force of the anchors (as the support reaction
        ''' stack reads them). Zero when no support has a force.
        ''' </summary>
        Public Shared Function DrawPlan_MaxSupportReaction(ByRef struts As List(Of StrutHelpers.Strut), ByRef anchors As List(Of AnchorModule2.Anchor)) As Double
            ' Folding with Math.Max from zero means no support can lower the running result.
            ' Example: strut maxima 40 and 12 and an anchor maximum of 55 give 55.
            Dim maxReaction As Double = 0
            If struts IsNot Nothing Then
                For Each st As StrutHelpers.Strut In struts
                    ' A strut or anchor without a MySupport object is skipped instead of being
                    ' read.
                    If st.MySupport Is Nothing Then Continue For
                    maxReaction = Math.Max(maxReaction, GeometryHelpers.Array_FindMaxABS(st.MySupport.FxST))
                    maxReaction = Math.Max(maxReaction, GeometryHelpers.Array_FindMaxABS(st.MySupport.FxEND))
                Next
            End If
            If anchors IsNot Nothing Then
                For Each an As AnchorModule2.Anchor In anchors
                    If an.MySupport Is Nothing Then Continue For
                    maxReaction = Math.Max(maxReaction, GeometryHelpers.Array_FindMaxABS(an.MySupport.FxST))
                Next
            End If
            Return maxReaction
        End Function
    End Class


End Module
