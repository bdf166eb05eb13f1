' Draws the plan-view overlays for one phase: anchor reaction symbols, waler dimensions, stacked
' rows of waler results, 3D surfaces, slabs and support symbols repeated along the walls. Almost
' every element keeps an IsActive array indexed by phase, and most routines clamp the phase to
' that array's upper bound with Math.Min, so a phase past the end of the array reuses the last
' entry. Anchor and waler drawing picks elements in one of three ways: index lists held by the
' project model when activeClient is set, every active element in stage mode, or otherwise only
' active elements whose elevation lies within a tolerance of the lowest 3D level of the phase.
' DrawPlan_Results must run after the sections are reset; it offsets each result row it draws by a
' running shiftY, and the five public row methods pass a kind constant to one shared routine.
' Supports are placed at multiples of their spacing, either along the screen's Y range or along a
' rotated line that starts at a wall.
Partial Module PlanDrawing

    Partial Public Class PlanRenderer


        ''' <summary>
        ''' Draws reaction symbols for the anchors in the phase. The scale for the symbol width is
        ''' computed once and passed to every Draw_Reaction call, so all anchors in one call share a
        ''' size. activeClient takes priority over stage mode, and stage mode takes priority over
        ''' the level filter.
        ''' </summary>
        Public Shared Sub DrawPlan_Anchor_Reactions(ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics,
                                                    ByRef MyAnchors As List(Of AnchorModule2.Anchor),
                                                    ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                    ByRef myLoadcases As List(Of WalerAnalysis.Waler),
                                                    ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef isWorkingOnStages As Boolean,
                                                    ByRef StageIndex As Integer,
                                                    ByRef MyWallPerimeter As List(Of WallModel.WallPerimeter),
                                                    ByRef MyAquifers As List(Of StrutHelpers.Strut), ByRef DeepExcavation As CountryLookup.ProjectModel, ByRef activeClient As Boolean)

            ' Stays at its default of zero unless the project's support scale differs from the
            ' value read at index 8, and is passed on to Draw_Reaction either way.
            Dim my_FixedSupportWidth As Double
            ' The base length depends on the unit system: unit system 1 reads another resource
            ' value, and every other unit system keeps the first one.
            Dim my_scale As Double = BinaryResources.GetDouble(43)
            If projectInfo.UnitSystem = 1 Then
                my_scale = BinaryResources.GetDouble(85)
            End If
            Dim mySupportScale As Double
            Dim WorkingWaler As Integer

            ' Returns before drawing when the base length on screen falls below the threshold, so
            ' reactions disappear once the view is zoomed out far enough.
            If my_scale * MyScreen.XScale < BinaryResources.GetDouble(195) Then Return
            mySupportScale = DeepExcavation.ScaleFixedSupportWidth
            ' The width is derived only when the project's scale differs from the value read at
            ' index 8; otherwise the division below is never made.
            If mySupportScale <> BinaryResources.GetDouble(8) Then
                ' The width grows with the on-screen base length and shrinks with the size of the
                ' scale, and the sign of the scale is dropped by Math.Abs. For example, with
                ' factor f, an on-screen length of 40 and a scale of -4 give f times 10.
                my_FixedSupportWidth = BinaryResources.GetDouble(17) * my_scale * MyScreen.XScale / Math.Abs(mySupportScale)
            End If
            If activeClient Then
                ' Each entry of VisibleAnchors is used directly as an index into MyAnchors. This
                ' branch makes no phase or IsActive check, so each listed anchor is drawn.
                For Each item As Integer In DeepExcavation.VisibleAnchors
                    Dim myAnchor = MyAnchors(item)
                    myAnchor.Draw_Reaction(myView, DeepExcavation.DesignSections, DeepExcavation.Nodes,
                                           0, myLoadcases, PhaseIndex, UsNo, ScNo, MyScreen, projectInfo, my_FixedSupportWidth, MyWallPerimeter, DeepExcavation)
                Next
            ElseIf isWorkingOnStages Then
                ' Only this branch tests MyAnchors for Nothing. The activeClient branch and the
                ' level-filter branch index into the list without that guard.
                If MyAnchors IsNot Nothing Then
                    For i = 0 To MyAnchors.Count - 1
                        ' Clamps the phase to the anchor's IsActive bounds. For example, phase 7
                        ' with an upper bound of 4 reads entry 4, so the anchor keeps its last
                        ' state in later phases.
                        WorkingWaler = Math.Min(PhaseIndex, MyAnchors(i).IsActive.GetUpperBound(0))
                        If MyAnchors(i).IsActive(WorkingWaler) Then
                            MyAnchors(i).Draw_Reaction(myView, DeepExcavation.DesignSections, DeepExcavation.Nodes,
                                                       0, myLoadcases, PhaseIndex, UsNo, ScNo, MyScreen, projectInfo, my_FixedSupportWidth, MyWallPerimeter, DeepExcavation)
                        End If

                    Next
                End If
            Else
                ' myZ, dz and mustPaint serve only the level filter, which draws an anchor only
                ' when one of its ends sits at the phase's lowest level.
                Dim myZ As Double
                Dim WorkingUs As Integer
                Dim dz As Double = BinaryResources.GetDouble(17)
                Dim mustPaint As Boolean
                ' The Try covers the whole loop. An exception on one anchor therefore ends drawing
                ' for all the anchors after it in the list, and nothing is reported.
                Try
                    'DO NOT REMOVE, otherwise phases may show wrong
                    myZ = CountryLookup.ProjectModel.Return_3D_LowestLevel(PhaseIndex, DeepExcavation.Walers, StageIndex, DeepExcavation)
                    ' Walks every anchor in list order and tests the same clamped IsActive entry
                    ' as stage mode before the level test.
                    For i = 0 To MyAnchors.Count - 1
                        WorkingUs = Math.Min(PhaseIndex, MyAnchors(i).IsActive.GetUpperBound(0))
                        If MyAnchors(i).IsActive(WorkingUs) Then
                            ' Reset for each anchor so a match on one anchor cannot cause the next
                            ' one to be painted.
                            mustPaint = False
                            ' For the first end, the elevation of the waler at WS_Index1 is used
                            ' when the anchor is attached to that waler; otherwise the Z of the
                            ' anchor's own start point is used.
                            If MyAnchors(i).UseWale1() Then
                                If GeometryHelpers.VAL_IsWithinTolerance(DeepExcavation.Walers(MyAnchors(i).WS_Index1).Z, myZ, dz) Then
                                    mustPaint = True
                                End If
                            Else
                                ' Uses the same tolerance dz as the waler check, so a free anchor
                                ' start and a waler-attached start are treated alike.
                                If GeometryHelpers.VAL_IsWithinTolerance(MyAnchors(i).X_START.Z, myZ, dz) Then
                                    mustPaint = True
                                End If
                            End If
                            ' The second end is checked only when the anchor uses a second waler.
                            ' A match on either end is enough to paint the anchor.
                            If MyAnchors(i).UseWale2() Then
                                If GeometryHelpers.VAL_IsWithinTolerance(DeepExcavation.Walers(MyAnchors(i).WS_Index2).Z, myZ, dz) Then
                                    mustPaint = True
                                End If
                            End If
                            ' Every branch that draws passes 0 as the fourth argument and the same
                            ' phase, screen and width values, so the anchor is drawn the same way
                            ' whichever mode selected it.
                            If mustPaint Then
                                MyAnchors(i).Draw_Reaction(myView, DeepExcavation.DesignSections, DeepExcavation.Nodes,
                                                           0, myLoadcases, PhaseIndex, UsNo, ScNo, MyScreen, projectInfo, my_FixedSupportWidth, MyWallPerimeter, DeepExcavation)
                            End If

                        End If
                    Next

                Catch ex As Exception

                End Try
            End If


        End Sub

        ''' <summary>
        ''' Draws dimension annotations on walers with the same three ways of choosing walers as the
        ''' anchor reactions. DrawMyDimensions receives the clamped phase index and the waler's
        ''' position in the list.
        ''' </summary>
        Public Shared Sub DrawPlan_WalerDimensions(ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics, ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef MyWale As List(Of WalerAnalysis.Waler), ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef isWorkingOnStages As Boolean, ByRef StageIndex As Integer, ByRef ShowRealWaterTable() As Boolean, ByRef DeepExcavation As CountryLookup.ProjectModel, activeClient As Boolean)
            Dim WorkingWaler As Integer
            ' Returns early when the horizontal screen scale is below the threshold, so dimensions
            ' are hidden when zoomed out.
            If MyScreen.XScale < BinaryResources.GetDouble(83) Then Return
            ' Flags 19, 20 and 74 are the ones DrawPlan_Results reads for the moment, shear and
            ' axial rows. When the sections are reset and any of these rows is on, no dimensions
            ' are drawn.
            If DeepExcavation.AllSectionsReset AndAlso (ShowRealWaterTable(BinaryResources.GetInt(19)) OrElse ShowRealWaterTable(BinaryResources.GetInt(20)) OrElse ShowRealWaterTable(BinaryResources.GetInt(74))) Then Return

            If MyWale IsNot Nothing Then
                If activeClient Then
                    ' StructureIndices holds positions in MyWale. Here the clamped index is only
                    ' passed on to DrawMyDimensions, and IsActive is not tested.
                    For Each item As Integer In DeepExcavation.StructureIndices
                        WorkingWaler = Math.Min(PhaseIndex, MyWale(item).IsActive.GetUpperBound(0))
                        MyWale(item).DrawMyDimensions(myView, MyScreen, UsNo, ScNo, WorkingWaler, item, DeepExcavation)
                    Next
                Else
                    ' Stage mode draws every waler that is active in the clamped phase and passes
                    ' its own list index.
                    If isWorkingOnStages Then
                        For i = 0 To MyWale.Count - 1
                            WorkingWaler = Math.Min(PhaseIndex, MyWale(i).IsActive.GetUpperBound(0))
                            If MyWale(i).IsActive(WorkingWaler) Then
                                MyWale(i).DrawMyDimensions(myView, MyScreen, UsNo, ScNo, WorkingWaler, i, DeepExcavation)
                            End If
                        Next
                    Else
                        ' The lowest 3D level is computed once, before the loop, and each waler's
                        ' Z is compared with it using the same tolerance factor that the anchor
                        ' filter reads.
                        Dim myZ As Double = CountryLookup.ProjectModel.Return_3D_LowestLevel(PhaseIndex, DeepExcavation.Walers, StageIndex, DeepExcavation)
                        For M = 0 To MyWale.Count - 1
                            ' Same clamping as elsewhere, with the arguments of Math.Min in
                            ' reverse order; the result does not change.
                            WorkingWaler = Math.Min(MyWale(M).IsActive.GetUpperBound(0), PhaseIndex)
                            If MyWale(M).IsActive(WorkingWaler) Then
                                If GeometryHelpers.VAL_IsWithinTolerance(MyWale(M).Z, myZ, BinaryResources.GetDouble(17)) Then
                                    MyWale(M).DrawMyDimensions(myView, MyScreen, UsNo, ScNo,
                                                               WorkingWaler, M, DeepExcavation)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Draws the results overlay: stress checks, then a stack of waler result rows, then
        ''' support reactions and FEM pile and footing reactions. Nothing is drawn until the
        ''' project's sections are reset.
        ''' </summary>
        Public Shared Sub DrawPlan_Results(ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics, ByRef MyWale As List(Of WalerAnalysis.Waler), ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef ShowRealWaterTable() As Boolean, ByRef ShowStageConstruction As Boolean, ByRef MyStageIndex As Integer, ByRef MyDa As CountryLookup.ProjectModel, activeClient As Boolean)
            ' Offset of the next result row. It starts at the value read at index 8 and grows by
            ' TextSpacing after each row actually drawn.
            Dim shiftY As Double = BinaryResources.GetDouble(8)
            ' The row spacing depends on the unit system, and every unit system above 1 uses the
            ' second value. DrawPlan_WalerResultRow repeats this choice so that its row height
            ' matches.
            Dim TextSpacing As Double = BinaryResources.GetDouble(381)
            If projectInfo.UnitSystem > 1 Then
                TextSpacing = BinaryResources.GetDouble(382)
            End If
            Dim bCheckWale As Boolean
            Dim bKeepDecimalsInStagesView As Boolean

            ' Every part of the results overlay sits inside this test, so results stay hidden
            ' until the sections have been reset.
            If MyDa.AllSectionsReset Then
                ' Stress checks are drawn when at least one of the centroid, annotation or
                ' dimension-line display options is on.
                If UnitConversions.ShowCentroids Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                    bCheckWale = True
                End If
                If bCheckWale Then
                    DrawPlan_WalerStressChecks(myView, MyScreen, projectInfo, MyWale,
                                               PhaseIndex, MyDa.DesignSections, UsNo, ScNo, ShowStageConstruction, MyStageIndex, MyDa)
                End If
                ' Decimals stay in the row labels only when mesh lines are shown and the row
                ' spacing on screen is at least the threshold read at index 87.
                bKeepDecimalsInStagesView = UnitConversions.ShowMeshLines
                If Math.Abs(TextSpacing) * MyScreen.XScale < BinaryResources.GetDouble(87) Then bKeepDecimalsInStagesView = False

                ' All result rows, support reactions and FEM reactions are skipped when the row
                ' spacing on screen is below the threshold read at index 97.
                If Not (Math.Abs(TextSpacing) * MyScreen.XScale < BinaryResources.GetDouble(97)) Then

                    ' The rows are stacked in a fixed order: moments, line load, axial, shears,
                    ' displacements. For example, with only the moment and shear rows on, moments
                    ' are drawn at the starting offset and shears at the starting offset plus one
                    ' TextSpacing.
                    If ShowRealWaterTable(BinaryResources.GetInt(19)) Then
                        DrawPlan_Results_Moments(PhaseIndex, myView, MyDa.Walers, MyScreen,
                                                 projectInfo, UsNo, ScNo, shiftY, ShowStageConstruction,
                                                 MyStageIndex, MyDa, bKeepDecimalsInStagesView, activeClient)
                        shiftY = shiftY + TextSpacing
                    End If
                    If ShowRealWaterTable(BinaryResources.GetInt(2)) Then
                        DrawPlan_Results_LineLoad(PhaseIndex, myView, MyDa.Walers, MyScreen,
                                                  projectInfo, UsNo, ScNo, shiftY, ShowStageConstruction,
                                                  MyStageIndex, MyDa, bKeepDecimalsInStagesView, activeClient)
                        shiftY = shiftY + TextSpacing
                    End If
                    If ShowRealWaterTable(BinaryResources.GetInt(74)) Then
                        DrawPlan_Results_Axial(PhaseIndex, myView, MyDa.Walers, MyScreen,
                                               projectInfo, UsNo, ScNo, shiftY, ShowStageConstruction,
                                               MyStageIndex, MyDa, bKeepDecimalsInStagesView, activeClient)
                        shiftY = shiftY + TextSpacing
                    End If
                    If ShowRealWaterTable(BinaryResources.GetInt(20)) Then
                        DrawPlan_Results_Shears(PhaseIndex, myView, MyDa.Walers, MyScreen,
                                                projectInfo, UsNo, ScNo, shiftY, ShowStageConstruction,
                                                MyStageIndex, MyDa, bKeepDecimalsInStagesView, activeClient)
                        shiftY = shiftY + TextSpacing
                    End If
                    If ShowRealWaterTable(BinaryResources.GetInt(21)) Then
                        DrawPlan_Results_Displacements(PhaseIndex, myView, MyDa.Walers, MyScreen,
                                                       projectInfo, UsNo, ScNo, shiftY, ShowStageConstruction,
                                                       MyStageIndex, MyDa, bKeepDecimalsInStagesView, activeClient)
                        shiftY = shiftY + TextSpacing
                    End If
                    If ShowRealWaterTable(BinaryResources.GetInt(24)) Then
                        ' Support reactions are drawn after the stacked rows and do not advance
                        ' shiftY.
                        DrawPlan_Support_Reactions(PhaseIndex, myView, MyDa.Struts, MyDa.Anchors, MyScreen, projectInfo, MyDa.Walers,
                                                   UsNo, ScNo, ShowStageConstruction, MyStageIndex, MyDa.WallPerimeters,
                                                   MyDa, activeClient)

                    End If


                    ' FEM pile and footing reactions are drawn only when 3D FEM results exist and
                    ' a display unit above 0 is selected.
                    If MyDa.HasFEM3Dresults() AndAlso LateralPileDrawing.DrawingSettings.DisplayUnitIndex > 0 Then
                        Dim mdReactionSizeScale As Double
                        ' The reaction size scale is taken from the project model for the current
                        ' phase and passed on with the selected display unit.
                        mdReactionSizeScale = MyDa.ReturnPlanReactionScaleFootingsPiles(PhaseIndex)
                        DrawFootingAndSupportElementPileReactions(myView, MyDa, MyScreen, UsNo, ScNo, LateralPileDrawing.DrawingSettings.DisplayUnitIndex, mdReactionSizeScale, PhaseIndex)

                    End If

                End If
            End If

        End Sub


        ' The result rows that DrawPlan_Results stacks beside the walers: each active waler's results of the phase drawn
        ' along it, shiftY off its line, scaled to one row of the stack, as the walers' horizontal stack report draws them.
        Public Shared Sub DrawPlan_Results_Moments(ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics, ByRef MyWale As List(Of WalerAnalysis.Waler), ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef shiftY As Double, ByRef ShowStageConstruction As Boolean, ByRef MyStageIndex As Integer, ByRef MyDa As CountryLookup.ProjectModel, ByRef KeepDecimals As Boolean, activeClient As Boolean)
            ' Passes the moment kind. The shared routine draws each waler's MI and MJ values with
            ' an empty string argument.
            DrawPlan_WalerResultRow(WalerResultMoments, PhaseIndex, myView, MyWale, MyScreen, projectInfo, UsNo, ScNo, shiftY, KeepDecimals)
        End Sub
        Public Shared Sub DrawPlan_Results_LineLoad(ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics, ByRef MyWale As List(Of WalerAnalysis.Waler), ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef shiftY As Double, ByRef ShowStageConstruction As Boolean, ByRef MyStageIndex As Integer, ByRef MyDa As CountryLookup.ProjectModel, ByRef KeepDecimals As Boolean, activeClient As Boolean)
            ' Passes the line-load kind. The shared routine draws WeightI and WeightJ and passes
            ' projectInfo.Pigment as the string argument.
            DrawPlan_WalerResultRow(WalerResultLineLoad, PhaseIndex, myView, MyWale, MyScreen, projectInfo, UsNo, ScNo, shiftY, KeepDecimals)
        End Sub
        Public Shared Sub DrawPlan_Results_Axial(ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics, ByRef MyWale As List(Of WalerAnalysis.Waler), ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef shiftY As Double, ByRef ShowStageConstruction As Boolean, ByRef MyStageIndex As Integer, ByRef MyDa As CountryLookup.ProjectModel, ByRef KeepDecimals As Boolean, activeClient As Boolean)
            ' Passes the axial kind. The shared routine draws PI and PJ and passes
            ' projectInfo.Material as the string argument.
            DrawPlan_WalerResultRow(WalerResultAxial, PhaseIndex, myView, MyWale, MyScreen, projectInfo, UsNo, ScNo, shiftY, KeepDecimals)
        End Sub
        Public Shared Sub DrawPlan_Results_Shears(ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics, ByRef MyWale As List(Of WalerAnalysis.Waler), ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef shiftY As Double, ByRef ShowStageConstruction As Boolean, ByRef MyStageIndex As Integer, ByRef MyDa As CountryLookup.ProjectModel, ByRef KeepDecimals As Boolean, activeClient As Boolean)
            ' Passes the shear kind. The shared routine draws VI and VJ and also passes
            ' projectInfo.Material.
            DrawPlan_WalerResultRow(WalerResultShears, PhaseIndex, myView, MyWale, MyScreen, projectInfo, UsNo, ScNo, shiftY, KeepDecimals)
        End Sub
        Public Shared Sub DrawPlan_Results_Displacements(ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics, ByRef MyWale As List(Of WalerAnalysis.Waler), ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef shiftY As Double, ByRef ShowStageConstruction As Boolean, ByRef MyStageIndex As Integer, ByRef MyDa As CountryLookup.ProjectModel, ByRef KeepDecimals As Boolean, activeClient As Boolean)
            ' Passes the displacement kind. The shared routine draws DYI and DYJ with an empty
            ' string argument.
            DrawPlan_WalerResultRow(WalerResultDisplacements, PhaseIndex, myView, MyWale, MyScreen, projectInfo, UsNo, ScNo, shiftY, KeepDecimals)
        End Sub

        ''' <summary>
        ''' Selects the result row inside DrawPlan_WalerResultRow. Any value outside 0 to 3 falls
        ''' through to the displacement branch through Case Else.
        ''' </summary>
        Private Const WalerResultMoments As Integer = 0, WalerResultLineLoad As Integer = 1, WalerResultAxial As Integer = 2, WalerResultShears As Integer = 3, WalerResultDisplacements As Integer = 4

        ''' <summary>
        ''' Draws one result row for every waler in the list. The value scale and brush are chosen
        ''' once from the kind, and then each active waler that has results for the phase is drawn
        ''' with them. shiftY is read here but never changed; the caller advances it.
        ''' </summary>
        Private Shared Sub DrawPlan_WalerResultRow(ByVal kind As Integer, ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics, ByRef MyWale As List(Of WalerAnalysis.Waler), ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef shiftY As Double, ByVal KeepDecimals As Boolean)
            ' An empty or missing list returns before MyWale(0) is read to get the scale.
            If MyWale Is Nothing OrElse MyWale.Count = 0 Then Exit Sub
            ' one row of the stack, the spacing DrawPlan_Results gives its rows
            Dim rowHeight As Double = BinaryResources.GetDouble(381)
            ' Uses the same unit-system test as DrawPlan_Results, so the row height equals the
            ' spacing between rows.
            If projectInfo.UnitSystem > 1 Then rowHeight = BinaryResources.GetDouble(382)
            ' Math.Abs keeps the row height positive even if the resource value is negative, so
            ' the computed scale is based on a positive height.
            rowHeight = Math.Abs(rowHeight)
            Dim decimals As Integer = 0
            ' Labels get projectInfo.Style decimals only when the caller allows it; otherwise they
            ' are drawn with zero decimals.
            If KeepDecimals Then decimals = projectInfo.Style
            Dim valueScale As Double
            Dim brush As SolidBrush
            ' The scale comes from the first waler's DrawScale method, which is given the whole
            ' list, so every waler in the row is drawn to one common scale. Each brush comes from
            ' GroundLayers at the same index as the flag that turns the row on.
            Select Case kind
                Case WalerResultMoments
                    valueScale = MyWale(0).DrawScale_Moment(MyWale, projectInfo, MyScreen, rowHeight)
                    brush = UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush
                Case WalerResultLineLoad
                    valueScale = MyWale(0).DrawScale_LineLoad(MyWale, projectInfo, MyScreen, rowHeight)
                    brush = UnitConversions.GroundLayers(BinaryResources.GetInt(2)).FillBrush
                Case WalerResultAxial
                    valueScale = MyWale(0).DrawScale_axial(MyWale, projectInfo, MyScreen, rowHeight)
                    brush = UnitConversions.GroundLayers(BinaryResources.GetInt(74)).FillBrush
                Case WalerResultShears
                    valueScale = MyWale(0).DrawScale_Shears(MyWale, projectInfo, MyScreen, rowHeight)
                    brush = UnitConversions.GroundLayers(BinaryResources.GetInt(20)).FillBrush
                Case Else
                    valueScale = MyWale(0).DrawScale_Displacement(MyWale, projectInfo, MyScreen, rowHeight)
                    ' The displacement row uses the brush at index 19, which is the same brush as
                    ' the moment row.
                    brush = UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush
            End Select
            For Each waler As WalerAnalysis.Waler In MyWale
                ' Unlike the anchor loop, the Try sits inside the loop, so a failure on one waler
                ' skips only that waler and the rest are still drawn.
                Try
                    ' Walers without an IsActive array or without stage results are skipped before
                    ' either is indexed.
                    If waler.IsActive Is Nothing OrElse waler.Results.RES Is Nothing Then Continue For
                    ' Activity is read at the clamped phase, so an inactive waler leaves a gap in
                    ' the row.
                    If waler.IsActive(Math.Min(PhaseIndex, waler.IsActive.GetUpperBound(0))) = False Then Continue For
                    ' Results are not clamped the way IsActive is. A phase beyond the stored
                    ' results skips the waler instead of reusing its last result.
                    If PhaseIndex > waler.Results.RES.GetUpperBound(0) Then Continue For
                    Dim stageResults As WalerAnalysis.Waler.WalerBeamStageResults = waler.Results.RES(PhaseIndex)
                    Select Case kind
                        Case WalerResultMoments
                            waler.Draw_Along_Points(myView, waler.Results, MyScreen, valueScale, UsNo, ScNo, brush, Pens.Black, shiftY, stageResults.MI, stageResults.MJ, decimals, "", True, True)
                        Case WalerResultLineLoad
                            waler.Draw_Along_Points(myView, waler.Results, MyScreen, valueScale, UsNo, ScNo, brush, Pens.Black, shiftY, stageResults.WeightI, stageResults.WeightJ, decimals, projectInfo.Pigment, True, True)
                        Case WalerResultAxial
                            waler.Draw_Along_Points(myView, waler.Results, MyScreen, valueScale, UsNo, ScNo, brush, Pens.Black, shiftY, stageResults.PI, stageResults.PJ, decimals, projectInfo.Material, True, True)
                        Case WalerResultShears
                            waler.Draw_Along_Points(myView, waler.Results, MyScreen, valueScale, UsNo, ScNo, brush, Pens.Black, shiftY, stageResults.VI, stageResults.VJ, decimals, projectInfo.Material, True, True)
                        Case Else
                            waler.Draw_Along_Points(myView, waler.Results, MyScreen, valueScale, UsNo, ScNo, brush, Pens.Black, shiftY, stageResults.DYI, stageResults.DYJ, decimals, "", True, True)
                    End Select
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Draws in plan every 3D surface of Type 1 that is active in the clamped phase; surfaces
        ''' of other types are not drawn here. The Try covers the whole loop, so an exception stops
        ''' drawing for the remaining surfaces.
        ''' </summary>
        Public Shared Sub DrawPlan_3Dsurfaces(ByRef PhaseIndex As Integer, ByRef myView As System.Drawing.Graphics, ByRef DesignSections As List(Of NodeTools.Node), ByRef SlSections As List(Of GeometryHelpers.NodeWithLayers), ByRef TunnSections As List(Of Perimeters2.Perimeter), ByRef MySurfaces As List(Of SurfaceModel.Surface3D), ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Text_Scale As Double)
            Try
                Dim i, WorkingIndex As Integer
                'Draw 3DSurfaces
                For i = 0 To MySurfaces.Count - 1
                    ' Clamps the phase to each surface's IsActive bounds before testing it.
                    WorkingIndex = Math.Min(PhaseIndex, MySurfaces(i).IsActive.GetUpperBound(0))
                    If MySurfaces(i).IsActive(WorkingIndex) Then
                        If MySurfaces(i).Type = 1 Then
                            MySurfaces(i).DrawPlan(myView, DesignSections, SlSections, TunnSections, UsNo, ScNo, MyScreen, projectInfo, Text_Scale)
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Draws the slabs active in the phase, walking the list from last to first. A slab either
        ''' follows the activity of a linked design-section support or surface, or uses its own
        ''' IsActive array.
        ''' </summary>
        Public Shared Sub DrawPlan_3DSlabs(ByRef myView As System.Drawing.Graphics, ByRef PhaseIndex As Integer, ByRef MyBases As List(Of SlabHelpers.Slab), ByRef MySheets As List(Of NodeTools.Node), ByRef SlSections As List(Of GeometryHelpers.NodeWithLayers), ByRef TunnSections As List(Of Perimeters2.Perimeter), ByRef MySurfaces As List(Of SurfaceModel.Surface3D), ByRef UsNo As Integer, ByRef ScNo As Integer, ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Text_Scale As Double, ByRef DeepExcavation As CountryLookup.ProjectModel)
            Dim j, IsActiveWorkingIndex As Integer
            Dim IsActive As Boolean
            Dim DSIndex, SLIndex As Integer

            If MyBases Is Nothing Then Return
            Try
                IsActive = False
                ' Walks the list backwards, so slabs earlier in the list are painted last and end
                ' up on top of later ones.
                For j = MyBases.Count - 1 To 0 Step -1
                    ' When UserActive is False, activity is taken from whatever the slab is linked
                    ' to rather than from its own array.
                    If MyBases(j).UserActive = False Then
                        DSIndex = MyBases(j).DS_Index
                        SLIndex = MyBases(j).SL_Index
                        ' Starts as True, so a slab linked to neither a support nor a surface is
                        ' drawn in every phase.
                        IsActive = True
                        ' The support link takes priority. It needs RelateToDS and a non-negative
                        ' SL_Index, and then reads the clamped IsActive of support SL_Index in
                        ' design section DS_Index.
                        If MyBases(j).RelateToDS And SLIndex >= 0 Then
                            IsActiveWorkingIndex = Math.Min(PhaseIndex, DeepExcavation.DesignSections(DSIndex).Supports2(SLIndex).IsActive.GetUpperBound(0))
                            IsActive = DeepExcavation.DesignSections(DSIndex).Supports2(SLIndex).IsActive(IsActiveWorkingIndex)
                            Dim mZ As Double = DeepExcavation.DesignSections(DSIndex).Supports2(SLIndex).Elevation
                        ElseIf MyBases(j).ACT_SUR Then
                            IsActiveWorkingIndex = Math.Min(PhaseIndex, MySurfaces(MyBases(j).SUR_Index).IsActive.GetUpperBound(0))
                            IsActive = MySurfaces(MyBases(j).SUR_Index).IsActive(IsActiveWorkingIndex)
                        End If
                    Else
                        ' For user-controlled slabs, the slab's own IsActive array is read at the
                        ' clamped phase.
                        IsActiveWorkingIndex = Math.Min(PhaseIndex, MyBases(j).IsActive.GetUpperBound(0))
                        IsActive = MyBases(j).IsActive(IsActiveWorkingIndex)
                    End If
                    If IsActive Then
                        MyBases(j).DrawPlan(myView, MySheets, SlSections, TunnSections, MySurfaces, UsNo, ScNo, MyScreen, projectInfo, Text_Scale)
                    End If
                Next
            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Draws every support active in the phase, repeated at its spacing across the view. When
        ''' the section's AngleFromY equals the value read at index 8, copies are placed along the
        ''' screen's Y range at the support's base offset. Otherwise copies are placed along a
        ''' rotated line from the left or right wall. Type 0 to 5 chooses the symbol routine.
        ''' </summary>
        Public Shared Sub DrawPlan_Supports(ByRef myView As System.Drawing.Graphics, ByRef PhaseIndex As Integer, ByRef MySupports As List(Of SoilReinforcement.Support), ByRef MyScreen As GraphDrawing2.GraphSettings, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef HF_X As Integer, ByRef HF_Y As Integer, ByRef Level_DifferenceX As Double, ByRef Level_DifferenceY As Double, ByRef ActiveDS As SummaryTableBuilder.DesignSection, ByRef DeepExcavation As CountryLookup.ProjectModel)
            Dim i As Integer = 0
            Dim UsedLevel As Double
            Dim iStartDrawing, iStopDrawing As Integer
            Dim iStart, iEnd As Integer
            Dim iEnDx As Integer
            Dim sng_Upper_Angle As Double
            Dim bIsActiveX As Boolean
            Dim required_X_Wall_Angle As Double
            Dim mRotation As Double
            ' Last valid index. Both branches walk the supports from last to first.
            Dim my_Supports_Count As Integer = MySupports.Count - 1

            If ActiveDS.AngleFromY = BinaryResources.GetDouble(8) Then
                For i = my_Supports_Count To 0 Step -1
                    ' The first and last copy index come from the visible Y range, shifted by the
                    ' level difference and divided by the spacing, with CInt rounding to the
                    ' nearest integer. For example, Ymin 0, Ymax 10, level difference 2 and
                    ' spacing 3 give indices -1 to 3, which are levels -1, 2, 5, 8 and 11.
                    iStartDrawing = CInt((MyScreen.Ymin - Level_DifferenceY) / MySupports(i).Spacing)
                    iStopDrawing = CInt((MyScreen.Ymax - Level_DifferenceY) / MySupports(i).Spacing)

                    For iEnDx = iStartDrawing To iStopDrawing
                        UsedLevel = Level_DifferenceY + MySupports(i).Spacing * iEnDx
                        ' Rounding can reach past the screen edges, so only levels inside the view
                        ' are drawn; in the example above, levels 2, 5 and 8 remain.
                        If UsedLevel <= MyScreen.Ymax And UsedLevel >= MyScreen.Ymin Then
                            ' IsActive is indexed directly by PhaseIndex here, without the
                            ' clamping used elsewhere.
                            bIsActiveX = MySupports(i).IsActive(PhaseIndex)
                            If bIsActiveX Then
                                ' Types 0 to 5 each have their own symbol routine. A support of
                                ' any other type draws nothing.
                                Select Case MySupports(i).Type
                                    Case 0
                                        ' In the straight layout every symbol gets the support's
                                        ' BaseOffset as its X position and the value read at index
                                        ' 10 as its rotation.
                                        Calculations.Tieback.DrawPlan_Tieback(myView, MySupports(i), DeepExcavation.Slots(MySupports(i).Index), PhaseIndex,
                                                                              HF_X, HF_Y, UsedLevel, MyScreen, projectInfo,
                                                                              MySupports(i).BaseOffset, BinaryResources.GetDouble(10))
                                    Case 1
                                        DrawPlan_Strut(myView, MySupports(i), DeepExcavation.Corners(MySupports(i).Index), PhaseIndex, HF_X, HF_Y, UsedLevel, MyScreen, projectInfo, ActiveDS, MySupports(i).BaseOffset, BinaryResources.GetDouble(10), DeepExcavation)
                                    Case 2
                                        DrawPlan_Raker(myView, MySupports(i), DeepExcavation.Corners(MySupports(i).Index), PhaseIndex, HF_X, HF_Y, UsedLevel, MyScreen, projectInfo, ActiveDS, MySupports(i).BaseOffset, BinaryResources.GetDouble(10), DeepExcavation)
                                    Case 3
                                        SlabReportHelpers.DrawPlan_FloorSlab(myView, MySupports(i), DeepExcavation.Slabs(MySupports(i).Index), PhaseIndex, HF_X, HF_Y, UsedLevel,
                                                                             MyScreen, projectInfo, Level_DifferenceX, MySupports(i).BaseOffset, BinaryResources.GetDouble(10), DeepExcavation)
                                    Case 4
                                        DrawPlan_FixedSupport(myView, MySupports(i), PhaseIndex, HF_X, HF_Y, UsedLevel, MyScreen, projectInfo, MySupports(i).BaseOffset, BinaryResources.GetDouble(10))
                                    Case 5
                                        DrawPlan_SpringSupport(myView, MySupports(i), PhaseIndex, HF_X, HF_Y, UsedLevel,
                                                               MyScreen, projectInfo, ActiveDS, MySupports(i).BaseOffset, BinaryResources.GetDouble(10))
                                End Select
                            End If
                        End If
                    Next
                Next

            Else
                Dim myX As Double
                Dim mY As Double
                Dim p As Integer
                Dim bIsVisible As Boolean
                Dim bIsActiveSP As Boolean
                Dim X1, Y1, X2, Y2 As Double
                Dim X1RightWall, Y1RightWall, X2RightWall, Y2RightWall As Double
                Dim bStartVisible, bEndVisible As Boolean
                Dim bStartVisibleRight, bEndVisibleRight As Boolean
                ' Angle of the placement line, derived from AngleFromY with resource factors. It
                ' is passed to Math.Cos and Math.Sin below, so it is in radians.
                sng_Upper_Angle = ActiveDS.AngleFromY * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) + BinaryResources.GetDouble(12)
                ' Intersects the line at this angle from wall 0's position with the screen box. It
                ' returns whether the line meets the box, along with two points, X1,Y1 and X2,Y2.
                bIsVisible = GeometryHelpers.ArrowBoxIntersect(ActiveDS.Walls(0).MyWall.X, ActiveDS.Walls(0).MyWall.Y, sng_Upper_Angle, MyScreen.Xmin, MyScreen.Xmax, MyScreen.Ymax, MyScreen.Ymin, X1, Y1, bStartVisible, X2, Y2, bEndVisible)
                ' The right wall is intersected only when the section uses it. Otherwise
                ' bIsActiveSP stays False and supports on wall 1 are skipped.
                If ActiveDS.UseRightWall And ActiveDS.GetNumberOfWalls() > 0 Then
                    bIsActiveSP = GeometryHelpers.ArrowBoxIntersect(ActiveDS.Walls(1).MyWall.X, ActiveDS.Walls(1).MyWall.Y, sng_Upper_Angle, MyScreen.Xmin, MyScreen.Xmax, MyScreen.Ymax, MyScreen.Ymin, X1RightWall, Y1RightWall, bStartVisibleRight, X2RightWall, Y2RightWall, bEndVisibleRight)
                End If
                For i = my_Supports_Count To 0 Step -1
                    ' As in the straight branch, activity is read at PhaseIndex with no clamping.
                    If MySupports(i).IsActive(PhaseIndex) Then
                        If MySupports(i).WallIndex = 0 Then
                            If Not bIsVisible Then Continue For
                            ' iStart and iEnd come from the two intersection points, each measured
                            ' from the wall position, divided by Spacing and rounded with CInt.
                            iStart = CInt(Math.Sqrt(Math.Pow(X2 - ActiveDS.Walls(0).MyWall.X, BinaryResources.GetDouble(11)) + Math.Pow(Y2 - ActiveDS.Walls(0).MyWall.Y, BinaryResources.GetDouble(11))) / MySupports(i).Spacing)
                            iEnd = CInt(Math.Sqrt(Math.Pow(X1 - ActiveDS.Walls(0).MyWall.X, BinaryResources.GetDouble(11)) + Math.Pow(Y1 - ActiveDS.Walls(0).MyWall.Y, BinaryResources.GetDouble(11))) / MySupports(i).Spacing)
                            required_X_Wall_Angle = GeometryHelpers.FindAnglefromX(X2, Y2, ActiveDS.Walls(0).MyWall.X, ActiveDS.Walls(0).MyWall.Y)
                            ' When the angle from the wall to the intersection point falls outside
                            ' the range set by the values at indices 8 and 10, the count is
                            ' negated, so copies on the other side of the wall get negative
                            ' indices.
                            If Not (required_X_Wall_Angle >= BinaryResources.GetDouble(8) And required_X_Wall_Angle <= BinaryResources.GetDouble(10)) Then
                                iStart = iStart * -1
                            End If
                            ' For wall 0, the origin is moved off the wall position by WallWidth
                            ' along the placement angle.
                            myX = (ActiveDS.Walls(0).MyWall.X + (ActiveDS.Walls(0).MyWall.WallWidth() * Math.Cos(sng_Upper_Angle)))
                            mY = (ActiveDS.Walls(0).MyWall.Y + (ActiveDS.Walls(0).MyWall.WallWidth() * Math.Sin(sng_Upper_Angle)))

                            required_X_Wall_Angle = GeometryHelpers.FindAnglefromX(X1, Y1, myX, mY)
                            If Not (required_X_Wall_Angle >= BinaryResources.GetDouble(8) And required_X_Wall_Angle <= BinaryResources.GetDouble(10)) Then
                                iEnd = iEnd * -1
                            End If

                            myX = (ActiveDS.Walls(0).MyWall.X + (ActiveDS.Walls(0).MyWall.WallWidth() * Math.Cos(sng_Upper_Angle)))
                            mY = (ActiveDS.Walls(0).MyWall.Y + (ActiveDS.Walls(0).MyWall.WallWidth() * Math.Sin(sng_Upper_Angle)))

                        ElseIf MySupports(i).WallIndex = 1 Then
                            ' Wall 1 supports are skipped when the right wall's line misses the
                            ' screen or the right wall is not used.
                            If Not bIsActiveSP Then Continue For

                            iStart = CInt(Math.Sqrt(Math.Pow(X2RightWall - ActiveDS.Walls(1).MyWall.X, BinaryResources.GetDouble(11)) + Math.Pow(Y2RightWall - ActiveDS.Walls(1).MyWall.Y, BinaryResources.GetDouble(11))) / MySupports(i).Spacing)
                            iEnd = CInt(Math.Sqrt(Math.Pow(X1RightWall - ActiveDS.Walls(1).MyWall.X, BinaryResources.GetDouble(11)) + Math.Pow(Y1RightWall - ActiveDS.Walls(1).MyWall.Y, BinaryResources.GetDouble(11))) / MySupports(i).Spacing)
                            required_X_Wall_Angle = GeometryHelpers.FindAnglefromX(X2RightWall, Y2RightWall, ActiveDS.Walls(1).MyWall.X, ActiveDS.Walls(1).MyWall.Y)

                            If Not (required_X_Wall_Angle >= BinaryResources.GetDouble(8) And required_X_Wall_Angle <= BinaryResources.GetDouble(10)) Then
                                iStart = iStart * -1
                            End If
                            required_X_Wall_Angle = GeometryHelpers.FindAnglefromX(X1RightWall, Y1RightWall, ActiveDS.Walls(1).MyWall.X, ActiveDS.Walls(1).MyWall.Y)
                            If Not (required_X_Wall_Angle >= BinaryResources.GetDouble(8) And required_X_Wall_Angle <= BinaryResources.GetDouble(10)) Then
                                iEnd = iEnd * -1
                            End If
                            ' For wall 1, the wall position is used as the origin without the
                            ' width shift applied to wall 0.
                            myX = (ActiveDS.Walls(1).MyWall.X)
                            mY = (ActiveDS.Walls(1).MyWall.Y)
                        End If

                        ' The rotation passed to every symbol comes from AngleFromY together with
                        ' resource values. In the straight layout the index 10 value is passed on
                        ' its own instead.
                        mRotation = ActiveDS.AngleFromY * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) + BinaryResources.GetDouble(10)
                        myX = myX + (ActiveDS.Walls(0).MyWall.WallWidth() * Math.Sin(sng_Upper_Angle))
                        ' Loops from the smaller index to the larger one, so the range is walked
                        ' correctly whatever signs the two ends received.
                        For p = Math.Min(iEnd, iStart) To Math.Max(iStart, iEnd)
                            ' Copy p lies p spacings along the placement line from the origin; its
                            ' X and its level come from the cosine and the sine of the angle.
                            Dim myX2 As Double = myX + (p * MySupports(i).Spacing * Math.Cos(sng_Upper_Angle))
                            UsedLevel = mY + (p * MySupports(i).Spacing * Math.Sin(sng_Upper_Angle))
                            Select Case MySupports(i).Type
                                Case 0
                                    Calculations.Tieback.DrawPlan_Tieback(myView, MySupports(i), DeepExcavation.Slots(MySupports(i).Index), PhaseIndex,
                                                                          HF_X, HF_Y, UsedLevel, MyScreen, projectInfo, myX2, mRotation)
                                Case 1
                                    DrawPlan_Strut(myView, MySupports(i),
                                                   DeepExcavation.Corners(MySupports(i).Index), PhaseIndex, HF_X, HF_Y,
                                                   UsedLevel, MyScreen, projectInfo, ActiveDS, myX2, mRotation, DeepExcavation)
                                Case 2
                                    DrawPlan_Raker(myView, MySupports(i),
                                                   DeepExcavation.Corners(MySupports(i).Index), PhaseIndex, HF_X, HF_Y,
                                                   UsedLevel, MyScreen, projectInfo, ActiveDS, myX2, mRotation, DeepExcavation)
                                Case 3
                                    SlabReportHelpers.DrawPlan_FloorSlab(myView, MySupports(i), DeepExcavation.Slabs(MySupports(i).Index), PhaseIndex, HF_X, HF_Y,
                                                                         UsedLevel, MyScreen, projectInfo, Level_DifferenceX, myX2, mRotation, DeepExcavation)
                                Case 4
                                    DrawPlan_FixedSupport(myView, MySupports(i), PhaseIndex, HF_X, HF_Y,
                                                          UsedLevel, MyScreen, projectInfo, myX2, mRotation)
                                Case 5
                                    DrawPlan_SpringSupport(myView, MySupports(i), PhaseIndex, HF_X, HF_Y,
                                                           UsedLevel, MyScreen, projectInfo, ActiveDS, myX2, mRotation)
                            End Select
                        Next
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Draws a fixed-support symbol: two small filled rectangles on either side of a filled
        ''' circle, centred on the screen point of WorkingX or BaseOffset and UsedLevel. When the
        ''' support is inactive in the phase, it is drawn in grey.
        ''' </summary>
        Public Shared Sub DrawPlan_FixedSupport(ByRef myView As System.Drawing.Graphics, ByRef MySupports As SoilReinforcement.Support, ByRef PhaseIndex As Integer, ByRef HF_X As Integer, ByRef HF_Y As Integer, ByRef UsedLevel As Double, ByRef MyScreen As GraphDrawing2.GraphSettings, MyCds As ProjectInfoHelper.ProjectInfo2, ByRef WorkingX As Double, ByRef mRotation As Double)

            Dim myX As Integer, mY As Integer
            Dim Diskos_D As Integer, Shaft_B As Integer, Width As Integer

            ' Circle diameter, rectangle width and rectangle height are pixel sizes read as
            ' integers from the resources.
            Diskos_D = BinaryResources.GetInt(19)
            Shaft_B = BinaryResources.GetInt(14)
            Width = BinaryResources.GetInt(15)
            Dim Shaft_Pen As Pen = New Pen(Color.DimGray)
            Dim Support_center As SolidBrush = New SolidBrush(Color.Red)
            Dim SF As Double, dSF As Double
            SF = MyScreen.XScale
            dSF = MyScreen.YScale
            Dim Wxori As Double, WyOri As Double
            Dim WxFactor As Integer, WyFactor As Integer
            Dim mWC As Double = MySupports.BaseOffset


            If mRotation <> BinaryResources.GetDouble(10) Or mRotation <> BinaryResources.GetDouble(8) Then
                mWC = WorkingX
            End If
            ' Chooses the screen origin and direction for X. A reversed axis measures from Xmax
            ' and counts the other way.
            If MyScreen.ReverseXAxis = False Then
                WxFactor = 1
                Wxori = MyScreen.Xmin
            Else
                WxFactor = -1
                Wxori = MyScreen.Xmax
            End If
            ' DrawCurve flips the Y mapping in the same way, measuring from Ymax with a factor of
            ' -1.
            If MyScreen.DrawCurve = False Then
                WyFactor = 1
                WyOri = MyScreen.Ymin
            Else
                WyFactor = -1
                WyOri = MyScreen.Ymax
            End If
            Shaft_Pen.Width = BinaryResources.GetFloat(0)
            ' Maps model units to pixels. For example, HF_X 100, Xmin 5, an X position of 7 and
            ' XScale 20 give pixel 140 on a normal axis; on a reversed axis the distance from Xmax
            ' is subtracted instead.
            myX = CInt(HF_X + (mWC - Wxori) * WxFactor * SF)
            mY = CInt(HF_Y + (UsedLevel - WyOri) * WyFactor * dSF)
            Shaft_Pen.Color = Color.DarkBlue
            ' An inactive support switches both the outline and the fill to grey. Both stay red
            ' and dark blue only when IsActive is True at this phase.
            If MySupports.IsActive(PhaseIndex) = False Then
                Shaft_Pen.Color = Color.DimGray
                Support_center.Color = Color.DimGray
            End If


            Dim x1, y1, w1, h1 As Integer
            ' The left rectangle ends a fixed gap before the left edge of the circle. Its centre
            ' is offset by half the circle and half the rectangle width, and the rectangle is
            ' centred vertically on the point.
            x1 = CInt(myX - (Shaft_B / BinaryResources.GetDouble(11)) - (Diskos_D / BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(9))
            y1 = CInt(mY - (Width / BinaryResources.GetDouble(11)))
            w1 = CInt(Shaft_B / BinaryResources.GetDouble(11))
            h1 = Width
            myView.FillRectangle(Support_center, x1, y1, w1, h1)
            myView.DrawRectangle(Shaft_Pen, x1, y1, w1, h1)

            ' The right rectangle mirrors the left one and starts the same gap after the right
            ' edge of the circle, with the same width and height.
            x1 = CInt(myX + (Diskos_D / BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(9))
            y1 = CInt(mY - (Width / BinaryResources.GetDouble(11)))
            myView.FillRectangle(Support_center, x1, y1, w1, h1)
            myView.DrawRectangle(Shaft_Pen, x1, y1, w1, h1)


            ' FillEllipse and DrawEllipse take the top-left corner, so the centre point is moved
            ' back by half the diameter on both axes.
            myX = CInt(myX - (Diskos_D / BinaryResources.GetDouble(11)))
            mY = CInt(mY - (Diskos_D / BinaryResources.GetDouble(11)))

            ' The circle is filled white, unless the support is inactive, in which case it is grey
            ' like the rectangles.
            Support_center.Color = Color.White
            If MySupports.IsActive(PhaseIndex) = False Then
                Shaft_Pen.Color = Color.DimGray
                Support_center.Color = Color.DimGray
            End If

            myView.FillEllipse(Support_center, myX, mY, Diskos_D, Diskos_D)
            myView.DrawEllipse(Shaft_Pen, myX, mY, Diskos_D, Diskos_D)
            ' The pen and brush are created for each call, so they are disposed here after the
            ' last drawing call that uses them.
            Shaft_Pen.Dispose()
            Support_center.Dispose()
        End Sub


    End Class


End Module
