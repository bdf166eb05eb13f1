''' <summary>
''' Draws soil-property results onto a GDI+ Graphics surface. Depth graphs plot each distribution
''' point's value against depth, and histograms show a distribution's ranges with fitted and
''' cumulative curves. The shared fields hold the state that ties the calls together: SetDSETS fills
''' DataSeriesSettings and EquationIds from one layer list, and the Show flags choose which graphs
''' and legend entries appear. DrawOnDS and DrawCustomForReport move an x cursor and call
''' DrawDepthGraph once per selected property. DrawDepthGraph sizes an X axis and hands each
''' distribution set to DrawDepthGraphPointGraph, and DrawLegendFull filters equations and passes
''' their series positions to DrawLegendBase. SetDSETS must run first, because the drawing routines
''' index DataSeriesSettings by a point's equation position.
''' </summary>
Friend Module GraphDrawing

    'Statistical Ditribution of Results 

    Public Class GraphRenderer
        'CURRENTLY ONLY SUPPORTS NORMAL DISTRIBUTION
        'Draws multiple statistical distribution graph sets in sequence to a g_soil  object
        'ADDED JULY 16, 2019

        'Draw a set of distibution graphs 

        Public Shared RedColor As System.Drawing.Color = Drawing.Color.Red
        ''' <summary>
        ''' Named series colours, together with RedColor above. SetDataSeriesSettings picks one of
        ''' these for a series pen according to which id range the equation id falls in.
        ''' </summary>
        Public Shared DarkOrangeColor As System.Drawing.Color = Drawing.Color.DarkOrange
        Public Shared BlueColor As System.Drawing.Color = Drawing.Color.Blue
        Public Shared DarkGreenColor As System.Drawing.Color = Drawing.Color.DarkGreen
        Public Shared DarkBlueColor As System.Drawing.Color = Drawing.Color.DarkBlue
        Public Shared DarkMagentaColor As System.Drawing.Color = Drawing.Color.DarkMagenta
        Public Shared MagentaColor As System.Drawing.Color = Drawing.Color.Magenta

        ''' <summary>
        ''' One style per equation, in the order SetListOfEquations returns. It is replaced by
        ''' SetDSETS and stays Nothing-valued if that layer list has no equations, because
        ''' SetDataSeriesSettings returns Nothing then.
        ''' </summary>
        Public Shared DataSeriesSettings As New List(Of GraphDrawing2.SeriesStyle)
        ''' <summary>
        ''' Equation ids whose positions match DataSeriesSettings entries when both are set by the
        ''' same SetDSETS call. DrawLegendFull maps an id to its style by looking up its position
        ''' here.
        ''' </summary>
        Public Shared EquationIds As New List(Of Integer)

        ''' <summary>
        ''' Each flag is initialised by comparing a resource integer with another. DrawOnDS draws
        ''' one depth graph for each flag that is set, and DrawLegendFull drops legend entries whose
        ''' equation family has its flag cleared.
        ''' </summary>
        Public Shared ShowDensityCurve As Boolean = BinaryResources.GetInt(1) <> 0
        Public Shared ShowFrictionCurve As Boolean = BinaryResources.GetInt(1) <> 0
        Public Shared SectionTables As Boolean = BinaryResources.GetInt(1) <> 0
        Public Shared ShowElasticityCurve As Boolean = BinaryResources.GetInt(1) <> 0
        Public Shared ShowCurve1 As Boolean = BinaryResources.GetInt(1) <> 0
        Public Shared ShowCurve2 As Boolean = BinaryResources.GetInt(1) <> 0
        Public Shared ShowCurve3 As Boolean = BinaryResources.GetInt(1) <> 0
        Public Shared ShowCurve4 As Boolean = BinaryResources.GetInt(1) <> 0
        Public Shared ShowCurve5 As Boolean = BinaryResources.GetInt(1) <> 0
        Public Shared ShowCurve6 As Boolean = BinaryResources.GetInt(1) <> 0
        ''' <summary>
        ''' Legend size and placement value that DrawOnDS uses when the caller's graphWidth is below
        ''' the resource threshold. It ends up as the placement selector in DrawLegendBase.
        ''' </summary>
        Public Shared DefaultLegendWidth As Integer = BinaryResources.GetInt(2)
        ''' <summary>
        ''' When set, DrawOnDS draws a legend after all the depth graphs.
        ''' </summary>
        Public Shared ShowLegend As Boolean = BinaryResources.GetInt(0) <> 0

        ''' <summary>
        ''' Checks the flags in a fixed order and returns a resource-derived result at the first
        ''' flag that is set. If none is set it returns a second resource-derived value. ShowCurve6
        ''' is not consulted.
        ''' </summary>
        Shared Function ResultTobeDisplayed() As Boolean

            If ShowDensityCurve = True Then Return BinaryResources.GetInt(0) <> 0
            If ShowElasticityCurve = True Then Return BinaryResources.GetInt(0) <> 0
            If ShowFrictionCurve = True Then Return BinaryResources.GetInt(0) <> 0
            If SectionTables = True Then Return BinaryResources.GetInt(0) <> 0
            If ShowCurve1 = True Then Return BinaryResources.GetInt(0) <> 0
            If ShowCurve2 = True Then Return BinaryResources.GetInt(0) <> 0
            If ShowCurve3 = True Then Return BinaryResources.GetInt(0) <> 0
            If ShowCurve4 = True Then Return BinaryResources.GetInt(0) <> 0
            If ShowCurve5 = True Then Return BinaryResources.GetInt(0) <> 0
            Return BinaryResources.GetInt(1) <> 0
        End Function

        ''' <summary>
        ''' Lays out one report row from left to right. It first sizes a graph frame from the
        ''' project extents, then draws the boring section table, then an optional SPT graph, and
        ''' finally splits the remaining width evenly among one depth graph per entry of
        ''' listIndices. All the graphs share the Y scale computed here, so depths line up across
        ''' the row.
        ''' </summary>
        Shared Sub DrawCustomForReport(ByRef g_g As System.Drawing.Graphics,
        ByRef lo_PROJ As SummaryTableBuilder.DesignSection,
        ByRef lo_LAYER As List(Of SoilSetRegistry.SoilEstimationSet),
        ByRef boringIndex As Integer,
        ByRef StartEL As Integer,
        ByRef g_soil As BoringHelpers.Boring,
        ByRef BoringCount As Integer,
        ByRef SPTgraphID As Integer,
        ByRef SPTshapes As List(Of SptAnalysis.BoringRecord),
        ByRef sprtID As Integer,
        ByRef boringWidth As Integer,
        ByRef BOTTOM_DRAWING As Integer,
        ByRef titleFont As Font,
        ByRef leyendFont As Font,
        ByRef VannomFont As Font,
        ByRef ModificationFactor As Integer,
        ByRef DrawScale As Boolean,
        ByRef boringNamefontsize As Integer,
        ByRef listIndices As List(Of Integer),
        ByRef graphWidth As Integer,
        ByRef listLegendAxis As List(Of EarthPressure.SoilLayer2))


            Dim MYDS As New GraphDrawing2.GraphSettings
            With MYDS
                .PlotHeight = BinaryResources.GetInt(21)
                .MarginTop = BinaryResources.GetInt(19)
                .PlotWidth = BinaryResources.GetInt(21)
                .MarginLeft = BinaryResources.GetInt(19)
                .FramePen = Pens.Black
                .AxisPen = Pens.Black
                .ZeroLinePen = Pens.Black
                .TickPen = Pens.DarkGray

                ' Offset is the step that the vertical range is snapped to below. Spacing is set
                ' next to it, and both are replaced when the project's unit system exceeds the
                ' resource threshold.
                .Offset = BinaryResources.GetDouble(85)
                .Spacing = BinaryResources.GetDouble(60)
                If lo_PROJ.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                    .Offset = BinaryResources.GetDouble(60)
                    .Spacing = BinaryResources.GetDouble(9)
                End If
                .ShowBorder = BinaryResources.GetInt(0) <> 0
                .ShowAxisNames = BinaryResources.GetInt(0) <> 0
                .Xmax = lo_PROJ.ProjectInfo.Right
                .Xmin = lo_PROJ.ProjectInfo.Left
                .Ymax = lo_PROJ.ProjectInfo.Top
                .Ymin = lo_PROJ.ProjectInfo.Bottom

                ' Rounds the top elevation to a multiple of Offset that is not below it. For
                ' example, with Offset 5 and Top 12, Int(12/5)*5 gives 10, which is below 12, so 5
                ' is added to make 15.
                .Ymax = Int(.Ymax / .Offset) * .Offset
                If .Ymax < lo_PROJ.ProjectInfo.Top Then
                    .Ymax += .Offset
                End If

                ' Rounds the bottom elevation to a multiple of Offset that is not above it.
                ' Because Int floors, a Bottom of -12 with Offset 5 gives Int(-2.4)*5 = -15, which
                ' is already below, so no step is subtracted.
                .Ymin = Int(.Ymin / .Offset) * .Offset
                If .Ymin > lo_PROJ.ProjectInfo.Bottom Then
                    .Ymin -= .Offset
                End If

                .ShowGrid = BinaryResources.GetInt(0) <> 0
                .DrawCurve = BinaryResources.GetInt(0) <> 0
            End With

            ' Receives the frame after the Y range is final. The MYDS.YScale read below is taken
            ' after this call, so the range snapping above must happen first.
            GraphDrawing2.SetDrawingScales(MYDS, boringWidth, BOTTOM_DRAWING - StartEL - BinaryResources.GetInt(42), BinaryResources.GetInt(42), BinaryResources.GetInt(1))
            MYDS.YLabel = lo_PROJ.ProjectInfo.Panel

            Dim soilBoxWidth As Integer = BinaryResources.GetInt(44)
            Dim sptWidth As Integer = BinaryResources.GetInt(44)

            ' Draws the soil/boring table at boringIndex using soilBoxWidth. The running x
            ' position below starts after that box.
            SupportDrawingModule.BoringSectionRenderer.DrawBoringSectionTableCustomX(g_g, g_soil, MYDS, boringIndex, StartEL, DrawScale, boringNamefontsize, leyendFont, VannomFont,
                                                                  soilBoxWidth, listLegendAxis, lo_PROJ.ProjectInfo)
            Dim sptpos As Integer = BinaryResources.GetInt(80)
            ' currentPos is the left edge of the next item in the row. boringIndex is used here as
            ' an x pixel position.
            Dim currentPos As Integer = boringIndex + soilBoxWidth + sptpos

            ' Both sides of And are evaluated. The SPT graph is drawn only when the list exists
            ' and the comparison of SPTgraphID with the resource value yields 1.
            If SPTshapes IsNot Nothing And If(SPTgraphID < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                GraphDrawing2.DrawYAxis(g_g, currentPos, StartEL, MYDS, UnitConversions.ValueFont, UnitConversions.ValueFont, BinaryResources.GetInt(1))
                currentPos += BinaryResources.GetInt(42)
                Dim topEl As Integer = currentPos
                ' Draws the SPTshapes entry at SPTgraphID at the shifted x cursor, using the
                ' shared YScale. SPTgraphID must therefore be a valid index into SPTshapes.
                SPTshapes.Item(SPTgraphID).DrawSPTgraph(g_g, lo_PROJ.ProjectInfo, MYDS.YScale, SPTshapes.Item(SPTgraphID).TopEL, boringIndex,
                    StartEL, UnitConversions.ValueFont, UnitConversions.ValueFont, sptWidth, MYDS, lo_PROJ, topEl)
                currentPos += sptWidth + BinaryResources.GetInt(80)
            End If

            Dim DepthBoxWidth As Integer = BinaryResources.GetInt(45)
            ' Converts the drop from the project top to the reference layer's elevation into
            ' pixels below StartEL. For example, Top 100, EL 95 and YScale 4 give 20 pixels.
            Dim mytop As Integer = StartEL + (lo_PROJ.ProjectInfo.Top - g_soil.Layers(BinaryResources.GetInt(0)).EL) * MYDS.YScale
            ' Divides whatever width remains after the table and SPT graph evenly among the depth
            ' graphs. listIndices must not be empty, because its count is the divisor. For
            ' example, 600 pixels left over with 3 indices gives 200 each, before the gap is
            ' subtracted.
            DepthBoxWidth = (boringWidth - currentPos) / listIndices.Count
            DepthBoxWidth -= sptpos
            For Each legendIndex In listIndices
                ' Each graph's plot starts at mytop, and StartEL serves as its reference top.
                ' ModificationFactor and graphWidth are passed on, becoming DrawDepthGraph's
                ' axis-shift and category arguments.
                DrawDepthGraph(g_g, DepthBoxWidth, lo_LAYER, legendIndex, BoringCount, DataSeriesSettings, MYDS, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, currentPos, mytop, StartEL,
                               lo_PROJ.ProjectInfo, titleFont, leyendFont, ModificationFactor, graphWidth, BinaryResources.GetDouble(3))
                currentPos += DepthBoxWidth + sptpos
            Next

        End Sub

        ''' <summary>
        ''' Draws a horizontal strip of depth graphs, one per set Show flag, in a fixed order. An x
        ''' cursor advances by the graph width plus a separator after each graph. A legend for the
        ''' shown series can follow. The caller supplies ds with its scales already set.
        ''' </summary>
        Shared Sub DrawOnDS(ByRef pG As System.Drawing.Graphics,
                            ByRef lo_PROJ As SummaryTableBuilder.DesignSection,
                            ByRef pc As List(Of SoilSetRegistry.SoilEstimationSet),
                            ByRef ds As GraphDrawing2.GraphSettings,
                            ByRef DrawBottom As Integer,
                            ByRef DrawTop As Integer,
                           ByRef BoringCount As Integer,
                           ByRef bor As List(Of BoringHelpers.Boring),
                           ByRef BoringWidth As Integer,
                           ByRef titleFont As Font,
                           ByRef leyendFont As Font,
                           ByRef DrawLeyend As Integer,
                           ByRef kn As Integer,
                            Optional ByVal graphWidth As Integer = -1)
            ' No estimation sets means nothing to plot, so neither graphs nor legend are drawn.
            If pc.Count = 0 Then Exit Sub
            ' Graphs get a resource default width unless BoringWidth is above the threshold, in
            ' which case each graph takes BoringWidth.
            Dim finGraphWidth As Integer = BinaryResources.GetInt(44)
            If BoringWidth > BinaryResources.GetInt(1) Then
                finGraphWidth = BoringWidth
            End If


            ' Pixel size of the full project extent. It is passed to the legend as the width and
            ' height it positions itself within.
            Dim w As Integer = (lo_PROJ.ProjectInfo.Right - lo_PROJ.ProjectInfo.Left) * ds.XScale
            Dim h As Integer = (lo_PROJ.ProjectInfo.Top - lo_PROJ.ProjectInfo.Bottom) * ds.YScale
            ' The x cursor starts at the BoringCount argument, which is used here as a pixel
            ' position.
            Dim DistanceBetweenTests As Integer = BoringCount
            Dim graphSeparator As Integer = BinaryResources.GetInt(54)

            Dim nb As Integer = lo_PROJ.BoringIndex
            ' Shifts the plot top down by the gap between the frame's Ymax and the reference layer
            ' elevation of boring nb. lo_PROJ.BoringIndex must therefore index bor, and that
            ' boring must have layers.
            Dim DrawTop2 As Integer = DrawTop + (ds.Ymax - bor(nb).Layers(BinaryResources.GetInt(0)).EL) * ds.YScale
            If ShowCurve1 = True Then
                ' This first graph passes its own resource graphMax, while the later graphs share
                ' another. DrawLeyend and kn reach DrawDepthGraph as its axis-shift and
                ' category-filter arguments.
                DrawDepthGraph(pG, finGraphWidth, pc, BinaryResources.GetInt(16), nb, DataSeriesSettings, ds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, DistanceBetweenTests, DrawTop2, DrawTop, lo_PROJ.ProjectInfo, titleFont, leyendFont,
                            DrawLeyend, kn, BinaryResources.GetDouble(88))

                ' Each drawn graph moves the cursor right, so a cleared flag leaves no gap in the
                ' strip.
                DistanceBetweenTests += finGraphWidth + graphSeparator
            End If

            If ShowDensityCurve = True Then
                DrawDepthGraph(pG, finGraphWidth, pc, BinaryResources.GetInt(3), nb, DataSeriesSettings, ds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, DistanceBetweenTests, DrawTop2, DrawTop, lo_PROJ.ProjectInfo, titleFont, leyendFont,
                            DrawLeyend, kn, BinaryResources.GetDouble(3))
                DistanceBetweenTests += finGraphWidth + graphSeparator
            End If
            If ShowFrictionCurve = True Then
                DrawDepthGraph(pG, finGraphWidth, pc, BinaryResources.GetInt(1), nb, DataSeriesSettings, ds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, DistanceBetweenTests, DrawTop2, DrawTop, lo_PROJ.ProjectInfo, titleFont, leyendFont,
                            DrawLeyend, kn, BinaryResources.GetDouble(3))

                DistanceBetweenTests += finGraphWidth + graphSeparator
            End If

            If SectionTables = True Then
                DrawDepthGraph(pG, finGraphWidth, pc, BinaryResources.GetInt(0), nb, DataSeriesSettings, ds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, DistanceBetweenTests, DrawTop2, DrawTop, lo_PROJ.ProjectInfo, titleFont, leyendFont,
                            DrawLeyend, kn, BinaryResources.GetDouble(3))
                DistanceBetweenTests += finGraphWidth + graphSeparator
            End If



            If ShowElasticityCurve = True Then
                DrawDepthGraph(pG, finGraphWidth, pc, BinaryResources.GetInt(15), nb, DataSeriesSettings, ds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, DistanceBetweenTests, DrawTop2, DrawTop, lo_PROJ.ProjectInfo, titleFont, leyendFont,
                            DrawLeyend, kn, BinaryResources.GetDouble(3))
                DistanceBetweenTests += finGraphWidth + graphSeparator

            End If

            If ShowCurve2 = True Then
                DrawDepthGraph(pG, finGraphWidth, pc, BinaryResources.GetInt(17), nb, DataSeriesSettings, ds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, DistanceBetweenTests, DrawTop2, DrawTop, lo_PROJ.ProjectInfo, titleFont, leyendFont,
                            DrawLeyend, kn, BinaryResources.GetDouble(3))
                DistanceBetweenTests += finGraphWidth + graphSeparator
            End If


            If ShowCurve3 = True Then
                DrawDepthGraph(pG, finGraphWidth, pc, BinaryResources.GetInt(18), nb, DataSeriesSettings, ds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, DistanceBetweenTests, DrawTop2, DrawTop, lo_PROJ.ProjectInfo, titleFont, leyendFont,
                            DrawLeyend, kn, BinaryResources.GetDouble(3))
                DistanceBetweenTests += finGraphWidth + graphSeparator
            End If

            If ShowCurve4 = True Then
                DrawDepthGraph(pG, finGraphWidth, pc, BinaryResources.GetInt(19), nb, DataSeriesSettings, ds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, DistanceBetweenTests, DrawTop2, DrawTop, lo_PROJ.ProjectInfo, titleFont, leyendFont,
                            DrawLeyend, kn, BinaryResources.GetDouble(3))
                DistanceBetweenTests += finGraphWidth + graphSeparator
            End If

            If ShowCurve5 = True Then
                DrawDepthGraph(pG, finGraphWidth, pc, BinaryResources.GetInt(20), nb, DataSeriesSettings, ds, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, DistanceBetweenTests, DrawTop2, DrawTop, lo_PROJ.ProjectInfo, titleFont, leyendFont,
                            DrawLeyend, kn, BinaryResources.GetDouble(3))
                DistanceBetweenTests += finGraphWidth + graphSeparator
            End If
            ' The legend is drawn after the graphs, so it paints over anything beneath its box.
            If ShowLegend = True Then
                'Draw only the legend for these series
                Dim mygraphWidth As Integer = DefaultLegendWidth
                ' A caller-supplied graphWidth at or above the threshold replaces the default
                ' legend value.
                If graphWidth >= BinaryResources.GetInt(1) Then
                    mygraphWidth = graphWidth
                End If
                ' The argument order remaps the values: DrawBottom becomes the legend's StartEL,
                ' DrawTop its TOP_Drawing, and w and h its width and height. mygraphWidth becomes
                ' the placement selector that DrawLegendBase switches on.
                DrawLegendFull(pG, pc, DrawBottom, DrawTop, ds, DataSeriesSettings,
                                    w, h, mygraphWidth)
            End If
        End Sub

        ''' <summary>
        ''' Builds the legend entry list. It gathers the unique equation ids of the layers, removes
        ''' ids from families whose Show flag is cleared, and converts the rest to positions in
        ''' EquationIds before drawing. An empty list at either stage draws nothing.
        ''' </summary>
        Shared Sub DrawLegendFull(
            ByRef pG As System.Drawing.Graphics,
            ByRef lo_LAYER As List(Of SoilSetRegistry.SoilEstimationSet),
            ByRef StartEL As Integer,
            ByRef TOP_Drawing As Integer,
            ByRef MyDS As GraphDrawing2.GraphSettings,
            ByRef DSETS As List(Of GraphDrawing2.SeriesStyle),
            ByRef BoringDrawingWidth As Integer,
            ByRef DrawingHeight As Integer,
            ByRef listLegendAxis As Integer)
            Dim listOfEquationIndices As New List(Of Integer)
            listOfEquationIndices = SetListOfEquations(lo_LAYER)

            'set the ListOfEquations 
            If listOfEquationIndices.Count = 0 Then Exit Sub

' Removing from a List inside For Each makes the enumerator throw on its next step. Each removal
' therefore jumps back here and rescans from the beginning, and the loop ends only after a full
' pass with no removal.
Test:
            For Each LegSer In listOfEquationIndices
                ' Each family test asks ReferenceData.EquationCatalog for that family's id list.
                ' An id in several families is removed as soon as any one of their flags is
                ' cleared.
                If Not ShowFrictionCurve AndAlso ReferenceData.EquationCatalog.ReturnListOfFrictionEquations().Contains(LegSer) Then
                    listOfEquationIndices.Remove(LegSer)
                    GoTo Test
                End If

                If Not ShowDensityCurve AndAlso ReferenceData.EquationCatalog.ReturnListOfDensityEquations().Contains(LegSer) Then
                    listOfEquationIndices.Remove(LegSer)
                    GoTo Test
                End If

                If Not SectionTables AndAlso ReferenceData.EquationCatalog.ReturnListOfSuEquations().Contains(LegSer) Then
                    listOfEquationIndices.Remove(LegSer)
                    GoTo Test
                End If

                If Not ShowElasticityCurve AndAlso ReferenceData.EquationCatalog.ReturnListOfElasticityEquations().Contains(LegSer) Then
                    listOfEquationIndices.Remove(LegSer)
                    GoTo Test
                End If
            Next LegSer

            If listOfEquationIndices.Count = 0 Then Exit Sub

            ' IndexOf returns -1 for an id missing from EquationIds. Only positions at or above
            ' the resource threshold are kept. Those positions index DSETS, so EquationIds and
            ' DataSeriesSettings must come from the same SetDSETS call.
            Dim listOFDisplayIndices As New List(Of Integer)
            For Each SeriesID In listOfEquationIndices
                Dim legendOrder As Integer = EquationIds.IndexOf(SeriesID)
                If legendOrder >= BinaryResources.GetInt(1) Then listOFDisplayIndices.Add(legendOrder)
            Next
            DrawLegendBase(pG, StartEL, TOP_Drawing, MyDS, DSETS, BoringDrawingWidth, DrawingHeight, listOFDisplayIndices, listLegendAxis)
        End Sub

        ''' <summary>
        ''' Sizes a legend box from the widest series title, places it according to listLegendAxis,
        ''' and draws a white filled, outlined box. Inside it goes one row per series: its marker
        ''' drawn with the series style, then its title.
        ''' </summary>
        Shared Sub DrawLegendBase(
            ByRef pG As System.Drawing.Graphics,
            ByVal StartEL As Integer,
            ByVal TOP_Drawing As Integer,
            ByRef ds As GraphDrawing2.GraphSettings,
            ByRef DSETS As List(Of GraphDrawing2.SeriesStyle),
            ByRef BoringDrawingWidth As Integer,
            ByRef DrawingHeight As Integer,
            ByRef listLegendSeries As List(Of Integer),
            ByRef listLegendAxis As Integer)

            Dim pn As New Pen(Color.Black)
            Dim fontLEYEND As New Font("fontTitleCORE", BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
            Dim brs As New SolidBrush(Color.Black)
            Dim brs2 As New SolidBrush(Color.White)

            ' SERCount is the last loop bound, derived from the count of positions passed in.
            Dim SERCount As Integer = listLegendSeries.Count - BinaryResources.GetInt(0)

            Dim LegendWidth As Integer = BinaryResources.GetInt(1)
            For ser As Integer = BinaryResources.GetInt(1) To SERCount Step BinaryResources.GetInt(0)
                ' The box is as wide as the widest measured title plus padding. Titles are
                ' measured in UnitConversions.TitleFont, the same font used to draw them.
                LegendWidth = Math.Max(LegendWidth, pG.MeasureString(DSETS(listLegendSeries(ser)).Title, UnitConversions.TitleFont).Width + BinaryResources.GetFloat(19))
            Next

            ' A resource minimum width applies even when every title is short.
            LegendWidth = Math.Max(LegendWidth, BinaryResources.GetInt(290))

            ' Height grows with the series count times the title font's line height and a row
            ' factor, plus fixed padding. The same row factor advances each row below, so the rows
            ' fit the box.
            Dim LegendHeight As Integer = (SERCount + BinaryResources.GetInt(0)) * UnitConversions.TitleFont.GetHeight(pG) * BinaryResources.GetDouble(51) + BinaryResources.GetDouble(85)

            Dim LeggX As Integer
            Dim LeggY As Integer
            ' Only selector values 0 and 3 set a position. Any other value leaves LeggX and LeggY
            ' at the Integer default of 0, so the box is drawn at the surface origin.
            Select Case listLegendAxis
                Case 0
                    ' Right-aligns the box inside the drawing width, inset by a margin, for both
                    ' selectors.
                    LeggX = StartEL + BoringDrawingWidth - LegendWidth - BinaryResources.GetInt(54)
                    ' DrawCurve chooses between a position measured from the top edge and one
                    ' beyond the drawing height. Selector 3 mirrors this, so the box's own height
                    ' is subtracted.
                    If ds.DrawCurve Then
                        LeggY = TOP_Drawing + BinaryResources.GetInt(290)
                    Else
                        LeggY = TOP_Drawing + (DrawingHeight - TOP_Drawing) + BinaryResources.GetInt(21)
                    End If
                Case 3
                    LeggX = StartEL + BoringDrawingWidth - LegendWidth - BinaryResources.GetInt(54)
                    If ds.DrawCurve Then
                        LeggY = TOP_Drawing + DrawingHeight - BinaryResources.GetInt(290) - LegendHeight
                    Else
                        LeggY = TOP_Drawing - LegendHeight - BinaryResources.GetInt(21)
                    End If

            End Select

            ' The outline pen width is set before the box is drawn. pn is later reassigned to the
            ' series pens inside the loop.
            pn.Width = BinaryResources.GetFloat(2)
            pG.FillRectangle(brs2, LeggX, LeggY, LegendWidth, LegendHeight)
            pG.DrawRectangle(pn, LeggX, LeggY, LegendWidth, LegendHeight)

            ' lx is the marker x, tx the title x, and ly the current row's top. Markers are drawn
            ' a few pixels lower than ly so they sit beside their text.
            Dim lx As Integer = LeggX + BinaryResources.GetInt(26)
            Dim ly As Integer = LeggY + BinaryResources.GetInt(16)

            Dim tx As Integer = LeggX + BinaryResources.GetInt(71)

            Dim seri As Integer
            For ser As Integer = BinaryResources.GetInt(1) To SERCount Step BinaryResources.GetInt(0)
                seri = listLegendSeries(ser)
                ' Each row uses the DSETS entry at the stored position, so every position must be
                ' within DSETS.
                pn = DSETS(seri).LinePen
                GraphDrawing2.DrawSimpleMark(pG, lx, ly + BinaryResources.GetInt(16),
                                  DSETS(seri).LineWidth,
                               DSETS(seri).UseBackColor,
                               DSETS(seri).MarkerSize,
                               DSETS(seri).LinePen,
                               DSETS(seri).FillBrush,
                               Nothing)
                pG.DrawString(DSETS(seri).Title, UnitConversions.TitleFont, brs, tx + BinaryResources.GetInt(16), ly)

                ' Steps down by the same line height times row factor used to size the box.
                ly = ly + UnitConversions.TitleFont.GetHeight(pG) * BinaryResources.GetDouble(51)
            Next
        End Sub
        ''' <summary>
        ''' Must run before any drawing routine reads the shared lists. Both lists are built from
        ''' the same lo_LAYER, so position k of EquationIds describes style k of DataSeriesSettings.
        ''' </summary>
        Shared Sub SetDSETS(ByRef lo_LAYER As List(Of SoilSetRegistry.SoilEstimationSet))
            DataSeriesSettings = SetDataSeriesSettings(lo_LAYER)
            EquationIds = SetListOfEquations(lo_LAYER)
        End Sub
        ''' <summary>
        ''' Builds one SeriesStyle per unique equation id, in list order. Each id gets a title from
        ''' the catalog, a pen colour chosen by which resource-bounded id range it falls in, a line
        ''' width derived from its offset within that range, and a fill colour. It returns Nothing
        ''' rather than an empty list when there are no equations.
        ''' </summary>
        Shared Function SetDataSeriesSettings(ByRef lo_LAYER As List(Of SoilSetRegistry.SoilEstimationSet)) As List(Of GraphDrawing2.SeriesStyle)

            Dim equations As New List(Of Integer)
            equations = SetListOfEquations(lo_LAYER)

            If equations.Count = 0 Then Return Nothing
            Dim DSETS As New List(Of GraphDrawing2.SeriesStyle)
            ' tds is declared once and filled field by field on each pass. A field not assigned in
            ' a pass keeps the value from the previous equation.
            Dim tds As GraphDrawing2.SeriesStyle

            Dim j As Integer
            Dim aII As Integer
            For Each aII In equations
                tds.Title = ReferenceData.EquationCatalog.ReturnReferenceDescription(aII)

                tds.UseBackColor = BinaryResources.GetInt(0) <> 0
                tds.MarkerSize = BinaryResources.GetInt(21)

                ' The branches are tried in order, each pairing two resource bounds with a colour
                ' and setting j to that range's base id. If no branch matches, the pen colour and
                ' j carry over from the previous equation, or from their defaults on the first
                ' one.
                If If(aII < BinaryResources.GetInt(2255), 1, 0) = BinaryResources.GetInt(1) And If(aII > BinaryResources.GetInt(3434), 1, 0) = BinaryResources.GetInt(1) Then
                    tds.BackColor = BlueColor 'Blue
                    tds.LinePen = New Drawing.Pen(BlueColor)
                    j = BinaryResources.GetInt(2255)


                ElseIf If(aII < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(aII > BinaryResources.GetInt(848), 1, 0) = BinaryResources.GetInt(1) Then
                    tds.BackColor = DarkOrangeColor 'Orange
                    tds.LinePen = New Drawing.Pen(DarkOrangeColor)
                    j = BinaryResources.GetInt(1)

                ElseIf If(aII < BinaryResources.GetInt(1381), 1, 0) = BinaryResources.GetInt(1) And If(aII > BinaryResources.GetInt(3332), 1, 0) = BinaryResources.GetInt(1) Then
                    tds.BackColor = RedColor 'Red
                    tds.LinePen = New Drawing.Pen(RedColor)
                    j = BinaryResources.GetInt(1381)


                ElseIf If(aII < BinaryResources.GetInt(3809), 1, 0) = BinaryResources.GetInt(1) And If(aII > BinaryResources.GetInt(3820), 1, 0) = BinaryResources.GetInt(1) Then
                    tds.BackColor = DarkGreenColor 'Green
                    tds.LinePen = New Drawing.Pen(DarkGreenColor)
                    j = BinaryResources.GetInt(3809)

                ElseIf If(aII < BinaryResources.GetInt(2258), 1, 0) = BinaryResources.GetInt(1) And If(aII > BinaryResources.GetInt(3821), 1, 0) = BinaryResources.GetInt(1) Then
                    tds.BackColor = DarkBlueColor
                    tds.LinePen = New Drawing.Pen(DarkBlueColor)
                    j = BinaryResources.GetInt(3822)

                ElseIf aII = BinaryResources.GetInt(3811) Then
                    tds.BackColor = DarkMagentaColor
                    tds.LinePen = New Drawing.Pen(DarkMagentaColor)
                    j = BinaryResources.GetInt(3814)

                ElseIf If(aII < BinaryResources.GetInt(3813), 1, 0) = BinaryResources.GetInt(1) And If(aII > BinaryResources.GetInt(3823), 1, 0) = BinaryResources.GetInt(1) Then
                    tds.BackColor = MagentaColor
                    tds.LinePen = New Drawing.Pen(MagentaColor)
                    j = BinaryResources.GetInt(3811)

                End If
                ' The id's distance from its range base, adjusted by a resource amount, drives
                ' both the line width and the colour index below.
                tds.LineWidth = aII - j + BinaryResources.GetInt(0)


                ' Reduces the width by x - Int(x/m)*m, which is x modulo m for positive values.
                ' With m = 10, for example, 23 becomes 23 - 2*10 = 3.
                tds.LineWidth = tds.LineWidth - Int(tds.LineWidth / BinaryResources.GetDouble(94)) * BinaryResources.GetDouble(94)
                ' Widths above the resource limit are replaced by a resource value.
                If tds.LineWidth > BinaryResources.GetInt(18) Then tds.LineWidth = BinaryResources.GetInt(0)
                If tds.LineWidth = 0 Then
                    tds.LineWidth = BinaryResources.GetInt(0)
                End If


                Dim n As Integer = aII - j + BinaryResources.GetInt(0)

                ' BackColor is overwritten with the known colour numbered by the id's offset. The
                ' fill brush uses that colour, while LinePen keeps the range colour chosen above.
                tds.BackColor = Drawing.Color.FromKnownColor(n)
                tds.FillBrush = New SolidBrush(tds.BackColor)

                DSETS.Add(tds)
            Next aII
            Return DSETS
        End Function

        ''' <summary>
        ''' Concatenates every layer's GeneralTypes and removes duplicates with
        ''' GeometryHelpers.ListRemoveDuplicates. An empty lo_LAYER yields an empty list. The order
        ''' of the result defines the series positions that styles and points are matched by.
        ''' </summary>
        Shared Function SetListOfEquations(ByRef lo_LAYER As List(Of SoilSetRegistry.SoilEstimationSet)) As List(Of Integer)
            Dim eqs As New List(Of Integer)
            For Each myL As SoilSetRegistry.SoilEstimationSet In lo_LAYER
                eqs.AddRange(myL.GeneralTypes)
            Next
            GeometryHelpers.ListRemoveDuplicates(eqs)
            Return eqs
        End Function


        ''' <summary>
        ''' Draws one depth graph for property qPropertyIndex. The X range comes from the extremes
        ''' of the distribution sets for that property, snapped to the property's standard division
        ''' and adjusted per property. The X axis is then drawn, and points from each set that
        ''' passes the filter are plotted. The depth scale comes from ds, so the graph shares its
        ''' vertical layout with the caller's other graphs.
        ''' </summary>
        Shared Sub DrawDepthGraph(
            ByRef pG As System.Drawing.Graphics,
            ByRef WinWidth As Integer,
            ByRef ptitles As List(Of SoilSetRegistry.SoilEstimationSet),
            ByRef qPropertyIndex As Integer,
            ByRef boringIndex As Integer,
            ByRef DSETS As List(Of GraphDrawing2.SeriesStyle),
            ByRef ds As GraphDrawing2.GraphSettings,
            ByRef ds2 As Boolean,
            ByVal showLegendGraph As Boolean,
            ByRef DrawLeft As Integer,
            ByRef DrawTop As Integer,
            ByRef TOP_Drawing As Integer,
            ByRef op3 As ProjectInfoHelper.ProjectInfo2,
            ByRef titleFont As Font,
            ByRef leyendFont As Font,
            ByRef fncCurrentResultScale As Integer,
            ByRef graphWidth As Integer,
            Optional graphMax As Double = -1)

            Dim DepthDistributionLegendDSET As New List(Of Integer)

            DepthDistributionLegendDSET = SetListOfEquations(ptitles)
            ' Points are matched to styles by equation id, so layers without equations draw
            ' nothing, not even an axis.
            If DepthDistributionLegendDSET.Count = 0 Then Exit Sub

            Dim currentBorIndex As Integer = boringIndex
            ' Legend mode passes -1 as the boring index to the limit searches below.
            If showLegendGraph = True Then currentBorIndex = -1
            Dim MaxEl As Double = ReturnMaximumGraphLimit(ptitles, qPropertyIndex, currentBorIndex)
            Dim MinEL As Double = ReturnMinGraphLimit(ptitles, qPropertyIndex, currentBorIndex)
            Dim StandardSeparation As Double = SoilSetRegistry.ParameterSet.ReturnStandardDivisionValue(qPropertyIndex, op3)

            ' Rounds the maximum down to whole divisions, then adds a resource count of divisions.
            ' With a division of 10, 47 first becomes 4 divisions before that count is added and
            ' multiplied back.
            MaxEl = (Int(MaxEl / StandardSeparation) + BinaryResources.GetDouble(9)) * StandardSeparation
            ' Floors the minimum to a division. Since Int floors, 23 with a division of 10 gives
            ' 20, and -23 gives Int(-2.3)*10 = -30.
            MinEL = Int(MinEL / StandardSeparation) * StandardSeparation



            'Set Graph Values
            Select Case qPropertyIndex
                ' Per-property adjustments of the snapped range. Case 0 and case 2 only lower the
                ' minimum toward a floor, the listed fixed cases replace it, and case 8 also
                ' raises the maximum to at least a resource value.
                Case 0
                    MinEL = Math.Min(MinEL, BinaryResources.GetDouble(195))
                Case 5
                    MinEL = BinaryResources.GetDouble(8)
                Case 6
                    MinEL = BinaryResources.GetDouble(8)
                Case 7
                    MinEL = BinaryResources.GetDouble(8)
                Case 2
                    Dim relSuScale As Double = BinaryResources.GetDouble(88)
                    If op3.UnitSystem > BinaryResources.GetInt(0) Then
                        relSuScale = BinaryResources.GetDouble(96)
                        ' For a non-base unit system the case-2 floor is scaled by the ratio of
                        ' CohesionCoefficient between two entries of UnitConversions.MaterialTable
                        ' chosen by the unit system.
                        relSuScale *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).CohesionCoefficient / UnitConversions.MaterialTable(op3.UnitSystem - BinaryResources.GetInt(0)).CohesionCoefficient
                    End If
                    MinEL = Math.Min(MinEL, relSuScale)
                Case 8
                    MinEL = BinaryResources.GetDouble(9)
                    MaxEl = Math.Max(MaxEl, BinaryResources.GetDouble(11))
                Case 9
                    MinEL = BinaryResources.GetDouble(8)

            End Select

            ' Runs after the property overrides, so a maximum equal to this resource value is
            ' replaced whichever case produced it.
            If MaxEl = BinaryResources.GetDouble(8) Then
                MaxEl = BinaryResources.GetDouble(9)
            End If
            Dim graphDS As GraphDrawing2.GraphSettings = ds
            With graphDS
                .Xmin = MinEL
                .Xmax = MaxEl
                ' graphMax defaults to -1. Only a value above the resource threshold overrides the
                ' computed maximum, and it is applied before XScale, so the scale follows it.
                If graphMax > BinaryResources.GetDouble(8) Then .Xmax = graphMax
                ' Pixels per unit across the graph width. For example, width 200 over a span of 0
                ' to 50 gives 4 pixels per unit. Xmax must differ from Xmin, because the span is
                ' the divisor.
                .XScale = WinWidth / (.Xmax - .Xmin)
                .ShowPoints = BinaryResources.GetInt(0) <> 0
                .FramePen = New Pen(Color.Black)
                .ShowFill = BinaryResources.GetInt(0) <> 0
                .AbsoluteLabels = BinaryResources.GetInt(0) <> 0

                ' MinValue and MaxValue are tied to the property's standard division. MaxValue is
                ' a fraction of it, except for property 0, which sets its own value below.
                .MinValue = StandardSeparation
                .MaxValue = StandardSeparation / BinaryResources.GetDouble(11)

                .FramePen = New Pen(Color.Black)
                .FramePen.Width = BinaryResources.GetFloat(0)
                .ShowGrid = BinaryResources.GetInt(1) <> 0
                .MinorGridPen = New Pen(Color.DarkGray)
                .MinorGridPen.Width = BinaryResources.GetFloat(0)
                .ZeroLinePen = New Pen(Color.LightGray)
                .ZeroLinePen.Width = BinaryResources.GetFloat(0)
                .MajorGridPen = New Pen(Color.LightGray)
                .MajorGridPen.Width = BinaryResources.GetFloat(0)
                .TickPen = New Pen(Color.DarkGray)

                .TickPen.Width = BinaryResources.GetFloat(0)
                .PlotWidth = BinaryResources.GetInt(19)
                .PlotHeight = BinaryResources.GetInt(21)


                If qPropertyIndex = 0 Then
                    .MaxValue = BinaryResources.GetDouble(9)
                End If

                .XLabel = SoilSetRegistry.ParameterSet.ReturnDescription(qPropertyIndex, op3)
                ' The axis is drawn above DrawTop, raised by a resource margin plus
                ' fncCurrentResultScale, so that argument shifts the axis vertically.
                GraphDrawing2.DrawXAxis(pG, DrawLeft, DrawTop - BinaryResources.GetInt(37) - fncCurrentResultScale, graphDS, titleFont, leyendFont)
            End With

            ' Every distribution set of every layer is visited. ss starts from one resource flag
            ' and switches to another when the set's ParameterType differs from qPropertyIndex,
            ' and points are drawn only when ss ends True.
            For Each pvall In ptitles
                For Each vl As SoilSetRegistry.DistributionSet In pvall.DistributionSets
                    Dim ss As Boolean = BinaryResources.GetInt(0) <> 0
                    If vl.ParameterType <> qPropertyIndex Then ss = BinaryResources.GetInt(1) <> 0
                    If ss Then
                        ' ds2 selects the plotting mode of DrawDepthGraphPointGraph. graphWidth
                        ' arrives there as its category filter.
                        DrawDepthGraphPointGraph(vl, DepthDistributionLegendDSET, ds2, boringIndex, pG,
                                       DSETS, graphDS, DrawLeft, DrawTop, TOP_Drawing, graphWidth)
                    End If
                Next vl
            Next pvall
        End Sub

        ''' <summary>
        ''' Largest limit over all layers. RET starts at the Double default of 0, so the result is
        ''' never negative, and an empty list gives 0.
        ''' </summary>
        Shared Function ReturnMaximumGraphLimit(ByRef pl As List(Of SoilSetRegistry.SoilEstimationSet), ByRef DistPropertyIndex As Integer, ByRef boringIndex As Integer) As Double
            Dim RET As Double

            For Each pvall In pl
                RET = Math.Max(RET, ReturnMaximumGraphLimit(pvall.DistributionSets, DistPropertyIndex, boringIndex))
            Next pvall
            Return RET
        End Function

        ''' <summary>
        ''' For each set of the requested property, takes its Maximum and, when it has more ranges
        ''' than the threshold, the ValMax of the range counted back from the end by a resource
        ''' amount.
        ''' </summary>
        Shared Function ReturnMaximumGraphLimit(ByRef ps As List(Of SoilSetRegistry.DistributionSet), ByRef DistPropertyIndex As Integer, ByRef boringIndex As Integer) As Double
            Dim RET As Double
            For Each vl As SoilSetRegistry.DistributionSet In ps
                If vl.ParameterType = DistPropertyIndex Then
                    RET = Math.Max(RET, vl.Maximum)

                    If vl.Ranges.Count > BinaryResources.GetInt(1) Then
                        RET = Math.Max(RET, vl.Ranges(vl.Ranges.Count - BinaryResources.GetInt(0)).ValMax)
                    End If
                End If
            Next vl
            Return RET
        End Function
        ''' <summary>
        ''' RET starts at a resource sentinel. If no layer lowers it, the result is replaced by a
        ''' resource default, so an empty list does not return the sentinel.
        ''' </summary>
        Shared Function ReturnMinGraphLimit(ByRef pl As List(Of SoilSetRegistry.SoilEstimationSet), ByRef DistPropertyIndex As Integer, ByRef boringIndex As Integer) As Double
            Dim RET As Double = BinaryResources.GetDouble(2907)
            For Each pvall In pl
                RET = Math.Min(RET, ReturnMinimumGraphLimit(pvall.DistributionSets, DistPropertyIndex, boringIndex))
            Next pvall
            If RET = BinaryResources.GetDouble(2907) Then RET = BinaryResources.GetDouble(8)
            Return RET
        End Function
        ''' <summary>
        ''' Smallest Minimum or range ValMin among the sets of the requested property. bl is
        ''' assigned from a resource flag at each matching set, and when it is still False at the
        ''' end, RET is replaced by a resource default.
        ''' </summary>
        Shared Function ReturnMinimumGraphLimit(ByRef ps As List(Of SoilSetRegistry.DistributionSet), ByRef DistPropertyIndex As Integer, ByRef boringIndex As Integer) As Double
            Dim RET As Double = BinaryResources.GetDouble(462)
            Dim bl As Boolean
            For Each vl As SoilSetRegistry.DistributionSet In ps
                If vl.ParameterType = DistPropertyIndex Then
                    RET = Math.Min(RET, vl.Minimum)
                    bl = BinaryResources.GetInt(0) <> 0

                    If vl.Ranges.Count > BinaryResources.GetInt(1) Then
                        RET = Math.Min(RET, vl.Ranges(vl.Ranges.Count - BinaryResources.GetInt(0)).ValMin)
                    End If
                End If
            Next vl
            If bl = False Then RET = BinaryResources.GetDouble(8)
            Return RET
        End Function
        ''' <summary>
        ''' Plots one marker per point of a distribution set whose equation id is in
        ''' ListOfEquations, after the boring and category filters. The position of the id in
        ''' ListOfEquations selects the style in LE, so LE must be built in the same order. The two
        ''' branches differ only in how depth becomes y and in the path argument passed to the
        ''' marker.
        ''' </summary>
        Shared Sub DrawDepthGraphPointGraph(
                                          ByRef lLayer As SoilSetRegistry.DistributionSet,
                                          ByRef ListOfEquations As List(Of Integer),
                                          ByVal ShowAllPoints As Boolean,
                                          ByRef BoringIndex As Integer,
                                          ByRef pG As System.Drawing.Graphics,
                                          ByRef LE As List(Of GraphDrawing2.SeriesStyle),
                                          ByRef ds As GraphDrawing2.GraphSettings,
                                          ByRef DrawLeft As Integer,
                                          ByRef DrawTop As Integer,
                                          ByRef TopDraw As Integer,
                                          ByRef fncCurrentResultScale As Integer)
            Dim x As Integer
            Dim y As Integer
            Dim ser As Integer
            Dim markPath As Drawing2D.GraphicsPath = Nothing

            If ShowAllPoints = True Then
                For Each vl As SeriesTools.DataPoint In lLayer.Points
                    If ListOfEquations.Contains(vl.Mode) Then
                        Dim dr As Boolean = BinaryResources.GetInt(0) <> 0
                        ' dr starts from a resource flag. It is switched when BoringIndex passes
                        ' the threshold and differs from the point's boring, and again when
                        ' fncCurrentResultScale passes the threshold and differs from the point's
                        ' Category.
                        If BoringIndex >= BinaryResources.GetInt(1) AndAlso BoringIndex <> vl.BoringIndex Then dr = BinaryResources.GetInt(1) <> 0
                        If fncCurrentResultScale > BinaryResources.GetInt(1) AndAlso fncCurrentResultScale <> vl.Category Then dr = BinaryResources.GetInt(1) <> 0
                        If dr Then
                            ' Maps the value to pixels from the graph's left edge. For example,
                            ' DrawLeft 100, Xmin 0, XScale 4 and VAL 12.5 give x = 150.
                            x = DrawLeft + (vl.VAL - ds.Xmin) * ds.XScale
                            ' In this mode depth is the point's Thickness measured down from
                            ' DrawTop, not an elevation.
                            y = DrawTop + (vl.Thickness) * ds.YScale
                            ser = ListOfEquations.IndexOf(vl.Mode)
                            GraphDrawing2.DrawSimpleMark(pG,
                                                   x, y,
                                                   LE(ser).LineWidth,
                                                LE(ser).UseBackColor,
                                                LE(ser).MarkerSize, LE(ser).LinePen, LE(ser).FillBrush, markPath)

                            ' The rounded value is drawn to the right of the marker, shifted up by
                            ' a fraction of the font height so it sits level with the marker.
                            If ShowCurve6 Then 'Add Point value if required
                                Dim ndp As Double = Math.Round(vl.VAL, BinaryResources.GetInt(2))
                                pG.DrawString(ndp, UnitConversions.TitleFont, Brushes.Black, x + BinaryResources.GetInt(21), y - UnitConversions.TitleFont.Height / BinaryResources.GetDouble(11))
                            End If

                        End If
                    End If
                Next vl

            Else
                For Each vl As SeriesTools.DataPoint In lLayer.Points
                    If ListOfEquations.Contains(vl.Mode) Then
                        Dim dr As Boolean = BinaryResources.GetInt(0) <> 0
                        If BoringIndex >= BinaryResources.GetInt(1) AndAlso BoringIndex <> vl.BoringIndex Then dr = BinaryResources.GetInt(1) <> 0
                        If fncCurrentResultScale > BinaryResources.GetInt(1) AndAlso fncCurrentResultScale <> vl.Category Then dr = BinaryResources.GetInt(1) <> 0
                        If dr Then
                            x = DrawLeft + (vl.VAL - ds.Xmin) * ds.XScale
                            ' Depth is measured from the frame's Ymax down to the point's OffsetZ.
                            ' For example, TopDraw 50, Ymax 100, OffsetZ 92 and YScale 5 give y =
                            ' 90.
                            y = TopDraw + (ds.Ymax - vl.OffsetZ) * ds.YScale
                            ser = ListOfEquations.IndexOf(vl.Mode)
                            Dim pointPath As New Drawing2D.GraphicsPath

                            ' Unlike the other branch, this branch passes a fresh GraphicsPath for
                            ' every point instead of Nothing.
                            GraphDrawing2.DrawSimpleMark(pG, x, y, LE(ser).LineWidth, LE(ser).UseBackColor, LE(ser).MarkerSize, LE(ser).LinePen, LE(ser).FillBrush, pointPath)

                            If ShowCurve6 Then 'Add Point value if required
                                Dim ndp As Double = Math.Round(vl.VAL, BinaryResources.GetInt(2))
                                pG.DrawString(ndp, UnitConversions.TitleFont, Brushes.Black, x + BinaryResources.GetInt(21), y - UnitConversions.TitleFont.Height / BinaryResources.GetDouble(11))
                            End If

                        End If
                    End If
                Next vl
            End If


        End Sub


        ''' <summary>
        ''' Draws a histogram of one distribution set. Its bars come from the set's ranges and are
        ''' scaled by their share of the points, with each point stacked as a marker inside its bar.
        ''' The fitted curve, cumulative curve, mean line, ComputedValue line, and both X axes are
        ''' drawn on top, in that order. The X range is snapped to multiples of a step derived from
        ''' a range width.
        ''' </summary>
        Shared Sub DrawStatisticalDistributionSetGraph(ByRef pG As System.Drawing.Graphics,
                        ByRef pvall As SoilSetRegistry.DistributionSet,
                        ByRef graph_width As Integer,
                        ByRef graph_height As Integer,
                        ByRef WinLeft As Integer,
                        ByRef WinBottom As Integer,
                        ByRef penBorder As System.Drawing.Pen,
                        ByRef BrushBackgr As Drawing.Brush,
                        ByRef SYMBOL_FONT As Font,
                        ByRef VALUES_FONT As Font,
                        ByRef clsAxis As ProjectInfoHelper.ProjectInfo2)

            Dim val1 As Double
            Dim val As Double

            ' val1 starts at 0, so the X maximum is never below 0. val takes the set's Minimum as
            ' it is.
            val1 = Math.Max(val1, pvall.Maximum)
            val = pvall.Minimum

            Dim MaxPointCount As Integer
            Dim TotalPointCount As Integer

            MaxPointCount = Math.Max(MaxPointCount, pvall.PointCount)

            ' With a single set, the total equals pvall.PointCount. It is the divisor of every bar
            ' height, so a set with no points gives non-finite heights.
            TotalPointCount = TotalPointCount + pvall.PointCount


            Dim standardDeviation As Double
            'Sets the maximum and minimum values for X and Y axis
            Dim MyDS As New GraphDrawing2.GraphSettings
            With MyDS
                .PlotHeight = BinaryResources.GetInt(21)
                .MarginTop = BinaryResources.GetInt(19)
                .PlotWidth = BinaryResources.GetInt(21)
                .MarginLeft = BinaryResources.GetInt(19)
                .FramePen = Pens.Black
                .AxisPen = Pens.Black
                .ZeroLinePen = Pens.Black
                .TickPen = Pens.DarkGray

                .ShowGrid = BinaryResources.GetInt(0) <> 0
                .DrawCurve = BinaryResources.GetInt(0) <> 0
                .Ymax = BinaryResources.GetDouble(88)
                .Offset = BinaryResources.GetDouble(85)
                .Spacing = BinaryResources.GetDouble(11)
                .DrawCurve = BinaryResources.GetInt(0) <> 0

                .Ymin = BinaryResources.GetDouble(8)
                .Xmax = val1
                .Xmin = val
                .YLabel = TextDecoder.Decode("", 62534)
                .XLabel = pvall.ReturnQuickParameter() & TextDecoder.Decode("", 59264) & pvall.ReturnUnit(clsAxis)

                ' Despite its name, this holds the width of the range at a resource index. That
                ' range must exist, and both axis steps are derived from it.
                standardDeviation = pvall.Ranges(BinaryResources.GetInt(1)).ValMax - pvall.Ranges(BinaryResources.GetInt(1)).ValMin
                .MinValue = standardDeviation * BinaryResources.GetDouble(15)
                .MaxValue = standardDeviation


                ' Snaps the X range to MinValue steps, always adding one step above. With a step
                ' of 2, Xmax 9.3 becomes 8 + 2 = 10, Xmin 3.1 becomes 2, and an Xmax already at 10
                ' becomes 12.
                .Xmax = Int(.Xmax / .MinValue) * .MinValue + .MinValue
                .Xmin = Int(.Xmin / .MinValue) * .MinValue

                .ShowFill = BinaryResources.GetInt(0) <> 0
                .AbsoluteLabels = BinaryResources.GetInt(0) <> 0

                .ShowBorder = BinaryResources.GetInt(0) <> 0
                .ShowAxisNames = BinaryResources.GetInt(0) <> 0
            End With
            ' The scales are computed from the snapped X range and fixed Y range, and every pixel
            ' conversion below uses them.
            GraphDrawing2.SetDrawingScales(MyDS, graph_width, graph_height, BinaryResources.GetInt(1), BinaryResources.GetInt(1))

            'draw the distrib
            Dim WinTop As Integer = WinBottom + (MyDS.Ymax - MyDS.Ymin) * MyDS.YScale

            Dim elObj As SoilSetRegistry.ValueRange
            For Each elObj In pvall.Ranges

                ' Bar height is the range's share of all points times a resource multiplier. For
                ' example, Count 3 of 12 points is a share of 0.25 before the multiplier. Bars at
                ' or below the threshold are skipped, but their points are still marked.
                Dim BarHeight As Double = BinaryResources.GetInt(45) * elObj.Count / TotalPointCount
                If BarHeight > BinaryResources.GetDouble(8) Then
                    ' d and R are the pixel edges of the range, Y is the bar's top, and H runs
                    ' from Y down to WinTop.
                    Dim d As Integer = WinLeft + (elObj.ValMin - MyDS.Xmin) * MyDS.XScale
                    Dim R As Integer = WinLeft + (elObj.ValMax - MyDS.Xmin) * MyDS.XScale
                    Dim Y As Integer = WinBottom + (MyDS.Ymax - BarHeight) * MyDS.YScale
                    Dim W As Integer = R - d
                    Dim H As Integer = WinTop - Y


                    pG.FillRectangle(BrushBackgr, d, Y, W, H)
                    pG.DrawRectangle(penBorder, d, Y, W, H)

                    Dim text2 As String = Math.Round(BarHeight, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62534)
                    ' The label is centred on the bar by scaling the sum of the edges. Its
                    ' measured width is halved and its height plus a gap is subtracted, so the
                    ' text sits just above the bar.
                    Dim textLeft As Double = BinaryResources.GetDouble(17) * (d + R)
                    Dim textTop As Single = Y


                    Dim tr2 As SizeF
                    tr2 = pG.MeasureString(text2, UnitConversions.TitleFont)
                    Dim labelLeft As Integer = CInt(textLeft - tr2.Width / BinaryResources.GetFloat(2))
                    tr2 = pG.MeasureString(text2, UnitConversions.TitleFont)
                    Dim labelTop As Integer = CInt(textTop - tr2.Height - BinaryResources.GetFloat(3))


                    pG.DrawString(text2, UnitConversions.TitleFont, Brushes.Black, labelLeft, labelTop)


                End If

                ' zCount restarts for each range. Each point inside the range raises it, so
                ' successive markers climb by one point's share of the height.
                Dim zCount As Integer = BinaryResources.GetInt(1)
                Dim vl As SeriesTools.DataPoint

                For Each vl In pvall.Points
                    ' A point in several ranges is marked once in each of them.
                    If elObj.ValIsWithin(vl.VAL) Then
                        zCount = zCount + BinaryResources.GetInt(0)
                        BarHeight = BinaryResources.GetInt(45) * zCount / TotalPointCount
                        Dim cx As Integer = WinLeft + (vl.VAL - MyDS.Xmin) * MyDS.XScale
                        Dim cy As Integer = WinBottom + (MyDS.Ymax - BarHeight) * MyDS.YScale
                        GraphDrawing2.DrawSimpleMark(pG, cx, cy, BinaryResources.GetInt(15), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(17),
                                               Pens.Black, CType(Brushes.DarkRed, SolidBrush), Nothing)
                    End If
                Next vl
            Next elObj


            Dim standarDeviations As New Pen(Color.Black)
            ' The dash style comes from casting a resource integer to DashStyle. The same pen
            ' draws both curves.
            standarDeviations.DashStyle = CType(BinaryResources.GetInt(0), Drawing2D.DashStyle)


            ' The curves are painted after the bars so they stay visible above the fills.
            DrawNormalDistribution(pG, pvall, MyDS, WinLeft, WinBottom, standarDeviations)
            DrawCumulativeDistribution(pG, pvall, MyDS, WinLeft, WinBottom, standarDeviations)

            Dim meanPen As New Pen(Brushes.DarkGreen, BinaryResources.GetFloat(2))
            meanPen.DashStyle = CType(BinaryResources.GetInt(15), Drawing2D.DashStyle)
            ' Vertical mean line across the plot, with its label offset right of and below its
            ' bottom end.
            Dim ax As Integer = WinLeft + (pvall.Average - MyDS.Xmin) * MyDS.XScale
            Dim ay As Integer = WinBottom
            pG.DrawLine(meanPen, ax, WinTop, ax, ay)
            Dim text As String = TextDecoder.Decode("", 60697) & Math.Round(pvall.Average, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59264) & pvall.ReturnUnit(clsAxis)
            ax = ax + BinaryResources.GetInt(16)
            ay = ay + BinaryResources.GetInt(21)
            pG.DrawString(text, UnitConversions.TitleFont, Brushes.Black, ax, ay)

            'Now draw the limits
            meanPen = New Pen(Brushes.Red, BinaryResources.GetFloat(2))
            meanPen.DashStyle = CType(BinaryResources.GetInt(0), Drawing2D.DashStyle)
            ' The ComputedValue line is labelled with the rounded ConfidenceLevel and value. The
            ' label is shifted left by its own width plus a gap, so it ends just left of the line.
            ax = WinLeft + (pvall.ComputedValue - MyDS.Xmin) * MyDS.XScale
            ay = WinBottom
            pG.DrawLine(meanPen, ax, WinTop, ax, ay)
            text = Math.Round(pvall.ConfidenceLevel, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61002)
            text = text & Math.Round(pvall.ComputedValue, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59264) & pvall.ReturnUnit(clsAxis)
            ax = ax - (pG.MeasureString(text, UnitConversions.TitleFont).Width + BinaryResources.GetFloat(3))
            ay = ay + BinaryResources.GetInt(21)
            pG.DrawString(text, UnitConversions.TitleFont, Brushes.Black, ax, ay)
            ' The axes are drawn last, over the bars and lines. The bottom X axis is placed at
            ' WinTop.
            GraphDrawing2.DrawGraphAxes(pG, WinLeft, WinBottom, MyDS, VALUES_FONT, SYMBOL_FONT)

            GraphDrawing2.DrawXAxisBottom(pG, WinLeft, WinTop, MyDS, VALUES_FONT, SYMBOL_FONT)
        End Sub

        ''' <summary>
        ''' Draws the bars of several sets on one shared axis. Every bar height is scaled by the
        ''' total point count of all sets, so heights compare across sets. Unlike the single-set
        ''' overload, it draws the axes before the bars, does not snap the X range, and adds no
        ''' markers, curves or lines.
        ''' </summary>
        Shared Sub DrawStatisticalDistributionSetGraph(ByRef pG As System.Drawing.Graphics,
                                ByRef pvall As List(Of SoilSetRegistry.DistributionSet),
                                ByRef graph_width As Integer,
                                ByRef graph_height As Integer,
                                ByRef WinLeft As Integer,
                                ByRef WinBottom As Integer,
                                ByRef penBorder As System.Drawing.Pen,
                                ByRef BrushBackgr As Drawing.Brush,
                                ByRef SYMBOL_FONT As Font,
                                ByRef VALUES_FONT As Font,
                                ByRef clsAxis As ProjectInfoHelper.ProjectInfo2)

            Dim val1 As Double
            Dim val As Double
            Dim MaxPointCount As Integer
            Dim TotalPointCount As Integer
            Dim standardDeviation As Double


            ' val and val1 start at 0, so the shared X range always includes 0. For example, sets
            ' spanning 3 to 9 and 5 to 12 give 0 to 12.
            For Each vl As SoilSetRegistry.DistributionSet In pvall

                val1 = Math.Max(val1, vl.Maximum)
                val = Math.Min(val, vl.Minimum)
                MaxPointCount = Math.Max(MaxPointCount, vl.PointCount)
                TotalPointCount = TotalPointCount + vl.PointCount
            Next vl

            Dim MyDS As New GraphDrawing2.GraphSettings
            With MyDS
                .PlotHeight = BinaryResources.GetInt(21)
                .MarginTop = BinaryResources.GetInt(19)
                .PlotWidth = BinaryResources.GetInt(21)
                .MarginLeft = BinaryResources.GetInt(19)
                .FramePen = Pens.Black
                .AxisPen = Pens.Black
                .ZeroLinePen = Pens.Black
                .TickPen = Pens.DarkGray

                .ShowGrid = BinaryResources.GetInt(0) <> 0
                .DrawCurve = BinaryResources.GetInt(0) <> 0
                .Ymax = BinaryResources.GetDouble(88)
                .Offset = BinaryResources.GetDouble(85)
                .Spacing = BinaryResources.GetDouble(11)

                .Ymin = BinaryResources.GetDouble(8)
                .Xmax = val1
                .Xmin = val
                .YLabel = TextDecoder.Decode("", 63462)
                ' The label and the axis steps are taken from the set at a resource index, which
                ' must exist along with its range at a resource index.
                .XLabel = pvall(BinaryResources.GetInt(1)).ReturnQuickParameter() & TextDecoder.Decode("", 63595) & pvall(BinaryResources.GetInt(1)).ReturnUnit(clsAxis)
                standardDeviation = pvall(BinaryResources.GetInt(1)).Ranges(BinaryResources.GetInt(1)).ValMax - pvall(BinaryResources.GetInt(1)).Ranges(BinaryResources.GetInt(1)).ValMin
                .MinValue = standardDeviation * BinaryResources.GetDouble(15)
                .MaxValue = standardDeviation

            End With
            ' Scales are set before the axes are drawn, because the axes and all the bar positions
            ' use them.
            GraphDrawing2.SetDrawingScales(MyDS, graph_width, graph_height, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            GraphDrawing2.DrawGraphAxes(pG, WinLeft, WinBottom, MyDS, VALUES_FONT, SYMBOL_FONT)
            Dim WinTop As Integer = WinBottom + (MyDS.Ymax - MyDS.Ymin) * MyDS.YScale

            For Each vll As SoilSetRegistry.DistributionSet In pvall
                For Each elObj In vll.Ranges

                    ' The divisor is the combined count of all sets, so a set holding half the
                    ' points draws bars half as tall as it would alone.
                    Dim BarHeight As Double = BinaryResources.GetInt(45) * elObj.Count / TotalPointCount
                    If BarHeight > BinaryResources.GetDouble(8) Then
                        Dim Win_Left As Integer = WinLeft + (elObj.ValMin - MyDS.Xmin) * MyDS.XScale
                        Dim Win_Right As Integer = WinLeft + (elObj.ValMax - MyDS.Xmin) * MyDS.XScale
                        Dim Win_Top As Integer = WinBottom + (MyDS.Ymax - BarHeight) * MyDS.YScale
                        Dim Width As Integer = Win_Right - Win_Left
                        Dim Height As Integer = WinTop - Win_Top


                        pG.FillRectangle(BrushBackgr, Win_Left, Win_Top, Width, Height)
                        pG.DrawRectangle(penBorder, Win_Left, Win_Top, Width, Height)

                    End If
                Next elObj
            Next vll


        End Sub

        ''' <summary>
        ''' Draws the fitted curve as connected line segments. It starts at Xmin and steps by a
        ''' resource fraction of the X span for a resource number of samples, plotting
        ''' NormalDistributionY in graph Y units. A StandardDeviation equal to the resource value
        ''' skips the curve, which also keeps the sd divisor in NormalDistributionY from being used.
        ''' </summary>
        Shared Sub DrawNormalDistribution(ByRef pG As System.Drawing.Graphics,
                ByRef pvall As SoilSetRegistry.DistributionSet,
                ByRef MyDS As GraphDrawing2.GraphSettings,
                ByRef WinLeft As Integer,
                ByRef WinBottom As Integer,
                ByRef penBorder As System.Drawing.Pen)
            Dim y As Double
            Dim xo As Double = MyDS.Xmin
            Dim dx As Double = (MyDS.Xmax - MyDS.Xmin) / BinaryResources.GetDouble(88)
            If pvall.StandardDeviation <> BinaryResources.GetDouble(8) Then
                y = NormalDistributionY(xo, pvall.Average, pvall.StandardDeviation)
                Dim lx As Integer = WinLeft + (xo - MyDS.Xmin) * MyDS.XScale
                Dim ly As Integer = WinBottom + (MyDS.Ymax - y) * MyDS.YScale
                Dim rx As Integer
                Dim ry As Integer


                For i As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(45) Step BinaryResources.GetInt(0)
                    xo = xo + dx
                    y = NormalDistributionY(xo, pvall.Average, pvall.StandardDeviation)
                    rx = WinLeft + (xo - MyDS.Xmin) * MyDS.XScale
                    ry = WinBottom + (MyDS.Ymax - y) * MyDS.YScale

                    ' Each segment joins the previous sample to the new one, then the new point
                    ' becomes the start of the next segment.
                    pG.DrawLine(penBorder, lx, ly, rx, ry)
                    lx = rx
                    ly = ry

                Next i

            End If

        End Sub
        ''' <summary>
        ''' Draws the running total of the fitted distribution as connected segments. It starts with
        ''' the integral from a resource bound to Xmin, then adds the integral of each new slice
        ''' between the previous x and the next. The sum is scaled and capped at a resource maximum,
        ''' so the curve cannot rise past that level. It is skipped under the same StandardDeviation
        ''' test as the fitted curve.
        ''' </summary>
        Shared Sub DrawCumulativeDistribution(ByRef pG As System.Drawing.Graphics,
               ByRef pvall As SoilSetRegistry.DistributionSet,
               ByRef MyDS As GraphDrawing2.GraphSettings,
               ByRef WinLeft As Integer,
               ByRef WinBottom As Integer,
               ByRef penBorder As System.Drawing.Pen)
            If pvall.StandardDeviation <> BinaryResources.GetDouble(8) Then
                Dim y As Double
                Dim xo As Double = MyDS.Xmin
                Dim dx As Double = (MyDS.Xmax - MyDS.Xmin) / BinaryResources.GetDouble(88)
                y = StatisticsHelper.NORMAL_Integrate(xo, BinaryResources.GetDouble(8), pvall.Average, pvall.StandardDeviation, BinaryResources.GetInt(45)) * BinaryResources.GetDouble(88)
                Dim lx As Integer = WinLeft + (xo - MyDS.Xmin) * MyDS.XScale
                Dim ly As Integer = WinBottom + (MyDS.Ymax - y) * MyDS.YScale
                Dim rx As Integer
                Dim ry As Integer


                For i As Integer = BinaryResources.GetInt(0) To BinaryResources.GetInt(45) Step BinaryResources.GetInt(0)
                    Dim oldxo As Double = xo
                    xo = xo + dx
                    ' Only the new slice is integrated at each step, so y stays the cumulative
                    ' value without integrating again from the start.
                    y = y + StatisticsHelper.NORMAL_Integrate(xo, oldxo, pvall.Average, pvall.StandardDeviation, BinaryResources.GetInt(21)) * BinaryResources.GetDouble(88)
                    y = Math.Min(y, BinaryResources.GetDouble(2908))
                    rx = WinLeft + (xo - MyDS.Xmin) * MyDS.XScale
                    ry = WinBottom + (MyDS.Ymax - y) * MyDS.YScale

                    pG.DrawLine(penBorder, lx, ly, rx, ry)
                    lx = rx
                    ly = ry

                Next i

            End If

        End Sub

        ''' <summary>
        ''' r1 depends only on sd, so for one set it is constant across x. All the dependence on x
        ''' is in Z, the distance from the mean in units of a resource multiple of sd. The result is
        ''' r1 times the exponential of minus Z raised to a resource power.
        ''' </summary>
        Shared Function NormalDistributionY(ByRef x As Double, ByRef mean As Double, ByRef sd As Double) As Double
            Dim r1 As Double = BinaryResources.GetDouble(88) / Math.Sqrt(BinaryResources.GetDouble(397) * (sd ^ BinaryResources.GetDouble(11)))
            Dim Z As Double = (x - mean) / (BinaryResources.GetDouble(11) * sd)
            Return r1 * Math.Exp(-(Z ^ BinaryResources.GetDouble(11)))
        End Function

    End Class

End Module
