' Renders the plan view of a project model over a GMap control or onto a plot frame, by turning
' model coordinates into screen positions and handing each element type to its own drawing
' routine. DrawOnGMAPcontrol derives a GraphSettings frame from the map's zoom and position. It
' then draws the project region, the project plan, the extruded buildings with plain, alert or
' cost colouring, and finally cost text, in that order so later layers paint over earlier ones.
' The building routines share one stage rule built on each building's Deactivate value and
' KeepExternalWalls flag. Connection and strut routines filter items by stage activity and
' elevation before drawing, and PlanDrawer draws lagging panels between piles as filled polygons,
' optionally arched.
Partial Module PlanDrawing

    Partial Public Class PlanRenderer

        ''' <summary>
        ''' Draws one frame of the map overlay and writes the frame's size, scale and map-origin
        ''' values back through the ByRef parameters, so the caller's PlanCC_Draw_* values and
        ''' Plan_Ref_pa describe the last drawn view. An exception at any step ends the frame there
        ''' without being reported, and whatever was already painted stays on the graphics.
        ''' </summary>
        Public Shared Sub DrawOnGMAPcontrol(ByRef Mystageintvar As Integer, ByRef myGraphics As Graphics,
                               ByRef currentGMAPctrl As GMap.NET.WindowsForms.GMapControl,
                               ByRef MyFEMmodelData As CountryLookup.ProjectModel,
                               ByRef Plan_Ref_pa As GraphDrawing2.GraphSettings,
                               ByRef PlanCC_Draw_No_Pixels As Integer,
                               ByRef PlanCC_Draw_No_Lines As Integer,
                               ByRef PlanCC_Draw_k_Scale As Double,
                               ByRef PlanCC_Draw_xmin As Double,
                               ByRef PlanCC_Draw_YMAX As Double, ByRef Show3D As Boolean,
                               ByVal DrawMeshOption As Boolean, ByRef Deactivate3DCoreExclusionZone As Boolean)
            Try

                ' The control's pixel size is stored first because Draw_ProjectPlan receives these
                ' values further down, once as line and pixel counts and again near the end of its
                ' argument list.
                PlanCC_Draw_No_Pixels = currentGMAPctrl.Width
                PlanCC_Draw_No_Lines = currentGMAPctrl.Height
                ' h_center and k_center are the plot offsets that every drawing call below adds to
                ' positions; both are read from the same resource entry.
                Dim h_center As Integer = BinaryResources.GetInt(1)
                Dim k_center As Integer = BinaryResources.GetInt(1)

                ' PixelScaleGMAP depends on the map centre's latitude and the zoom, so the scale
                ' is recomputed every frame; zooming or panning north or south changes k_Scale.
                Dim pixelScale As Double = MapDataHelpers.MapData.PixelScaleGMAP(currentGMAPctrl.Position.Lat, currentGMAPctrl.Zoom, MyFEMmodelData.GeneralInfo)
                PlanCC_Draw_k_Scale = BinaryResources.GetDouble(9) / pixelScale

                ' The project reference point and the map centre are both converted to control
                ' pixels; these pixel positions, with the reference's model coordinates RefX and
                ' RefY, tie the model frame to the map.
                Dim projectRefPoint = New GMap.NET.PointLatLng(MyFEMmodelData.MapRef.RefLatitude, MyFEMmodelData.MapRef.RefLongitude)
                Dim mapLocal_of_projectRef = currentGMAPctrl.FromLatLngToLocal(projectRefPoint)
                Dim mapLocal_of_MapPosition = currentGMAPctrl.FromLatLngToLocal(currentGMAPctrl.Position)

                ' Both axes share one scale so plan shapes keep their proportions.
                Plan_Ref_pa.XScale = PlanCC_Draw_k_Scale
                Plan_Ref_pa.YScale = Plan_Ref_pa.XScale

                ' then where in frame is the model refpoint?
                Dim modelRefFrameLocal = (mapLocal_of_projectRef.X * PlanCC_Draw_k_Scale)
                ' Xmin is the model X at the control's left edge: the reference point's pixel X
                ' times the scale, taken from RefX. For example, with the reference at pixel X
                ' 200, k_Scale 0.5 and RefX 1000, Xmin is 900, and a control 800 pixels wide then
                ' gives Xmax 1300.
                Plan_Ref_pa.Xmin = MyFEMmodelData.MapRef.RefX - modelRefFrameLocal

                ' The vertical offset runs from a resource-supplied pixel row to the reference's
                ' pixel Y and is scaled, then taken from RefY to give Ymax, the model Y at the
                ' frame's top edge.
                Dim ddy = (BinaryResources.GetInt(1) - mapLocal_of_projectRef.Y) * PlanCC_Draw_k_Scale
                Plan_Ref_pa.Ymax = MyFEMmodelData.MapRef.RefY - ddy
                ' Xmax and Ymin extend the frame by the control's pixel size times the scale; Ymin
                ' lies below Ymax because screen Y grows downward while model Y grows upward.
                Plan_Ref_pa.Xmax = Plan_Ref_pa.Xmin + (currentGMAPctrl.Width * PlanCC_Draw_k_Scale)
                Plan_Ref_pa.Ymin = Plan_Ref_pa.Ymax - (currentGMAPctrl.Height * PlanCC_Draw_k_Scale)

                ' These ByRef outputs give the map centre's model position: its pixel offset from
                ' the reference divided by k_Scale, added to RefX, and for Y subtracted from RefY
                ' because screen Y is inverted.
                PlanCC_Draw_xmin = (mapLocal_of_MapPosition.X - mapLocal_of_projectRef.X) / PlanCC_Draw_k_Scale + MyFEMmodelData.MapRef.RefX
                PlanCC_Draw_YMAX = MyFEMmodelData.MapRef.RefY - (mapLocal_of_MapPosition.Y - mapLocal_of_projectRef.Y) / PlanCC_Draw_k_Scale

                ' The region outline uses a red pen dashed by a resource style, the same look
                ' DrawProjectRegion builds when it is given no pen.
                Dim RegionPen As New Pen(Color.Red)
                RegionPen.DashStyle = CType(BinaryResources.GetInt(0), Drawing.Drawing2D.DashStyle)
                DrawProjectRegion(myGraphics, h_center, k_center, currentGMAPctrl, MyFEMmodelData.ProjectAreaInfo, Plan_Ref_pa, RegionPen)
                ' The project plan is drawn after the region so its members overlay the boundary;
                ' Show3D fills two flag parameters.
                Draw_ProjectPlan(myGraphics, Mystageintvar, MyFEMmodelData.WallPerimeters, MyFEMmodelData.DesignSections,
                                 MyFEMmodelData.Footings, MyFEMmodelData.FoundationElements, MyFEMmodelData.GeneralInfo, Plan_Ref_pa,
                                 PlanCC_Draw_No_Lines, PlanCC_Draw_No_Pixels, h_center, k_center, PlanCC_Draw_xmin, PlanCC_Draw_YMAX, PlanCC_Draw_k_Scale,
                                 Show3D, Show3D, MyFEMmodelData.CurrentLevelIndex, BinaryResources.GetInt(1) <> 0,
                                 UnitConversions.MemberFlags, PlanDrawing.ShowSecondOverlay, UnitConversions.ShowHingeSymbols,
                                 CountryLookup.ProjectModel.IsLoaded, ContourState.Model, MyFEMmodelData,
                                 PlanCC_Draw_No_Pixels, PlanCC_Draw_No_Lines, DrawMeshOption, Deactivate3DCoreExclusionZone)

                ' Snapshot of the buildings listed in Codes, taken before Codes may be rebuilt
                ' below, so the cost labels at the end use the list as it stood when this frame
                ' began; it stays empty when DrawMeshOption is off.
                Dim ActiveExtrudedStructures As New List(Of BuildingDamageAnalysis.Building)
                If DrawMeshOption Then
                    For Each ActiveIndex As Integer In MyFEMmodelData.Codes
                        ActiveExtrudedStructures.Add(MyFEMmodelData.ExtrudedStructures(ActiveIndex))
                    Next
                End If

                ' While an animation is being recorded, the building layers and the Codes refresh
                ' are skipped and only the text blocks below are drawn.
                If Not MyFEMmodelData.RecordingAnimation Then

                    If Deactivate3DCoreExclusionZone Then
                        ' Codes is rebuilt from the buildings inside the frame just computed, so
                        ' the mesh-mode loops in the building routines draw only what is in view;
                        ' this must run after Plan_Ref_pa is set.
                        MyFEMmodelData.Codes = MyFEMmodelData.GenerateListOfExtrudedStructuresWithinViewLimits(Plan_Ref_pa)
                    End If

                    ' Until the damage analysis has been calculated buildings get the plain plan;
                    ' afterwards the alert routine also tints buildings by their ground colour.
                    If Not BuildingDamageAnalysis.Building.Calculated Then
                        DrawExtrudedStructures(myGraphics, h_center, k_center, Plan_Ref_pa, Mystageintvar, MyFEMmodelData.ExtrudedStructures, MyFEMmodelData, DrawMeshOption)

                    Else
                        DrawExtrudedStructuresWithAlertStatus(myGraphics, h_center, k_center, Plan_Ref_pa, Mystageintvar, MyFEMmodelData.ExtrudedStructures, MyFEMmodelData, DrawMeshOption)
                    End If

                    ' Cost contours are painted over the building layer just drawn, and only when
                    ' SampleCount exceeds the resource threshold; the contour routine then picks
                    ' its metric from SampleCount itself.
                    If BuildingDamageCosts.AnalysisSettings.SampleCount > BinaryResources.GetInt(1) Then
                        If DrawMeshOption Then
                            DrawExtrudedStructuresWithCostContours(myGraphics, h_center, k_center, Plan_Ref_pa, Mystageintvar, MyFEMmodelData.ExtrudedStructures, MyFEMmodelData)
                        Else
                            DrawExtrudedStructuresWithCostContours(myGraphics, h_center, k_center, Plan_Ref_pa, Mystageintvar, MyFEMmodelData.ExtrudedStructures, MyFEMmodelData)
                        End If
                    End If
                End If

                ' textrowHeight is the running vertical offset for stacked text blocks; each block
                ' drawn adds a row so the next one starts below it.
                Dim textrowHeight As Double = BinaryResources.GetDouble(8)

                If MyFEMmodelData.DisplayTotalCostOnMEdiaMap Then
                    ' The total cost block is drawn at a fixed resource offset below k_center.
                    DrawTotalCost3D(myGraphics, Mystageintvar, MyFEMmodelData, h_center, k_center + BinaryResources.GetInt(37), Plan_Ref_pa)
                    textrowHeight += BinaryResources.GetDouble(98)
                End If

                ' With Deactivate3DCoreExclusionZone set, per-building cost labels use the
                ' snapshot taken at the start of the frame; otherwise every structure in the model
                ' is passed.
                If BuildingDamageCosts.AnalysisSettings.IsEnabled Then
                    If Deactivate3DCoreExclusionZone Then
                        Dim Col_brush As Brush = Brushes.Yellow
                        BuildingDamageAnalysis.Building.DrawCostAtStageAllBuildings(myGraphics, ActiveExtrudedStructures, MyFEMmodelData, Plan_Ref_pa, Mystageintvar, Col_brush, UnitConversions.LabelFont, h_center, k_center, textrowHeight)
                    Else
                        Dim Col_brush As Brush = Brushes.Yellow
                        BuildingDamageAnalysis.Building.DrawCostAtStageAllBuildings(myGraphics, MyFEMmodelData.ExtrudedStructures, MyFEMmodelData, Plan_Ref_pa, Mystageintvar, Col_brush, UnitConversions.LabelFont, h_center, k_center, textrowHeight)
                    End If
                    textrowHeight += BinaryResources.GetDouble(98)

                End If

            Catch ex As Exception


            End Try

        End Sub

        ''' <summary>
        ''' Draws the project area outline through ProjectArea.DrawPlan. A Nothing area draws
        ''' nothing, and a Nothing pen is replaced by a red pen dashed by the resource style. No
        ''' fill brush is supplied, and exceptions from drawing are swallowed so the rest of the
        ''' plan still draws.
        ''' </summary>
        Public Shared Sub DrawProjectRegion(ByRef myGraphics As Graphics,
                            ByRef h_center As Integer,
                            ByRef k_center As Integer,
                            ByRef currentGMAPctrl As GMap.NET.WindowsForms.GMapControl,
                            ByRef ProjectArea As AreaDetector.ProjectArea,
                            ByRef Plan_Ref_pa As GraphDrawing2.GraphSettings, Optional ByVal WhitePen As Pen = Nothing)
            If ProjectArea IsNot Nothing Then
                Try
                    If WhitePen Is Nothing Then
                        WhitePen = New Pen(Color.Red)
                        WhitePen.DashStyle = CType(BinaryResources.GetInt(0), Drawing.Drawing2D.DashStyle)
                    End If
                    Dim footfill As Brush = Nothing
                    ProjectArea.DrawPlan(currentGMAPctrl, WhitePen, myGraphics, Plan_Ref_pa, h_center, k_center, footfill)

                Catch ex As Exception

                End Try
            End If
        End Sub


        ''' <summary>
        ''' Draws each building's mesh loads and wall plan under the stage rule. If Deactivate is
        ''' not under the resource threshold, say 5, stages below 5 draw both layers, and from stage
        ''' 5 on only the walls are drawn, and those only when KeepExternalWalls is set. A building
        ''' whose Deactivate is under the threshold is drawn in full at every stage. Without
        ''' DrawMeshOption the routine walks lExtrudedStructures; with it, that list is ignored and
        ''' myMODELDATA.Codes is walked.
        ''' </summary>
        Public Shared Sub DrawExtrudedStructures(ByRef myGraphics As Graphics,
                              ByRef h_center As Integer,
                              ByRef k_center As Integer,
                              ByRef Plan_Ref_pa As GraphDrawing2.GraphSettings,
                              ByRef Mystageintvar As Integer,
                              ByRef lExtrudedStructures As List(Of BuildingDamageAnalysis.Building),
                                  ByRef myMODELDATA As CountryLookup.ProjectModel,
                                  ByVal DrawMeshOption As Boolean)
            Dim BlackPen As New Pen(Color.Orange)
            BlackPen.DashStyle = CType(BinaryResources.GetInt(3), Drawing.Drawing2D.DashStyle)

            If Not DrawMeshOption Then
                For Each Building As BuildingDamageAnalysis.Building In lExtrudedStructures
                    If Building.Deactivate < BinaryResources.GetInt(1) Then
                        Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo)
                        Building.DrawExtrudedWallPlan(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA)
                    Else
                        If Mystageintvar < Building.Deactivate Then
                            Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo)
                            Building.DrawExtrudedWallPlan(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA)
                        Else
                            If Building.KeepExternalWalls Then
                                Building.DrawExtrudedWallPlan(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA)
                            End If
                        End If
                    End If
                Next
            Else
                ' Each entry of Codes is an index into ExtrudedStructures, so only buildings
                ' listed by the last Codes refresh are drawn; the loop's start, end offset and
                ' step come from resources.
                For Pindex As Integer = BinaryResources.GetInt(1) To myMODELDATA.Codes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Dim Building As BuildingDamageAnalysis.Building = myMODELDATA.ExtrudedStructures(myMODELDATA.Codes(Pindex))
                    If Building.Deactivate < BinaryResources.GetInt(1) Then
                        Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo)
                        Building.DrawExtrudedWallPlan(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA)
                    Else
                        If Mystageintvar < Building.Deactivate Then
                            Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo)
                            Building.DrawExtrudedWallPlan(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA)
                        Else
                            If Building.KeepExternalWalls Then
                                Building.DrawExtrudedWallPlan(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA)
                            End If
                        End If
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Selects buildings like DrawExtrudedStructures but with the branches the other way round:
        ''' mesh mode walks Codes, otherwise the passed list is walked. Each building then goes
        ''' through DrawExtrudedStructureWithAlertStatus.
        ''' </summary>
        Public Shared Sub DrawExtrudedStructuresWithAlertStatus(ByRef myGraphics As Graphics,
                              ByRef h_center As Integer,
                              ByRef k_center As Integer,
                              ByRef Plan_Ref_pa As GraphDrawing2.GraphSettings,
                              ByRef Mystageintvar As Integer,
                              ByRef lExtrudedStructures As List(Of BuildingDamageAnalysis.Building),
                                  ByRef myMODELDATA As CountryLookup.ProjectModel,
                                  ByVal DrawMeshOption As Boolean)
            Dim BlackPen As New Pen(Color.Orange)
            BlackPen.DashStyle = CType(BinaryResources.GetInt(3), Drawing.Drawing2D.DashStyle)
            If DrawMeshOption Then
                For Each VisibleIndex As Integer In myMODELDATA.Codes
                    Dim Building As BuildingDamageAnalysis.Building = myMODELDATA.ExtrudedStructures(VisibleIndex)
                    DrawExtrudedStructureWithAlertStatus(myGraphics, Building, h_center, k_center, Plan_Ref_pa, Mystageintvar, myMODELDATA)
                Next
            Else

                For Each Building As BuildingDamageAnalysis.Building In lExtrudedStructures
                    DrawExtrudedStructureWithAlertStatus(myGraphics, Building, h_center, k_center, Plan_Ref_pa, Mystageintvar, myMODELDATA)
                Next

            End If

        End Sub

        ''' <summary>
        ''' Applies the stage rule to one building. When it is drawn in full and its ground's
        ''' UnitWeight exceeds the resource threshold, the triangles are filled with the ground
        ''' colour at the resource opacity, since Color.FromArgb keeps MyColor's RGB and replaces
        ''' only its alpha. Otherwise the default triangle drawing is used. Walls are drawn after
        ''' the triangles so they sit on top.
        ''' </summary>
        Public Shared Sub DrawExtrudedStructureWithAlertStatus(ByRef myGraphics As Graphics, ByRef Building As BuildingDamageAnalysis.Building,
                              ByRef h_center As Integer,
                              ByRef k_center As Integer,
                              ByRef Plan_Ref_pa As GraphDrawing2.GraphSettings,
                              ByRef Mystageintvar As Integer,
                                  ByRef myMODELDATA As CountryLookup.ProjectModel)
            If Building.Deactivate < BinaryResources.GetInt(1) Then
                If Building.Ground.UnitWeight > BinaryResources.GetDouble(8) Then
                    Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo,
                                                   Color.FromArgb(BinaryResources.GetInt(44), Building.Ground.MyColor), BinaryResources.GetInt(0) <> 0)
                Else
                    Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo)
                End If

                Building.DrawExtrudedWallPlan(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA)
            Else
                If Mystageintvar < Building.Deactivate Then
                    If Building.Ground.UnitWeight > BinaryResources.GetDouble(8) Then
                        Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo,
                                                       Color.FromArgb(BinaryResources.GetInt(44), Building.Ground.MyColor), BinaryResources.GetInt(0) <> 0)
                    Else
                        Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo)
                    End If

                    Building.DrawExtrudedWallPlan(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA)
                Else
                    If Building.KeepExternalWalls Then
                        Building.DrawExtrudedWallPlan(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Tints each active building's mesh by a damage metric chosen by SampleCount: StatusZero
        ''' uses average cost, StatusThree the 95th percentile, StatusTwo the secondary cost,
        ''' StatusFifteen the total cost and StatusSixteen the maximum damage index. Cost metrics
        ''' start from the building summary, are replaced by the stage value when
        ''' ReturnWallDamageCostAtStage returns one, and are divided by the matching UnitSettings
        ''' reference to give the fraction fed to interpolatedColor. A SampleCount matching none of
        ''' these draws nothing.
        ''' </summary>
        Public Shared Sub DrawExtrudedStructuresWithCostContours(ByRef myGraphics As Graphics,
                              ByRef h_center As Integer,
                              ByRef k_center As Integer,
                              ByRef Plan_Ref_pa As GraphDrawing2.GraphSettings,
                              ByRef Mystageintvar As Integer,
                              ByRef lExtrudedStructures As List(Of BuildingDamageAnalysis.Building),
                                  ByRef myMODELDATA As CountryLookup.ProjectModel)
            Dim BlackPen As New Pen(Color.Orange)
            BlackPen.DashStyle = CType(BinaryResources.GetInt(3), Drawing.Drawing2D.DashStyle)
            ' One opacity is shared by all contour fills so every metric blends with the map in
            ' the same way.
            Dim DrawOpacity As Integer = BinaryResources.GetInt(44)
            Dim currentCostOutPuType As Integer = BuildingDamageCosts.AnalysisSettings.SampleCount
            If currentCostOutPuType = BuildingDamageCosts.AnalysisSettings.StatusZero Then
                For Each Building As BuildingDamageAnalysis.Building In lExtrudedStructures
                    ' BuildingIsActive changes from False only when the building passes the stage
                    ' rule; a building past its Deactivate stage is skipped here even with
                    ' KeepExternalWalls, because this layer has no wall-only case.
                    Dim BuildingIsActive As Boolean = False
                    If Building.Deactivate < BinaryResources.GetInt(1) Then
                        BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                    Else
                        If Mystageintvar < Building.Deactivate Then
                            BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                        End If
                    End If
                    If BuildingIsActive Then
                        ' A building is tinted only when its average unit-area cost exceeds the
                        ' resource threshold; the other cost branches use this same average as
                        ' their gate, whatever metric they plot.
                        If Building.WallDamageSummary.UnitAreaCostAverage > BinaryResources.GetDouble(8) Then
                            Dim A As Double = Building.WallDamageSummary.UnitAreaCostAverage
                            ' The stage-specific record overrides the summary value when one
                            ' exists for this stage. For example, a stage average of 150 against
                            ' UnitSettings.AverageCost 300 passes 0.5 to interpolatedColor.
                            Dim S As BuildingDamageCosts.CostAtStrain = Building.ReturnWallDamageCostAtStage(Mystageintvar)
                            If S IsNot Nothing Then
                                A = S.AverageCost
                            End If
                            Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo,
                                                       Color.FromArgb(DrawOpacity, UnitConversions.interpolatedColor(A / myMODELDATA.UnitSettings.AverageCost)), BinaryResources.GetInt(0) <> 0)
                        End If
                    End If
                Next
            ElseIf currentCostOutPuType = BuildingDamageCosts.AnalysisSettings.StatusThree Then
                For Each Building As BuildingDamageAnalysis.Building In lExtrudedStructures
                    Dim BuildingIsActive As Boolean = False
                    If Building.Deactivate < BinaryResources.GetInt(1) Then
                        BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                    Else
                        If Mystageintvar < Building.Deactivate Then
                            BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                        End If
                    End If
                    If BuildingIsActive Then
                        If Building.WallDamageSummary.UnitAreaCostAverage > BinaryResources.GetDouble(8) Then
                            ' The 95th percentile branch falls back to the summary percentile and
                            ' prefers the stage record's Percentile95Cost.
                            Dim A As Double = Building.WallDamageSummary.UnitAreaCost95percent
                            Dim S As BuildingDamageCosts.CostAtStrain = Building.ReturnWallDamageCostAtStage(Mystageintvar)
                            If S IsNot Nothing Then
                                A = S.Percentile95Cost
                            End If
                            Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo,
                                                       Color.FromArgb(DrawOpacity, UnitConversions.interpolatedColor(A / myMODELDATA.UnitSettings.Percentile95Cost)), BinaryResources.GetInt(0) <> 0)
                        End If
                    End If
                Next
            ElseIf currentCostOutPuType = BuildingDamageCosts.AnalysisSettings.StatusTwo Then
                For Each Building As BuildingDamageAnalysis.Building In lExtrudedStructures
                    Dim BuildingIsActive As Boolean = False
                    If Building.Deactivate < BinaryResources.GetInt(1) Then
                        BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                    Else
                        If Mystageintvar < Building.Deactivate Then
                            BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                        End If
                    End If
                    If BuildingIsActive Then
                        If Building.WallDamageSummary.UnitAreaCostAverage > BinaryResources.GetDouble(8) Then
                            ' The secondary-cost branch starts from the summary's
                            ' TotalCostAverageMax and uses the stage record's SecondaryCost when
                            ' present.
                            Dim A As Double = Building.WallDamageSummary.TotalCostAverageMax
                            Dim S As BuildingDamageCosts.CostAtStrain = Building.ReturnWallDamageCostAtStage(Mystageintvar)
                            If S IsNot Nothing Then
                                A = S.SecondaryCost
                            End If
                            Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo,
                                                       Color.FromArgb(DrawOpacity, UnitConversions.interpolatedColor(A / myMODELDATA.UnitSettings.SecondaryCost)), BinaryResources.GetInt(0) <> 0)
                        End If
                    End If
                Next
            ElseIf currentCostOutPuType = BuildingDamageCosts.AnalysisSettings.StatusFifteen Then
                For Each Building As BuildingDamageAnalysis.Building In lExtrudedStructures
                    Dim BuildingIsActive As Boolean = False
                    If Building.Deactivate < BinaryResources.GetInt(1) Then
                        BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                    Else
                        If Mystageintvar < Building.Deactivate Then
                            BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                        End If
                    End If
                    If BuildingIsActive Then
                        If Building.WallDamageSummary.UnitAreaCostAverage > BinaryResources.GetDouble(8) Then
                            ' The total-cost branch starts from TotalCost95percentMax and uses the
                            ' stage record's TotalCost when present.
                            Dim A As Double = Building.WallDamageSummary.TotalCost95percentMax
                            Dim S As BuildingDamageCosts.CostAtStrain = Building.ReturnWallDamageCostAtStage(Mystageintvar)
                            If S IsNot Nothing Then
                                A = S.TotalCost
                            End If
                            Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo,
                                                       Color.FromArgb(DrawOpacity, UnitConversions.interpolatedColor(A / myMODELDATA.UnitSettings.TotalCost)), BinaryResources.GetInt(0) <> 0)
                        End If
                    End If
                Next
            ElseIf currentCostOutPuType = BuildingDamageCosts.AnalysisSettings.StatusSixteen Then
                For Each Building As BuildingDamageAnalysis.Building In lExtrudedStructures
                    Dim BuildingIsActive As Boolean = False
                    If Building.Deactivate < BinaryResources.GetInt(1) Then
                        BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                    Else
                        If Mystageintvar < Building.Deactivate Then
                            BuildingIsActive = (BinaryResources.GetInt(0) And &HFF) <> 0
                        End If
                    End If
                    If BuildingIsActive Then
                        ' The damage-index branch gates on DamageIndexMax itself and scales it by
                        ' a fixed resource divisor instead of a UnitSettings reference; it has no
                        ' stage-specific override.
                        If Building.WallDamageSummary.DamageIndexMax >= BinaryResources.GetInt(1) Then
                            Dim B As Double = Building.WallDamageSummary.DamageIndexMax
                            Building.DrawMeshTriangleLoads(myGraphics, Plan_Ref_pa, h_center, k_center, myMODELDATA.GeneralInfo,
                                                      Color.FromArgb(DrawOpacity, UnitConversions.interpolatedColor(B / BinaryResources.GetDouble(60))), BinaryResources.GetInt(0) <> 0)
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Draws base plate welds of strut-to-waler connections once the plan scale reaches a
        ''' resource threshold, so they are left out when zoomed far out; an empty connection list
        ''' returns at once. The three branches pick connections differently: NotDrawn filters by
        ''' weld count and activity, ShowExtrudedStructures walks a precomputed index list, and
        ''' otherwise only one waler level is drawn. An exception stops the remaining connections
        ''' without report.
        ''' </summary>
        Public Shared Sub DrawPlan_ConnectionsBasePlateWelds(ByRef myGraphics As Graphics, ByRef Mystageintvar As Integer, ByRef lExcavationConnections As List(Of ConnectionLayout.SteelConnection), ByRef WallerPlanes As List(Of WalerAnalysis.Waler), ByRef Plan_Ref_pa As GraphDrawing2.GraphSettings, ByRef plotxlocation As Double, ByRef plotylocation As Double, ByRef NotDrawn As Boolean, ByRef Plot_dX As Double, ByRef Plot_dY As Boolean, ByRef Tempmyprojectdata As CountryLookup.ProjectModel, ShowExtrudedStructures As Boolean)
            If lExcavationConnections.Count = 0 Then Exit Sub
            ' The vertical-infill flag comes from a MemberFlags entry and is passed unchanged to
            ' every weld drawing.
            Dim ShowVertically_Infill As Boolean =
                UnitConversions.MemberFlags(BinaryResources.GetInt(71))
            If Plan_Ref_pa.XScale >= BinaryResources.GetDouble(43) Then
                Try
                    If NotDrawn Then
                        For Each ExcavationConnection As ConnectionLayout.SteelConnection In lExcavationConnections
                            ' In NotDrawn mode a connection needs a weld count above the threshold
                            ' and STRUT_TAG_TYPE 0; its waler and strut are then looked up by tag.
                            If ExcavationConnection.BasePlateWelds.Count > BinaryResources.GetInt(1) AndAlso ExcavationConnection.STRUT_TAG_TYPE = 0 Then
                                Dim currentWaler As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(WallerPlanes, ExcavationConnection.WALER_TAG)
                                Dim currentStrut As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(Tempmyprojectdata.Struts, ExcavationConnection.STRUT_TAG)
                                ' Drawing continues only when both tags resolved, since the
                                ' activity calls that follow would fail on Nothing; both activity
                                ' checks are evaluated because And does not short-circuit.
                                If Not (currentWaler Is Nothing Or currentStrut Is Nothing) Then
                                    If currentWaler.ReturnIsActive(Mystageintvar) And currentStrut.IsActive(Mystageintvar) Then
                                        Dim showText As Boolean = BinaryResources.GetInt(0) <> 0
                                        ConnectionLayout.ConnectionDrawer.DrawBasePlateWelds(ExcavationConnection, showText, myGraphics, Plan_Ref_pa, plotxlocation,
                                               plotylocation, ExcavationConnection.Catalog.Path,
                                               ShowVertically_Infill, Mystageintvar, Tempmyprojectdata.AllSectionsReset)
                                    End If
                                End If
                            End If
                        Next

                    ElseIf ShowExtrudedStructures Then
                        ' IndexListD indexes Tempmyprojectdata.Ledgers, not
                        ' lExcavationConnections; this branch does no tag lookup or activity check
                        ' and compares only the strut tag type with a resource value.
                        For Each ActiveExcavationConnectionIndex As Integer In Tempmyprojectdata.IndexListD
                            Dim ExcavationConnection As ConnectionLayout.SteelConnection = Tempmyprojectdata.Ledgers(ActiveExcavationConnectionIndex)
                            If ExcavationConnection.STRUT_TAG_TYPE = BinaryResources.GetInt(0) Then
                                Dim showText As Boolean = BinaryResources.GetInt(0) <> 0
                                ConnectionLayout.ConnectionDrawer.DrawBasePlateWelds(ExcavationConnection, showText, myGraphics, Plan_Ref_pa, plotxlocation,
                                       plotylocation, ExcavationConnection.Catalog.Path,
                                       ShowVertically_Infill, Mystageintvar, Tempmyprojectdata.AllSectionsReset)
                            End If
                        Next
                    Else
                        For Each ExcavationConnection As ConnectionLayout.SteelConnection In lExcavationConnections
                            If ExcavationConnection.STRUT_TAG_TYPE = 0 Then
                                Dim currentWaler As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(WallerPlanes, ExcavationConnection.WALER_TAG)
                                Dim currentStrut As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(Tempmyprojectdata.Struts, ExcavationConnection.STRUT_TAG)
                                If Not (currentWaler Is Nothing Or currentStrut Is Nothing) Then
                                    If currentWaler.ReturnIsActive(Mystageintvar) And currentStrut.IsActive(Mystageintvar) Then
                                        ' The last branch draws only connections whose waler
                                        ' elevation is within the resource tolerance of Plot_dX,
                                        ' which gives the connections at one level.
                                        If GeometryHelpers.VAL_IsWithinTolerance(currentWaler.Elevation, Plot_dX, BinaryResources.GetDouble(17)) Then
                                            Dim showText As Boolean = BinaryResources.GetInt(0) <> 0
                                            ConnectionLayout.ConnectionDrawer.DrawBasePlateWelds(ExcavationConnection, showText, myGraphics, Plan_Ref_pa, plotxlocation,
                                                plotylocation, ExcavationConnection.Catalog.Path,
                                                ShowVertically_Infill, Mystageintvar, Tempmyprojectdata.AllSectionsReset)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If

                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Draws strut reactions and then anchor reactions in the same frame, so anchors paint over
        ''' struts; the model's strut list also goes to the anchor routine.
        ''' </summary>
        Public Shared Sub DrawPlan_Support_Reactions(ByRef Mystageintvar As Integer, ByRef MyGraphics As Graphics,
                                             ByRef mystruts As List(Of StrutHelpers.Strut),
                                             ByRef lAnchorReactionColumns As List(Of AnchorModule2.Anchor),
                                             ByRef PLan_REf_pa As GraphDrawing2.GraphSettings,
                                             ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2,
                                             ByRef WallerPlanes As List(Of WalerAnalysis.Waler),
                                             ByRef plotxlocation As Integer,
                                             ByRef plotylocation As Integer,
                                             ByRef DrawMeshOption As Boolean,
                                             ByRef ActiveBuildingIndex As Integer,
                                             ByRef lWallPerimeters As List(Of WallModel.WallPerimeter),
                                             ByRef Tempmyprojectdata As CountryLookup.ProjectModel,
                                             ByRef ShowAnchorsAndStrutsOnThisView As Boolean)
            DrawPlan_Strut_Reactions(Mystageintvar, MyGraphics, mystruts, PLan_REf_pa, GeneralInfo, WallerPlanes, plotxlocation, plotylocation, DrawMeshOption, ActiveBuildingIndex, Tempmyprojectdata, ShowAnchorsAndStrutsOnThisView)
            DrawPlan_Anchor_Reactions(Mystageintvar, MyGraphics, lAnchorReactionColumns, PLan_REf_pa, GeneralInfo, WallerPlanes, plotxlocation, plotylocation, DrawMeshOption, ActiveBuildingIndex, lWallPerimeters, Tempmyprojectdata.Struts, Tempmyprojectdata, ShowAnchorsAndStrutsOnThisView)

        End Sub

        ''' <summary>
        ''' Draws strut reaction symbols sized against the model's StrutLoadRange. Three branches
        ''' pick struts: a precomputed index list, every strut active at the stage in mesh mode, or,
        ''' in plain plan mode, active struts not attached at the lowest level. Exceptions are
        ''' caught only in the plain plan branch.
        ''' </summary>
        Public Shared Sub DrawPlan_Strut_Reactions(ByRef Mystageintvar As Integer, ByRef MyGraphics As Graphics, ByRef mystruts As List(Of StrutHelpers.Strut), ByRef PLan_REf_pa As GraphDrawing2.GraphSettings, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef WallerPlanes As List(Of WalerAnalysis.Waler), ByRef plotxlocation As Integer, ByRef plotylocation As Integer, ByRef DrawMeshOption As Boolean, ByRef ActiveBuildingIndex As Integer, ByRef Tempmyprojectdata As CountryLookup.ProjectModel, ByVal ShowAnchorsAndStrutsOnThisView As Boolean)
            Dim MinWidthstrut As Double = BinaryResources.GetDouble(43)
            ' The minimum plotted strut width depends on the unit system, one resource value per
            ' system.
            If GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then
                MinWidthstrut = BinaryResources.GetDouble(85)
            End If

            ' If that minimum width would span fewer pixels than the resource threshold at the
            ' current XScale, the plan is too zoomed out and nothing is drawn.
            If (MinWidthstrut * PLan_REf_pa.XScale) < BinaryResources.GetDouble(96) Then Exit Sub

            'Determine contour of value taking in consideration the Load factors
            Dim LoadFactor_Used As Double
            Dim SupportReaconForce As Double = Tempmyprojectdata.StrutLoadRange

            ' LoadFactor_Used turns a force into plot width: a resource constant times the minimum
            ' width in pixels, divided by the absolute load range. With a width of 0.3 at XScale
            ' 100 (30 pixels) and a range of 600, the factor is 0.05 times the constant. When
            ' StrutLoadRange equals the tested resource value, the factor keeps a Double local's
            ' default of 0.
            If SupportReaconForce <> BinaryResources.GetDouble(8) Then LoadFactor_Used = BinaryResources.GetDouble(17) * MinWidthstrut * PLan_REf_pa.XScale / Math.Abs(SupportReaconForce)

            ' The IndexListA entries are drawn at Mystageintvar with no stage check here.
            If ShowAnchorsAndStrutsOnThisView Then
                For Each ActiveStrutIndex As Integer In Tempmyprojectdata.IndexListA
                    mystruts(ActiveStrutIndex).DrawPlan_Reactions(Mystageintvar, MyGraphics, PLan_REf_pa, Tempmyprojectdata.Nodes,
                                                                  WallerPlanes, LoadFactor_Used, plotxlocation, plotylocation,
                                                                  Tempmyprojectdata.WallPerimeters, Tempmyprojectdata)
                Next

            ElseIf DrawMeshOption Then

                ' In mesh mode Mystageintvar indexes each strut's IsActive array directly.
                If mystruts IsNot Nothing Then

                    For Wali_index As Integer = BinaryResources.GetInt(1) To mystruts.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Dim MySTagE_Index As Integer = Math.Min(Mystageintvar, mystruts(Wali_index).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                        If mystruts(Wali_index).IsActive(Mystageintvar) Then
                            mystruts(Wali_index).DrawPlan_Reactions(Mystageintvar, MyGraphics, PLan_REf_pa,
                                Tempmyprojectdata.Nodes, WallerPlanes, LoadFactor_Used,
                                plotxlocation, plotylocation, Tempmyprojectdata.WallPerimeters, Tempmyprojectdata)
                        End If
                    Next
                End If

            Else
                ' In plain plan mode the stage is clamped to the upper bound of each strut's
                ' IsActive array, so stages past its end reuse the last stored state.
                Dim lowestLevel As Double = Tempmyprojectdata.BaseElevation
                Try
                    ' The lowest level is computed once for the stage and building; BaseElevation
                    ' then serves as the third argument of VAL_IsWithinTolerance in the waler
                    ' checks.
                    Dim lowestLevel2 As Double = CountryLookup.ProjectModel.Return_3D_LowestLevel(Mystageintvar, WallerPlanes,
                                                                         ActiveBuildingIndex, Tempmyprojectdata)
                    For Wali_index As Integer = BinaryResources.GetInt(1) To mystruts.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Dim MySTagE_Index As Integer = Math.Min(Mystageintvar, mystruts(Wali_index).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                        If mystruts(Wali_index).IsActive(MySTagE_Index) Then
                            ' Draw_Str starts from a resource flag and is cleared when either
                            ' connected waler, checked only if UseWaleN1 or UseWaleN2 is set, sits
                            ' at the computed lowest level.
                            Dim Draw_Str As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0
                            If mystruts(Wali_index).UseWaleN1 Then
                                If GeometryHelpers.VAL_IsWithinTolerance(WallerPlanes(mystruts(Wali_index).WL1_Index).Elevation, lowestLevel2, lowestLevel) Then
                                    Draw_Str = (BinaryResources.GetInt(0) And &HFF) <> 0
                                End If
                            End If
                            If mystruts(Wali_index).UseWaleN2 Then
                                If GeometryHelpers.VAL_IsWithinTolerance(WallerPlanes(mystruts(Wali_index).WL2_Index).Elevation, lowestLevel2, lowestLevel) Then
                                    Draw_Str = (BinaryResources.GetInt(0) And &HFF) <> 0
                                End If
                            End If

                            If Draw_Str Then
                                ' The clamped stage, not Mystageintvar, is passed on so the
                                ' drawing reads the same IsActive entry that was tested.
                                mystruts(Wali_index).DrawPlan_Reactions(MySTagE_Index, MyGraphics, PLan_REf_pa,
                                                                        Tempmyprojectdata.Nodes,
                                                                        WallerPlanes, LoadFactor_Used,
                                                                        plotxlocation, plotylocation,
                                                                        Tempmyprojectdata.WallPerimeters, Tempmyprojectdata)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If

        End Sub

    End Class

End Module

Partial Module PlanDrawing

    Partial Public Class PlanRenderer

        ''' <summary>
        ''' Plan drawing of the lagging between two soldier piles: a panel of length L and thickness T
        ''' (model units) centred on (X, Y), running along the wall at Angle (degrees), placed on the
        ''' plot as the wall's plan places its piles (PlotLeft + XScale (x - Xmin), PlotTop + YScale
        ''' (Ymax - y)).
        ''' </summary>
        Public Class PlanDrawer

            ''' <summary>
            ''' Timber lagging is a flat panel in the caller's fill colour; PlotScale is not used in
            ''' the drawing.
            ''' </summary>
            Public Shared Sub DrawPlan_TimberLagging(ByRef g As Graphics, ByRef mapper As GraphDrawing2.GraphSettings, ByVal T As Double, ByVal X As Double, ByVal Y As Double, ByVal L As Double, ByVal Angle As Double, ByVal PlotLeft As Double, ByVal PlotTop As Double, ByVal LineColor As Color, ByVal PlotScale As Double, ByVal FillColor As Color)
                DrawPanel(g, mapper, T, X, Y, L, Angle, PlotLeft, PlotTop, LineColor, FillColor, 0)
            End Sub

            ' Concrete lagging may be arched: ArchAngle (degrees, the lagging's Depth as the lagging
            ' design reads it) is the central angle of the arch over the clear span; 0 is flat.
            Public Shared Sub DrawPlan_ConcreteLagging(ByRef g As Graphics, ByRef mapper As GraphDrawing2.GraphSettings, ByVal T As Double, ByVal X As Double, ByVal Y As Double, ByVal L As Double, ByVal Angle As Double, ByVal PlotLeft As Double, ByVal PlotTop As Double, ByVal LineColor As Color, ByVal PlotScale As Double, ByVal ArchAngle As Double)
                DrawPanel(g, mapper, T, X, Y, L, Angle, PlotLeft, PlotTop, LineColor, Color.LightGray, ArchAngle)
            End Sub

            ''' <summary>
            ''' Builds the panel as one closed outline of 2 × (nSeg + 1) points: the outer face from
            ''' start to end at +T/2 along the normal, then the inner face back from end to start at
            ''' −T/2. That way FillPolygon and DrawPolygon trace a single loop that does not cross
            ''' itself. Nothing is drawn for a Nothing graphics or a length of zero or less.
            ''' </summary>
            Private Shared Sub DrawPanel(ByRef g As Graphics, ByRef mapper As GraphDrawing2.GraphSettings, ByVal T As Double, ByVal X As Double, ByVal Y As Double, ByVal L As Double, ByVal Angle As Double, ByVal PlotLeft As Double, ByVal PlotTop As Double, ByVal LineColor As Color, ByVal FillColor As Color, ByVal ArchAngle As Double)
                If g Is Nothing OrElse L <= 0 Then Exit Sub
                ' The angle is turned to radians; (ux, uy) runs along the wall and (nx, ny) is
                ' that direction turned a quarter turn counter-clockwise, the way the faces and
                ' arch are offset.
                Dim a As Double = Angle * Math.PI / 180
                Dim ux As Double = Math.Cos(a), uy As Double = Math.Sin(a)
                Dim nx As Double = -uy, ny As Double = ux
                ' offset of the panel's face from the chord at each station (a circular arch when ArchAngle <> 0)
                Const nSeg As Integer = 8
                ' rise holds the arch offset at each of the nSeg + 1 stations and stays all zero
                ' for a flat panel.
                Dim rise(nSeg) As Double
                ' Half the arch's central angle in radians; the small cutoff treats near-zero
                ' arches as flat.
                Dim half As Double = Math.Abs(ArchAngle) * Math.PI / 360
                If half > 0.000001 Then
                    ' A chord L under a central angle of 2·half has radius R = L / (2 sin half).
                    ' The rise at station s is sqrt(R² − s²) − R cos half: zero at the ends and
                    ' R(1 − cos half) at mid-span. For L = 2 and ArchAngle 60, half is 30°, R is 2
                    ' and the mid rise is 2 − 1.732 ≈ 0.27. The sign of ArchAngle chooses which
                    ' side the arch bulges to, and Max(0, …) guards against rounding at the ends.
                    Dim R As Double = L / (2 * Math.Sin(half))
                    For k As Integer = 0 To nSeg
                        ' Stations run from −L/2 to +L/2 in steps of L/nSeg, centred on (X, Y).
                        Dim s As Double = (k / nSeg - 0.5) * L
                        rise(k) = Math.Sign(ArchAngle) * (Math.Sqrt(Math.Max(0, R * R - s * s)) - R * Math.Cos(half))
                    Next
                End If
                Dim pts(2 * nSeg + 1) As PointF
                For k As Integer = 0 To nSeg
                    Dim s As Double = (k / nSeg - 0.5) * L
                    pts(k) = ToPlot(mapper, PlotLeft, PlotTop, X + s * ux + (rise(k) + 0.5 * T) * nx, Y + s * uy + (rise(k) + 0.5 * T) * ny)
                    ' j counts down while k counts up, so the inner face is appended in reverse
                    ' order and closes the outline back at the start.
                    Dim j As Integer = nSeg - k
                    Dim sj As Double = (j / nSeg - 0.5) * L
                    pts(nSeg + 1 + k) = ToPlot(mapper, PlotLeft, PlotTop, X + sj * ux + (rise(j) - 0.5 * T) * nx, Y + sj * uy + (rise(j) - 0.5 * T) * ny)
                Next
                ' The fill is drawn before the outline so the edge stays visible; Using disposes
                ' the brush and pen afterwards.
                Using b As New SolidBrush(FillColor), p As New Pen(LineColor)
                    g.FillPolygon(b, pts)
                    g.DrawPolygon(p, pts)
                End Using
            End Sub

            ''' <summary>
            ''' Maps a model point to the plot. For example, Xmin 100, XScale 2 and PlotLeft 10 put
            ''' x = 105 at 20. Y is measured down from Ymax, so larger model y values plot higher on
            ''' screen.
            ''' </summary>
            Private Shared Function ToPlot(ByRef mapper As GraphDrawing2.GraphSettings, ByVal PlotLeft As Double, ByVal PlotTop As Double, ByVal x As Double, ByVal y As Double) As PointF
                Return New PointF(CSng(PlotLeft + mapper.XScale * (x - mapper.Xmin)), CSng(PlotTop + mapper.YScale * (mapper.Ymax - y)))
            End Function
        End Class
    End Class
End Module
