Partial Friend Module WallStressCalculator

    ''' <summary>
    ''' Converts a wall's stored values in place. Lengths are multiplied by units.L, bar diameters,
    ''' spacing, cover and Depth by units.Dx, and steel areas by units.Dx squared, so a factor of 10
    ''' turns an area of 1.5 into 150. A second call scales everything again, so each conversion
    ''' must be applied exactly once.
    ''' </summary>
    Public Sub ModifyUnits_RetaingWall(ByRef wall As WallData, ByVal units As UnitConversions.UnitConversion, ByVal roundValues As Boolean)

        wall.BaseWidth *= units.L
        wall.WallHeight *= units.L
        wall.Th *= units.L
        wall.Tk *= units.L
        wall.Ts *= units.L
        wall.TstemExtend *= units.L
        wall.Tt *= units.L
        wall.Xh *= units.L
        wall.Xk *= units.L
        wall.Xs *= units.L
        wall.Xt *= units.L
        wall.Yk *= units.L
        wall.Ys *= units.L
        wall.AbutmentWidth *= units.L

        Try
            ' NodeY is indexed by NodeX's bound. If either array is missing or NodeY is shorter,
            ' the handler ends the loop and the remaining nodes stay unscaled.
            For i = 0 To wall.NodeX.GetUpperBound(0)
                wall.NodeX(i) *= units.L
                wall.NodeY(i) *= units.L
            Next
        Catch
        End Try

        Try
            ' Areas scale with the square of the bar-size factor, while diameters and spacing
            ' scale linearly.
            wall.REB_Shrink.SteelArea *= units.Dx ^ 2
            wall.REB_Shrink.Diameter *= units.Dx
            ' Depth is scaled by Dx, the bar-size factor, not by L.
            wall.Depth *= units.Dx
            For i = 0 To wall.Reinforcements.Count - 1
                wall.Reinforcements(i).SteelArea *= units.Dx ^ 2
                wall.Reinforcements(i).Bar.Diameter *= units.Dx
                wall.Reinforcements(i).Bar.SteelArea *= units.Dx ^ 2
                wall.Reinforcements(i).Space *= units.Dx
                wall.Reinforcements(i).CentreCoord *= units.Dx
            Next
        Catch
        End Try

        Try
            ' Each segment's yp is indexed by the bound of xp, so the two arrays must have equal
            ' length.
            For i = 0 To wall.LineSegments.GetUpperBound(0)
                For ii = 0 To wall.LineSegments(i).xp.GetUpperBound(0)
                    wall.LineSegments(i).xp(ii) *= units.L
                    wall.LineSegments(i).yp(ii) *= units.L
                Next
            Next
        Catch
        End Try

        wall.Spass *= units.L
        wall.WidthH *= units.L
        wall.Sact *= units.L
        wall.SpaceH *= units.L
        wall.Quay_TwallExternal *= units.L
        wall.Quay_TwallInternal *= units.L
        wall.Quay_Tceiling *= units.L
        wall.Quay_Tfloor *= units.L

        wall.h1_cap *= units.L
        wall.h2_cap *= units.L
        wall.L1_cap *= units.L
        wall.L2_cap *= units.L
        wall.Hcope *= units.L


        ' Rounding uses units.h digits for geometry, units.m for steel areas, and units.j for
        ' diameters, spacing and cover.
        If roundValues = True Then


            wall.BaseWidth = System.Math.Round(wall.BaseWidth, units.h)
            wall.WallHeight = System.Math.Round(wall.WallHeight, units.h)
            wall.Th = System.Math.Round(wall.Th, units.h)
            wall.Tk = System.Math.Round(wall.Tk, units.h)
            wall.Ts = System.Math.Round(wall.Ts, units.h)
            wall.TstemExtend = System.Math.Round(wall.TstemExtend, units.h)
            wall.Tt = System.Math.Round(wall.Tt, units.h)
            wall.Xh = System.Math.Round(wall.Xh, units.h)
            wall.Xk = System.Math.Round(wall.Xk, units.h)
            wall.Xs = System.Math.Round(wall.Xs, units.h)
            wall.Xt = System.Math.Round(wall.Xt, units.h)
            wall.Yk = System.Math.Round(wall.Yk, units.h)
            wall.Ys = System.Math.Round(wall.Ys, units.h)
            wall.AbutmentWidth = System.Math.Round(wall.AbutmentWidth, units.h)

            wall.Spass = System.Math.Round(wall.Spass, units.h)
            wall.WidthH = System.Math.Round(wall.WidthH, units.h)
            wall.Sact = System.Math.Round(wall.Sact, units.h)
            wall.SpaceH = System.Math.Round(wall.SpaceH, units.h)
            wall.h1_cap = System.Math.Round(wall.h1_cap, units.h)
            wall.h2_cap = System.Math.Round(wall.h2_cap, units.h)
            wall.L1_cap = System.Math.Round(wall.L1_cap, units.h)
            wall.L2_cap = System.Math.Round(wall.L2_cap, units.h)
            wall.Hcope = System.Math.Round(wall.Hcope, units.h)

            Try
                For i = 0 To wall.NodeX.GetUpperBound(0)
                    wall.NodeX(i) = System.Math.Round(wall.NodeX(i), units.h)
                    wall.NodeY(i) = System.Math.Round(wall.NodeY(i), units.h)

                Next
            Catch

            End Try

            Try
                For i = 0 To wall.Reinforcements.Count - 1
                    ' SteelArea and Diameter are rounded from what GetReinforcement(i) returns,
                    ' and CentreCoord is overwritten with the rounded GetReinforcementCover(i).
                    ' Those getters therefore decide the stored values.
                    wall.Reinforcements(i).SteelArea = System.Math.Round(wall.GetReinforcement(i).SteelArea, units.m)
                    wall.Reinforcements(i).Bar.Diameter = System.Math.Round(wall.GetReinforcement(i).Diameter, units.j)
                    wall.Reinforcements(i).Bar.SteelArea = System.Math.Round(wall.Reinforcements(i).Bar.SteelArea, units.m)

                    wall.Reinforcements(i).CentreCoord = System.Math.Round(wall.GetReinforcementCover(i), units.j)

                    wall.Reinforcements(i).Space = System.Math.Round(wall.Reinforcements(i).Space, units.j)

                Next
            Catch
            End Try


            Try
                For i = 0 To wall.LineSegments.GetUpperBound(0)
                    For ii = 0 To wall.LineSegments(i).xp.GetUpperBound(0)
                        wall.LineSegments(i).xp(ii) = System.Math.Round(wall.LineSegments(i).xp(ii), units.h)
                        wall.LineSegments(i).yp(ii) = System.Math.Round(wall.LineSegments(i).yp(ii), units.h)

                    Next
                Next
            Catch

            End Try

        End If

        ' Infill zones and segment blocks convert themselves with the same factors and flag. This
        ' runs outside the rounding block, so they are scaled whether or not roundValues is set.
        For Each zone As FillZoneTools.FillZone In wall.InfillZones

            zone.ModifyUnits(units, roundValues)

        Next

        For Each block As SegmentGeometry.SegmentBlock In wall.Blocks

            block.ModifyUnits(units, roundValues)
        Next


    End Sub


    ''' <summary>
    ''' Builds two string tables for a stage-by-stage display. Row 0 holds fixed Hebrew captions,
    ''' row 1 holds unit labels and each later row holds one stage. Both tables get StagesNUM + 3
    ''' rows, so with StagesNUM = 2, rows 2 to 4 hold stages 0 to 2. section.Walls(0).Stages and
    ''' every series used must therefore reach index StagesNUM.
    ''' </summary>
    Public Sub RT_wall_GenerateResultTable(ByRef table1 As String(,), ByRef table2 As String(,), ByRef units As ProjectInfoHelper.ProjectInfo2,
                                           ByRef section As SummaryTableBuilder.DesignSection,
                                           ByRef StagesNUM As Integer, ByRef ReStable As WallData
                                           )

        Dim lenTableColumn As Integer = StagesNUM

        Dim i As Integer = 0

        ReDim table1(lenTableColumn + 2, 11)

        table1(i, 0) = "בדיקה"
        table1(i, 1) = "מאמץ"
        table1(i, 2) = "מאמץ"
        table1(i, 3) = "מאמץ"
        table1(i, 4) = "ממוצע"
        table1(i, 5) = "מקסימום"
        table1(i, 6) = "מינימום"
        table1(i, 7) = "מה MAX"
        table1(i, 8) = "פאי"
        table1(i, 9) = "פאי"
        table1(i, 10) = "סטייה"
        table1(i, 11) = "מקדם"

        i = 1
        Dim jj As Integer
        ' at joins the material label to the panel label and bt joins the packaging label to it,
        ' each with a space between.
        Dim at As String = units.Material & " " & units.Panel
        Dim bt As String = units.Packaging & " " & units.Panel
        table1(i, 0) = "שלב"
        table1(i, 1) = at
        table1(i, 2) = at
        table1(i, 3) = at
        table1(i, 4) = bt
        table1(i, 5) = bt
        table1(i, 6) = bt
        table1(i, 7) = units.Grade
        table1(i, 8) = "בדיקה"
        table1(i, 9) = "בדיקה"
        table1(i, 10) = units.Grade
        table1(i, 11) = "בדיקה"

        lenTableColumn = StagesNUM
        i = 0
        ReDim table2(lenTableColumn + 2, 8)
        table2(0, 0) = "בדיקה"
        table2(0, 1) = "מאמץ"
        table2(0, 2) = "ממוצע"
        table2(0, 3) = "מקסימום"
        table2(0, 4) = "מינימום"
        table2(0, 5) = "מה MAX"
        table2(0, 6) = "פאי"
        table2(0, 7) = "סטייה"
        table2(0, 8) = "מקדם"

        i = 1
        at = units.Material & " " & units.Panel
        bt = units.Packaging & " " & units.Panel
        table2(i, 0) = "שלב"
        table2(i, 1) = at
        table2(i, 2) = bt
        table2(i, 3) = bt
        table2(i, 4) = units.Panel
        table2(i, 5) = units.Panel
        table2(i, 6) = units.Grade
        table2(i, 7) = units.Grade
        table2(i, 8) = "בדיקה"

        jj = -1
        ' jj runs two behind i, so row i shows stage i - 2. Each value is rounded to three
        ' decimals and formatted by CStr under the current culture.
        For i = 2 To lenTableColumn + 2
            jj += 1
            table1(i, 0) = jj & ")" & section.Walls(0).Stages(jj).Name
            table1(i, 1) = CStr(System.Math.Round(ReStable.Analysis.SeriesR(jj), 3))
            table1(i, 2) = CStr(System.Math.Round(ReStable.Analysis.SeriesAf(jj), 3))
            table1(i, 3) = CStr(System.Math.Round(ReStable.Analysis.SeriesAt(jj), 3))
            table1(i, 4) = CStr(System.Math.Round(ReStable.Analysis.SeriesBg(jj), 3))
            table1(i, 5) = CStr(System.Math.Round(ReStable.Analysis.SeriesBy(jj), 3))
            table1(i, 6) = CStr(System.Math.Round(ReStable.Analysis.SeriesBz(jj), 3))
            table1(i, 7) = CStr(System.Math.Round(ReStable.Analysis.qMax(jj), 3))
            table1(i, 8) = CStr(System.Math.Round(ReStable.Analysis.SeriesCb(jj), 3))
            table1(i, 9) = CStr(System.Math.Round(ReStable.Analysis.SeriesCc(jj), 3))
            table1(i, 10) = CStr(System.Math.Round(ReStable.Analysis.SeriesCl(jj), 3))
            table1(i, 11) = CStr(System.Math.Round(ReStable.Analysis.FSbear(jj), 3))

            ' table2 uses the same row layout as table1, filled from the second set of series.
            table2(i, 0) = jj & ")" & section.Walls(0).Stages(jj).Name
            table2(i, 1) = CStr(System.Math.Round(ReStable.Analysis.SeriesCd(jj), 3))
            table2(i, 2) = CStr(System.Math.Round(ReStable.Analysis.SeriesCe(jj), 3))
            table2(i, 3) = CStr(System.Math.Round(ReStable.Analysis.SeriesCf(jj), 3))
            table2(i, 4) = CStr(System.Math.Round(ReStable.Analysis.SeriesCg(jj), 3))
            table2(i, 5) = CStr(System.Math.Round(ReStable.Analysis.SeriesCh(jj), 3))
            table2(i, 6) = CStr(System.Math.Round(ReStable.Analysis.SeriesCi(jj), 3))
            table2(i, 7) = CStr(System.Math.Round(ReStable.Analysis.SeriesCj(jj), 3))
            table2(i, 8) = CStr(System.Math.Round(ReStable.Analysis.SeriesCk(jj), 3))
        Next


    End Sub
    ''' <summary>
    ''' Fills two grids from the tables built by RT_wall_GenerateResultTable. Table column 0 becomes
    ''' the row header, columns from 1 become grid columns captioned from row 0, and rows from 1,
    ''' including the unit row, become grid rows. If table generation fails, the table stays
    ''' Nothing, the fill is skipped, and only header width and edit settings are applied.
    ''' </summary>
    Public Sub Rt_Wall_PassResultsToGrid(ByRef dgv As System.Windows.Forms.DataGridView, ByRef dgv2 As System.Windows.Forms.DataGridView,
                                         ByRef u As ProjectInfoHelper.ProjectInfo2, ByRef r As SummaryTableBuilder.DesignSection, ByRef t As WallData)
        Dim RT_wall(,) As String = Nothing, RT_wall2(,) As String = Nothing
        Dim StagesNUM As Integer = r.GetNumberOfStages


        dgv.RowHeadersWidth = 1530
        dgv2.RowHeadersWidth = 1530

        Dim k, Ste, Sta, ii, jj As Integer
        Dim ijk As String()

        Try
            RT_wall_GenerateResultTable(RT_wall, RT_wall2, u, r, StagesNUM, t)
        Catch ex As Exception
        End Try

        Try

            Ste = RT_wall.GetUpperBound(0)
            Sta = RT_wall.GetUpperBound(1)

            ' Columns and rows are addressed by position (k - 1, ii - 1), so both grids must start
            ' with no columns and no rows.
            For k = 1 To Sta
                dgv.Columns.Add("col" & k, RT_wall(0, k))
                dgv.Columns(k - 1).Width = 54
                dgv.Columns(k - 1).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Next

            ' ijk has one slot per data column and is reused for every row. Rows.Add takes its
            ' current values into the new row.
            ReDim ijk(Sta - 1)
            For ii = 1 To Ste
                For jj = 1 To Sta
                    k = jj - 1
                    ijk(k) = RT_wall(ii, jj)
                Next
                dgv.Rows.Add(ijk)
                dgv.Rows(ii - 1).HeaderCell.Value = RT_wall(ii, 0)
            Next

        Catch ex As Exception
        End Try

        dgv.RowHeadersWidth = 364
        dgv.AllowUserToAddRows = False
        dgv.AllowUserToDeleteRows = False
        dgv.AllowUserToOrderColumns = False

        Try

            Ste = RT_wall2.GetUpperBound(0)
            Sta = RT_wall2.GetUpperBound(1)

            For k = 1 To Sta
                dgv2.Columns.Add("col" & k, RT_wall2(0, k))
                dgv2.Columns(k - 1).Width = 54
                dgv2.Columns(k - 1).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Next

            ReDim ijk(Sta - 1)
            For ii = 1 To Ste
                For jj = 1 To Sta
                    k = jj - 1
                    ijk(k) = RT_wall2(ii, jj)
                Next
                dgv2.Rows.Add(ijk)
                dgv2.Rows(ii - 1).HeaderCell.Value = RT_wall2(ii, 0)
            Next

        Catch ex As Exception
        End Try

        dgv2.RowHeadersWidth = 364
        dgv2.AllowUserToAddRows = False
        dgv2.AllowUserToDeleteRows = False
        dgv2.AllowUserToOrderColumns = False


    End Sub
    ''' <summary>
    ''' Builds the heel result table with the first index as column (0 to 8) and the second as row,
    ''' the reverse of the tables above. It returns Nothing for the RetainingWall_Geo_Geo type, when
    ''' user points are in use, or when Array_FindMaxABS of ActiveForces is 0.
    ''' </summary>
    Public Function RT_Wall_GenerateHeelMresults_Heel(ByRef u As ProjectInfoHelper.ProjectInfo2, ByRef WallsResult As WallData, ByRef r As SummaryTableBuilder.DesignSection) As String(,)


        Dim FinalRowNum As Integer
        Dim File As String(,)


        If WallsResult.Type = SoilAnalysisType.RetainingWall_Geo_Geo Then Return Nothing
        If WallsResult.useUserPTS Then Return Nothing
        If GeometryHelpers.Array_FindMaxABS(WallsResult.ActiveForces) = 0 Then Return Nothing

        ' After the caption and unit rows there is one row per ActiveForces entry. An upper bound
        ' of 3 gives rows 2 to 5 and an array sized (8, 5), so Stages and every other result array
        ' read here must reach the same index.
        FinalRowNum = WallsResult.ActiveForces.GetUpperBound(0)

        ReDim File(8, FinalRowNum + 2)


        Dim RowIndex As Integer

        RowIndex = 0

        File(0, RowIndex) = "אפס"
        File(1, RowIndex) = "מאמץ"


        File(2, RowIndex) = "ממוצע"
        File(3, RowIndex) = "מינימום"

        File(4, RowIndex) = "מקדם בטיחות עומס"
        File(5, RowIndex) = "מאמץ מקסימאלי"
        File(6, RowIndex) = "מאמץ מינימאלי"

        File(7, RowIndex) = "קובץ לTecto"
        File(8, RowIndex) = ""


        RowIndex += 1
        File(0, RowIndex) = "אפס"

        File(1, RowIndex) = u.Packaging & " " & u.Panel
        File(2, RowIndex) = File(1, RowIndex)
        File(3, RowIndex) = File(1, RowIndex)
        File(4, RowIndex) = File(1, RowIndex)

        File(5, RowIndex) = u.Material & " " & u.Panel
        File(6, RowIndex) = File(5, RowIndex)
        File(7, RowIndex) = File(5, RowIndex)
        File(8, RowIndex) = File(5, RowIndex)

        For k = 0 To FinalRowNum
            RowIndex += 1

            File(0, RowIndex) = r.Walls(0).Stages(k).Name
            ' Columns 1 to 3 round to u.Flags digits and column 4 to one more. The remaining
            ' columns round to u.Style + 1.
            File(1, RowIndex) = CStr(System.Math.Round(WallsResult.ActiveForces(k), u.Flags))
            File(2, RowIndex) = CStr(System.Math.Round(WallsResult.Moments(k), u.Flags))
            File(3, RowIndex) = CStr(System.Math.Round(WallsResult.Forces(k), u.Flags))
            File(4, RowIndex) = CStr(System.Math.Round(WallsResult.EffectiveStresses(k), u.Flags + 1))
            File(5, RowIndex) = CStr(System.Math.Round(WallsResult.Heights2(k), u.Style + 1))
            File(6, RowIndex) = CStr(System.Math.Round(WallsResult.Shears(k), u.Style + 1))
            File(7, RowIndex) = CStr(System.Math.Round(WallsResult.AxialForces(k), u.Style + 1))

            File(8, RowIndex) = CStr(System.Math.Round(WallsResult.FrictionAngles(k), u.Style + 1))
        Next


        Return File
    End Function


End Module
