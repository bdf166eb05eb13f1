' Draws one stage of a design section as a cross-section picture: soil layers or borings, water,
' loads, piles or pile caps, side graphs, result legends, assumption and code tables, axes and the
' section name. UpdateExcavationStages first sizes the drawing area from the side-panel and
' bottom-table options, sets the shared GraphSettings scales, and derives load and transparency
' scales. It then paints each layer in a fixed order, so later layers cover earlier ones. Each
' layer sits in its own Try block whose exceptions are discarded, so a failing layer does not stop
' the layers after it.
Option Strict Off
Imports System.Math

Partial Module MOD_DesignSection

    ''' <summary>
    ''' DS is the section being drawn and MyN the stage index into DS.Stages. MyG is ByRef and is
    ''' changed here: its extents and scales are reset from DS.Geometry, so the caller sees the new
    ''' scales afterwards. Xo and Zo are the pixel origin of the graph. MyDrawMyResults is indexed
    ''' by fixed flag numbers chosen by the caller. When ConsiderYlims is True, y3Dmin and y3Dmax
    ''' replace the section's own view window for pile caps and lateral results.
    ''' </summary>
    Public Sub UpdateExcavationStages(ByRef DS As SummaryTableBuilder.DesignSection, ByRef g As Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyS As StageListHelpers.StageSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyN As Integer, ByVal Xo As Integer, ByVal Zo As Integer, ByVal ShowInfoOnSideB As Boolean, ByVal Show_AssumptionsInBottomB As Boolean, ByRef UseScreenFontsB As Boolean, ByRef MyDrawMyResults() As Boolean, ByRef DSindex As Integer, ByVal OptShowY As Boolean, Optional ByRef ConsiderYlims As Boolean = False, Optional ByRef y3Dmin As Double = 0.0, Optional ByRef y3Dmax As Double = 0.0)

        Dim Project = MOD_3D_Project.Project3D

        Dim Temp As Integer
        Dim GraphSpacing As Integer
        Dim ShowBoringTransparentB As Boolean
        Dim ShowBoringIndex As Integer
        Dim LoadTransparencyIndex As Integer

        ' These starting values are replaced by the results of the ModMain scale functions once
        ' MyG has its scales, so they only hold until then.
        Dim PileOffsetLoadScale As Double = 20
        Dim LoadScale_Base As Double = 20
        Dim LoadScale As Double = 20

        If DS.Geometry.UnitSystem >= 2 Then
            LoadScale_Base /= 40
        End If

        Dim LoadNote As String
        ' LoadY is the running vertical pixel position for the tables stacked on the right side;
        ' each table drawn there moves it down.
        Dim LoadY As Integer = Zo - 40
        Dim LoadFontFac As Integer = 7
        Dim Arrow_Location As New Point
        Dim Text_Location As New Point
        ' Starts at -1 and is raised once each time a ratio legend is drawn, so a value of 0 or
        ' more later means a legend is on the canvas.
        Dim ReANGLE As Integer = -1
        Dim LegendWidth = 80
        Dim HaveRightSideInfo As Boolean = False
        Dim HaveRightSideInfoReady As Boolean = False
        Dim SideInfoOffset = 180
        Dim ShowPressureLoad As Boolean = False
        Dim ShowLineOnRightSide As Boolean = False
        Dim LoadTextOnRightSide As Boolean = False

        Const ShowInfoB As Boolean = False
        Dim PlanGraph_Ycnt = 0

        Dim SectionGraphWidth = MyWidth
        Dim SectionGraphHeight = MyHeight

        Dim SideInfoWidth = 220

        ' These three fonts are owned by this method and disposed at the end, unless they are
        ' swapped for the shared screen fonts below.
        Dim SmallFont As Font = New System.Drawing.Font("Calibri", 6)

        Dim MediumFont As Font = New System.Drawing.Font("Calibri", 8)

        Dim LargeFont As New Font("Calibri", 10)


        ' The side panel is at least 220 pixels wide and grows if this reference string in
        ' MediumFont is wider.
        SideInfoWidth = Math.Max(SideInfoWidth, g.MeasureString("012345678910112131415161718202122232425", MediumFont).Width)

        ' With screen fonts the fonts just created are freed right away and the shared module
        ' fonts are used instead; the matching check at the end leaves those shared fonts
        ' undisposed.
        If UseScreenFontsB Then
            SmallFont.Dispose()
            MediumFont.Dispose()
            LargeFont.Dispose()
            SmallFont = MyFontSmall
            MediumFont = MyFontMedium
            LargeFont = MyFontLarge
        End If

        HaveRightSideInfo = False


        ' Without assumptions shown, the right-side panel is reserved when a soil code table or
        ' any of the listed result flags needs room. With assumptions shown, the graph width is
        ' narrowed at once, and the same flags are evaluated but only set HaveRightSideInfoReady.
        If Show_Assumptions = False Then

            If DS.Stages(MyN).SoilCode_Use Or DS.Stages(MyN).UseMultipleCodes Then
                HaveRightSideInfo = True
            End If

            If DS.Stages(MyN).UseReferenceFactors Then

                If MyDrawMyResults(12) Then
                    HaveRightSideInfoReady = True
                End If
                If MyDrawMyResults(11) Then
                    HaveRightSideInfoReady = True
                End If
                If MyDrawMyResults(16) Then
                    HaveRightSideInfoReady = True
                End If
                If MyDrawMyResults(17) Then
                    HaveRightSideInfoReady = True
                End If

                If MyDrawMyResults(15) Then
                    HaveRightSideInfoReady = True
                End If

            End If

            If DS.IsCalculated Then

                Dim Inc_Ratios As Boolean = False

                If MyDrawMyResults(25) Then
                    Inc_Ratios = True
                    HaveRightSideInfoReady = True
                End If
                ' Any ratio view switched on globally counts as right-side content in the same way
                ' as flag 25.
                If Show_Ratio_Combined Or Inc_Ratios Or Show_Ratio_Moment Or Show_Ratio_Shear Then
                    HaveRightSideInfoReady = True
                End If
            End If

            If HaveRightSideInfoReady Then
                HaveRightSideInfo = True
            End If
        Else
            SectionGraphWidth = CInt(MyWidth - SideInfoWidth - 40)

            If DS.Stages(MyN).UseReferenceFactors Then

                If MyDrawMyResults(12) Then
                    HaveRightSideInfoReady = True
                End If
                If MyDrawMyResults(11) Then
                    HaveRightSideInfoReady = True
                End If
                If MyDrawMyResults(16) Then
                    HaveRightSideInfoReady = True
                End If
                If MyDrawMyResults(17) Then
                    HaveRightSideInfoReady = True
                End If


                If MyDrawMyResults(15) Then
                    HaveRightSideInfoReady = True
                End If
            End If

            If DS.IsCalculated Then

                Dim Inc_Ratios As Boolean = False

                If MyDrawMyResults(25) Then
                    Inc_Ratios = True
                    HaveRightSideInfoReady = True
                End If
                If Show_Ratio_Combined Or Inc_Ratios Or Show_Ratio_Moment Or Show_Ratio_Shear Then
                    HaveRightSideInfoReady = True
                End If
            End If

        End If

        ' Example: MyWidth 1000 and SideInfoWidth 220 give a graph width of 760, so the side
        ' column below starts at x = 795.
        If HaveRightSideInfo Then
            SectionGraphWidth = CInt(MyWidth - SideInfoWidth - 20)
            LoadY = Text_Location.Y + 140
        End If

        Arrow_Location.X = SectionGraphWidth + 35
        Text_Location.X = Arrow_Location.X

        Text_Location.Y = Zo - 20
        ' Without side info the legends go inside the graph at its upper-right corner, and the
        ' full width is used for the section.
        If ShowInfoOnSideB = False Then
            SectionGraphWidth = MyWidth
            Text_Location.X = Xo + MyWidth - LegendWidth
            Text_Location.Y = Zo + 20
            ' Negating the width makes each later legend step leftward: from Xo + MyWidth - 80,
            ' the next one is placed 80 pixels further left.
            LegendWidth = -LegendWidth
            ShowLineOnRightSide = False
        End If

        ' Code tables drawn under the graph take 50 pixels of height, and bottom assumptions take
        ' another 20 pixels below.
        If DS.Stages(MyN).SoilCode_Use Or DS.Stages(MyN).UseMultipleCodes Then
            If ShowInfoOnSideB = False Then
                If Show_AssumptionsInBottomB Then SectionGraphHeight -= 50
            End If
        End If


        ' The plotted extents always come from the section geometry, with Top as Ymax and Bottom
        ' as Ymin, so the ground surface is at the upper edge.
        MyG.Xmax = DS.Geometry.Right
        MyG.Xmin = DS.Geometry.Left
        MyG.Ymax = DS.Geometry.Top
        MyG.Ymin = DS.Geometry.Bottom

        If ShowInfoOnSideB = False And Show_AssumptionsInBottomB Then SectionGraphHeight += -20

        ' The scales must be set here, before any drawing or load-scale call, because every later
        ' routine converts coordinates through MyG.XScale and MyG.YScale.
        SetDrawingScales(MyG, SectionGraphWidth + 60, SectionGraphHeight - Zo, 40, 50)

        ' Load and plate scales depend on the scales just set in MyG; the line-load scale is then
        ' enlarged by 25 percent.
        LoadScale_Base = ModMain.DetermineLoadDrawingScale(MyN, DS, MyG, False, True)
        PileOffsetLoadScale = ModMain.DeterminePlateLoadDrawingScale(MyN, DS, MyG)
        LoadScale = ModMain.DetermineLoadDrawingScale(MyN, DS, MyG, True, False) * 1.25

        ' When result axes are displayed both load scales drop to a third, which keeps arrows
        ' small next to the result plots.
        If ModMain.ResultAxesDisplayed(DS, MyN, DrawMyResults) Then
            LoadScale_Base /= 3
            LoadScale /= 3
        End If

        Dim ResultsShown As Boolean = ResultsAreShown(DS, MyN, MyDrawMyResults)

        ' Transparency is used only for a calculated section with the transparent-model option on.
        ' Example: level 60 gives boring transparency 60 and load transparency 35; any level below
        ' 25 gives load transparency 0.
        If DS.IsCalculated And ShowTransparentModel Then
            ShowBoringTransparentB = ResultsShown
            ShowBoringIndex = ShowTransparentLevel
            LoadTransparencyIndex = Max(ShowBoringIndex - 25, 0)
        End If

        Dim MakeExcavateTable As Boolean = False

        Try
            ' In custom-line mode with borings on the side, only the soil property table of the
            ' first surface line is drawn here, and it is skipped when a calculated stage shows
            ' toe safety factors. Otherwise borings are drawn under the layers.
            If ShowBoringOnSide And DS.UseCustomLineMode = True Then

                If Show_Soil_CF Then
                    If Not (DS.Stages(MyN).IsCalculated And Show_ToeFS = True) Then
                        Dim SS As SurfaceLine

                        SS = DS.SurfaceLines(0)

                        SS.DrawSoilPropertyTable(g, DS, MyN, Xo + 40, Zo + 30, DS.ProjectInfo, MyG, SmallFont, Color.White, Project.Sleeves)
                    End If
                End If

            Else
                DrawMyBorings(g, MyWidth, MyHeight, Project.Borings, MyG, DS.Geometry, Xo, Zo, MyN, DS, ShowBoringTransparentB, ShowBoringIndex, MediumFont, SmallFont, ShowBoringOnSide, MakeExcavateTable, Project.Sleeves)

            End If
        Catch ex As Exception

        End Try

        ' Layers built from boring data are drawn only outside custom-line mode; the custom-line
        ' branch below draws its own soil polygons and lines instead.
        If DS.UseCustomLineMode = False Then
            Try
                DrawLayers(g, MyWidth, MyHeight, DS.Stages(MyN), MyG, DS.Geometry, Xo, Zo, DS.BoringIndex, ShowBoringTransparentB, ShowBoringIndex, DS.UseRightWall, DS.ProjectInfo.Bottom, Project)
            Catch ex As Exception

            End Try


        End If

        Try
            If DS.UseCustomLineMode Then
                DrawCustomSoilLayers(g, MyG, DS.CurrentStage, DS, Xo, Zo, ShowBoringTransparentB, ShowBoringIndex)
                DrawCustomLayerLines(g, DS, MyG, Xo, Zo, MyFontSmall)
            End If

            ' Pore pressure lines are drawn in both modes, after the soil fill, so they stay
            ' visible over it.
            DrawPorePressureLines(g, DS, MyG, Xo, Zo, SmallFont, MyN)
        Catch ex As Exception

        End Try

        Try
            ' Borings are drawn again after the layers and pore pressure lines in every case
            ' except custom-line mode with borings on the side.
            If Not (ShowBoringOnSide And DS.UseCustomLineMode) Then
                DrawMyBorings(g, MyWidth, MyHeight, Project.Borings, MyG, DS.Geometry, Xo, Zo, MyN, DS, ShowBoringTransparentB, ShowBoringIndex, MediumFont, SmallFont, ShowBoringOnSide, MakeExcavateTable, Project.Sleeves)
            End If

        Catch ex As Exception

        End Try

        Try
            ' A negative CPTindex means no CPT record is linked, so no CPT graphs are drawn.
            If DS.CPTindex >= 0 Then
                Dim CPTcnt = 0
                Dim Xmax_LeftSide As Double
                If DS.Anchors3.Count > 0 Then
                    ' Xmax_LeftSide is the pixel room left of the first pile, or left of the
                    ' project's mid-width when there are no piles, less a 100-pixel margin.
                    Xmax_LeftSide = (DS.Anchors3(0).MyPile.X - MyG.Xmin) * MyG.XScale - 100 - Xo
                Else
                    Xmax_LeftSide = (0.5 * (DS.ProjectInfo.Right + DS.ProjectInfo.Left) - MyG.Xmin) * MyG.XScale - 100 - Xo
                End If
                ' When that room is under 140 pixels the CPT graphs shift by 60. Each further
                ' graph adds 65, so with the shift and all three enabled the offsets are 60
                ' (SBTN), 125, 190 and 255.
                If Xmax_LeftSide < 140 Then CPTcnt = 60
                If Show_CPT_SBTN Then Project.CptRecords(DS.CPTindex).DrawSBTNgraph(g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).EL(1), Xo, Zo, MediumFont, SmallFont, 150, MyG, DS, CPTcnt)
                ' These three CPT graph checks read the module-level DrawMyResults array, not the
                ' MyDrawMyResults parameter.
                If DrawMyResults(45) Then
                    CPTcnt += 65
                    Project.CptRecords(DS.CPTindex).Draw_qtgraph(g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).EL(1), Xo, Zo, MediumFont, SmallFont, 150, MyG, DS, CPTcnt)
                End If
                If DrawMyResults(46) Then
                    CPTcnt += 65
                    Project.CptRecords(DS.CPTindex).Draw_fsgraph(g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).EL(1), Xo, Zo, MediumFont, SmallFont, 150, MyG, DS, CPTcnt)
                End If
                If DrawMyResults(47) Then
                    CPTcnt += 65
                    Project.CptRecords(DS.CPTindex).Draw_u2graph(g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).EL(1), Xo, Zo, MediumFont, SmallFont, 150, MyG, DS, CPTcnt)
                End If

            End If

        Catch ex As Exception

        End Try

        Try


            If DrawMyResults(35) Or Show_Soil_CF Then

                Dim ShowSPT As Boolean

                ' SPT data is shown whenever the stage estimates E, Su or friction from SPT, uses
                ' bearing equation 2, or uses equation 7 with a Texas cone record.
                If DS.Stages(MyN).GeneralInfo.Soil_EstimateE_FromSPT Then ShowSPT = True
                If DS.Stages(MyN).GeneralInfo.Soil_EstimateSu_FromSPT Then ShowSPT = True
                If DS.Stages(MyN).GeneralInfo.SoilFrictionFromSPT > 0 Then ShowSPT = True
                If DS.Stages(MyN).GeneralInfo.BearingCapEquation = 2 Then ShowSPT = True
                If DS.Stages(MyN).GeneralInfo.BearingCapEquation = 7 Then
                    If Project.SptRecords(DS.SPTindex).IsTexasCone Then
                        ShowSPT = True
                    End If
                End If


                If ShowSPT Or Show_Soil_CF Then
                    If DS.SPTindex >= 0 Then


                        Dim PlanGraph_Xcnt = 0

                        ' Example: a first pile at screen x 500 with Xo 0 gives 500 - 350 = 150,
                        ' which is under 200, so the SPT graphs move 40 pixels.
                        If DS.Anchors3.Count > 0 Then
                            If (DS.Anchors3(0).MyPile.X - MyG.Xmin) * MyG.XScale - 250 - 100 - Xo < 200 Then
                                PlanGraph_Xcnt = 40
                            End If

                        End If


                        Project.SptRecords(DS.SPTindex).DrawSPTgraph(g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).EL(1), Xo, Zo, MediumFont, SmallFont, 75, MyG, DS, PlanGraph_Xcnt)

                        ' The RQD graph is added only when the record has RQD values, placed 50
                        ' pixels further along than the SPT graph.
                        If Project.SptRecords(DS.SPTindex).MaxRQD > 0 Then
                            Project.SptRecords(DS.SPTindex).DrawRQDgraph(g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).EL(1), Xo, Zo, MediumFont, SmallFont, 75, MyG, DS, PlanGraph_Xcnt + 50)
                        End If

                    End If

                End If


            End If

        Catch ex As Exception

        End Try


        Try


            If DrawMyResults(35) Or Show_Soil_CF Then

                Dim ShowDCP As Boolean

                ' The DCP graph uses the same SPT-based conditions as above, but not the equation
                ' 7 case.
                If DS.Stages(MyN).GeneralInfo.Soil_EstimateE_FromSPT Then ShowDCP = True
                If DS.Stages(MyN).GeneralInfo.Soil_EstimateSu_FromSPT Then ShowDCP = True
                If DS.Stages(MyN).GeneralInfo.SoilFrictionFromSPT > 0 Then ShowDCP = True
                If DS.Stages(MyN).GeneralInfo.BearingCapEquation = 2 Then ShowDCP = True

                If ShowDCP Or Show_Soil_CF Then
                    If DS.DCP_Index >= 0 Then


                        Dim PlanGraph_Xcnt = 0

                        If DS.Anchors3.Count > 0 Then
                            If (DS.Anchors3(0).MyPile.X - MyG.Xmin) * MyG.XScale - 250 - 100 - Xo < 200 Then
                                PlanGraph_Xcnt = 40
                            End If

                        End If


                        Project.DCP_Records(DS.DCP_Index).DrawDCPgraph(g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).EL(1), Xo, Zo, MediumFont, SmallFont, 75, MyG, DS, PlanGraph_Xcnt)


                    End If

                End If


            End If

        Catch ex As Exception

        End Try

        Try
            ' The stage surface is drawn after the soil and boring layers so the ground line lies
            ' over them.
            DrawStageSurface(g, Xo, Zo, DS.Stages(MyN), DS.Geometry, MyG, DS, SmallFont)
        Catch ex As Exception

        End Try

        If DS.IsCalculated Then
            ' Seepage is drawn only for a calculated section whose stage uses reference factors
            ' and has flag 14 on.
            If DS.Stages(MyN).UseReferenceFactors And MyDrawMyResults(14) Then  'Draw Seepage
                Try
                    FlowBoundaryHelpers.DrawGroundWaterGrid(g, DS.Stages(MyN).ReferenceFactors, MyG, DS.Geometry, Xo, Zo)
                Catch ex As Exception

                End Try
            End If
        End If

        Try
            ' The water table is drawn across the project's full Left to Right span and uses the
            ' boring transparency.
            MODwater.DrawGroundWaterTable(g, DS.Stages(MyN).WaterData, DS.Stages(MyN), MyN, Xo, Zo, MyG, DS.Geometry, True, DS.ProjectInfo.Left, DS.ProjectInfo.Right, ShowBoringTransparentB, ShowBoringIndex, SmallFont)
        Catch ex As Exception

        End Try

        Try
            ' Surcharges and line loads use the load transparency, so they fade less than the
            ' soil.
            SummaryTableBuilder.DrawSurcharges(g, DS.Surcharges, DS.Stages, MyN, Xo, Zo, MyG, DS.Geometry, LoadScale_Base, DS, ShowBoringTransparentB, LoadTransparencyIndex, MediumFont)
        Catch ex As Exception

        End Try

        Try
            DrawLineLoads(g, DS.LineLoads, MyN, Xo, Zo, MyG, DS.Geometry, LoadScale, ShowBoringTransparentB, LoadTransparencyIndex, MediumFont)
        Catch ex As Exception

        End Try

        ' By default the 3D window is centred on ViewY with total width ViewWidth; for example,
        ' ViewY 10 and ViewWidth 4 give 8 to 12.
        Dim Y3Dmin_Local = DS.ViewY - DS.ViewWidth / 2
        Dim Y3Dmax_Local = DS.ViewY + DS.ViewWidth / 2

        If ConsiderYlims Then
            Y3Dmax_Local = y3Dmax
            Y3Dmin_Local = y3Dmin
        End If

        Dim PileLoadID = 0
        Dim ShowRatios As Boolean
        Try
            ShowPressureLoad = False
            ShowRatios = False
            ' Pressure loads and ratios are shown only when flag 25 is on and both the section and
            ' this stage are calculated.
            If MyDrawMyResults(25) Then
                If DS.IsCalculated And DS.Stages(MyN).IsCalculated Then
                    ShowPressureLoad = True
                    ShowRatios = True
                    ' The global-envelope setting is checked last, so it wins: PileLoadID 0 means
                    ' plain loads, 1 envelopes, 2 global envelopes.
                    If Show_Envelopes Then PileLoadID = 1
                    If Show_GlobalEnvelopes Then PileLoadID = 2
                End If
            End If
            ' Mode 0 draws individual piles from Anchors3. Any other mode draws pile caps from
            ' Footings and passes the 3D window computed above.
            If DS.DeepFNDanalysisMode = 0 Then
                DrawPileSupports(g, DS.Anchors3, MyG, DS.Geometry, Xo, Zo, PileOffsetLoadScale, MyN, ShowBoringTransparentB, ShowBoringIndex, ShowPressureLoad, PileLoadID, MediumFont, DS)
            Else
                DrawPileCaps(g, DS.Footings, MyG, DS.Geometry, Xo, Zo, PileOffsetLoadScale, MyN, ShowBoringTransparentB, ShowBoringIndex, ShowPressureLoad, PileLoadID, MediumFont, DS, ConsiderYlims, Y3Dmin_Local, Y3Dmax_Local)
            End If

        Catch ex As Exception

        End Try


        Try
            If DS.DeepFNDanalysisMode = 0 Then
                ' Each pile decides whether its load arrows are reversed from its results and the
                ' controlling or tension setting, then draws its loads, trapezoid loads and
                ' moment, all at the line-load scale.
                For Each S In DS.Anchors3
                    Dim ReverseIt As Boolean = S.MyLoads.DetermineLoadDirection(MyN, DS, S.MyRes, Show_ResultControling, Show_ResultTension)
                    S.MyLoads.Draw(g, MyN, Xo, Zo, MyG, DS.Geometry, LoadScale, False, LoadTransparencyIndex, MediumFont, S.MyPile, ReverseIt, LoadTextOnRightSide, OptShowY)
                    S.myLoadsTrap.Draw(g, MyN, Xo, Zo, MyG, DS.Geometry, LoadScale, False, LoadTransparencyIndex, MediumFont, S.MyPile, ReverseIt, LoadTextOnRightSide)
                    S.MyLoads.DrawMoment(g, MyN, MyG.XScale, MyG.YScale, Xo, Zo, DS.Geometry, LoadScale, SmallFont)
                Next
            End If

        Catch ex As Exception

        End Try

        Try
            If DS.DeepFNDanalysisMode = 0 Then
                ' Temp and GraphSpacing start at zero and are passed here; the depth, torque and
                ' settlement graphs below then use them for their positions, so this call has to
                ' run first.
                DS.Anchors3(0).SetGraphPositionsFromRight(DS, MyG, Temp, GraphSpacing, DrawMyResults)
            End If
        Catch ex As Exception

        End Try

        If DS.DeepFNDanalysisMode = 0 Then

            Try
                If MyDrawMyResults(28) And DS.IsCalculated Then
                    If DS.Stages(0).GeneralInfo.PerformDepthAnalysis Then

                        ' Drawing the depth capacity graph sets a 60-pixel offset that the
                        ' settlement graph below receives, so the two do not overlap.
                        PlanGraph_Ycnt = 60

                        DS.Anchors3(0).DrawDepthCapGraph(MyN, g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).Z, Xo, Zo, MediumFont, SmallFont, Temp, MyG, DS)
                    End If
                End If

            Catch ex As Exception

            End Try


            Try
                If MyDrawMyResults(39) And DS.IsCalculated Then
                    If DS.Anchors3(0).IsHelical Then
                        ' The torque graph is drawn only for a helical first pile whose torque has
                        ' been computed. It is placed at Temp + GraphSpacing, and flag 40 is
                        ' passed as an option.
                        If DS.Anchors3(0).MyRes.TorqueIsCalculated Then

                            DS.Anchors3(0).MyRes.DrawTorqueGraph(MyN, g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).Z, Xo, Zo, MediumFont, SmallFont, GraphSpacing, MyG, DS, MyDrawMyResults(40), 0, Temp + GraphSpacing, DS.Anchors3(0))

                        End If
                    End If

                End If

            Catch ex As Exception

            End Try


            Try
                If MyDrawMyResults(24) And DS.IsCalculated Then
                    If DS.Stages(MyN).GeneralInfo.PerformSettlementAnalysis Then

                        ' The settlement analysis check reads the current stage, while the depth
                        ' analysis check above reads stage 0.
                        DS.Anchors3(0).DrawSettlementPY_Graph(MyN, g, DS.Geometry, MyG.YScale, Project.Borings(DS.BoringIndex).Z, Xo, Zo, MediumFont, SmallFont, Temp, MyG, DS, 200, PlanGraph_Ycnt)

                    End If
                End If

            Catch ex As Exception

            End Try

        End If

        If DS.IsCalculated Then
            If DS.Stages(MyN).IsCalculated Then

                Try
                    ' The label checks run in order, so a later match overwrites an earlier one:
                    ' shear beats moment, and moment beats combined.
                    If Show_Ratio_Combined Or ShowRatios Or Show_Ratio_Moment Or Show_Ratio_Shear Then
                        LoadNote = "RAT"
                        If Show_Ratio_Combined Then LoadNote = "RAT(Comb)"
                        If Show_Ratio_Moment Then LoadNote = "RAT(Mom.)"
                        If Show_Ratio_Shear Then LoadNote = "RAT(Shear)"

                        ' The ratio legend is 15 pixels wide and 130 high, scaled to the section's
                        ' MaxDemand.
                        MODwater.DrawShadeMeasureWithInterColorUpperLimit1(g, Text_Location.X, Text_Location.Y, 15, 130, DS.MaxDemand, LoadNote, 8, SmallFont)

                        ' Legends inside the graph step sideways by LegendWidth, which is negative
                        ' when side info is off; side legends step down by 180 pixels instead.
                        If ShowLineOnRightSide = False Then
                            Text_Location.X += LegendWidth
                        Else
                            Text_Location.Y += SideInfoOffset
                        End If
                        ReANGLE += 1
                    End If
                Catch ex As Exception

                End Try

            End If
        End If

        ' Mode 1 adds the lateral-analysis results for pile caps inside the same Y window used by
        ' the cap drawing.
        If DS.DeepFNDanalysisMode = 1 Then
            Dim v1, v3 As Double
            v1 = Y3Dmin_Local
            v3 = Y3Dmax_Local
            LateralPileDrawing.DrawingSettings.DrawLateralAnalysisResultsPileCaps(g, MyN, DrawMyResults, MyG, Xo, Zo, 100, 50, DS, v1, v3, LateralPileDrawing.DrawingSettings.BaseUnitIndex)

        End If

        ' When a ratio legend was drawn, tables drawn below start 140 pixels under its top, just
        ' past its 130-pixel height.
        If ReANGLE >= 0 Then
            If ShowLineOnRightSide = False Then
                LoadY = Text_Location.Y + 140
            End If
        End If

        Dim BackgroundColor As Color = Color.White
        ' The yellow background marks tables drawn with screen fonts; print output keeps white.
        If UseScreenFontsB Then BackgroundColor = Color.Yellow

        If Show_Assumptions Then

            Try
                ' Assumptions go to the upper left of the graph, to just under the graph bottom
                ' when bottom placement is chosen, or into the right-side column at LoadY when
                ' side info is on.
                If ShowInfoOnSideB = False Then

                    If Show_AssumptionsInBottomB = False Then

                        Draw_ClassicalAssumptions(g, MyN, DS.Stages(MyN), MyG, Xo - 60, Zo - 60, Xo - 60, DS.Stages(MyN).WaterData, DS.ProjectInfo, DS, SmallFont)

                        Try

                            If DS.Stages(MyN).EQ_Use Then
                                Draw_SeismicAccel(g, MyN, DS.Stages(MyN), DS.GroundProfile, Xo, Zo - 60, Xo + MyWidth, MediumFont)
                            End If
                        Catch ex As Exception

                        End Try
                    Else


                        ' The graph bottom in pixels is Zo plus the geometry height times YScale;
                        ' the table starts 10 pixels below it.
                        Dim YoLabelLowOfGraph = CInt(Zo + (MyG.Ymax - MyG.Ymin) * MyG.YScale + 10)

                        Draw_ClassicalAssumptions(g, MyN, DS.Stages(MyN), MyG, Xo - 20, YoLabelLowOfGraph, Xo - 20, DS.Stages(MyN).WaterData, DS.ProjectInfo, DS, SmallFont)
                    End If

                Else
                    Draw_GeneralAssumptionTableOnSide(g, MyN, DS, Arrow_Location.X, LoadY, SideInfoWidth, LoadFontFac, MediumFont, MediumFont, ShowInfoB, BackgroundColor)
                End If

            Catch ex As Exception

            End Try


        End If

        ' Leaves a 10-pixel gap before the code tables that follow in the side column.
        LoadY += 10

        Try
            ' A single soil code is drawn near the graph bottom, 80 pixels above it, or 40 pixels
            ' below it with bottom placement. In the side column it moves LoadY down.
            If DS.Stages(MyN).SoilCode_Use And Not DS.Stages(MyN).UseMultipleCodes Then
                If ShowInfoOnSideB = False Then
                    If Show_AssumptionsInBottomB = False Then

                        Dim YoLabelLowOfGraph = CInt(Zo + (MyG.Ymax - MyG.Ymin) * MyG.YScale - 80)
                        Draw_SoilCode(g, MyN, DS.Stages(MyN), MyG, Xo, YoLabelLowOfGraph, Xo + 40, False, SmallFont)
                    Else
                        Dim YoLabelLowOfGraph = CInt(Zo + (MyG.Ymax - MyG.Ymin) * MyG.YScale + 40)
                        Draw_SoilCode(g, MyN, DS.Stages(MyN), MyG, Xo, YoLabelLowOfGraph, Xo - 60, False, SmallFont)

                    End If
                Else
                    Draw_SoilCodeTableOnSide(g, SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index), DS.Stages(MyN).SoilCode_Case, Arrow_Location.X, LoadY, 100, LoadFontFac, MediumFont, MediumFont, ShowInfoB, BackgroundColor, DS, MyN)
                    ' Side tables are treated as 19 rows of LoadFontFac + 7 pixels plus 20
                    ' spacing; with LoadFontFac 7 that is 286 pixels.
                    LoadY += (LoadFontFac + 7) * 19 + 20
                End If
            End If

            If DS.Stages(MyN).UseMultipleCodes Then
                If Show_AssumptionsInBottomB = False Then
                    ' Only codes switched on in Mult_Codes are counted, and the table is raised 15
                    ' pixels per code. Example: 3 codes, MyHeight 600, Zo 50 give y = 600 + 50 -
                    ' 100 - 45 = 505.
                    Dim CodeCount = 0
                    For I = 0 To DS.Stages(MyN).MultCode.Count - 1
                        If DS.Stages(MyN).Mult_Codes(I) Then CodeCount += 1
                    Next
                    Draw_UserDesignCodesG(g, DS.Stages(MyN), SoilCodeDefaults.ColumnList, 6, MyWidth - 600, MyHeight + Zo - 100 - 15 * CodeCount, 300, MediumFont, MediumFont)
                Else
                    Draw_UserSoilCodeTableOnSide(g, DS.Stages(MyN).MultCode, SoilCodeDefaults.ColumnList, Arrow_Location.X, LoadY, 100, LoadFontFac, MediumFont, MediumFont, ShowInfoB, BackgroundColor, DS)
                    LoadY += (LoadFontFac + 7) * 19 + 20
                End If
            End If

        Catch ex As Exception

        End Try

        Try
            If ShowResultLegend Then
                If DS.Stages(MyN).IsCalculated And DS.IsCalculated Then

                    Dim WWW As Integer

                    If DrawMyResults(28) And Show_Assumptions Then
                        ' WWW is the width to the right of the plotted section, and is set only
                        ' when flag 28 and assumptions are both on; otherwise 0 is passed.
                        WWW = MyWidth - MyG.XScale * (MyG.Xmax - MyG.Xmin) - Xo
                    End If

                    DrawDesignSectionResultLegend(g, DS.GroundProfile, Zo, Zo + 30, MyWidth, DrawMyResults, DrawResultsSettings, True, SmallFont, MakeExcavateTable, WWW, DS)

                End If
            End If
        Catch ex As Exception

        End Try

        Try
            If DS.UseCustomLineMode = False Then
                If Show_Assumptions = False Then
                    If Show_Soil_CF Then

                        If DS.CustomSoilLineTablePosition >= 0 Then
                            Dim Xo_Local = Xo + 100, Zo_Local = Zo - 30
                            ' Position 0 puts the boring property table at the left top, 1 at the
                            ' right top, 2 at the right bottom and 3 at the left bottom. Any other
                            ' non-negative value keeps Xo + 100, Zo - 30.
                            Select Case DS.CustomSoilLineTablePosition
                                Case Is = 0
                                    Xo_Local = Xo + 10
                                Case Is = 1
                                    Xo_Local = CInt(Xo + (DS.Geometry.Right - DS.Geometry.Left) * MyG.XScale - 10)
                                Case Is = 2
                                    Xo_Local = CInt(Xo + (DS.Geometry.Right - DS.Geometry.Left) * MyG.XScale - 10)
                                    Zo_Local = CInt(Zo + (DS.Geometry.Top - DS.Geometry.Bottom) * MyG.YScale - 10)
                                Case Is = 3
                                    Zo_Local = CInt(Zo + (DS.Geometry.Top - DS.Geometry.Bottom) * MyG.YScale - 10)
                            End Select
                            SurfaceLineModule.DrawSoilPropertyTableBoring(g, DS, MyN, Xo_Local, Zo_Local, DS.ProjectInfo, MyG, SmallFont, Color.Yellow, Project.Borings, Project.Sleeves)
                        End If
                    End If

                End If
            End If
        Catch ex As Exception

        End Try

        If ModMain.ShowAxes Then

            Try

                DrawGraphAxes(g, Xo, Zo, MyG, MediumFont, MediumFont)
            Catch ex As Exception

            End Try

        End If

        Try
            ' A linked section shows its name followed by the parent section's name in brackets,
            ' looked up through LinkIndex.
            If DS.LinkToDesignSection = False Then
                DrawSectionName(g, MyWidth, MyHeight, Xo, Zo, DS.Name, LargeFont)
            Else
                LoadNote = DS.Name + "(PARENT: " + MOD_3D_Project.DesignSections(DS.LinkIndex).Name + ")"
                DrawSectionName(g, MyWidth, MyHeight, Xo, Zo, LoadNote, LargeFont)
            End If
        Catch ex As Exception

        End Try

        Try
            ' The excavate and backfill previews are drawn at the clicked point only after a click
            ' has been recorded and clicked coordinates are in use; both draw with the same
            ' routine in black.
            If PushExcavate And ClickXY > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, MyN, Xo, Zo, MyG, DS.Geometry, DS, Color.Black)
            End If
        Catch ex As Exception

        End Try
        Try
            If PushBackfill And ClickXY > 0 And UseClickedXY Then
                DrawExcavate(g, ClickedX, ClickedY, MyN, Xo, Zo, MyG, DS.Geometry, DS, Color.Black)
            End If
        Catch ex As Exception

        End Try

        ' Only the fonts this method created are disposed; the shared screen fonts stay alive for
        ' other callers.
        If Not UseScreenFontsB Then
            SmallFont.Dispose()
            MediumFont.Dispose()
            LargeFont.Dispose()
        End If

    End Sub

End Module
