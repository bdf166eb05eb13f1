Partial Public Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides rather than closes, so the form is not disposed and its grids stay filled for the next
    ''' time it is shown.
    ''' </summary>
    Private Sub BTN1_Click(sender As Object, e As EventArgs) Handles MainButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Fills grid from the all-design-sections summary table, then colours flagged cells red.
    ''' strOutput is indexed (column, row): row 0 holds the column headers and column 0 the row
    ''' headers, so strOutput(i, j) with i and j at least 1 becomes grid cell (i - 1, j - 1). Any
    ''' exception ends the method silently, leaving the grid as far as it got.
    ''' </summary>
    Private Sub PassResultsToGridAllDesignSectionsExtended(ByRef grid As DataGridView, ByRef pl() As SummaryTableBuilder.DesignSection)
        Try
            Dim strOutput As String(,)
            grid.Rows.Clear()
            grid.Columns.Clear()

            SummaryTableBuilder.GenerateSummaryTableAllDS(pl, strOutput, True)

            Dim r, c As Integer
            Dim linee() As String

            ' Example: upper bounds (3, 2) give three grid columns titled strOutput(1..3, 0) and
            ' two rows headed strOutput(0, 1) and strOutput(0, 2). Sorting is switched off so rows
            ' keep the table's order.
            For j = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                c = j - 1
                grid.Columns.Add("col" & j, strOutput(j, 0))
                grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            ' One buffer of GetUpperBound(0) values is reused for every row, and Rows.Add takes
            ' its values as the cells of a new row.
            ReDim linee(strOutput.GetUpperBound(0) - 1)
            For j = 1 To strOutput.GetUpperBound(1)
                For i = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                    c = i - 1
                    linee(c) = strOutput(i, j)
                Next
                grid.Rows.Add(linee)
                grid.Rows(j - 1).HeaderCell.Value = strOutput(0, j)
            Next


            Dim nCols As Integer = grid.Columns.Count - 1
            Dim bColCheck(nCols) As Boolean ' column no, True/False
            Dim dColVals(nCols) As Double ' column no, value
            Dim lColCheckSmaller(nCols) As Boolean 'column no, True/False means < , False means >


            ' Column 0 is flagged with CheckErrorCodes set, so its cells are judged by
            ' pl(i).StageCount rather than by value. Column 17 turns red at 1.5 or more. Flagging
            ' column 17 needs at least 18 grid columns; otherwise the index throws and no
            ' colouring happens.
            bColCheck(0) = True
            dColVals(0) = 1.5
            lColCheckSmaller(0) = False


            bColCheck(17) = True
            dColVals(17) = 1.5
            lColCheckSmaller(17) = False

            ' The colouring pass works on ResultsGrid and matches its row i with design section
            ' pl(i).
            ColorDatagridViewCellsAllCellsALlDS(ResultsGrid, bColCheck, pl, dColVals, lColCheckSmaller, True)


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the all-stages table of one pile. In analysis mode 0 the pile is
    ''' Anchors3(all_Stages_index). Otherwise it is pile all_Stages_index of the footing chosen in
    ''' CapsSelector, with no selection (-1) clamped to 0.
    ''' </summary>
    Private Sub PassResultsToGridAllDesignSectionsExtendedViewOneDS(ByRef grid As DataGridView, ByRef pl As SummaryTableBuilder.DesignSection, ByRef all_Stages_index As Integer)
        Try
            Dim strOutput(,) As String
            grid.Rows.Clear()
            grid.Columns.Clear()


            Dim stageval As Integer
            Dim pileView As MOD_PileClass.Pile

            If pl.DeepFNDanalysisMode = 0 Then
                pileView = pl.Anchors3(all_Stages_index)
            Else
                stageval = CapsSelector.SelectedIndex
                stageval = Math.Max(0, stageval)
                pileView = pl.Footings(stageval).Piles(all_Stages_index).Element
            End If

            pileView.MyPile.GenerateSummaryTableAllStagesReportPile(strOutput, pl, pileView)
            Dim r, c As Integer

            For j = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                c = j - 1
                grid.Columns.Add("col" & j, strOutput(j, 0))
                grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            Dim linee() As String
            ReDim linee(strOutput.GetUpperBound(0) - 1)

            For j = 1 To strOutput.GetUpperBound(1)
                For i = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                    c = i - 1
                    linee(c) = strOutput(i, j)
                Next
                grid.Rows.Add(linee)
                grid.Rows(j - 1).HeaderCell.Value = strOutput(0, j)
            Next


            Dim nCols As Integer = grid.Columns.Count - 1
            Dim bColCheck(nCols) As Boolean ' column no, True/False
            Dim dColVals(nCols) As Double ' column no, value
            Dim lColCheckSmaller(nCols) As Boolean 'column no, True/False means < , False means >

            'Check for 3D case
            Dim nK As Integer = 0
            ' When the header in strOutput column 15 (shown as grid column 14) starts with
            ' "Center", the checked columns shift by 15, so grid columns 20, 21 and 22 become 35,
            ' 36 and 37. Each checked cell turns red at 1.5 or more.
            If strOutput(15, 0).StartsWith("Center") Then
                nK = 15
            End If

            bColCheck(20 + nK) = True
            dColVals(20 + nK) = 1.5
            lColCheckSmaller(20 + nK) = False

            bColCheck(21 + nK) = True
            dColVals(21 + nK) = 1.5
            lColCheckSmaller(21 + nK) = False

            bColCheck(22 + nK) = True
            dColVals(22 + nK) = 1.5
            lColCheckSmaller(22 + nK) = False

            ' Column 0 is not flagged here, so the IsCalculated test never applies. Only the three
            ' value columns are coloured, with pl.Walls(0) passed as the stage source.
            ColorDatagridViewCellsAllCellsALlStages(grid, bColCheck, pl.Walls(0), dColVals, lColCheckSmaller, True)


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Like the one-pile view, but for all piles. In mode 0 only the first anchor's table is shown.
    ''' Otherwise the first pile's table fixes the column layout, an array with Piles.Count times
    ''' its data-row bound is allocated, and each pile's rows are written into it.
    ''' </summary>
    Private Sub PassResultsToGridAllDesignSectionsExtendedViewOneDSallPiles(ByRef grid As DataGridView, ByRef pl As SummaryTableBuilder.DesignSection)
        Try
            Dim strOutput(,) As String
            Dim strOutput2(,) As String
            Dim pileView As MOD_PileClass.Pile
            Dim r, c As Integer
            grid.Rows.Clear()
            grid.Columns.Clear()

            If pl.DeepFNDanalysisMode = 0 Then
                pileView = pl.Anchors3(0)
                pileView.MyPile.GenerateSummaryTableAllStagesReportPile(strOutput, pl, pileView)
            Else 'multiple piles
                Dim stageval As Integer
                stageval = CapsSelector.SelectedIndex
                stageval = Math.Max(0, stageval)

                pileView = pl.Footings(stageval).Piles(0).Element
                pileView.MyPile.GenerateSummaryTableAllStagesReportPile(strOutput2, pl, pileView)
                ' The first pile's whole table is copied in first, header row included, so row 0
                ' supplies the grid's column headers.
                ReDim strOutput(strOutput2.GetUpperBound(0), pl.Footings(stageval).Piles.Count * strOutput2.GetUpperBound(1))
                For r = 0 To strOutput2.GetUpperBound(0)
                    For j = 0 To strOutput2.GetUpperBound(1)
                        strOutput(r, j) = strOutput2(r, j)
                    Next
                Next
                For g = 0 To pl.Footings(stageval).Piles.Count - 1
                    pileView = pl.Footings(stageval).Piles(g).Element
                    pileView.MyPile.GenerateSummaryTableAllStagesReportPile(strOutput2, pl, pileView)
                    Dim cc As Integer = g + 1
                    For j = 1 To strOutput2.GetUpperBound(1)
                        For r = 0 To strOutput2.GetUpperBound(0)
                            If r = 0 Then
                                ' For pile g, data row j goes to row (g + 1) * UB + j - 1 of
                                ' strOutput, where UB is the per-pile row bound. In column 0, the
                                ' row header, the text is prefixed with "Pile: " and the pile
                                ' name.
                                strOutput(r, cc * strOutput2.GetUpperBound(1) + j - 1) = "Pile: " & pl.Footings(stageval).Piles(g).Element.MyPile.Name & " " & strOutput2(r, j)
                            Else
                                strOutput(r, cc * strOutput2.GetUpperBound(1) + j - 1) = strOutput2(r, j)
                            End If
                        Next
                    Next
                Next
            End If


            For j = 1 To strOutput.GetUpperBound(0)
                c = j - 1
                grid.Columns.Add("col" & j, strOutput(j, 0))
                grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            Dim linee() As String
            ReDim linee(strOutput.GetUpperBound(0) - 1)

            For r = 1 To strOutput.GetUpperBound(1)
                For j = 1 To strOutput.GetUpperBound(0)
                    c = j - 1
                    linee(c) = strOutput(j, r)
                Next
                grid.Rows.Add(linee)
                grid.Rows(r - 1).HeaderCell.Value = strOutput(0, r)
            Next


            Dim nCols As Integer = grid.Columns.Count - 1
            Dim bColCheck(nCols) As Boolean ' column no, True/False
            Dim dColVals(nCols) As Double ' column no, value
            Dim lColCheckSmaller(nCols) As Boolean 'column no, True/False means < , False means >

            'Check for 3D case
            Dim nK As Integer = 0
            If strOutput(15, 0).StartsWith("Center") Then
                nK = 15
            End If

            bColCheck(20 + nK) = True
            dColVals(20 + nK) = 1.5
            lColCheckSmaller(20 + nK) = False

            bColCheck(21 + nK) = True
            dColVals(21 + nK) = 1.5
            lColCheckSmaller(21 + nK) = False

            bColCheck(22 + nK) = True
            dColVals(22 + nK) = 1.5
            lColCheckSmaller(22 + nK) = False

            ColorDatagridViewCellsAllCellsALlStages(grid, bColCheck, pl.Walls(0), dColVals, lColCheckSmaller, True)


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Applies the same table-to-grid pattern to the settlement criteria table of anchor
    ''' all_Stages_index, built with CodeTables.PileSettlementCriteria. No cells are coloured.
    ''' </summary>
    Private Sub PassResultsToGridPYcriteriaOneDS(ByRef grid As DataGridView, ByRef pl As SummaryTableBuilder.DesignSection, ByRef all_Stages_index As Integer)
        Try
            Dim strOutput(,) As String
            grid.Rows.Clear()
            grid.Columns.Clear()

            pl.Anchors3(all_Stages_index).MyRes.GenerateSummaryTablePYcriteria(strOutput, CodeTables.PileSettlementCriteria, pl)


            Dim r, c As Integer


            For j = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                c = j - 1
                grid.Columns.Add("col" & j, strOutput(j, 0))
                grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            Dim linee() As String
            ReDim linee(strOutput.GetUpperBound(0) - 1)
            For j = 1 To strOutput.GetUpperBound(1)
                For i = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                    c = i - 1
                    linee(c) = strOutput(i, j)
                Next
                grid.Rows.Add(linee)
                grid.Rows(j - 1).HeaderCell.Value = strOutput(0, j)
            Next


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Applies the same pattern to the individual plate table of anchor all_Stages_index. index_dir
    ''' is passed to the table generator unchanged.
    ''' </summary>
    Private Sub PassResultsToGridPlateResultsStage(ByRef grid As DataGridView, ByRef pl As SummaryTableBuilder.DesignSection, ByRef all_Stages_index As Integer, ByRef index_dir As Integer)
        Try
            Dim strOutput(,) As String
            grid.Rows.Clear()
            grid.Columns.Clear()

            pl.Anchors3(all_Stages_index).MyPile.GenerateSummaryTable_IndividualPlates(strOutput, pl, index_dir, pl.Anchors3(all_Stages_index).MyRes)

            Dim r, c As Integer


            For j = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                c = j - 1
                grid.Columns.Add("col" & j, strOutput(j, 0))
                grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            Dim linee() As String
            ReDim linee(strOutput.GetUpperBound(0) - 1)
            For j = 1 To strOutput.GetUpperBound(1)
                For i = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                    c = i - 1
                    linee(c) = strOutput(i, j)
                Next
                grid.Rows.Add(linee)
                grid.Rows(j - 1).HeaderCell.Value = strOutput(0, j)
            Next


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' In analysis mode 0 the grid is left empty, because the clear runs before the exit. A
    ''' negative index is clamped to 0, and since the parameter is ByRef, the caller's variable
    ''' becomes 0 too.
    ''' </summary>
    Private Sub PassResultsToGridPileCapStageSummary(ByRef grid As DataGridView, ByRef pl As SummaryTableBuilder.DesignSection, ByRef all_Stages_index As Integer)
        Try
            Dim strOutput(,) As String
            grid.Rows.Clear()
            grid.Columns.Clear()

            If pl.DeepFNDanalysisMode = 0 Then Exit Sub
            all_Stages_index = Math.Max(0, all_Stages_index)
            strOutput = pl.Footings(all_Stages_index).RES.GenerateStageSummary(True, pl.ProjectInfo, False)

            Dim r, c As Integer


            For j = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                c = j - 1
                grid.Columns.Add("col" & j, strOutput(j, 0))
                grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            Dim linee() As String
            ReDim linee(strOutput.GetUpperBound(0) - 1)
            For j = 1 To strOutput.GetUpperBound(1)
                For i = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                    c = i - 1
                    linee(c) = strOutput(i, j)
                Next
                grid.Rows.Add(linee)
                grid.Rows(j - 1).HeaderCell.Value = strOutput(0, j)
            Next


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the footing slab strip table with widened row headers. Every column gets width 334.
    ''' Columns whose header starts with "DCR" get width 364 and are flagged, so values of 1.5 or
    ''' more turn red.
    ''' </summary>
    Private Sub PassResultsToPileCapReinforcementSummary(ByRef grid As DataGridView, ByRef pl As SummaryTableBuilder.DesignSection, ByRef all_Stages_index As Integer)
        Try
            Dim strOutput(,) As String
            grid.Rows.Clear()
            grid.Columns.Clear()

            If pl.DeepFNDanalysisMode = 0 Then Exit Sub
            grid.RowHeadersWidth = 364
            all_Stages_index = Math.Max(0, all_Stages_index)
            strOutput = pl.Footings(all_Stages_index).GenerateSlabStripSummaryTable(pl.ProjectInfo)

            Dim r, c As Integer

            For j = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                c = j - 1
                grid.Columns.Add("col" & j, strOutput(j, 0))
                grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            Dim linee() As String
            ReDim linee(strOutput.GetUpperBound(0) - 1)
            For j = 1 To strOutput.GetUpperBound(1)
                For i = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                    c = i - 1
                    linee(c) = strOutput(i, j)
                Next
                grid.Rows.Add(linee)
                grid.Rows(j - 1).HeaderCell.Value = strOutput(0, j)
            Next

            Dim nCols As Integer = grid.Columns.Count - 1
            Dim bColCheck(nCols) As Boolean ' column no, True/False
            Dim dColVals(nCols) As Double ' column no, value
            Dim lColCheckSmaller(nCols) As Boolean 'column no, True/False means < , False means >

            For co As Integer = 0 To nCols

                grid.Columns(co).Width = 334
                If grid.Columns(co).HeaderText.StartsWith("DCR") Then
                    bColCheck(co) = True
                    grid.Columns(co).Width = 364
                    dColVals(co) = 1.5
                    lColCheckSmaller(co) = False
                End If
            Next

            ' With CheckErrorCodes True, ColorDatagridViewCellsAllCells skips grid column 0 even
            ' when its header starts with "DCR".
            ColorDatagridViewCellsAllCells(grid, bColCheck, dColVals, lColCheckSmaller, True)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Works like the reinforcement summary but for punching shear data. Only headers starting with
    ''' "DCRfsh" are flagged, so a header of just "DCR" is not.
    ''' </summary>
    Private Sub PassResultsToPileCapPunchingSummary(ByRef grid As DataGridView, ByRef pl As SummaryTableBuilder.DesignSection, ByRef all_Stages_index As Integer)
        Try
            Dim strOutput(,) As String
            grid.Rows.Clear()
            grid.Columns.Clear()

            If pl.DeepFNDanalysisMode = 0 Then Exit Sub
            grid.RowHeadersWidth = 364
            all_Stages_index = Math.Max(0, all_Stages_index)
            strOutput = pl.Footings(all_Stages_index).PunchingShearData.GenerateSummaryTable(pl.ProjectInfo, False)


            Dim r, c As Integer

            For j = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                c = j - 1
                grid.Columns.Add("col" & j, strOutput(j, 0))
                grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            Dim linee() As String
            ReDim linee(strOutput.GetUpperBound(0) - 1)
            For j = 1 To strOutput.GetUpperBound(1)
                For i = 1 To strOutput.GetUpperBound(0) ' 0 based index for columns
                    c = i - 1
                    linee(c) = strOutput(i, j)
                Next
                grid.Rows.Add(linee)
                grid.Rows(j - 1).HeaderCell.Value = strOutput(0, j)
            Next


            Dim nCols As Integer = grid.Columns.Count - 1
            Dim bColCheck(nCols) As Boolean ' column no, True/False
            Dim dColVals(nCols) As Double ' column no, value
            Dim lColCheckSmaller(nCols) As Boolean 'column no, True/False means < , False means >

            For co As Integer = 0 To nCols

                grid.Columns(co).Width = 334
                If grid.Columns(co).HeaderText.StartsWith("DCRfsh") Then
                    bColCheck(co) = True
                    grid.Columns(co).Width = 364
                    dColVals(co) = 1.5
                    lColCheckSmaller(co) = False
                End If
            Next

            ColorDatagridViewCellsAllCells(grid, bColCheck, dColVals, lColCheckSmaller, True)


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Turns a cell in a flagged column red when its value passes the threshold. With lColSmaller
    ''' True that means at most dColumnVal(j); otherwise at least that value. For a threshold of
    ''' 1.5, the values 1.5 and 2.0 turn red and 1.49 does not. Cells are only ever set red, never
    ''' reset.
    ''' </summary>
    Private Sub ColorDatagridViewCellsAllCellsALlDS(ByRef DGV1 As DataGridView, ByRef bColumnCheck() As Boolean, ByRef pl() As SummaryTableBuilder.DesignSection, ByRef dColumnVal() As Double, ByRef lColSmaller() As Boolean, ByRef CheckErrorCodes As Boolean)
        Dim mRed As Color = Color.Red
        Dim mFound As Boolean = False
        Try
            Dim ncols As Integer = DGV1.Columns.Count - 1

            For i As Integer = 0 To DGV1.Rows.Count - 1
                For j As Integer = 0 To ncols
                    mFound = False
                    If bColumnCheck(j) = True Then
                        If j = 0 AndAlso CheckErrorCodes Then
                            ' pl must have an entry for every grid row. If it has fewer, pl(i)
                            ' throws and the outer Catch ends the pass for all remaining cells.
                            If pl(i).StageCount > 1 Then
                                mFound = True
                            End If
                        Else
                            Try
                                ' Empty or non-numeric cells make ToString or CDbl throw, and the
                                ' inner Catch skips only that cell.
                                Dim dd As Double = CDbl(DGV1.Item(j, i).Value.ToString)
                                If lColSmaller(j) = True Then
                                    If dd <= dColumnVal(j) Then
                                        mFound = True
                                    End If
                                Else
                                    If dd >= dColumnVal(j) Then
                                        mFound = True
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    If mFound = True Then
                        DGV1.Rows(i).Cells(j).Style.BackColor = mRed
                    End If
                Next
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Uses the same rules, but the column 0 error check reads the stage list: row i turns red when
    ''' pl.Stages(i).IsCalculated is False, so grid rows must follow pl.Stages in order.
    ''' </summary>
    Private Sub ColorDatagridViewCellsAllCellsALlStages(ByRef DGV1 As DataGridView, ByRef bColumnCheck() As Boolean, ByRef pl As StageHelpers.WallModel, ByRef dColumnVal() As Double, ByRef lColSmaller() As Boolean, ByRef CheckErrorCodes As Boolean)
        Dim mRed As Color = Color.Red
        Dim mFound As Boolean = False
        Try
            Dim ncols As Integer = DGV1.Columns.Count - 1

            For i As Integer = 0 To DGV1.Rows.Count - 1
                For j As Integer = 0 To ncols
                    mFound = False
                    If bColumnCheck(j) = True Then
                        If j = 0 AndAlso CheckErrorCodes Then
                            If pl.Stages(i).IsCalculated = False Then
                                mFound = True
                            End If
                        Else
                            Try
                                Dim dd As Double = CDbl(DGV1.Item(j, i).Value.ToString)
                                If lColSmaller(j) = True Then
                                    If dd <= dColumnVal(j) Then
                                        mFound = True
                                    End If
                                Else
                                    If dd >= dColumnVal(j) Then
                                        mFound = True
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    If mFound = True Then
                        DGV1.Rows(i).Cells(j).Style.BackColor = mRed
                    End If
                Next
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Uses the same value rules with no per-row object. When CheckErrorCodes is True, column 0 is
    ''' skipped entirely instead of being checked against stage data.
    ''' </summary>
    Private Sub ColorDatagridViewCellsAllCells(ByRef DGV1 As DataGridView, ByRef bColumnCheck() As Boolean, ByRef dColumnVal() As Double, ByRef lColSmaller() As Boolean, ByRef CheckErrorCodes As Boolean)
        Dim mRed As Color = Color.Red
        Dim mFound As Boolean = False
        Try
            Dim ncols As Integer = DGV1.Columns.Count - 1

            For i As Integer = 0 To DGV1.Rows.Count - 1
                For j As Integer = 0 To ncols
                    mFound = False
                    If bColumnCheck(j) = True Then
                        If j <> 0 OrElse Not CheckErrorCodes Then
                            Try
                                Dim dd As Double = CDbl(DGV1.Item(j, i).Value.ToString)
                                If lColSmaller(j) = True Then
                                    If dd <= dColumnVal(j) Then
                                        mFound = True
                                    End If
                                Else
                                    If dd >= dColumnVal(j) Then
                                        mFound = True
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    If mFound = True Then
                        DGV1.Rows(i).Cells(j).Style.BackColor = mRed
                    End If
                Next
            Next

        Catch ex As Exception

        End Try

    End Sub

End Class
