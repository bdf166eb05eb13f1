' Draws one stage of a design section onto a Graphics surface. Layout values come first: plot
' width and height, legend corners, fonts and the drawing scales in Sc. The drawing calls then
' read those values, so Sc must be scaled before anything is drawn. After that the routine paints,
' in order, borings and soil layers, in-situ test graphs, the surface, groundwater, loads, pile
' supports or caps, result graphs, legends, assumption and code tables, axes and the section name.
' Most steps sit in their own Try with an empty Catch, so a failing step leaves the rest of the
' picture drawn. Shared display switches are read from UnitConversions, and borings, sleeves and
' test records from CountryLookup.Project3D.
Partial Module SummaryTableBuilder
    ''' <summary>
    ''' Paints stage IndexToStage of MyCase with its origin at (x0, y0) inside a PanelWidth by
    ''' PanelHeight panel. Sc has its bounds and scales set here, and they remain set for the
    ''' caller. Update chooses side tables beside the plot instead of tables above or below it.
    ''' WithWaterContents shifts the vertical space given to those tables. When UpdateWallView is
    ''' set, xViewMin and xViewMax replace the default view window passed to pile cap and lateral
    ''' result drawing.
    ''' </summary>
    Public Sub UpdateExcavationStages(ByRef MyCase As DesignSection,
                                       ByRef g As Graphics,
                                       ByRef PanelWidth As Integer, ByRef PanelHeight As Integer,
                                       ByRef Stg As StageSettings, ByRef Prj As ProjectInfoHelper.ProjectInfo2, ByRef Sc As GraphSettings, ByRef IndexToStage As Integer, ByVal x0 As Integer,
                                       ByVal y0 As Integer, ByVal Update As Boolean, ByVal WithWaterContents As Boolean,
                                       ByRef DrawThisStage As Boolean, ByRef ShowTheseStages() As Boolean,
                                       ByRef MaxDepth As Integer,
                                       ByVal calculated As Boolean,
                                       Optional ByRef UpdateWallView As Boolean = False,
                                       Optional ByRef xViewMin As Double = 0,
                                       Optional ByRef xViewMax As Double = 0)

        ' Borings, sleeves and CPT, SPT and DCP records are read from this shared model, using the
        ' indexes stored on MyCase.
        Dim Project3D As ProjectModel = CountryLookup.Project3D

        Dim AdjustingFactor As Double
        Dim LoadLegendFont, SectionFont, MaterialLegendFont As Drawing.Font
        Dim Col, Ncol As Integer

        ' These starting values are replaced from DetermineLoadDrawingScale and
        ' DeterminePlateLoadDrawingScale once Sc is scaled, before any load is drawn.
        Dim LoadConcentrationFactor As Double = 97
        Dim ReductionFactor As Double = 97
        Dim PlateLoadDrawingFactor As Double = 97
        If MyCase.Geometry.UnitSystem >= 3 Then
            LoadConcentrationFactor = 17
        End If

        Dim LayerFILLColumn As String
        ' Running vertical cursor for the side tables; each table drawn beside the plot moves it
        ' down.
        Dim DeepLegendCornerY As Integer = y0 - 37
        Dim SoilLegendBoxHeight As Integer = 18
        Dim LegendCorner, StrengthLegendCorner As New Drawing.Point
        Dim LenhancementOFlegend As Integer = -1
        ' Step between strength legend blocks when they run horizontally.
        Dim cellheight As Integer = 364
        Dim UseMultiStageLegend As Boolean = CBool(1)
        Dim ResultsShown As Boolean = CBool(1)
        ' Step between strength legend blocks when they are stacked vertically.
        Dim inSensitiveBoxHeight As Integer = 373
        Dim DrawGWFlowLine As Boolean = CBool(1)
        Dim GetLetModificationFactors As Boolean = CBool(1)
        UseMultiStageLegend = CBool(1)
        Dim EmptySpace As Integer = 1
        Dim showstagesVertical As Boolean = False
        ' Plot area in pixels; it starts as the full panel and is shrunk or grown below to leave
        ' room for legends and tables.
        Dim grdx As Integer = PanelWidth
        Dim grdy As Integer = PanelHeight
        Dim SoilLegendWidth As Integer = 1530
        Dim size As Drawing.SizeF
        ' Default fonts, replaced below by the shared UnitConversions fonts when DrawThisStage is
        ' set.
        MaterialLegendFont = New Drawing.Font(TextDecoder.Decode("", 58587), 4.0!)
        LoadLegendFont = New Drawing.Font(TextDecoder.Decode("", 58587), 5.0!)
        SectionFont = New Drawing.Font(TextDecoder.Decode("", 58587), 14.0!)
        Dim SoilLegendWidth0 As Single = SoilLegendWidth
        ' The side legend is made at least as wide as this sample text in the load legend font; a
        ' measured 1600.4 against 1530 gives 1600 after conversion to Integer. The measurement
        ' always uses the default font, even if the fonts are swapped next.
        size = g.MeasureString("Detailed Soil Les Longers", LoadLegendFont)
        SoilLegendWidth = Math.Max(SoilLegendWidth0, size.Width)

        If DrawThisStage Then
            MaterialLegendFont = UnitConversions.TitleFont
            LoadLegendFont = UnitConversions.LabelFont
            SectionFont = UnitConversions.ValueFont
        End If

        Dim DrawHorizontalGWFlow As Boolean
        Dim FlipScripts As Boolean
        Dim x As Integer
        Dim FirstStageIsDisplayed As Boolean
        Dim FirstScale, FirstmessageY As Integer
        Dim StartGraphPos, GraphDepthReductionFromGround As Integer
        Dim ScaleDepth As Integer

        UseMultiStageLegend = CBool(1)
        ' Without hinge symbols, a stage that uses soil codes turns the multi-stage legend off.
        ' Any of the listed stage toggles clears the flow line. In a calculated case
        ' DrawHorizontalGWFlow starts True, so the flow line ends cleared whether or not toggle 71
        ' is set.
        If Not UnitConversions.ShowHingeSymbols Then
            If MyCase.Stages(IndexToStage).SoilCode_Use Or MyCase.Stages(IndexToStage).UseMultipleCodes Then
                UseMultiStageLegend = CBool(0)
            End If
            If MyCase.Stages(IndexToStage).UseGroundwaterFlow Then
                If ShowTheseStages(23) Then DrawGWFlowLine = 0
                If ShowTheseStages(22) Then DrawGWFlowLine = 0
                If ShowTheseStages(27) Then DrawGWFlowLine = 0
                If ShowTheseStages(28) Then DrawGWFlowLine = 0
                If ShowTheseStages(26) Then DrawGWFlowLine = 0
            End If
            If MyCase.IsCalculated Then
                DrawHorizontalGWFlow = CBool(1)
                If ShowTheseStages(71) Then DrawHorizontalGWFlow = CBool(0) : DrawGWFlowLine = 0
                If UnitConversions.ShowCentroids Or DrawHorizontalGWFlow Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then DrawGWFlowLine = 0
            End If


            ' A flow line also keeps the multi-stage legend off, so the plot keeps the full panel
            ' width.
            If DrawGWFlowLine Then UseMultiStageLegend = CBool(0)
        Else
            ' With hinge symbols on, the plot gives up the legend width plus a 37 px margin: a
            ' 3000 px panel with a 1530 px legend leaves 1433 px.
            grdx = PanelWidth - SoilLegendWidth - 37
            If MyCase.Stages(IndexToStage).UseGroundwaterFlow Then
                If ShowTheseStages(23) Then DrawGWFlowLine = 0
                If ShowTheseStages(22) Then DrawGWFlowLine = 0
                If ShowTheseStages(27) Then DrawGWFlowLine = 0
                If ShowTheseStages(28) Then DrawGWFlowLine = 0
                If ShowTheseStages(26) Then DrawGWFlowLine = 0
            End If
            If MyCase.IsCalculated Then
                DrawHorizontalGWFlow = CBool(1)
                If ShowTheseStages(71) Then DrawHorizontalGWFlow = CBool(0) : DrawGWFlowLine = 0
                If UnitConversions.ShowCentroids Or DrawHorizontalGWFlow Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then DrawGWFlowLine = 0
            End If
        End If

        ' The multi-stage legend takes the legend width plus 42 px (3000 - 1530 - 42 = 1428) and
        ' anchors the side-table cursor relative to the strength legend corner.
        If UseMultiStageLegend Then
            grdx = PanelWidth - SoilLegendWidth - 42
            DeepLegendCornerY = StrengthLegendCorner.Y + 307
        End If

        ' Side tables and the strength legend start 80 px to the right of the plot area.
        LegendCorner.X = grdx + 80
        StrengthLegendCorner.X = LegendCorner.X

        StrengthLegendCorner.Y = y0 - 42

        ' Without Update the plot takes the whole panel width. The strength legend moves in from
        ' the panel's right edge by 364 px and sits below y0. Its blocks are stacked downward
        ' (showstagesVertical), and cellheight becomes 1 - 364 = -363.
        If Not Update Then
            grdx = PanelWidth
            StrengthLegendCorner.X = x0 + PanelWidth - cellheight
            StrengthLegendCorner.Y = y0 + 42
            cellheight = 1 - cellheight
            showstagesVertical = CBool(1)
        End If

        ' A soil-code table drawn under the plot together with water contents needs 54 px taken
        ' from the plot height.
        If (MyCase.Stages(IndexToStage).SoilCode_Use Or MyCase.Stages(IndexToStage).UseMultipleCodes) AndAlso Not Update Then

            If WithWaterContents Then
                grdy = grdy - 54
            End If
        End If
        ' Model bounds come straight from the section geometry; Ymax is the top and Ymin the
        ' bottom, so model y grows upward.
        Sc.Xmax = MyCase.Geometry.Right
        Sc.Xmin = MyCase.Geometry.Left
        Sc.Ymax = MyCase.Geometry.Top
        Sc.Ymin = MyCase.Geometry.Bottom


        ' With Update and water contents the plot height is raised by 2622 px before scaling.
        If Update And WithWaterContents Then
            grdy = grdy + 2622
        End If

        ' Fits the model bounds into the pixel extents given. This must run before any
        ' model-to-pixel conversion, including the load scale calls below that take Sc.
        GraphDrawing2.SetDrawingScales(Sc, grdx + 290, grdy - y0, 37, 54)


        ' Load arrow scales are derived from the stage loads and the fresh Sc. The line-load scale
        ' is multiplied by 50, and both are divided by 43 when result axes are shown: a line-load
        ' base of 0.86 gives 43, then 1.
        LoadConcentrationFactor = UnitConversions.DetermineLoadDrawingScale(IndexToStage, MyCase, Sc, CBool(1), CBool(0))
        PlateLoadDrawingFactor = UnitConversions.DeterminePlateLoadDrawingScale(IndexToStage, MyCase, Sc)
        ReductionFactor = UnitConversions.DetermineLoadDrawingScale(IndexToStage, MyCase, Sc, CBool(0), CBool(1)) * 50
        If UnitConversions.ResultAxesDisplayed(MyCase, IndexToStage, UnitConversions.MemberFlags) Then
            LoadConcentrationFactor /= 43
            ReductionFactor /= 43
        End If


        ' FirstStageIsDisplayed, FirstScale and FirstmessageY keep their zero or False defaults
        ' unless the case is calculated and grid numbers are on. In that case the message row is
        ' FirstScale - 71, clamped to at least 1: a cutoff of 200 gives 129, and a cutoff of 50
        ' gives 1.
        ResultsShown = ResultsAreShown(MyCase, IndexToStage, ShowTheseStages)
        If MyCase.IsCalculated And UnitConversions.ShowGridNumbers Then
            FirstStageIsDisplayed = ResultsShown
            FirstScale = CInt(UnitConversions.CutoffDepth)
            FirstmessageY = Math.Max(FirstScale - 71, 1)
        End If


        FlipScripts = CBool(1)
        Try
            If UnitConversions.ShowMeshNodes And MyCase.UseCustomLineMode Then
                If UnitConversions.HasUnsavedChanges AndAlso Not (MyCase.Stages(IndexToStage).IsCalculated And UnitConversions.ShowProgress) Then
                    Call MyCase.SurfaceLines(1).DrawSoilPropertyTable(g, MyCase, IndexToStage, x0 + 37, y0 + 76, MyCase.ProjectInfo, Sc, MaterialLegendFont, Drawing.Color.White, Project3D.Sleeves)
                End If
            Else
                DrawMyBorings(g, PanelWidth, PanelHeight, Project3D.Borings, Sc, MyCase.Geometry, x0, y0, IndexToStage, MyCase, FirstStageIsDisplayed, FirstScale, LoadLegendFont, MaterialLegendFont, UnitConversions.ShowMeshNodes, FlipScripts, Project3D.Sleeves)


            End If
        Catch ex As Exception

        End Try


        ' Layered soils are drawn only outside custom line mode; custom mode draws its own layers
        ' and lines in the next block.
        If Not MyCase.UseCustomLineMode Then
            Try

                Call DrawLayers(g, PanelWidth, PanelHeight, MyCase.Stages(IndexToStage), Sc, MyCase.Geometry, x0, y0, MyCase.BoringIndex, FirstStageIsDisplayed, FirstScale, MyCase.UseRightWall, MyCase.ProjectInfo.Bottom, Project3D)

            Catch ex As Exception

            End Try
        End If
        ' Pore pressure lines share this Try with the custom layer calls, so an exception in
        ' custom layer drawing also skips the pore pressure lines.
        Try
            If MyCase.UseCustomLineMode Then

                Call DrawCustomSoilLayers(g, Sc, MyCase.CurrentStage, MyCase, x0, y0, FirstStageIsDisplayed, FirstScale)
                Call DrawCustomLayerLines(g, MyCase, Sc, x0, y0, UnitConversions.TitleFont)

            End If
            Call DrawPorePressureLines(g, MyCase, Sc, x0, y0, MaterialLegendFont, IndexToStage)
        Catch ex As Exception

        End Try

        ' Borings are drawn again after the layers, under the same condition as before, so they
        ' land on top of the layer fills.
        Try
            If Not (UnitConversions.ShowMeshNodes And MyCase.UseCustomLineMode) Then
                DrawMyBorings(g, PanelWidth, PanelHeight, Project3D.Borings, Sc, MyCase.Geometry, x0, y0, IndexToStage, MyCase, FirstStageIsDisplayed, FirstScale, LoadLegendFont, MaterialLegendFont, UnitConversions.ShowMeshNodes, FlipScripts, Project3D.Sleeves)
            End If
        Catch ex As Exception

        End Try


        ' CPT graphs are drawn only for a CPT index of 1 or more. gtotalx is the running left
        ' offset of the graph column, and each extra graph moves it by 290 + 44 = 334: from a
        ' start of 1, qt sits at 335, fs at 669 and u2 at 1003.
        Try
            If MyCase.CPTindex >= 1 Then

                Dim gtotalx As Integer = 1
                If MyCase.Anchors3.Count > 1 Then

                    ' Pixel position of the first pile's x, less 88 and x0. When Anchors3 holds no
                    ' more than one entry, the geometry's left and right edges are used instead.
                    AdjustingFactor = (MyCase.Anchors3.Item(1).MyPile.X - Sc.Xmin) * Sc.XScale - 88 - x0

                Else

                    AdjustingFactor = (17 * (MyCase.ProjectInfo.Right + MyCase.ProjectInfo.Left) - Sc.Xmin) * Sc.XScale - 88 - x0

                End If

                ' When that position falls below 109 px (127 - 18), the graphs start at 290 px so
                ' they clear the pile.
                If AdjustingFactor < 127 - 18 Then

                    gtotalx = 290

                End If

                If CptAnalysis.UseLegacyFormat Then
                    With Project3D.CptRecords(MyCase.CPTindex)

                        Call .DrawSBTNgraph(g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).EL(0), x0, y0, LoadLegendFont,
                                          MaterialLegendFont, 44, Sc, MyCase, gtotalx)
                    End With
                End If


                If UnitConversions.MemberFlags(260) Then
                    gtotalx += 290 + 44

                    With Project3D.CptRecords(MyCase.CPTindex)
                        Call .Draw_qtgraph(g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).EL(0), x0, y0, LoadLegendFont,
                                          MaterialLegendFont, 44, Sc, MyCase, gtotalx)
                    End With
                End If

                If UnitConversions.MemberFlags(173) Then
                    gtotalx += 290 + 44

                    With Project3D.CptRecords(MyCase.CPTindex)
                        Call .Draw_fsgraph(g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).EL(0), x0, y0, LoadLegendFont,
                                          MaterialLegendFont, 44, Sc, MyCase, gtotalx)
                    End With
                End If
                If UnitConversions.MemberFlags(261) Then
                    gtotalx += 290 + 44

                    With Project3D.CptRecords(MyCase.CPTindex)
                        Call .Draw_u2graph(g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).EL(0), x0, y0, LoadLegendFont,
                                          MaterialLegendFont, 44, Sc, MyCase, gtotalx)
                    End With
                End If
            End If
        Catch ex As Exception

        End Try

        Dim DrawSPT, DrawDCP As Boolean
        Try
            ' SPT graphs are considered only with member flag 80 or unsaved changes. Stage
            ' settings clear the draw flag when the stage estimates E, Su or friction from SPT, or
            ' uses bearing equation 3, or uses equation 18 with a Texas cone record.
            If UnitConversions.MemberFlags(80) Or UnitConversions.HasUnsavedChanges Then
                If MyCase.Stages(IndexToStage).GeneralInfo.Soil_EstimateE_FromSPT Then
                    DrawSPT = CBool(0)
                End If
                If MyCase.Stages(IndexToStage).GeneralInfo.Soil_EstimateSu_FromSPT Then
                    DrawSPT = CBool(0)
                End If
                If MyCase.Stages(IndexToStage).GeneralInfo.SoilFrictionFromSPT > 1 Then
                    DrawSPT = CBool(0)
                End If
                If MyCase.Stages(IndexToStage).GeneralInfo.BearingCapEquation = 3 Then
                    DrawSPT = CBool(0)
                End If
                If MyCase.Stages(IndexToStage).GeneralInfo.BearingCapEquation = 18 Then
                    If Project3D.SptRecords(MyCase.SPTindex).IsTexasCone Then DrawSPT = CBool(0)
                End If

                If (DrawSPT Or UnitConversions.HasUnsavedChanges) AndAlso MyCase.SPTindex >= 1 Then
                    Dim gtotalx As Integer = 1

                    If MyCase.Anchors3.Count > 1 Then
                        ' When the first pile's pixel x, less 619, 88 and x0, is under 137 px, the
                        ' SPT column starts at 37 px instead of 1.
                        If (MyCase.Anchors3.Item(1).MyPile.X - Sc.Xmin) * Sc.XScale - 619 - 88 - x0 < 137 Then
                            gtotalx = 37
                        End If
                    End If
                    With Project3D.SptRecords(MyCase.SPTindex)
                        Call .DrawSPTgraph(g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).EL(0), x0, y0, LoadLegendFont, MaterialLegendFont, 379, Sc, MyCase, gtotalx)

                        ' An RQD graph is drawn 54 px to the right of the SPT graph only when the
                        ' record's maximum RQD exceeds 8.
                        If .MaxRQD > 8 Then

                            Call .DrawRQDgraph(g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).EL(0), x0, y0, LoadLegendFont, MaterialLegendFont, 379, Sc, MyCase, gtotalx + 54)
                        End If
                    End With
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Same gating as the SPT block, without the bearing equation 18 check; the DCP column
            ' uses the same pile-based start offset.
            If UnitConversions.MemberFlags(80) Or UnitConversions.HasUnsavedChanges Then
                If MyCase.Stages(IndexToStage).GeneralInfo.Soil_EstimateE_FromSPT Then
                    DrawDCP = CBool(0)
                End If
                If MyCase.Stages(IndexToStage).GeneralInfo.Soil_EstimateSu_FromSPT Then
                    DrawDCP = CBool(0)
                End If
                If MyCase.Stages(IndexToStage).GeneralInfo.SoilFrictionFromSPT > 1 Then
                    DrawDCP = CBool(0)
                End If
                If MyCase.Stages(IndexToStage).GeneralInfo.BearingCapEquation = 3 Then
                    DrawDCP = CBool(0)
                End If
                If (DrawDCP Or UnitConversions.HasUnsavedChanges) AndAlso MyCase.DCP_Index >= 1 Then

                    Dim gtotalx As Integer = 1
                    If MyCase.Anchors3.Count > 1 Then
                        If (MyCase.Anchors3.Item(1).MyPile.X - Sc.Xmin) * Sc.XScale - 619 - 88 - x0 < 137 Then
                            gtotalx = 37
                        End If
                    End If
                    With Project3D.DCP_Records(MyCase.DCP_Index)
                        Call .DrawDCPgraph(g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).EL(0), x0, y0, LoadLegendFont, MaterialLegendFont, 379, Sc, MyCase, gtotalx)
                    End With
                End If
            End If
        Catch ex As Exception

        End Try


        Try
            ' The stage ground surface is drawn after soils and test graphs so it lies over them.
            DrawStageSurface(g, x0, y0, MyCase.Stages(IndexToStage), MyCase.Geometry, Sc, MyCase, MaterialLegendFont)


        Catch e As Exception

        End Try


        ' The groundwater grid needs a calculated case, a stage using groundwater flow, and toggle
        ' 25.
        If MyCase.IsCalculated Then
            If MyCase.Stages(IndexToStage).UseGroundwaterFlow And ShowTheseStages(25) Then
                Try
                    Call FlowBoundaryHelpers.DrawGroundWaterGrid(g, MyCase.Stages(IndexToStage).ReferenceFactors, Sc, MyCase.Geometry, x0, y0)

                Catch ex As Exception

                End Try
            End If
        End If


        Try
            ' The water table is attempted for every stage; the drawing routine receives the
            ' geometry's left and right edges and the first-scale values.
            Call FlowBoundaryHelpers.DrawGroundWaterTable(g, MyCase.Stages(IndexToStage).WaterData, MyCase.Stages(IndexToStage), IndexToStage, x0, y0, Sc, MyCase.Geometry, CBool(0), MyCase.ProjectInfo.Left, MyCase.ProjectInfo.Right, FirstStageIsDisplayed, FirstScale, MaterialLegendFont)

        Catch ex As Exception

        End Try

        Try
            ' Surcharges are sized with LoadConcentrationFactor, and their labels are placed using
            ' FirstmessageY.
            DrawSurcharges(g, MyCase.Surcharges, MyCase.Stages(), IndexToStage, x0, y0, Sc, MyCase.Geometry, LoadConcentrationFactor, MyCase, FirstStageIsDisplayed, FirstmessageY, LoadLegendFont)


        Catch ex As Exception

        End Try
        Try
            ' Line loads use ReductionFactor, the line-load scale worked out after scaling.
            Call DrawLineLoads(g, MyCase.LineLoads, IndexToStage, x0, y0, Sc, MyCase.Geometry, ReductionFactor, FirstStageIsDisplayed, FirstmessageY, LoadLegendFont)

        Catch ex As Exception

        End Try
        ' The default view window is centred on ViewY with a half-height of ViewWidth / 11: ViewY
        ' 10 and ViewWidth 22 give 8 to 12. It is passed only to pile cap and lateral result
        ' drawing.
        Dim ViewStratumYmin As Double = MyCase.ViewY - MyCase.ViewWidth / 11
        Dim ViewStratumYmax As Double = MyCase.ViewY + MyCase.ViewWidth / 11
        If UpdateWallView Then
            ViewStratumYmax = xViewMax
            ViewStratumYmin = xViewMin
        End If
        ' CapColumnMode is 1 by default. With toggle 71 on a calculated stage it becomes 0 in
        ' metric and 3 while solving, with solving taking priority, and the soil-pressure flags
        ' are cleared.
        Dim CapColumnMode As Integer = 1
        Dim DrawSoilPressureInfoOnly As Boolean
        Dim DrawSoilPres As Boolean
        Try
            DrawSoilPressureInfoOnly = CBool(1)
            DrawSoilPres = CBool(1)
            If ShowTheseStages(71) AndAlso (MyCase.IsCalculated And MyCase.Stages(IndexToStage).IsCalculated) Then
                DrawSoilPressureInfoOnly = CBool(0)
                DrawSoilPres = CBool(0)
                If UnitConversions.IsMetric Then
                    CapColumnMode = 0
                End If
                If UnitConversions.IsSolving Then
                    CapColumnMode = 3
                End If
            End If
            ' Analysis mode 0 draws the pile supports in Anchors3; any other mode draws pile caps
            ' from Footings, clipped to the view window.
            If MyCase.DeepFNDanalysisMode = 0 Then

                DrawPileSupports(g, MyCase.Anchors3, Sc, MyCase.Geometry, x0, y0, PlateLoadDrawingFactor, IndexToStage, FirstStageIsDisplayed, FirstScale, DrawSoilPressureInfoOnly, CapColumnMode, LoadLegendFont, MyCase)
            Else
                Call DrawPileCaps(g, MyCase.Footings, Sc, MyCase.Geometry, x0, y0, PlateLoadDrawingFactor, IndexToStage, FirstStageIsDisplayed, FirstScale, DrawSoilPressureInfoOnly, CapColumnMode, LoadLegendFont, MyCase, UpdateWallView, ViewStratumYmin, ViewStratumYmax)
            End If

        Catch ex As Exception

        End Try
        Try
            If MyCase.DeepFNDanalysisMode = 0 Then
                ' Each pile's load direction is decided once and passed to both load sets, so they
                ' point the same way. Moments are drawn separately, in the smaller material legend
                ' font.
                For Each SP As MOD_PileClass.Pile In MyCase.Anchors3


                    Dim ReverseDirection As Boolean = SP.MyLoads.DetermineLoadDirection(IndexToStage, MyCase, SP.MyRes, CodeTables.IsPileVisible, CodeTables.IsPileHidden)
                    Call SP.MyLoads.Draw(g, IndexToStage, x0, y0, Sc, MyCase.Geometry, ReductionFactor, CBool(1), FirstmessageY, LoadLegendFont, SP.MyPile, ReverseDirection, GetLetModificationFactors, calculated)
                    Call SP.myLoadsTrap.Draw(g, IndexToStage, x0, y0, Sc, MyCase.Geometry, ReductionFactor, CBool(1), FirstmessageY, LoadLegendFont, SP.MyPile, ReverseDirection, GetLetModificationFactors)
                    Call SP.MyLoads.DrawMoment(g, IndexToStage, Sc.XScale, Sc.YScale, x0, y0, MyCase.Geometry, ReductionFactor, MaterialLegendFont)
                Next
            End If
        Catch ex As Exception

        End Try
        Try

            If MyCase.DeepFNDanalysisMode = 0 Then

                ' Pile 1 is handed the two position variables that the depth, torque and
                ' settlement graphs below use. If this throws, those graphs use whatever the
                ' variables hold.
                Call MyCase.Anchors3(1).SetGraphPositionsFromRight(MyCase, Sc, StartGraphPos, GraphDepthReductionFromGround, UnitConversions.MemberFlags)
            End If

        Catch ex As Exception

        End Try

        If MyCase.DeepFNDanalysisMode = 0 Then

            Try
                If ShowTheseStages(74) And MyCase.IsCalculated Then
                    ' The depth-analysis switch is read from Stages(1) whatever IndexToStage is.
                    ' When the depth graph is drawn, EmptySpace becomes 290 and is passed to the
                    ' settlement graph.
                    If MyCase.Stages(1).GeneralInfo.PerformDepthAnalysis Then
                        EmptySpace = 290

                        Call MyCase.Anchors3(1).DrawDepthCapGraph(IndexToStage, g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).Z, x0, y0, LoadLegendFont, MaterialLegendFont,
                                             StartGraphPos, Sc, MyCase)
                    End If
                End If
            Catch ex As Exception

            End Try

            Try

                ' Torque is graphed only for a helical first pile whose results ask for it, offset
                ' by StartGraphPos plus GraphDepthReductionFromGround.
                If ShowTheseStages(257) And MyCase.IsCalculated AndAlso MyCase.Anchors3(1).IsHelical Then
                    If MyCase.Anchors3(1).MyRes.ShowTorqueGraph Then
                        Dim gtotalx As Integer = StartGraphPos + GraphDepthReductionFromGround
                        Call MyCase.Anchors3(1).MyRes.DrawTorqueGraph(IndexToStage, g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).Z, x0, y0, LoadLegendFont, MaterialLegendFont,
                                                GraphDepthReductionFromGround, Sc, MyCase, ShowTheseStages(37), 1, gtotalx, MyCase.Anchors3(1))
                    End If
                End If

            Catch ex As Exception

            End Try


            Try
                If ShowTheseStages(70) And MyCase.IsCalculated Then
                    ' The settlement graph needs toggle 70, a calculated case and a stage that
                    ' performs settlement analysis; EmptySpace is 1 unless the depth graph took
                    ' space.
                    If MyCase.Stages(IndexToStage).GeneralInfo.PerformSettlementAnalysis Then
                        Call MyCase.Anchors3(1).DrawSettlementPY_Graph(IndexToStage, g, MyCase.Geometry, Sc.YScale, Project3D.Borings(MyCase.BoringIndex).Z, x0, y0, LoadLegendFont, MaterialLegendFont, StartGraphPos, Sc, MyCase, 41, EmptySpace)
                    End If
                End If
            Catch ex As Exception

            End Try
        End If


        If MyCase.IsCalculated And MyCase.Stages(IndexToStage).IsCalculated Then
            Try
                ' The strength legend's colour scheme is decided by the last matching option:
                ' dimension lines win over annotations, and annotations over centroids. The
                ' soil-pressure flag alone keeps the first scheme. The legend is 26 by 1083 px and
                ' scaled to MaxDemand.
                If UnitConversions.ShowCentroids Or DrawSoilPres Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then

                    LayerFILLColumn = TextDecoder.Decode("", 62187)

                    If UnitConversions.ShowCentroids Then LayerFILLColumn = TextDecoder.Decode("", 58729)

                    If UnitConversions.ShowAnnotations Then LayerFILLColumn = TextDecoder.Decode("", 60198)

                    If UnitConversions.ShowDimensionLines Then LayerFILLColumn = TextDecoder.Decode("", 58020)

                    Call FlowBoundaryHelpers.DrawShadeMeasureWithInterColorUpperLimit1(g, StrengthLegendCorner.X, StrengthLegendCorner.Y, 26, 1083, MyCase.MaxDemand, LayerFILLColumn, 5.0!, MaterialLegendFont)

                    ' After a legend block the corner moves by cellheight horizontally, or by
                    ' inSensitiveBoxHeight when blocks are stacked.
                    If Not showstagesVertical Then
                        StrengthLegendCorner.X += cellheight
                    Else
                        StrengthLegendCorner.Y += inSensitiveBoxHeight
                    End If


                    LenhancementOFlegend += 0
                End If


            Catch ex As Exception

            End Try

        End If
        If MyCase.DeepFNDanalysisMode = 0 Then
            ' Lateral results are drawn outside any Try, so an exception here reaches the caller
            ' and stops the remaining drawing.
            Call DrawingSettings.DrawLateralAnalysisResultsPileCaps(g, IndexToStage, UnitConversions.MemberFlags, Sc, x0, y0, 88, 87, MyCase, ViewStratumYmin, ViewStratumYmax, DrawingSettings.BaseUnitIndex)
        End If

        If LenhancementOFlegend >= 1 Then
            If Not showstagesVertical Then
                DeepLegendCornerY = StrengthLegendCorner.Y + 307
            End If
        End If

        ' A yellow background marks the tables when DrawThisStage is set.
        Dim AssumptionsBackgroundColor As Color = Color.White
        If DrawThisStage Then AssumptionsBackgroundColor = Color.Yellow

        ' Assumptions are drawn only with hinge symbols on. Without Update they go above the plot,
        ' or below it when water contents are shown. With Update they go in the side column at the
        ' current cursor.
        If UnitConversions.ShowHingeSymbols Then


            Try
                If Not Update Then

                    If Not WithWaterContents Then
                        Call Draw_ClassicalAssumptions(g, IndexToStage, MyCase.Stages(IndexToStage), Sc, x0 - 290, y0 - 290, x0 - 290, MyCase.Stages(IndexToStage).WaterData, MyCase.ProjectInfo, MyCase, MaterialLegendFont)
                        Try

                            If MyCase.Stages(IndexToStage).EQ_Use Then
                                ' Seismic acceleration has its own Try, so a failure there does
                                ' not skip the rest of the assumptions.
                                Call Draw_SeismicAccel(g, IndexToStage, MyCase.Stages(IndexToStage), MyCase.GroundProfile, x0, y0 - 290, x0 + PanelWidth, LoadLegendFont)

                            End If

                        Catch ex As Exception

                        End Try
                    Else
                        ' x holds a y coordinate here: the plot bottom plus 85 px. With y0 50, a
                        ' 20 m height and a YScale of 30, it is 50 + 600 + 85 = 735.
                        x = CInt(y0 + (Sc.Ymax - Sc.Ymin) * Sc.YScale + 85)
                        Call Draw_ClassicalAssumptions(g, IndexToStage, MyCase.Stages(IndexToStage), Sc, x0 - 42, x, x0 - 42, MyCase.Stages(IndexToStage).WaterData, MyCase.ProjectInfo, MyCase, MaterialLegendFont)
                    End If

                Else
                    Call Draw_GeneralAssumptionTableOnSide(g, IndexToStage, MyCase, LegendCorner.X, DeepLegendCornerY, SoilLegendWidth, SoilLegendBoxHeight, LoadLegendFont, LoadLegendFont, CBool(1), AssumptionsBackgroundColor)


                End If


            Catch ex As Exception

            End Try

        End If

        ' A 21 px gap is left before the soil-code tables.
        DeepLegendCornerY += 21
        Try

            ' Without Update, the code table goes 324 px above the plot bottom, or 359 px below it
            ' when water contents are shown. With Update it goes in the side column, and the
            ' cursor then drops (18 + 18) * 66 + 42 = 2418 px.
            If MyCase.Stages(IndexToStage).SoilCode_Use And (MyCase.Stages(IndexToStage).UseMultipleCodes = CBool(1)) Then
                If Not Update Then
                    If Not WithWaterContents Then
                        x = CInt(y0 + (Sc.Ymax - Sc.Ymin) * Sc.YScale - 324)
                        Call Draw_SoilCode(g, IndexToStage, MyCase.Stages(IndexToStage), Sc, x0, x, x0 + 37, CBool(1), MaterialLegendFont)
                    Else
                        x = CInt(y0 + (Sc.Ymax - Sc.Ymin) * Sc.YScale + 359)
                        Call Draw_SoilCode(g, IndexToStage, MyCase.Stages(IndexToStage), Sc, x0, x, x0 - 290, CBool(1), MaterialLegendFont)
                    End If

                Else
                    Call Draw_SoilCodeTableOnSide(g, SoilCodeDefaults.Columns(MyCase.Stages(IndexToStage).SoilCode_Index), MyCase.Stages(IndexToStage).SoilCode_Case, LegendCorner.X, DeepLegendCornerY, 45, SoilLegendBoxHeight, LoadLegendFont, LoadLegendFont, CBool(1), AssumptionsBackgroundColor, MyCase, IndexToStage)
                    DeepLegendCornerY += (SoilLegendBoxHeight + 18) * 66 + 42
                End If

            End If
            If MyCase.Stages(IndexToStage).UseMultipleCodes Then
                If Not WithWaterContents Then

                    ' Ncol is one more than the number of selected codes, and it lifts the table
                    ' so it ends above the panel bottom. Three selected codes give Ncol 4, placing
                    ' the table 45 + 104 px above PanelHeight + y0.
                    Ncol = 1
                    For Col = 1 To MyCase.Stages(IndexToStage).MultCode.Count - 0 Step 1
                        If MyCase.Stages(IndexToStage).Mult_Codes(Col) Then
                            Ncol += 1
                        End If
                    Next

                    Call SoilCodeDefaults.Draw_UserDesignCodesG(g, MyCase.Stages(IndexToStage), SoilCodeDefaults.ColumnList, 17, PanelWidth - 340, PanelHeight + y0 - 45 - 26 * Ncol, 831, LoadLegendFont, LoadLegendFont)
                Else
                    Call Draw_UserSoilCodeTableOnSide(g, MyCase.Stages(IndexToStage).MultCode, SoilCodeDefaults.ColumnList, LegendCorner.X, DeepLegendCornerY, 45, SoilLegendBoxHeight, LoadLegendFont, LoadLegendFont, CBool(1), AssumptionsBackgroundColor, MyCase)
                    DeepLegendCornerY += (SoilLegendBoxHeight + 18) * 66 + 42
                End If
            End If
        Catch ex As Exception

        End Try

        Try

            ' The result legend needs weld marks and a calculated stage. With flag 74 and hinge
            ' symbols it is given ScaleDepth, the pixel gap between the plot's right edge and the
            ' panel edge; otherwise ScaleDepth stays 0.
            If UnitConversions.ShowWeldMarks AndAlso (MyCase.Stages(IndexToStage).IsCalculated And MyCase.IsCalculated) Then
                If UnitConversions.MemberFlags(74) And UnitConversions.ShowHingeSymbols Then
                    ScaleDepth = CInt(PanelWidth - Sc.XScale * (Sc.Xmax - Sc.Xmin) - x0)
                End If
                Call DrawDesignSectionResultLegend(g, MyCase.GroundProfile, y0, y0 + 76, PanelWidth, UnitConversions.MemberFlags, UnitConversions.GroundLayers, CBool(0), MaterialLegendFont, FlipScripts, ScaleDepth, MyCase)
            End If

        Catch ex As Exception

        End Try


        Try

            If Not MyCase.UseCustomLineMode Then
                If Not UnitConversions.ShowHingeSymbols Then
                    If UnitConversions.HasUnsavedChanges And MyCase.CustomSoilLineTablePosition < 1 Then


                        Dim SoilLegendBoxWidth As Integer = x0 + 45
                        Dim SoilLegendBoxY As Integer = y0 - 76
                        ' The position selects the table corner. 0 is the top left at x0 + 21. 1
                        ' is the top right, 85 px in from the plot edge. 2 is the bottom right. 3
                        ' is the bottom left. Any other value keeps x0 + 45 and y0 - 76.
                        Select Case MyCase.CustomSoilLineTablePosition

                            Case 0

                                SoilLegendBoxWidth = x0 + 21

                            Case 1
                                SoilLegendBoxWidth = CInt(x0 + (MyCase.Geometry.Right - MyCase.Geometry.Left) * Sc.XScale - 85)
                            Case 2
                                SoilLegendBoxWidth = CInt(x0 + (MyCase.Geometry.Right - MyCase.Geometry.Left) * Sc.XScale - 85)

                                SoilLegendBoxY = CInt(y0 + (MyCase.Geometry.Top - MyCase.Geometry.Bottom) * Sc.YScale - 85)
                            Case 3

                                SoilLegendBoxY = CInt(y0 + (MyCase.Geometry.Top - MyCase.Geometry.Bottom) * Sc.YScale - 85)

                        End Select

                        Call SurfaceLineModule.DrawSoilPropertyTableBoring(g, MyCase, IndexToStage, SoilLegendBoxWidth, SoilLegendBoxY, MyCase.ProjectInfo, Sc, MaterialLegendFont, Color.Yellow, Project3D.Borings, Project3D.Sleeves)

                    End If
                End If
            End If
        Catch ex As Exception

        End Try


        ' Graph axes are drawn only when UnitConversions reports changes.
        If UnitConversions.HasChanges Then
            Try

                Call GraphDrawing2.DrawGraphAxes(g, x0, y0, Sc, LoadLegendFont, LoadLegendFont)

            Catch ex As Exception

            End Try
        End If

        Try
            ' A linked section shows its own name followed by the linked section's name, joined by
            ' fixed decoded text.
            If Not MyCase.LinkToDesignSection Then
                Call DrawSectionName(g, PanelWidth, PanelHeight, x0, y0, MyCase.Name, SectionFont)
            Else
                Call DrawSectionName(g, PanelWidth, PanelHeight, x0, y0, MyCase.Name & TextDecoder.Decode("", 57364) & CountryLookup.DesignSections(MyCase.LinkIndex).Name & TextDecoder.Decode("", 58302), SectionFont)
            End If
        Catch ex As Exception

        End Try

        Try
            ' Excavation is drawn only on tabs after the first, for symmetric cases, when this
            ' draw button is pushed; button 17 below makes the same call.
            If UnitConversions.DrawButton16Pushed And UnitConversions.ActiveTab > 1 And UnitConversions.IsSymmetric Then
                Call DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, IndexToStage, x0, y0, Sc, MyCase.Geometry, MyCase, Color.Black)
            End If
        Catch ex As Exception

        End Try

        Try
            If UnitConversions.DrawButton17Pushed And UnitConversions.ActiveTab > 1 And UnitConversions.IsSymmetric Then
                Call DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, IndexToStage, x0, y0, Sc, MyCase.Geometry, MyCase, Color.Black)
            End If
        Catch ex As Exception

        End Try

    End Sub


End Module
