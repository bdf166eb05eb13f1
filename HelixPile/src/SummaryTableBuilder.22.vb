Partial Module SummaryTableBuilder

    '"UpdateExcavationStagesOnlyPile" Is used to update retaining wall excavation Stages images
    Public Sub UpdateExcavationStagesOnlyPile(ByRef MyProject As DesignSection, ByRef g As Graphics, ByRef LeftMargine As Integer, ByRef TopMargin As Integer, ByRef SoilDrawScale As StageListHelpers.StageSettings, ByRef GeneralDrawScale As ProjectInfoHelper.ProjectInfo2,
ByRef GlobalAxesDrawScale As GraphDrawing2.GraphSettings, ByRef StageNumber As Integer, ByVal II As Integer, ByVal JJ As Integer, ByVal IsOffShore As Boolean, ByVal IsOnShore As Boolean, ByRef IsDrawingOuput As Boolean, ByRef z() As Boolean, ByRef LegendCounter As Integer,
ByRef DrawSpecs As Boolean, ByRef groupNumber As Integer, ByRef IsDisplayed As Boolean, ByRef StageName As String, ByVal DrawingScale_Change_OnResultsPage As Boolean, Optional ByVal RoundLoadDisplayed As Boolean = False)

        ' These pile-result settings keep their default values (False and 0) unless the project is
        ' calculated and ShowGridNumbers is on. DrawPileResultInfo and DrawPileResultInfoJ are
        ' then passed to DrawPile, and DrawPileResultStep is passed to the load Draw calls.
        Dim DrawPileResultInfoJ As Integer
        Dim DrawPileResultStep As Integer
        Dim DrawPileResultInfo As Boolean
        Dim IsPlasticDisplayed As Boolean
        Dim IsHorizontalLegend As Boolean
        Dim inner_I As Integer
        Dim TotalNowUsedCodes As Integer

        Dim MaximumLoadBeforeDesign As Double = BinaryResources.GetDouble(97)
        Dim MaximumLoad As Double = BinaryResources.GetDouble(97)
        If GeneralDrawScale.UnitSystem >= BinaryResources.GetInt(3) Then
            MaximumLoadBeforeDesign = BinaryResources.GetDouble(17)
        End If

        Dim LegendTitle As String
        ' ImDrawingTopY is the vertical cursor for the side tables. It starts a resource offset
        ' above JJ and may be moved below the legend. It is advanced after each side table so the
        ' next one stacks underneath.
        Dim ImDrawingTopY As Integer = JJ - BinaryResources.GetInt(37)
        Dim TotalColWidth As Integer = BinaryResources.GetInt(18)

        ' SideTableLocation supplies the X of every side table. ShearStrengthLegendLocation is
        ' where the colour-scale legend is drawn, and it is stepped after drawing so a following
        ' legend does not land on top of it.
        Dim SideTableLocation As New Point
        Dim ShearStrengthLegendLocation As New Point

        ' LocaddmaxY counts drawn legends starting from -1. It is stepped once when the legend is
        ' drawn, and later compared with a resource threshold to decide whether the side-table
        ' cursor moves below the legend.
        Dim LocaddmaxY As Integer = -1
        Dim intervalbetweenColorCOmponent As Integer = BinaryResources.GetInt(364)
        Dim ShiftLegend As Boolean = BinaryResources.GetInt(1) <> 0
        Dim IsResultShown As Boolean = BinaryResources.GetInt(1) <> 0
        Dim LocaddY As Integer = BinaryResources.GetInt(373)
        Dim IsLroemaDrawn As Boolean = BinaryResources.GetInt(1) <> 0
        ShiftLegend = BinaryResources.GetInt(1) <> 0
        Dim PlateLoadDrawScale As Double = BinaryResources.GetDouble(97)
        Dim LeftIntialValue As Integer = LeftMargine
        Dim TopIntialValue As Integer = TopMargin
        Dim SideTableWidth As Integer = BinaryResources.GetInt(1530)

        ' The default fonts use the decoded family name with three resource sizes. For output
        ' drawings all three are replaced by the shared UnitConversions fonts, so each font
        ' variable holds a font before any drawing starts.
        Dim LegendForColorScale As New Font(TextDecoder.Decode("", 61656), BinaryResources.GetFloat(4))
        Dim LocalFont As New Font(TextDecoder.Decode("", 61656), BinaryResources.GetFloat(5))
        Dim StageFont As Font

        StageFont = New Font(TextDecoder.Decode("", 61656), BinaryResources.GetFloat(14))
        If IsDrawingOuput Then
            LegendForColorScale = UnitConversions.TitleFont
            LocalFont = UnitConversions.LabelFont
            StageFont = UnitConversions.ValueFont
        End If

        ShiftLegend = BinaryResources.GetInt(1) <> 0

#Region "determineSpecialConditionOccurenceBetweenStageAndGeneralSetting"
        ' Both branches run the same checks. IsLroemaDrawn is set to the resource value when any
        ' of five selected z entries is set (only if the stage uses its special setting), or on a
        ' calculated project when the z entry at resource index 71 is set or any overlay is shown.
        ' Only this branch then lets IsLroemaDrawn decide ShiftLegend.
        If Not DrawSpecs Then
            If MyProject.Stages(StageNumber).UseSetSpecialSetting Then
                If z(BinaryResources.GetInt(23)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If z(BinaryResources.GetInt(22)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If z(BinaryResources.GetInt(27)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If z(BinaryResources.GetInt(28)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If z(BinaryResources.GetInt(26)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
            End If
            ' The IsPlasticDisplayed value set here only feeds the overlay test below. It is
            ' reassigned inside the drawing Try block before the legend code reads it.
            If MyProject.IsCalculated Then
                IsPlasticDisplayed = BinaryResources.GetInt(1) <> 0
                If z(BinaryResources.GetInt(71)) Then
                    IsPlasticDisplayed = BinaryResources.GetInt(0) <> 0
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If UnitConversions.ShowCentroids Or IsPlasticDisplayed Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
            End If
            If IsLroemaDrawn Then
                ShiftLegend = BinaryResources.GetInt(0) <> 0
            End If
        Else
            ' With specs drawn, the drawing origin moves left by SideTableWidth plus a resource
            ' gap. SideTableLocation.X is later derived from this moved origin.
            LeftIntialValue = LeftMargine - SideTableWidth - BinaryResources.GetInt(37)
            If MyProject.Stages(StageNumber).UseSetSpecialSetting Then
                If z(BinaryResources.GetInt(23)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If z(BinaryResources.GetInt(22)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If z(BinaryResources.GetInt(27)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If z(BinaryResources.GetInt(28)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If z(BinaryResources.GetInt(26)) Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
            End If
            If MyProject.IsCalculated Then
                IsPlasticDisplayed = BinaryResources.GetInt(1) <> 0
                If z(BinaryResources.GetInt(71)) Then
                    IsPlasticDisplayed = BinaryResources.GetInt(0) <> 0
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
                If UnitConversions.ShowCentroids Or IsPlasticDisplayed Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                    IsLroemaDrawn = BinaryResources.GetInt(0) <> 0
                End If
            End If
        End If
#End Region

        ' When ShiftLegend holds, the origin moves left by the side-table width plus a different
        ' gap. The table cursor is set a resource offset past ShearStrengthLegendLocation.Y, which
        ' is still the zero of the new Point at this point because it is assigned only afterwards.
        If ShiftLegend Then
            LeftIntialValue = LeftMargine - SideTableWidth - BinaryResources.GetInt(42)
            ImDrawingTopY = ShearStrengthLegendLocation.Y + BinaryResources.GetInt(307)
        End If

        ' The side tables and the legend share one X, a resource offset right of the chosen
        ' origin. The legend starts a resource offset above JJ.
        SideTableLocation.X = LeftIntialValue + BinaryResources.GetInt(80)
        ShearStrengthLegendLocation.X = SideTableLocation.X
        ShearStrengthLegendLocation.Y = JJ - BinaryResources.GetInt(42)

        ' For every non-offshore layout, the origin is reset to LeftMargine and the legend moves
        ' beside the drawing (II plus the margin, less the spacing) and below JJ. The spacing
        ' becomes the resource value minus itself, and IsHorizontalLegend decides whether later
        ' legend steps move along X or Y.
        If Not IsOffShore Then
            LeftIntialValue = LeftMargine
            ShearStrengthLegendLocation.X = II + LeftMargine - intervalbetweenColorCOmponent
            ShearStrengthLegendLocation.Y = JJ + BinaryResources.GetInt(42)
            intervalbetweenColorCOmponent = BinaryResources.GetInt(1) - intervalbetweenColorCOmponent
            IsHorizontalLegend = BinaryResources.GetInt(1) <> 0
        End If

        ' In the onshore layout, when specs are drawn and any soil code is in use, the top origin
        ' is raised by a resource offset. This leaves room for the code table, which that layout
        ' draws under the graph.
        If DrawSpecs AndAlso (MyProject.Stages(StageNumber).SoilCode_Use Or MyProject.Stages(StageNumber).UseMultipleCodes) AndAlso Not IsOffShore Then
            If IsOnShore Then
                TopIntialValue = TopIntialValue - BinaryResources.GetInt(54)
            End If
        End If

        ' Axis limits come straight from the project extents, with Ymax taken from Top and Ymin
        ' from Bottom. They must be filled in before this settings object is handed to
        ' SetDrawingScales.
        GlobalAxesDrawScale.Xmax = GeneralDrawScale.Right
        GlobalAxesDrawScale.Xmin = GeneralDrawScale.Left
        GlobalAxesDrawScale.Ymax = GeneralDrawScale.Top
        GlobalAxesDrawScale.Ymin = GeneralDrawScale.Bottom

        If DrawSpecs AndAlso (If(IsOffShore, 1, 0) = BinaryResources.GetInt(1) And IsOnShore) Then
            TopIntialValue = TopIntialValue + BinaryResources.GetInt(2622)
        End If

        Dim ResultMode As Integer
        Dim y As Integer

        ' Order matters here. The scales are set from the chosen origin first, with TopIntialValue
        ' minus JJ as the vertical argument, and only then are the load and plate-load scales
        ' computed from the same settings. MaximumLoad uses the opposite pair of flags and is
        ' multiplied by a resource factor. Both load scales are divided by the same factor when
        ' result axes are displayed.
        GraphDrawing2.SetDrawingScales(GlobalAxesDrawScale, LeftIntialValue, TopIntialValue - JJ, BinaryResources.GetInt(37), BinaryResources.GetInt(54))
        MaximumLoadBeforeDesign = UnitConversions.DetermineLoadDrawingScale(StageNumber, MyProject, GlobalAxesDrawScale, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)
        PlateLoadDrawScale = UnitConversions.DeterminePlateLoadDrawingScale(StageNumber, MyProject, GlobalAxesDrawScale)
        MaximumLoad = UnitConversions.DetermineLoadDrawingScale(StageNumber, MyProject, GlobalAxesDrawScale, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0) * BinaryResources.GetDouble(50)
        If UnitConversions.ResultAxesDisplayed(MyProject, StageNumber, UnitConversions.MemberFlags) Then
            MaximumLoadBeforeDesign /= BinaryResources.GetDouble(43)
            MaximumLoad /= BinaryResources.GetDouble(43)
        End If

        ' DrawPileResultStep is CutoffDepth rounded by CInt, minus a resource offset, and never
        ' below a resource floor. For a CutoffDepth of 12.6, CInt gives 13, so the step is 13
        ' minus the offset unless that falls under the floor.
        IsResultShown = ResultsAreShown(MyProject, StageNumber, z)
        If MyProject.IsCalculated And UnitConversions.ShowGridNumbers Then
            DrawPileResultInfo = IsResultShown
            DrawPileResultInfoJ = CInt(UnitConversions.CutoffDepth)
            DrawPileResultStep = Math.Max(DrawPileResultInfoJ - BinaryResources.GetInt(71), BinaryResources.GetInt(1))
        End If

        ' ResultMode starts at a resource value. It changes only when z at resource index 71 is
        ' set and both the project and the stage are calculated. IsSolving is tested after
        ' IsMetric, so when both hold, the IsSolving value wins. The same test also resets
        ' ShiftLegend and IsPlasticDisplayed, which DrawPile and the legend code then read.
        ResultMode = BinaryResources.GetInt(1)
        Try
            ShiftLegend = BinaryResources.GetInt(1) <> 0
            IsPlasticDisplayed = BinaryResources.GetInt(1) <> 0
            If z(BinaryResources.GetInt(71)) AndAlso (MyProject.IsCalculated And MyProject.Stages(StageNumber).IsCalculated) Then
                ShiftLegend = BinaryResources.GetInt(0) <> 0
                IsPlasticDisplayed = BinaryResources.GetInt(0) <> 0
                If UnitConversions.IsMetric Then
                    ResultMode = BinaryResources.GetInt(0)
                End If
                If UnitConversions.IsSolving Then
                    ResultMode = BinaryResources.GetInt(3)
                End If
            End If
            ' DrawPile draws the pile of the selected group. Any exception is caught and dropped,
            ' so the loads, legends and tables are still attempted.
            DrawPile(g, MyProject.Anchors3(groupNumber), GlobalAxesDrawScale, GeneralDrawScale, II, JJ, PlateLoadDrawScale, StageNumber, DrawPileResultInfo, DrawPileResultInfoJ, ShiftLegend, ResultMode, LocalFont, MyProject, IsDisplayed, CodeTables.IsPileRounded)
        Catch ex As Exception

        End Try

        Dim IsDrectionChanged As Boolean
        Try
            ' Loads are drawn only when the group has MyLoads. DetermineLoadDirection is computed
            ' once and passed to both Draw calls so they agree on direction. Both calls take their
            ' pile from a fixed Anchors3 entry rather than from groupNumber, and only the first
            ' one receives DrawingScale_Change_OnResultsPage.
            If MyProject.Anchors3(groupNumber).MyLoads IsNot Nothing Then

                IsDrectionChanged = MyProject.Anchors3(groupNumber).MyLoads.DetermineLoadDirection(StageNumber, MyProject, MyProject.Anchors3(groupNumber).MyRes, CodeTables.IsPileVisible, CodeTables.IsPileHidden)
                MyProject.Anchors3(groupNumber).MyLoads.Draw(g, StageNumber, II, JJ, GlobalAxesDrawScale, GeneralDrawScale, MaximumLoad, BinaryResources.GetInt(1) <> 0, DrawPileResultStep, LocalFont, MyProject.Anchors3(BinaryResources.GetInt(1)).MyPile, IsDrectionChanged, BinaryResources.GetInt(1) <> 0, DrawingScale_Change_OnResultsPage)
                MyProject.Anchors3(groupNumber).myLoadsTrap.Draw(g, StageNumber, II, JJ, GlobalAxesDrawScale, GeneralDrawScale, MaximumLoad, BinaryResources.GetInt(1) <> 0, DrawPileResultStep, LocalFont, MyProject.Anchors3(BinaryResources.GetInt(1)).MyPile, IsDrectionChanged, BinaryResources.GetInt(1) <> 0)
            End If
        Catch ex As Exception

        End Try

        If MyProject.IsCalculated And MyProject.Stages(StageNumber).IsCalculated Then
            Try
                If UnitConversions.ShowCentroids Or IsPlasticDisplayed Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                    ' The legend title is overwritten in order, so the last true flag wins:
                    ' dimension lines over annotations, annotations over centroids, and centroids
                    ' over the default text. With ShowCentroids and ShowDimensionLines both on,
                    ' the dimension-lines title is used.
                    LegendTitle = TextDecoder.Decode("", 63153)

                    If UnitConversions.ShowCentroids Then
                        LegendTitle = TextDecoder.Decode("", 63629)
                    End If
                    If UnitConversions.ShowAnnotations Then
                        LegendTitle = TextDecoder.Decode("", 59224)
                    End If
                    If UnitConversions.ShowDimensionLines Then
                        LegendTitle = TextDecoder.Decode("", 63603)
                    End If

                    ' The colour scale is capped at MyProject.MaxDemand and drawn at the current
                    ' legend location with LegendForColorScale.
                    FlowBoundaryHelpers.DrawShadeMeasureWithInterColorUpperLimit1(g, ShearStrengthLegendLocation.X, ShearStrengthLegendLocation.Y, BinaryResources.GetInt(26), BinaryResources.GetInt(1083), MyProject.MaxDemand, _
                        LegendTitle, BinaryResources.GetFloat(5), LegendForColorScale)

                    ' Stepping the legend location here lets a later legend sit beside this one (X
                    ' step) or under it (Y step). The counter change then feeds the cursor test
                    ' that follows.
                    If Not IsHorizontalLegend Then
                        ShearStrengthLegendLocation.X = ShearStrengthLegendLocation.X + intervalbetweenColorCOmponent
                    Else
                        ShearStrengthLegendLocation.Y = ShearStrengthLegendLocation.Y + LocaddY
                    End If
                    LocaddmaxY = LocaddmaxY + BinaryResources.GetInt(0)
                End If
            Catch ex As Exception

            End Try
        End If

        ' When the legend counter reaches the resource threshold and IsHorizontalLegend is not
        ' set, the side-table cursor moves a resource offset past the legend's current Y so the
        ' tables clear it.
        If LocaddmaxY >= BinaryResources.GetInt(1) Then
            If Not IsHorizontalLegend Then
                ImDrawingTopY = ShearStrengthLegendLocation.Y + BinaryResources.GetInt(307)

            End If
        End If

        ' Side-table text is white, or yellow for output drawings.
        Dim UserDefinedColor As Color = Color.White
        If IsDrawingOuput Then
            UserDefinedColor = Color.Yellow
        End If

#Region "Draw Specs"
        ' Specs use one of three layouts. When the layout is neither offshore nor onshore, the
        ' classical assumptions (plus seismic acceleration when EQ_Use) go near the graph corner.
        ' Onshore puts the assumptions under the graph. Offshore draws the general assumption
        ' table at the side-table position and cursor.
        If DrawSpecs Then
            Try
                If Not IsOffShore Then
                    If Not IsOnShore Then
                        Draw_ClassicalAssumptions(g, StageNumber, MyProject.Stages(StageNumber), GlobalAxesDrawScale, II - BinaryResources.GetInt(290), JJ - BinaryResources.GetInt(290), II - BinaryResources.GetInt(290), MyProject.Stages(StageNumber).WaterData, MyProject.ProjectInfo, MyProject, LegendForColorScale)

                        Try
                            If MyProject.Stages(StageNumber).EQ_Use Then
                                Draw_SeismicAccel(g, StageNumber, MyProject.Stages(StageNumber), MyProject.GroundProfile, II, JJ - BinaryResources.GetInt(290), II + LeftMargine, LocalFont)
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        ' y is the bottom of the plotted range plus a resource gap. For Ymax minus
                        ' Ymin of 20 and a YScale of 5, it is JJ plus 100 plus the gap, rounded by
                        ' CInt.
                        y = CInt(JJ + (GlobalAxesDrawScale.Ymax - GlobalAxesDrawScale.Ymin) * GlobalAxesDrawScale.YScale + BinaryResources.GetDouble(85))
                        Draw_ClassicalAssumptions(g, StageNumber, MyProject.Stages(StageNumber), GlobalAxesDrawScale, II - BinaryResources.GetInt(42), y, II - BinaryResources.GetInt(42), MyProject.Stages(StageNumber).WaterData, MyProject.ProjectInfo, MyProject, LegendForColorScale)

                    End If
                Else
                    Draw_GeneralAssumptionTableOnSide(g, StageNumber, MyProject, SideTableLocation.X, ImDrawingTopY, SideTableWidth, TotalColWidth, LocalFont, LocalFont, BinaryResources.GetInt(1) <> 0, UserDefinedColor)
                End If
            Catch ex As Exception

            End Try

            ' The cursor advances by a resource amount after the assumptions step, whichever
            ' layout was used.
            ImDrawingTopY = ImDrawingTopY + BinaryResources.GetInt(21)

            Try
                ' A single soil code is drawn when SoilCode_Use holds and the 0/1 form of
                ' UseMultipleCodes matches the resource value. In the side-table layout, the
                ' cursor then moves down by TotalColWidth plus a resource width, times a resource
                ' row count, plus a gap.
                If MyProject.Stages(StageNumber).SoilCode_Use And (If(MyProject.Stages(StageNumber).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1)) Then
                    If Not IsOffShore Then
                        If Not IsOnShore Then
                            y = CInt(JJ + (GlobalAxesDrawScale.Ymax - GlobalAxesDrawScale.Ymin) * GlobalAxesDrawScale.YScale - BinaryResources.GetDouble(324))
                            Draw_SoilCode(g, StageNumber, MyProject.Stages(StageNumber), GlobalAxesDrawScale, II, y, II + BinaryResources.GetInt(37), BinaryResources.GetInt(1) <> 0, LegendForColorScale)
                        Else
                            y = CInt(JJ + (GlobalAxesDrawScale.Ymax - GlobalAxesDrawScale.Ymin) * GlobalAxesDrawScale.YScale + BinaryResources.GetDouble(359))
                            Draw_SoilCode(g, StageNumber, MyProject.Stages(StageNumber), GlobalAxesDrawScale, II, y, II - BinaryResources.GetInt(290), BinaryResources.GetInt(1) <> 0, LegendForColorScale)

                        End If

                    Else
                        Draw_SoilCodeTableOnSide(g, SoilCodeDefaults.Columns(MyProject.Stages(StageNumber).SoilCode_Index), MyProject.Stages(StageNumber).SoilCode_Case, SideTableLocation.X, ImDrawingTopY, BinaryResources.GetInt(45), TotalColWidth, LocalFont, LocalFont, BinaryResources.GetInt(1) <> 0, UserDefinedColor, MyProject, StageNumber)
                        ImDrawingTopY = ImDrawingTopY + ((TotalColWidth + BinaryResources.GetInt(18)) * BinaryResources.GetInt(66) + BinaryResources.GetInt(42))
                    End If
                End If

                ' For multiple codes outside the onshore layout, the selected Mult_Codes entries
                ' are counted first. The table's top is then raised by one resource row height per
                ' selected code, so more selected codes start the table higher above JJ. The
                ' onshore layout uses the side table and advances the cursor the same way as the
                ' single-code table.
                If MyProject.Stages(StageNumber).UseMultipleCodes Then
                    If Not IsOnShore Then
                        TotalNowUsedCodes = BinaryResources.GetInt(1)
                        For inner_I = BinaryResources.GetInt(1) To MyProject.Stages(StageNumber).MultCode.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            If MyProject.Stages(StageNumber).Mult_Codes(inner_I) Then
                                TotalNowUsedCodes = TotalNowUsedCodes + BinaryResources.GetInt(0)
                            End If
                        Next
                        SoilCodeDefaults.Draw_UserDesignCodesG(g, MyProject.Stages(StageNumber), SoilCodeDefaults.ColumnList, BinaryResources.GetInt(17), LeftMargine - BinaryResources.GetInt(340), TopMargin + JJ - BinaryResources.GetInt(45) - BinaryResources.GetInt(26) * TotalNowUsedCodes, BinaryResources.GetInt(831), LocalFont, LocalFont)

                    Else
                        Draw_UserSoilCodeTableOnSide(g, MyProject.Stages(StageNumber).MultCode, SoilCodeDefaults.ColumnList, SideTableLocation.X, ImDrawingTopY, BinaryResources.GetInt(45), TotalColWidth, LocalFont, LocalFont, BinaryResources.GetInt(1) <> 0, UserDefinedColor, MyProject)
                        ImDrawingTopY = ImDrawingTopY + ((TotalColWidth + BinaryResources.GetInt(18)) * BinaryResources.GetInt(66) + BinaryResources.GetInt(42))
                    End If
                End If

            Catch ex As Exception

            End Try
        End If

#End Region

        ' The design-section result legend is skipped when RoundLoadDisplayed is True. Otherwise
        ' it needs ShowWeldMarks and both the project and the stage to be calculated.
        If Not RoundLoadDisplayed Then
            Try
                If UnitConversions.ShowWeldMarks AndAlso (MyProject.Stages(StageNumber).IsCalculated And MyProject.IsCalculated) Then
                    DrawDesignSectionResultLegend(g, MyProject.GroundProfile, JJ, JJ + BinaryResources.GetInt(76), LeftMargine, UnitConversions.MemberFlags, UnitConversions.GroundLayers, BinaryResources.GetInt(0) <> 0, LegendForColorScale, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1), MyProject)
                End If
            Catch ex As Exception

            End Try
        End If

        'Draw Axes
        If UnitConversions.HasChanges Then
            ' Axes are drawn only while UnitConversions.HasChanges is set.
            Try
                GraphDrawing2.DrawGraphAxes(g, II, JJ, GlobalAxesDrawScale, LocalFont, LocalFont)
            Catch ex As Exception

            End Try

        End If

        ' The caption joins StageName as a prefix with the stage's own Name and is drawn at JJ
        ' plus a resource offset using StageFont.
        Try
            'CALL drawing tool to show stage neme
            DrawSectionName(g, LeftMargine, TopMargin, II, JJ + BinaryResources.GetInt(37), StageName & MyProject.Stages(StageNumber).Name, StageFont)
        Catch ex As Exception

        End Try

    End Sub


End Module
