Partial Module CostReports


    ''' <summary>
    ''' Fills tbl as a grid indexed (column, row) with six columns: label, unit, single cost value,
    ''' stage 1, stage 2 and total. Row 0 holds the headers and rows 1 to 12 hold one cost item
    ''' each, taken from the matching fields of sptcst and rounded as they are stored. The caller
    ''' gets the trimmed grid back through ByRef.
    ''' </summary>
    Public Sub Cost_PrepareSupportCostTable(ByRef tbl(,) As String, ByRef tbl_items As Integer, ByRef sptcst As CostReports.CostResult, ByRef td As CostReports.CostInputs, ByRef dw As ProjectInfoHelper.ProjectInfo2)
        ' Rows are allocated from the resource count before any are written. The data rows below
        ' reach index 12, so that count must be at least 13 or the assignments throw
        ' IndexOutOfRangeException.
        ReDim tbl(5, BinaryResources.GetInt(27) - 1)
        Dim j As Integer
        Dim tunit_ustresskN_m As String
        Dim tunit_m As String
        Dim tunit_stress As String
        ' A UnitSystem of 1 picks the metric unit labels and every other value picks the imperial
        ' ones; only the label text changes, the numbers are stored as given.
        Dim uw As Integer = dw.UnitSystem
        If uw = 1 Then
            tunit_ustresskN_m = "kN/m"
            tunit_m = "m"
            tunit_stress = "kPa"
        Else
            tunit_ustresskN_m = "kip/ft"
            tunit_m = "ft"
            tunit_stress = "psi"
        End If
        tbl(0, 0) = "Bearing Capacity Check"
        tbl(1, 0) = "Unit"
        tbl(2, 0) = "Cost Value"
        tbl(3, 0) = "Stage 1"
        tbl(4, 0) = "Stage 2"
        tbl(5, 0) = "Total"

        ' j is the row cursor: each block advances it by one and fills all six columns of that
        ' row, so inserting or removing a block shifts every row after it and the final trim
        ' follows automatically.
        j = 1
        tbl(0, j) = "Dike Length"
        tbl(1, j) = "-"
        tbl(2, j) = "="
        ' The stage columns of this row show the currency description from the cost inputs,
        ' wrapped in "-(" and ")".
        tbl(3, j) = "-(" & td.CUR.DES & ")"
        tbl(4, j) = "-(" & td.CUR.DES & ")"
        tbl(5, j) = "-(" & td.CUR.DES & ")"

        j += 1
        tbl(0, j) = "Dike Volume"
        tbl(1, j) = tunit_ustresskN_m
        ' Math.Round with zero digits rounds halves to the even neighbour, so 2.5 shows as 2 and
        ' 3.5 as 4. The Double result becomes text by implicit conversion when stored in the
        ' String grid, using the current culture's number format.
        tbl(2, j) = Math.Round(sptcst.Factor48, 0)
        tbl(3, j) = Math.Round(sptcst.Factor43, 0)
        tbl(4, j) = "-"
        tbl(5, j) = Math.Round(sptcst.Factor43, 0)

        j += 1
        tbl(0, j) = "Total Dike Unit Cost"
        tbl(1, j) = tunit_stress
        tbl(2, j) = Math.Round(sptcst.Factor51, 0)
        tbl(3, j) = Math.Round(sptcst.Factor44, 0)
        tbl(4, j) = Math.Round(sptcst.Factor45, 0)
        ' The total is rounded after adding the unrounded stage values, so it need not equal the
        ' sum of the displayed cells: stages of 1.4 and 1.4 show as 1 and 1 while the total shows
        ' 3.
        tbl(5, j) = Math.Round(sptcst.Factor44 + sptcst.Factor45, 0)

        j += 1
        tbl(0, j) = "Dike Cost"
        tbl(1, j) = tunit_m
        tbl(2, j) = Math.Round(sptcst.Factor49, 0)
        tbl(3, j) = "-"
        tbl(4, j) = Math.Round(sptcst.Factor41, 0)
        tbl(5, j) = Math.Round(sptcst.Factor41, 0)

        j += 1
        tbl(0, j) = "Sheet Pile"
        tbl(1, j) = tunit_m
        ' This row's cost value keeps two decimals, unlike the whole-number stage and total cells
        ' beside it.
        tbl(2, j) = Math.Round(sptcst.Factor50, 2)
        tbl(3, j) = "-"
        tbl(4, j) = Math.Round(sptcst.Factor42, 0)
        tbl(5, j) = Math.Round(sptcst.Factor42, 0)

        j += 1
        tbl(0, j) = "Sheet Pile Unit Cost"
        tbl(1, j) = "USD"
        tbl(2, j) = Math.Round(sptcst.Factor47, 2)
        tbl(3, j) = Math.Round(sptcst.Factor46, 0)
        tbl(4, j) = "-"
        tbl(5, j) = Math.Round(sptcst.Factor46, 0)

        j += 1
        tbl(0, j) = "Sheet Pile Cost"
        tbl(1, j) = tunit_m
        tbl(2, j) = Math.Round(sptcst.Factor49 + sptcst.Factor50, 2)
        tbl(3, j) = Math.Round(sptcst.Factor40, 0)
        tbl(4, j) = Math.Round(sptcst.Factor39, 0)
        tbl(5, j) = Math.Round(sptcst.Factor39 + sptcst.Factor40, 0)

        j += 1
        tbl(0, j) = "Soil Cement Volume"
        tbl(1, j) = tunit_ustresskN_m
        tbl(2, j) = Math.Round(sptcst.Factor56, 0)
        tbl(3, j) = Math.Round(sptcst.Factor55, 0)
        tbl(4, j) = Math.Round(sptcst.Factor54, 0)
        tbl(5, j) = Math.Round(sptcst.Factor53, 0)

        j += 1
        tbl(0, j) = "Soil Cement Unit Cost"
        tbl(1, j) = tunit_stress
        tbl(2, j) = Math.Round(sptcst.Factor66, 0)
        tbl(3, j) = Math.Round(sptcst.Factor60, 0)
        tbl(4, j) = Math.Round(sptcst.Factor65, 0)
        tbl(5, j) = Math.Round(sptcst.Factor65 + sptcst.Factor60, 0)

        j += 1
        tbl(0, j) = "Soil Cement Cost"
        tbl(1, j) = tunit_ustresskN_m
        tbl(2, j) = Math.Round(sptcst.Factor67, 0)
        tbl(3, j) = Math.Round(sptcst.Factor61, 0)
        tbl(4, j) = Math.Round(sptcst.Factor64, 0)
        tbl(5, j) = Math.Round(sptcst.Factor64 + sptcst.Factor65, 0)

        j += 1
        tbl(0, j) = "Framed Berm Cost"
        tbl(1, j) = tunit_stress
        tbl(2, j) = Math.Round(sptcst.Factor66, 0)
        tbl(3, j) = Math.Round(sptcst.Factor63, 0)
        tbl(4, j) = Math.Round(sptcst.Factor62, 0)
        tbl(5, j) = Math.Round(sptcst.Factor59, 0)

        j += 1
        tbl(0, j) = "Total Cost"
        tbl(1, j) = tunit_ustresskN_m
        tbl(2, j) = Math.Round(sptcst.Factor71, 0)
        tbl(3, j) = Math.Round(sptcst.Factor69, 0)
        tbl(4, j) = Math.Round(sptcst.Factor70, 0)
        tbl(5, j) = Math.Round(sptcst.Factor68, 0)
        ' Trims the grid to the last row written (j = 12). ReDim Preserve may change only the last
        ' dimension, which is why rows are the second index of the grid.
        ReDim Preserve tbl(5, j)
    End Sub

    ''' <summary>
    ''' Builds a file name, has Cost_PrepareDewaterCostTable fill the grid, then hands the grid to
    ''' GraphDrawing2.DrawTable at position X, Y on gfx; the prepare call must come first because
    ''' DrawTable receives the grid directly.
    ''' </summary>
    Public Sub Draw_DewateringCostTable(ByRef gfx As Object, ByRef DwrgPt_Name As Integer, ByRef result As CostReports.CostResult, ByRef btm As StageListHelpers.StageSettings, ByRef unt As CostReports.CostInputs, ByVal X As Integer, ByVal Y As Integer, ByRef dw As ProjectInfoHelper.ProjectInfo2)

        ' The name is five parts joined in order, with the integer and the Double turned into text
        ' in the current culture's format.
        Dim tbl_name(4) As String
        tbl_name(0) = "dewater_cost_"
        tbl_name(1) = DwrgPt_Name
        tbl_name(2) = "_table.png"
        tbl_name(3) = result.Factor107
        tbl_name(4) = ".dxf"
        Dim tbl(,) As String
        Dim tbl_file As String
        tbl_file = String.Concat(tbl_name)
        ' tbl is only declared here; it is allocated and filled entirely by the prepare call
        ' through ByRef.
        CostReports.Cost_PrepareDewaterCostTable(tbl, DwrgPt_Name, result, unt, dw)
        GraphDrawing2.DrawTable(gfx, X, Y, tbl, True, tbl_file, BinaryResources.GetInt(21))
    End Sub
    ''' <summary>
    ''' Same grid layout as the support table but with seven columns: label, unit, cost value and
    ''' stages 1 to 4. Rows 1 to 4 carry the dewatering items from dwtCst.
    ''' </summary>
    Public Sub Cost_PrepareDewaterCostTable(ByRef tbl(,) As String, ByRef tbl_items As Integer, ByRef dwtCst As CostReports.CostResult, ByRef td As CostReports.CostInputs, ByRef dw As ProjectInfoHelper.ProjectInfo2)
        ' The resource row count must be at least 5, since row index 4 is written before the trim.
        ReDim tbl(6, BinaryResources.GetInt(27) - 1)
        Dim j As Integer
        Dim tunit_m3m As String
        Dim uw As Integer = dw.UnitSystem
        ' UnitSystem 1 selects the per-metre flow label; any other value selects the per-foot
        ' label.
        If uw = 1 Then
            tunit_m3m = "m3/m-day"
        Else
            tunit_m3m = "m3/ft-day"
        End If
        tbl(0, 0) = "Dewatering Unit Cost, USD/"
        tbl(1, 0) = "Unit"
        tbl(2, 0) = "Cost value"
        tbl(3, 0) = "Stage 1"
        tbl(4, 0) = "Stage 2"
        tbl(5, 0) = "Stage 3"
        tbl(6, 0) = "Stage 4"

        j = 1
        tbl(0, j) = "Desgin Dewatering Flowrate"
        tbl(1, j) = "="
        tbl(2, j) = "="
        tbl(3, j) = "-(" & td.CUR.DES & ")"
        tbl(4, j) = "-(" & td.CUR.DES & ")"
        tbl(5, j) = "-(" & td.CUR.DES & ")"
        tbl(6, j) = "-(" & td.CUR.DES & ")"

        j += 1
        ' The count is joined to the label as raw Double text, unrounded, so 6 shows as "6 wells"
        ' and 6.5 as "6.5 wells".
        tbl(0, j) = dwtCst.Factor112 & " wells"
        tbl(1, j) = "m"
        tbl(2, j) = Math.Round(dwtCst.Factor107, 2)
        tbl(3, j) = "="
        tbl(4, j) = Math.Round(dwtCst.Factor116, 0)
        tbl(5, j) = Math.Round(dwtCst.Factor116, 0)
        tbl(6, j) = Math.Round(dwtCst.Factor117, 0)

        j += 1
        ' Both halves of this label come from the same field, rounded to a whole number.
        tbl(0, j) = Math.Round(dwtCst.Factor110, 0) & " / " & Math.Round(dwtCst.Factor110, 0) & " Unit Cost"
        tbl(1, j) = tunit_m3m
        tbl(2, j) = Math.Round(dwtCst.Factor113, 0)
        tbl(3, j) = Math.Round(dwtCst.Factor114, 0)
        tbl(4, j) = Math.Round(dwtCst.Factor115, 0)
        ' Stages 3 and 4 both display the sum of the stage 1 and stage 2 values, rounded after
        ' adding.
        tbl(5, j) = Math.Round(dwtCst.Factor115 + dwtCst.Factor114, 0)
        tbl(6, j) = Math.Round(dwtCst.Factor115 + dwtCst.Factor114, 0)

        j += 1
        tbl(0, j) = "Dewatering Unit Cost, USD/m"
        tbl(1, j) = "="
        tbl(2, j) = "="
        tbl(3, j) = Math.Round(dwtCst.Factor114, 0)
        tbl(4, j) = Math.Round(dwtCst.Factor115 + dwtCst.Factor116, 0)
        tbl(5, j) = Math.Round(dwtCst.Factor105, 0)
        tbl(6, j) = Math.Round(dwtCst.Factor106, 0)

        ' Trims the grid to the header plus four data rows (upper bound 4).
        ReDim Preserve tbl(6, j)
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'set dates and costs of stages for graphs (to avoid problems if two stages have same starting day)
    Public Sub SetGraphStageDates_And_Costs(ByRef stgs As List(Of StageListHelpers.StageSettings), ByRef start_date As Date,
                                         ByRef gph_x_ary() As Double, ByRef gph_y0_ary() As Double)

        ' Turns per-stage cumulative costs into a piecewise-linear cost curve over unique day
        ' offsets. Each stage spreads its cost evenly between its start and end, and overlapping
        ' stages are added together. n is the last stage index; an empty list gives n = -1,
        ' zero-length work arrays, and both outputs come back empty.
        Dim n As Integer = stgs.Count - 1
        Dim sd(n) As Double, ed(n) As Double, stg_cost(n) As Double, stg_slope(n) As Double

        ' tmp_dates holds two entries per stage, the start offset at index 2i and the end offset
        ' at 2i + 1, until duplicates are removed.
        Dim tmp_dates(n * 2 + 1) As Double, res_costs() As Double
        Dim i, j, k As Integer, tmp As Double

        'find slopes for each stage and starting, ending dates
        For i = 0 To n
            ' Offsets are Doubles in days because ToOADate counts days with the time of day as a
            ' fraction; a stage starting ten and a half days after start_date gives 10.5.
            tmp_dates(i * 2) = stgs.Item(i).Stage_StartDate.ToOADate - start_date.ToOADate
            sd(i) = tmp_dates(i * 2)
            tmp_dates(i * 2 + 1) = stgs.Item(i).Stage_EndDate.ToOADate - start_date.ToOADate
            ed(i) = tmp_dates(i * 2 + 1)
            ' gph_y0_ary arrives as cumulative costs at stage boundaries, so a stage's own cost is
            ' the difference of consecutive entries. The array therefore needs at least stgs.Count
            ' + 1 elements.
            stg_cost(i) = gph_y0_ary(i + 1) - gph_y0_ary(i)

            ' The slope is cost per day over the stage's own span, so a stage costing 500 over 10
            ' days gives 50 per day. If the calculation raises an exception, the slope takes the
            ' Double from the resource table instead.
            Try
                stg_slope(i) = stg_cost(i) / (stgs.Item(i).Stage_EndDate.ToOADate - stgs.Item(i).Stage_StartDate.ToOADate)
            Catch ex As Exception
                stg_slope(i) = BinaryResources.GetDouble(8)
            End Try
        Next

' Removes duplicate offsets. On the first exact match the later copy is dropped by shifting the
' tail left and shrinking the array by one, then the scan restarts from the beginning; it ends
' only when no two entries are equal. With an upper bound of 1 or less (one stage) the check is
' skipped and both entries stay.
get_all_x_again:
        If tmp_dates.GetUpperBound(0) > 1 Then
            For j = 0 To tmp_dates.GetUpperBound(0) - 1
                For i = j + 1 To tmp_dates.GetUpperBound(0)
                    If tmp_dates(i) = tmp_dates(j) Then
                        For k = i To tmp_dates.GetUpperBound(0) - 1
                            tmp_dates(k) = tmp_dates(k + 1)
                        Next
                        ReDim Preserve tmp_dates(tmp_dates.GetUpperBound(0) - 1)
                        GoTo get_all_x_again
                    End If
                Next
            Next
        End If

        'sort x-values
        For k = 0 To tmp_dates.GetUpperBound(0) - 1
            ' Exchange sort into ascending order: each position k ends up with the smallest
            ' remaining value, so the curve's x values increase left to right.
            For j = k + 1 To tmp_dates.GetUpperBound(0)
                If (tmp_dates(j) < tmp_dates(k)) Then
                    tmp = tmp_dates(j)
                    tmp_dates(j) = tmp_dates(k)
                    tmp_dates(k) = tmp
                End If
            Next
        Next

        ' One zero-initialised cumulative cost per unique offset.
        ReDim res_costs(tmp_dates.GetUpperBound(0))
        For j = 0 To stgs.Count - 1
            For i = 0 To tmp_dates.GetUpperBound(0)
                ' For stage j, a point after its start and no later than its end gets the cost
                ' accrued so far, a point past its end gets the whole stage cost, and a point at
                ' or before its start gets nothing. For example, stage A over days 0 to 10 costing
                ' 100 and stage B over days 5 to 15 costing 50 give points 0, 5, 10 and 15 with
                ' costs 0, 50, 125 and 150.
                If (tmp_dates(i) > sd(j)) And ((tmp_dates(i) <= ed(j)) = True) Then
                    res_costs(i) += (stg_slope(j) * (tmp_dates(i) - sd(j)))
                ElseIf (tmp_dates(i) > ed(j)) Then
                    res_costs(i) += (stg_slope(j) * (ed(j) - sd(j)))
                End If
            Next
        Next

        ' Both ByRef arrays are resized to the number of unique offsets and overwritten. The
        ' caller's y values change from per-boundary cumulative costs to the cumulative cost at
        ' each returned x.
        ReDim Preserve gph_x_ary(tmp_dates.GetUpperBound(0))
        ReDim Preserve gph_y0_ary(tmp_dates.GetUpperBound(0))
        For i = 0 To tmp_dates.GetUpperBound(0)
            gph_x_ary(i) = tmp_dates(i)
            gph_y0_ary(i) = res_costs(i)
        Next
    End Sub

End Module
