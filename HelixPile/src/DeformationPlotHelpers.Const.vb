Partial Module DeformationPlotHelpers

    Partial Public Class PileCapResults

        Public Function GenerateStageSummary(ByVal includeHeader As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2, ByVal perPanel As Boolean) As String(,)
            Dim lastIndex As Integer = Me.Stages.Count - 1
            Dim rowCount As Integer = lastIndex + 1
            If includeHeader Then rowCount += 1
            ' VB array bounds are inclusive, so this allocates rowCount + 1 rows. A header with
            ' perPanel fills every row: for example, 3 stages give a bound of 4 and rows 0 to 4
            ' are written. With a single header row, or with no header, the final row is left as
            ' Nothing for callers.
            Dim table(17, rowCount) As String
            ' Starts at -1 because each block increments before writing, so the first row written
            ' lands at index 0.
            Dim row As Integer = -1
            If includeHeader Then
                row += 1
                ' perPanel changes only the header, adding a blank leading row and relabelling
                ' columns 12 to 17. The data rows written below are identical in both layouts.
                If perPanel Then
                    table(0, row) = ""
                    table(1, row) = ""
                    table(2, row) = ""
                    table(3, row) = ""
                    table(4, row) = ""
                    table(5, row) = ""
                    table(6, row) = ""
                    table(7, row) = ""
                    table(8, row) = ""
                    table(9, row) = ""
                    table(10, row) = ""
                    table(11, row) = ""
                    table(12, row) = ""
                    table(13, row) = ""
                    table(14, row) = ""
                    table(15, row) = ""
                    table(16, row) = ""
                    table(17, row) = ""

                    row += 1
                    table(0, row) = ""
                    ' Each label appends unit text taken from info. The per-panel labels for
                    ' columns 12 to 17 also append info.Panel.
                    table(1, row) = "Mmax" & info.Packaging & ""
                    table(2, row) = "OverTurning" & info.Packaging & ""
                    table(3, row) = "RotationOT" & info.Packaging & ""
                    table(4, row) = "Pmax" & info.Material & ""
                    table(5, row) = "DeltaAxMax" & info.Material & ""
                    table(6, row) = "DeltaMin" & info.Material & ""
                    table(7, row) = "DeltaMax" & info.Material & ""
                    table(8, row) = GeometryHelpers.ConfigTextTen & "DriftMaxX" & info.Finish & ""
                    table(9, row) = GeometryHelpers.ConfigTextTen & "DriftMaxY" & info.Finish & ""
                    table(10, row) = GeometryHelpers.ConfigTextTen & "DriftMaxXY" & info.Finish & ""
                    table(11, row) = GeometryHelpers.ConfigTextTen & "DeltaPumax" & info.Finish & ""
                    table(12, row) = "OverTurning" & info.Packaging & "" & info.Panel & ""
                    table(13, row) = "RotationOT" & info.Packaging & "" & info.Panel & ""
                    table(14, row) = "PG3max" & info.Packaging & "" & info.Panel & ""
                    table(15, row) = "PG4max" & info.Packaging & "" & info.Panel & ""
                    table(16, row) = "Pmax" & info.Material & "" & info.Panel & ""
                    table(17, row) = "DeltaAxMax" & info.Material & "" & info.Panel & ""
                Else
                    table(0, row) = ""
                    table(1, row) = "Mmax" & info.Packaging & ""
                    table(2, row) = "OverTurning" & info.Packaging & ""
                    table(3, row) = "RotationOT" & info.Packaging & ""
                    table(4, row) = "Pmax" & info.Material & ""
                    table(5, row) = "DeltaAxMax" & info.Material & ""
                    table(6, row) = "DeltaMin" & info.Material & ""
                    table(7, row) = "DeltaMax" & info.Material & ""
                    table(8, row) = "" & GeometryHelpers.ConfigTextTen & "DriftMaxX" & info.Finish & ""
                    table(9, row) = "" & GeometryHelpers.ConfigTextTen & "DriftMaxY" & info.Finish & ""
                    table(10, row) = "" & GeometryHelpers.ConfigTextTen & "DriftMaxXY" & info.Finish & ""
                    table(11, row) = "" & GeometryHelpers.ConfigTextTen & "DeltaPumax" & info.Finish & ""
                    table(12, row) = "PG1max" & info.Packaging & "" & info.Panel & ""
                    table(13, row) = "PG2max" & info.Packaging & "" & info.Panel & ""
                    table(14, row) = "PG3max" & info.Packaging & "" & info.Panel & ""
                    table(15, row) = "PG4max" & info.Packaging & "" & info.Panel & ""
                    table(16, row) = "PG5max" & info.Material & "" & info.Panel & ""
                    table(17, row) = "PG6max" & info.Material & "" & info.Panel & ""
                End If
            End If
            ' Iterates Stages by position, so row order follows stage order and Stages must
            ' already be filled by CalculatePileCapSummary. Count on a Nothing array throws.
            For i = 0 To lastIndex
                row += 1
                ' The zero-based stage index is stored through implicit conversion, so the first
                ' stage reads "0".
                table(0, row) = i
                ' Math.Round takes its digit count from info and rounds midpoints to even, so
                ' 0.125 at 2 digits becomes 0.12. The Double is then converted to text in the
                ' current culture. A digit count outside 0 to 15 makes Math.Round throw.
                table(1, row) = Math.Round(Me.Stages(i).Mmax, info.Flags)
                table(2, row) = Math.Round(Me.Stages(i).MaxValue3, info.Flags)
                table(3, row) = Math.Round(Me.Stages(i).MaxValue4, info.Flags)
                table(4, row) = Math.Round(Me.Stages(i).MaxValue1, info.Style)
                table(5, row) = Math.Round(Me.Stages(i).MaxValue2, info.Style)
                table(6, row) = Math.Round(Me.Stages(i).Pmax, info.Style)
                table(7, row) = Math.Round(Me.Stages(i).i, info.Style)
                ' Columns 8 to 10 are rounded with info.Alignment, while most other numeric
                ' columns use Flags or Style. Changing a column's unit means checking which info
                ' field rounds it.
                table(8, row) = Math.Round(Me.Stages(i).Dxmax, info.Alignment)
                table(9, row) = Math.Round(Me.Stages(i).Dymax, info.Alignment)
                table(10, row) = Math.Round(Me.Stages(i).g, info.Alignment)
                table(11, row) = Math.Round(Me.Stages(i).h, info.Style)
                ' Columns 12 to 17 show values that CalculatePileCapSummary copies from
                ' footing.PileSprings for the stage, not values gathered pile by pile.
                table(12, row) = Math.Round(Me.Stages(i).j, info.Style)
                table(13, row) = Math.Round(Me.Stages(i).k, info.Style)
                table(14, row) = Math.Round(Me.Stages(i).l, info.Style)
                table(15, row) = Math.Round(Me.Stages(i).m, info.Style)
                table(16, row) = Math.Round(Me.Stages(i).p, info.Style)
                table(17, row) = Math.Round(Me.Stages(i).q, info.Style)
            Next
            Return table
        End Function

        ''' <summary>
        ''' Builds a 10-column grid, indexed (column, row), of per-stage group capacity figures.
        ''' Columns 1 to 5 read the sine-scaled pile sums written by SetPileCapOverallAxialCapacity,
        ''' so that must run first. Columns 6 to 9 reuse the displacement fields of the stage
        ''' summary.
        ''' </summary>
        Public Function GenerateStageOveralGroupCapacity(ByVal includeHeader As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection) As String(,)
            Dim lastIndex As Integer = Me.Stages.Count - 1
            Dim rowCount As Integer = lastIndex + 1
            If includeHeader Then rowCount += 1
            ' The bound works as in GenerateStageSummary. The two header rows use every row, and
            ' without a header the final row stays Nothing.
            Dim table(9, rowCount) As String
            Dim row As Integer = -1
            ' The header always takes two rows when present: symbols first, then units in
            ' parentheses. Stage data therefore starts at row 2, or at row 0 with no header.
            If includeHeader Then
                row += 1
                table(0, row) = ""
                table(1, row) = "Δρ"
                table(2, row) = "ΔL"
                table(3, row) = "V"
                table(4, row) = "ΔL"
                table(5, row) = "V"
                table(6, row) = "ΔXmax"
                table(7, row) = "ΔXmax"
                table(8, row) = "ΔXmax"
                table(9, row) = "ΔXmax"

                row += 1
                table(0, row) = ""
                table(1, row) = "(" & info.Material & ")"
                table(2, row) = "(" & info.Material & ")"
                table(3, row) = "(" & info.Material & ")"
                table(4, row) = "(" & info.Material & ")"
                table(5, row) = "(" & info.Material & ")"
                table(6, row) = GeometryHelpers.ConfigTextTen & "(" & info.Finish & ")"
                table(7, row) = GeometryHelpers.ConfigTextTen & "(" & info.Finish & ")"
                table(8, row) = GeometryHelpers.ConfigTextTen & "(" & info.Finish & ")"
                table(9, row) = GeometryHelpers.ConfigTextTen & "(" & info.Finish & ")"
            End If
            For i = 0 To lastIndex
                row += 1
                ' Rows are labelled with names from section.Stages, paired by position with
                ' Stages. section.Stages needs at least Stages.Count entries, or indexing fails.
                table(0, row) = section.Stages(i).Name
                ' Columns 1 and 2 round with info.Flags, columns 3 to 5 with info.Style, and
                ' columns 6 to 9 with info.Alignment.
                table(1, row) = Math.Round(Me.Stages(i).ag, info.Flags)
                table(2, row) = Math.Round(Me.Stages(i).ac, info.Flags)
                table(3, row) = Math.Round(Me.Stages(i).ad, info.Style)
                table(4, row) = Math.Round(Me.Stages(i).ae, info.Style)
                table(5, row) = Math.Round(Me.Stages(i).af, info.Style)
                table(6, row) = Math.Round(Me.Stages(i).Dxmax, info.Alignment)
                table(7, row) = Math.Round(Me.Stages(i).Dymax, info.Alignment)
                table(8, row) = Math.Round(Me.Stages(i).g, info.Alignment)
                ' Column 9 rounds with info.Alignment, whereas GenerateStageSummary rounds the
                ' same field with info.Style, so the two tables can show different digit counts
                ' for it.
                table(9, row) = Math.Round(Me.Stages(i).h, info.Alignment)
            Next
            Return table
        End Function

    End Class

End Module
