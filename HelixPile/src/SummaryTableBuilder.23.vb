Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Follows the same steps as UpdateExcavationStagesOnlyPile under other names: ShowBuilding
    ''' acts as DrawSpecs, ShowAnchorLoadTable as IsOffShore, ShowStrutLoadtable as IsOnShore,
    ''' IsRedundant as the z flags and UseWBB as the output-drawing flag. The pile is drawn through
    ''' DrawPileAndLateralResult with the result-segment and step-label arguments. Loads come from
    ''' LoadDrawingParameter rather than an Anchors3 group, and the result legend has no
    ''' RoundLoadDisplayed guard.
    ''' </summary>
    Public Sub UpdateExcavationStagesOnlyPileLateral(ByRef MySection As DesignSection, ByRef G As Graphics, ByRef xShift As Integer, ByRef ysh As Integer, ByRef Set_Color As StageListHelpers.StageSettings, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2, ByRef g_Set As GraphDrawing2.GraphSettings, ByRef SIdx As Integer, ByVal x_Shift As Integer, ByVal y_Shift As Integer, ByVal ShowAnchorLoadTable As Boolean, ByVal ShowStrutLoadtable As Boolean, ByRef UseWBB As Boolean, ByRef IsRedundant As Boolean(), ByRef Nexp As Integer, ByRef ShowBuilding As Boolean, ByRef LoadDrawingParameter As MOD_PileClass.Pile, ByRef UseMultiplecodes As Boolean, ByRef NResultSegment As Integer, ByRef NsegmentStart As Integer, ByRef Resultstring As String, ByRef StepbyStepLabel As Integer)

        ' ShowResults stays False and ResultIndex and ResultStart stay 0 unless the section is
        ' calculated and ShowGridNumbers is on.
        Dim ResultIndex As Integer, ResultStart As Integer
        Dim ShowResults As Boolean, bEQ As Boolean, IsSimpleSectionView As Boolean
        Dim J As Integer, count As Integer

        Dim w As Double = BinaryResources.GetDouble(97)
        Dim w1 As Double = BinaryResources.GetDouble(97)
        If ProjInfo.UnitSystem >= BinaryResources.GetInt(3) Then
            w = BinaryResources.GetDouble(17)
        End If

        Dim ss As String
        ' ye is the side-table cursor. It starts a resource offset above y_Shift, may move past
        ' the legend, and grows after each side table so the tables stack.
        Dim ye As Integer = y_Shift - BinaryResources.GetInt(37)
        Dim w_Table As Integer = BinaryResources.GetInt(18)

        ' PL.X gives the X of the side tables. PLimit is the legend anchor, which is stepped after
        ' the legend is drawn.
        Dim PL As Point
        PL = New Point
        Dim PLimit As Point
        PLimit = New Point

        ' NewPile counts drawn legends starting from -1 and later decides whether ye moves past
        ' the legend.
        Dim NewPile As Integer = -1
        ' xLegend is the legend step. For the simple section view it is replaced by the resource
        ' value minus itself.
        Dim xLegend As Integer = BinaryResources.GetInt(364)
        ' b plays the role of the legend-shift flag, and k collects the overlay checks that can
        ' decide b. Both are reset from resource values more than once before use.
        Dim b As Boolean = CBool(BinaryResources.GetInt(1))
        Dim ResultsShown As Boolean = CBool(BinaryResources.GetInt(1))
        Dim TableHeight As Integer = BinaryResources.GetInt(373)
        Dim k As Boolean = CBool(BinaryResources.GetInt(1))
        b = CBool(BinaryResources.GetInt(1))
        Dim wPlate As Double = BinaryResources.GetDouble(97)
        ' xsh and ysh2 are working copies of the ByRef origins, so the caller's xShift and ysh are
        ' only read in this method, never assigned.
        Dim xsh As Integer = xShift
        Dim ysh2 As Integer = ysh
        Dim LegendWidth As Integer = BinaryResources.GetInt(1530)

        Dim fontstyle As Font
        Dim fontstyle1 As Font
        Dim fontTitle As Font

        ' The default fonts use the decoded family name with three resource sizes. When UseWBB is
        ' set, they are swapped for the shared UnitConversions fonts.
        fontstyle = New Font(TextDecoder.Decode("", 58251), BinaryResources.GetFloat(4))
        fontstyle1 = New Font(TextDecoder.Decode("", 58251), BinaryResources.GetFloat(5))
        fontTitle = New Font(TextDecoder.Decode("", 58251), BinaryResources.GetFloat(14))
        If UseWBB Then
            fontstyle = UnitConversions.TitleFont
            fontstyle1 = UnitConversions.LabelFont
            fontTitle = UnitConversions.ValueFont
        End If

        b = CBool(BinaryResources.GetInt(1))
        ' These are the same overlay checks as in the pile version. Only the non-building branch
        ' lets k decide b. The building branch instead pulls xsh left by LegendWidth plus a
        ' resource gap.
        If ShowBuilding = False Then
            If MySection.Stages(SIdx).UseWaterPoint Then
                If IsRedundant(BinaryResources.GetInt(23)) = True Then k = CBool(BinaryResources.GetInt(0))
                If IsRedundant(BinaryResources.GetInt(22)) = True Then k = CBool(BinaryResources.GetInt(0))
                If IsRedundant(BinaryResources.GetInt(27)) = True Then k = CBool(BinaryResources.GetInt(0))
                If IsRedundant(BinaryResources.GetInt(28)) = True Then k = CBool(BinaryResources.GetInt(0))
                If IsRedundant(BinaryResources.GetInt(26)) = True Then k = CBool(BinaryResources.GetInt(0))
            End If

            If MySection.IsCalculated Then
                bEQ = CBool(BinaryResources.GetInt(1))
                If IsRedundant(BinaryResources.GetInt(71)) = True Then
                    bEQ = CBool(BinaryResources.GetInt(0))
                    k = CBool(BinaryResources.GetInt(0))
                End If

                If UnitConversions.ShowCentroids Or bEQ Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                    k = CBool(BinaryResources.GetInt(0))
                End If
            End If

            If k Then b = CBool(BinaryResources.GetInt(0))
        Else
            xsh = xShift - LegendWidth - BinaryResources.GetInt(37)
            If MySection.Stages(SIdx).UseWaterPoint Then
                If IsRedundant(BinaryResources.GetInt(23)) = True Then k = CBool(BinaryResources.GetInt(0))
                If IsRedundant(BinaryResources.GetInt(22)) = True Then k = CBool(BinaryResources.GetInt(0))
                If IsRedundant(BinaryResources.GetInt(27)) = True Then k = CBool(BinaryResources.GetInt(0))
                If IsRedundant(BinaryResources.GetInt(28)) = True Then k = CBool(BinaryResources.GetInt(0))
                If IsRedundant(BinaryResources.GetInt(26)) = True Then k = CBool(BinaryResources.GetInt(0))
            End If

            If MySection.IsCalculated Then
                bEQ = CBool(BinaryResources.GetInt(1))
                If IsRedundant(BinaryResources.GetInt(71)) = True Then
                    bEQ = CBool(BinaryResources.GetInt(0))
                    k = CBool(BinaryResources.GetInt(0))
                End If

                If UnitConversions.ShowCentroids Or bEQ Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                    k = CBool(BinaryResources.GetInt(0))
                End If
            End If
        End If

        ' PLimit has not been assigned yet, so ye becomes the resource offset measured from zero,
        ' and xsh uses a different gap from the building branch.
        If b Then
            xsh = xShift - LegendWidth - BinaryResources.GetInt(42)
            ye = PLimit.Y + BinaryResources.GetInt(307)
        End If

        PL.X = xsh + BinaryResources.GetInt(80)
        PLimit.X = PL.X
        PLimit.Y = y_Shift - BinaryResources.GetInt(42)

        ' When the anchor load table is off, the origin returns to xShift and the legend goes
        ' beside the drawing and below y_Shift. IsSimpleSectionView makes later legend steps move
        ' along Y instead of X.
        If ShowAnchorLoadTable = False Then
            xsh = xShift
            PLimit.X = x_Shift + xShift - xLegend
            PLimit.Y = y_Shift + BinaryResources.GetInt(42)
            xLegend = BinaryResources.GetInt(1) - xLegend
            IsSimpleSectionView = CBool(BinaryResources.GetInt(1))
        End If

        ' When building specs are drawn with a soil code in use and the strut table is shown, ysh2
        ' is raised by a resource offset before the scales are set.
        If ShowBuilding AndAlso (MySection.Stages(SIdx).SoilCode_Use Or MySection.Stages(SIdx).UseMultipleCodes) AndAlso Not ShowAnchorLoadTable Then
            If ShowStrutLoadtable Then
                ysh2 = ysh2 - BinaryResources.GetInt(54)
            End If
        End If

        g_Set.Xmax = ProjInfo.Right
        g_Set.Xmin = ProjInfo.Left
        g_Set.Ymax = ProjInfo.Top
        g_Set.Ymin = ProjInfo.Bottom

        If ShowBuilding AndAlso (If(ShowAnchorLoadTable, 1, 0) = BinaryResources.GetInt(1) And ShowStrutLoadtable) Then
            ysh2 = ysh2 + BinaryResources.GetInt(2622)
        End If

        Dim xg As Integer
        Dim ydmax As Integer
        Dim FontColor As Color

        ' The scales must be set before the load scales, because all three load values are
        ' computed from g_Set. w1 uses the opposite flag pair and a resource factor. Both w and w1
        ' are divided by the same factor when result axes are displayed.
        GraphDrawing2.SetDrawingScales(g_Set, xsh, ysh2 - y_Shift, BinaryResources.GetInt(37), BinaryResources.GetInt(54))
        w = UnitConversions.DetermineLoadDrawingScale(SIdx, MySection, g_Set, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)))
        wPlate = UnitConversions.DeterminePlateLoadDrawingScale(SIdx, MySection, g_Set)
        w1 = UnitConversions.DetermineLoadDrawingScale(SIdx, MySection, g_Set, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1))) * BinaryResources.GetDouble(50)

        If UnitConversions.ResultAxesDisplayed(MySection, SIdx, UnitConversions.MemberFlags) Then
            w /= BinaryResources.GetDouble(43)
            w1 /= BinaryResources.GetDouble(43)
        End If

        ResultsShown = ResultsAreShown(MySection, SIdx, IsRedundant)

        ' ResultStart is CutoffDepth rounded by CInt, minus a resource offset, and never below a
        ' resource floor. A CutoffDepth of 7.5 rounds to 8 under CInt's banker's rounding before
        ' the offset is taken.
        If MySection.IsCalculated And UnitConversions.ShowGridNumbers Then
            ShowResults = ResultsShown
            ResultIndex = CInt(UnitConversions.CutoffDepth)
            ResultStart = Math.Max(ResultIndex - BinaryResources.GetInt(71), BinaryResources.GetInt(1))
        End If

        ' xg is the result mode passed to DrawPileAndLateralResult. When both UnitConversions
        ' flags hold, IsSolving is tested last and decides the value.
        xg = BinaryResources.GetInt(1)

        Try
            b = CBool(BinaryResources.GetInt(1))
            bEQ = CBool(BinaryResources.GetInt(1))

            If IsRedundant(BinaryResources.GetInt(71)) = True AndAlso (MySection.IsCalculated = True And MySection.Stages(SIdx).IsCalculated) Then
                b = CBool(BinaryResources.GetInt(0))
                bEQ = CBool(BinaryResources.GetInt(0))

                If UnitConversions.IsMetric = True Then xg = BinaryResources.GetInt(0)
                If UnitConversions.IsSolving = True Then xg = BinaryResources.GetInt(3)

            End If

            ' DrawPileAndLateralResult receives the segment range, the step label and the
            ' live-update flag on top of the pile arguments. Any exception is dropped, so the load
            ' drawing still runs.
            DrawPileAndLateralResult(G, LoadDrawingParameter, g_Set, ProjInfo, x_Shift, y_Shift, wPlate, SIdx, ShowResults, ResultIndex, b, xg, fontstyle1, MySection, UseMultiplecodes, CodeTables.IsPileRounded, NResultSegment, NsegmentStart, StepbyStepLabel, UnitConversions.UseLiveUpdate)

        Catch ex_A As Exception

        End Try

        Try
            ' Pos is computed once so that both load drawings use the same direction. Only
            ' MyLoads.Draw receives StepbyStepLabel, and both calls take their pile from a fixed
            ' Anchors3 entry.
            If LoadDrawingParameter.MyLoads IsNot Nothing Then
                Dim Pos As Boolean = LoadDrawingParameter.MyLoads.DetermineLoadDirection(SIdx, MySection, LoadDrawingParameter.MyRes, CodeTables.IsPileVisible, CodeTables.IsPileHidden)
                LoadDrawingParameter.MyLoads.Draw(G, SIdx, x_Shift, y_Shift, g_Set, ProjInfo, w1, CBool(BinaryResources.GetInt(1)), ResultStart, fontstyle1, MySection.Anchors3(BinaryResources.GetInt(1)).MyPile, Pos, CBool(BinaryResources.GetInt(1)), StepbyStepLabel)
                LoadDrawingParameter.myLoadsTrap.Draw(G, SIdx, x_Shift, y_Shift, g_Set, ProjInfo, w1, CBool(BinaryResources.GetInt(1)), ResultStart, fontstyle1, MySection.Anchors3(BinaryResources.GetInt(1)).MyPile, Pos, CBool(BinaryResources.GetInt(1)))
            End If
        Catch ex_A As Exception

        End Try

        If MySection.IsCalculated And MySection.Stages(SIdx).IsCalculated Then
            Try

                If UnitConversions.ShowCentroids Or bEQ Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then

                    ' The title priority is the same as in the pile version: the last true flag
                    ' among centroids, annotations and dimension lines sets the text.
                    ss = TextDecoder.Decode("", 59318)
                    If UnitConversions.ShowCentroids Then
                        ss = TextDecoder.Decode("", 61082)
                    End If
                    If UnitConversions.ShowAnnotations Then
                        ss = TextDecoder.Decode("", 63106)
                    End If
                    If UnitConversions.ShowDimensionLines Then
                        ss = TextDecoder.Decode("", 57353)
                    End If

                    FlowBoundaryHelpers.DrawShadeMeasureWithInterColorUpperLimit1(G, PLimit.X, PLimit.Y, BinaryResources.GetInt(26), BinaryResources.GetInt(1083), MySection.MaxDemand, ss, BinaryResources.GetFloat(5), fontstyle)

                    ' The legend anchor steps along X by xLegend, or along Y by TableHeight in the
                    ' simple section view, so a following legend does not overlap this one.
                    If IsSimpleSectionView = False Then
                        PLimit.X = PLimit.X + xLegend
                    Else
                        PLimit.Y = PLimit.Y + TableHeight
                    End If

                    NewPile = NewPile + BinaryResources.GetInt(0)
                End If
            Catch ex As Exception

            End Try
        End If

        ' When the legend counter reaches the resource threshold outside the simple view, the
        ' side-table cursor moves past the legend's current Y.
        If NewPile >= BinaryResources.GetInt(1) Then
            If IsSimpleSectionView = False Then
                ye = PLimit.Y + BinaryResources.GetInt(307)
            End If
        End If

        ' Table text is white, or yellow when UseWBB is set.
        FontColor = Color.White
        If UseWBB Then
            FontColor = Color.Yellow
        End If

        ' There are three layouts. With neither table flag set, the classical assumptions and any
        ' seismic acceleration go near the graph corner. The strut layout puts them below the
        ' plot. The anchor layout draws the general assumption table at PL.X and ye.
        If ShowBuilding Then

            Try

                If ShowAnchorLoadTable = False Then
                    If ShowStrutLoadtable = False Then

                        Draw_ClassicalAssumptions(G, SIdx, MySection.Stages(SIdx), g_Set, x_Shift - BinaryResources.GetInt(290), y_Shift - BinaryResources.GetInt(290), x_Shift - BinaryResources.GetInt(290), MySection.Stages(SIdx).WaterData, MySection.ProjectInfo, MySection, fontstyle)

                        Try
                            If MySection.Stages(SIdx).EQ_Use Then
                                Draw_SeismicAccel(G, SIdx, MySection.Stages(SIdx), MySection.GroundProfile, x_Shift, y_Shift - BinaryResources.GetInt(290), x_Shift + xShift, fontstyle1)
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        ' ydmax is y_Shift plus the plotted height plus a resource gap. For Ymax
                        ' minus Ymin of 10 and a YScale of 8, it is y_Shift plus 80 plus the gap.
                        ydmax = CInt(y_Shift + (g_Set.Ymax - g_Set.Ymin) * g_Set.YScale + BinaryResources.GetDouble(85))

                        Draw_ClassicalAssumptions(G, SIdx, MySection.Stages(SIdx), g_Set, x_Shift - BinaryResources.GetInt(42), ydmax, x_Shift - BinaryResources.GetInt(42), MySection.Stages(SIdx).WaterData, MySection.ProjectInfo, MySection, fontstyle)

                    End If
                Else
                    Draw_GeneralAssumptionTableOnSide(G, SIdx, MySection, PL.X, ye, LegendWidth, w_Table, fontstyle1, fontstyle1, CBool(BinaryResources.GetInt(1)), FontColor)
                End If
            Catch ex As Exception

            End Try

            ye = ye + BinaryResources.GetInt(21)

            Try
                ' A single soil code needs SoilCode_Use and a resource-matched UseMultipleCodes.
                ' In the anchor layout it goes into the side table, and ye then grows by w_Table
                ' plus a resource width, times a resource row count, plus a gap.
                If MySection.Stages(SIdx).SoilCode_Use And (If(MySection.Stages(SIdx).UseMultipleCodes, 1, 0) = BinaryResources.GetInt(1)) Then

                    If ShowAnchorLoadTable = False Then
                        If ShowStrutLoadtable = False Then

                            ydmax = CInt(y_Shift + (g_Set.Ymax - g_Set.Ymin) * g_Set.YScale - BinaryResources.GetDouble(324))

                            Draw_SoilCode(G, SIdx, MySection.Stages(SIdx), g_Set, x_Shift, ydmax, x_Shift + BinaryResources.GetInt(37), CBool(BinaryResources.GetInt(1)), fontstyle)
                        Else
                            ydmax = CInt(y_Shift + (g_Set.Ymax - g_Set.Ymin) * g_Set.YScale + BinaryResources.GetDouble(359))

                            Draw_SoilCode(G, SIdx, MySection.Stages(SIdx), g_Set, x_Shift, ydmax, x_Shift - BinaryResources.GetInt(290), CBool(BinaryResources.GetInt(1)), fontstyle)

                        End If
                    Else
                        Draw_SoilCodeTableOnSide(G, SoilCodeDefaults.Columns(MySection.Stages(SIdx).SoilCode_Index), MySection.Stages(SIdx).SoilCode_Case, PL.X, ye, BinaryResources.GetInt(45), w_Table, fontstyle1, fontstyle1, CBool(BinaryResources.GetInt(1)), FontColor, MySection, SIdx)

                        ye = ye + ((w_Table + BinaryResources.GetInt(18)) * BinaryResources.GetInt(66) + BinaryResources.GetInt(42))

                    End If
                End If

                ' Outside the strut layout, the selected Mult_Codes entries are counted and the
                ' table top is raised one resource row per selected code. The top uses the
                ' caller's ysh, not the adjusted ysh2. The strut layout uses the side table and
                ' advances ye.
                If MySection.Stages(SIdx).UseMultipleCodes Then
                    If ShowStrutLoadtable = False Then
                        count = BinaryResources.GetInt(1)
                        For J = BinaryResources.GetInt(1) To MySection.Stages(SIdx).MultCode.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            If MySection.Stages(SIdx).Mult_Codes(J) Then count = count + BinaryResources.GetInt(0)
                        Next
                        SoilCodeDefaults.Draw_UserDesignCodesG(G, MySection.Stages(SIdx), SoilCodeDefaults.ColumnList, BinaryResources.GetInt(17), xShift - BinaryResources.GetInt(340), ysh + y_Shift - BinaryResources.GetInt(45) - BinaryResources.GetInt(26) * count, BinaryResources.GetInt(831), fontstyle1, fontstyle1)
                    Else

                        Draw_UserSoilCodeTableOnSide(G, MySection.Stages(SIdx).MultCode, SoilCodeDefaults.ColumnList, PL.X, ye, BinaryResources.GetInt(45), w_Table, fontstyle1, fontstyle1, CBool(BinaryResources.GetInt(1)), FontColor, MySection)

                        ye = ye + ((w_Table + BinaryResources.GetInt(18)) * BinaryResources.GetInt(66) + BinaryResources.GetInt(42))

                    End If
                End If
            Catch ex As Exception

            End Try

        End If

        Try
            ' Unlike the pile version, no caller flag can suppress this result legend. It depends
            ' only on ShowWeldMarks and both the stage and the section being calculated.
            If UnitConversions.ShowWeldMarks AndAlso (MySection.Stages(SIdx).IsCalculated And MySection.IsCalculated) Then

                DrawDesignSectionResultLegend(G, MySection.GroundProfile, y_Shift, y_Shift + BinaryResources.GetInt(76), xShift, UnitConversions.MemberFlags, UnitConversions.GroundLayers, CBool(BinaryResources.GetInt(0)), fontstyle, CBool(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), MySection)

            End If
        Catch ex As Exception

        End Try

        ' Axes are drawn only while UnitConversions.HasChanges is set.
        If UnitConversions.HasChanges Then
            Try
                GraphDrawing2.DrawGraphAxes(G, x_Shift, y_Shift, g_Set, fontstyle1, fontstyle1)
            Catch ex As Exception

            End Try

        End If

        Try
            ' The caption is Resultstring followed by the stage's Name, drawn at the caller's
            ' unshifted xShift and ysh with fontTitle.
            DrawSectionName(G, xShift, ysh, x_Shift, y_Shift + BinaryResources.GetInt(37), Resultstring & MySection.Stages(SIdx).Name, fontTitle)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shifts a design section by dx horizontally and dy vertically, one category per flag. Each
    ''' category runs in its own Try, so a failure in one leaves the others moved. Only a
    ''' GroundProfile failure reports the exception in a message box. MoveStages covers stage
    ''' surfaces, water points and water data, while MoveLineLoads also covers the surcharges.
    ''' </summary>
    Public Sub Move_All(ByVal dx As Double, ByVal dy As Double, ByRef MySection As DesignSection, ByVal MoveProjectInfo As Boolean, ByVal MoveCurrentBoringOnly As Boolean, ByVal MoveBoring As Boolean, ByVal MoveStages As Boolean, ByVal MoveStageWaterPointAndData As Boolean, ByVal MoveDrilledSections As Boolean, ByVal MoveLineLoads As Boolean, ByVal MoveCircularLoads As Boolean)
        Dim i As Integer


        If MoveProjectInfo Then
            Try
                ' Move_ProjectInfo is applied to both ProjectInfo and Geometry, so the frame and
                ' the geometry bounds shift by the same amounts.
                Move_ProjectInfo(MySection.ProjectInfo, dx, dy)
                Move_ProjectInfo(MySection.Geometry, dx, dy)

            Catch ex As Exception

            End Try

            Try
                Move_GraphSetting(MySection.GroundProfile, dx, dy)

            Catch ex As Exception
                MsgBox(ex.ToString, CType(BinaryResources.GetInt(1), MsgBoxStyle))
            End Try
        End If


        ' MoveBoring shifts every boring in the CountryLookup.Project3D list and takes precedence.
        ' Only without it does MoveCurrentBoringOnly shift just the boring at this section's
        ' BoringIndex.
        If MoveBoring Then
            Try
                Move_Borings(CountryLookup.Project3D.Borings, dx, dy)

            Catch ex As Exception

            End Try
        Else
            If MoveCurrentBoringOnly Then
                Try
                    Move_Boring(CountryLookup.Project3D.Borings(MySection.BoringIndex), dx, dy)
                Catch ex As Exception

                End Try
            End If
        End If

        If MoveStages Then
            Try
                ' Stage surfaces and water points are moved in separate loops, each with its own
                ' Try. An exception in the surfaces loop therefore stops only the remaining
                ' surfaces, not the water points.
                For i = BinaryResources.GetInt(1) To MySection.Stages.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Move_Stage(MySection.Stages(i), dx, dy)
                Next
            Catch ex As Exception

            End Try

            Try
                For i = BinaryResources.GetInt(1) To MySection.Stages.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Move_StageWaterPoints(MySection.Stages(i), dx, dy)
                Next
            Catch ex As Exception

            End Try

            Try
                ' This pass is bounded by GetNumberOfStages rather than Stages.Count. The water
                ' level Z and PrimaryValue shift by dy only, while a CustomSurface, when present,
                ' moves in both directions.
                For i = BinaryResources.GetInt(1) To MySection.GetNumberOfStages Step BinaryResources.GetInt(0)
                    MySection.Stages(i).WaterData.Z += dy
                    MySection.Stages(i).WaterData.PrimaryValue += dy
                    If MySection.Stages(i).WaterData.CustomSurface IsNot Nothing Then MySection.Stages(i).WaterData.CustomSurface.Move(dx, dy)
                Next
            Catch ex As Exception

            End Try
        End If

        If MoveDrilledSections Then
            Try
                ' Every anchor entry moves its own MyPile, which covers each group drawn by the
                ' update routines.
                For Each drsec In MySection.Anchors3

                    drsec.MyPile.Move(dx, dy)
                Next
            Catch ex As Exception

            End Try
        End If

        If MoveLineLoads Then
            Try
                ' Line loads and surcharges both move under MoveLineLoads, each list in its own
                ' Try.
                For i = BinaryResources.GetInt(1) To MySection.LineLoads.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Move_LineLoad(MySection.LineLoads(i), dx, dy)
                Next
            Catch ex As Exception

            End Try

            Try
                For i = BinaryResources.GetInt(1) To MySection.Surcharges.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    MySection.Surcharges.Item(i).Move(dx, dy)

                Next
            Catch ex As Exception

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Swaps the design sections at Parent_DesignSection and Child_DesignSection while keeping
    ''' links aimed at the same content. It exits unchanged when the array's upper bound is 0, when
    ''' both indices are equal, or when either index lies outside the resource lower bound up to
    ''' Last_DesignSection.
    ''' </summary>
    Public Function MoveDesignSection(ByRef DesignSections As DesignSection(), ByRef Parent_DesignSection As Integer, ByRef Child_DesignSection As Integer) As Object
        Dim Last_DesignSection As Integer
        Dim idx As Integer
        Dim MyOldLink() As Integer
        Dim MyOldUseLink() As Boolean

        Last_DesignSection = DesignSections.GetUpperBound(BinaryResources.GetInt(1))
        If Last_DesignSection = 0 Then Exit Function
        If Child_DesignSection = Parent_DesignSection Then
            Exit Function
        End If

        If Child_DesignSection < BinaryResources.GetInt(1) Or Child_DesignSection > Last_DesignSection Then Exit Function
        If Parent_DesignSection < BinaryResources.GetInt(1) Or Parent_DesignSection > Last_DesignSection Then Exit Function

        ReDim MyOldLink(Last_DesignSection + BinaryResources.GetInt(0) - 1)
        ReDim MyOldUseLink(Last_DesignSection + BinaryResources.GetInt(0) - 1)

        ' The link values are captured before the copies, because the copies below may overwrite
        ' the entries, and the original values are needed to rebuild the links.
        For idx = BinaryResources.GetInt(1) To Last_DesignSection Step BinaryResources.GetInt(0)
            MyOldLink(idx) = DesignSections(idx).LinkIndex
            MyOldUseLink(idx) = DesignSections(idx).LinkToDesignSection
        Next

        Dim TempIDSection As DesignSection

        ' A three-way copy through TempIDSection swaps the two entries' contents. Every flag
        ' passed to Copy_DesignSection here is the same resource value.
        Copy_DesignSection(DesignSections(Child_DesignSection), TempIDSection, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))

        Copy_DesignSection(DesignSections(Parent_DesignSection), DesignSections(Child_DesignSection), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))

        Copy_DesignSection(TempIDSection, DesignSections(Parent_DesignSection), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(0)))
        ' Any saved link that named one of the swapped indices now names the other. For example,
        ' with Parent 2 and Child 5, a section at index 7 linked to 2 becomes linked to 5, where
        ' that content now lives.
        For idx = BinaryResources.GetInt(1) To Last_DesignSection Step BinaryResources.GetInt(0)
            If MyOldLink(idx) = Parent_DesignSection Then
                MyOldLink(idx) = Child_DesignSection
            ElseIf MyOldLink(idx) = Child_DesignSection Then
                MyOldLink(idx) = Parent_DesignSection
            End If
        Next

        ' Swapping the two saved entries makes each link travel with its content. If section 5 was
        ' linked to 2, its remapped link of 5 moves to index 2, so the content now at 2 points to
        ' the former parent at 5.
        GeometryHelpers.SwapValues(MyOldLink(Child_DesignSection), MyOldLink(Parent_DesignSection))
        GeometryHelpers.SwapValues(MyOldUseLink(Child_DesignSection), MyOldUseLink(Parent_DesignSection))
        DesignSections(Child_DesignSection).LinkIndex = MyOldLink(Child_DesignSection)
        DesignSections(Child_DesignSection).LinkToDesignSection = MyOldUseLink(Child_DesignSection)

        DesignSections(Parent_DesignSection).LinkIndex = MyOldLink(Parent_DesignSection)
        DesignSections(Parent_DesignSection).LinkToDesignSection = MyOldUseLink(Parent_DesignSection)

        Last_DesignSection = DesignSections.GetUpperBound(BinaryResources.GetInt(1))
        ' This second remapping pass works on the current LinkIndex values. It applies only to
        ' entries that pass the resource-based test on being both the child and the parent index.
        For idx = BinaryResources.GetInt(1) To Last_DesignSection Step BinaryResources.GetInt(0)
            Dim s1 As Boolean
            Dim s2 As Boolean
            s1 = (idx = Child_DesignSection)
            s2 = (idx = Parent_DesignSection)
            If If(s1, 1, 0) = BinaryResources.GetInt(1) And If(s2, 1, 0) = BinaryResources.GetInt(1) Then
                If DesignSections(idx).LinkIndex = Parent_DesignSection Then
                    DesignSections(idx).LinkIndex = Child_DesignSection
                ElseIf DesignSections(idx).LinkIndex = Child_DesignSection Then
                    DesignSections(idx).LinkIndex = Parent_DesignSection

                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Both edges on each axis move by the same amount, so the extent sizes are kept. For example,
    ''' Left 0 and Right 50 with a DX of 10 become 10 and 60, still 50 wide.
    ''' </summary>
    Public Sub Move_ProjectInfo(ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByVal DX As Double, ByVal DY As Double)

        ProjectInfo.Left = ProjectInfo.Left + DX
        ProjectInfo.Right = ProjectInfo.Right + DX
        ProjectInfo.Top = ProjectInfo.Top + DY
        ProjectInfo.Bottom = ProjectInfo.Bottom + DY

    End Sub

    ''' <summary>
    ''' The axis limits shift as pairs, so each axis range stays the same length and only its
    ''' position moves.
    ''' </summary>
    Public Sub Move_GraphSetting(ByRef GS As GraphDrawing2.GraphSettings, ByVal DX As Double, ByVal DY As Double)

        GS.Xmax = GS.Xmax + DX
        GS.Xmin = GS.Xmin + DX


        GS.Ymax = GS.Ymax + DY
        GS.Ymin = GS.Ymin + DY

    End Sub

    ''' <summary>
    ''' The loop bound comes from PzLoads, but the loop shifts ZPositions, so the two arrays are
    ''' expected to share their upper bound. XPosition moves once by DX.
    ''' </summary>
    Public Sub Move_LineLoad(ByRef Load As LineLoads.LineLoad, ByVal DX As Double, ByVal DY As Double)
        Dim N As Integer

        N = Load.PzLoads.GetUpperBound(BinaryResources.GetInt(1))

        Load.XPosition = Load.XPosition + DX
        For i As Integer = BinaryResources.GetInt(1) To N Step BinaryResources.GetInt(0)
            Load.ZPositions(i) = Load.ZPositions(i) + DY
        Next

    End Sub

    ''' <summary>
    ''' Nothing moves unless the stage uses water points. The 2-D bounds of ReferenceFactors are
    ''' read per dimension, and each point's X moves by DX while Y and H move by DY.
    ''' </summary>
    Public Sub Move_StageWaterPoints(ByRef Stage As StageListHelpers.StageSettings, ByVal DX As Double, ByVal DY As Double)
        If Stage.UseWaterPoint Then
            Dim I As Double, J As Double
            I = Stage.ReferenceFactors.GetUpperBound(BinaryResources.GetInt(1))
            J = Stage.ReferenceFactors.GetUpperBound(BinaryResources.GetInt(0))
            Dim u_I As Integer = CInt(I)
            Dim j_I As Integer = CInt(J)
            For ii = BinaryResources.GetInt(1) To u_I Step BinaryResources.GetInt(0)
                For jj = BinaryResources.GetInt(1) To j_I Step BinaryResources.GetInt(0)
                    Stage.ReferenceFactors(ii, jj).X = Stage.ReferenceFactors(ii, jj).X + DX
                    Stage.ReferenceFactors(ii, jj).Y = Stage.ReferenceFactors(ii, jj).Y + DY
                    Stage.ReferenceFactors(ii, jj).H = Stage.ReferenceFactors(ii, jj).H + DY
                    Stage.ReferenceFactors(ii, jj).Cohesion = Stage.ReferenceFactors(ii, jj).Cohesion + DY
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Each LeftSurface point moves by DX and DY, from the resource start index up to the array's
    ''' upper bound.
    ''' </summary>
    Public Sub Move_Stage(ByRef Stage As StageListHelpers.StageSettings, ByVal DX As Double, ByVal DY As Double)
        Dim N As Integer

        N = Stage.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        For i As Integer = BinaryResources.GetInt(1) To N Step BinaryResources.GetInt(0)

            Stage.LeftSurface(i).X = Stage.LeftSurface(i).X + DX

            Stage.LeftSurface(i).Y = Stage.LeftSurface(i).Y + DY

        Next

    End Sub

    ''' <summary>
    ''' Each boring's X moves by DX and its Z by DY. Its layer elevations move by DY from a resource
    ''' start index up to Nlayers, so Layers must hold at least that many entries.
    ''' </summary>
    Public Sub Move_Borings(ByRef Borings As List(Of BoringHelpers.Boring), ByVal DX As Double, ByVal DY As Double)
        Dim i As Integer
        Dim j As Integer, NLayer As Integer
        For i = BinaryResources.GetInt(1) To Borings.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            NLayer = Borings(i).Nlayers
            Borings(i).Z = Borings(i).Z + DY
            Borings(i).X = Borings(i).X + DX
            For j = BinaryResources.GetInt(0) To NLayer Step BinaryResources.GetInt(0)
                Borings(i).Layers(j).EL = Borings(i).Layers(j).EL + DY
            Next
        Next

    End Sub

    ''' <summary>
    ''' This is the single-boring form of Move_Borings. Z and X shift, then each layer elevation up
    ''' to Nlayers moves by DY.
    ''' </summary>
    Public Sub Move_Boring(ByRef Boring As BoringHelpers.Boring, ByVal DX As Double, ByVal DY As Double)
        Dim j As Integer
        Dim NLayer As Integer

        NLayer = Boring.Nlayers
        Boring.Z += DY
        Boring.X += DX
        For j = BinaryResources.GetInt(0) To NLayer Step BinaryResources.GetInt(0)
            Boring.Layers(j).EL = Boring.Layers(j).EL + DY
        Next

    End Sub

End Module
