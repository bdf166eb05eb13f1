' Builds an HTML results table for one member's wale beam design by appending text to a
' caller-supplied string passed by reference. The stage count is the second-dimension upper bound
' of the record's activity array. The section type picks one of two column layouts. Per-stage
' values are read from the record's arrays at indices 1 through that count. Header cell text comes
' from two project-info strings on the design section, and the caller's separator string follows
' every value. Any failure while writing falls back to emitting -1 in place of the count, after
' whatever was already appended.
Partial Module BeamDesignHelpers
    Public Entries As New List(Of WalerSupport)
    ''' <summary>
    ''' c accumulates the output and is the only parameter this routine assigns; e is appended after
    ''' each cell value as the separator, and a supplies both the per-stage arrays and the scalar
    ''' summary values.
    ''' </summary>
    Public Sub WriteWalebeamResultsTable(ByRef a As LoadRecord, ByRef b As SummaryTableBuilder.DesignSection, ByRef c As String, ByRef d As Double, ByRef e As String, ByRef f As String, ByRef g As WaleSectionModule.WaleSection)
        Dim X As Integer
        ' pp and pq are the two header texts; each Select branch below repeats them in a fixed
        ' pattern to label its columns.
        Dim pp As String = b.ProjectInfo.b
        Dim pq As String = b.ProjectInfo.r
        ' The member heading is written before the Try, so it stays in the output even when the
        ' fallback path runs.
        c = c + "<p style='text-align:center;'>" + "构件号：" + a.Name + "</tr>"
        Try
            ' GetUpperBound(1) gives the last index of the second dimension, so an array sized (n,
            ' 5) yields X = 5 stages; a one-dimensional or Nothing array throws here and goes to
            ' the catch.
            X = a.IsActive.GetUpperBound(1)
            ' A stage count below one is sent to the same fallback as a real failure by throwing.
            If X < 1 Then
                Throw New Exception
            End If
            ' The stage count and section type are written ahead of the table itself.
            c = c + CStr(X) + "</tr>"
            c = c + CStr(g.Type) + "</tr>"
            ' Only types 0 and 1 have layouts; any other type goes straight to the summary rows
            ' after this block.
            Select Case g.Type
                Case 0
                    ' Type 0 layout: a row of thirteen blank header cells, then ten labelled cells
                    ' and three blank ones, then one fourteen-cell row per stage.
                    c = c + "<tr>" + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "</tr>"
                    c = c + pp + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + pp + e
                    c = c + pp + e
                    c = c + pp + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + "</tr>"
                    ' Index 0 of each stage array is skipped; every array must reach index X, or
                    ' the out-of-range error lands in the catch with the table half written. CStr
                    ' formats the doubles using the current culture.
                    For i = 1 To X
                        c = c + CStr(i) + e
                        c = c + CStr(a.AxialForce(i)) + e
                        c = c + CStr(a.MomentX(i)) + e
                        c = c + CStr(a.LeftWallLoad(i)) + e
                        c = c + CStr(a.MomentY(i)) + e
                        c = c + CStr(a.Curvatures(i)) + e
                        c = c + CStr(a.NormalForces(i)) + e
                        c = c + CStr(a.Bearings(i)) + e
                        c = c + CStr(a.AxialCapacity(i)) + e
                        c = c + CStr(a.Curvature(i)) + e
                        c = c + CStr(a.BottomLoad(i)) + e
                        c = c + CStr(a.StressCheck(i)) + e
                        c = c + CStr(a.StressCheckM(i)) + e
                        c = c + CStr(a.StressCheckV(i)) + "</tr>"
                    Next
                Case 1
                    ' Type 1 layout: nine blank cells, a space cell and eight numbered labels,
                    ' then fifteen labelled and five blank cells, followed by twenty-one cells per
                    ' stage row.
                    c = c + "<tr>" + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + " " + e
                    c = c + "<td>" + "1" + e
                    c = c + "<td>" + "2" + e
                    c = c + "<td>" + "4" + e
                    c = c + "<td>" + "10" + e
                    c = c + "<td>" + "5,6" + e
                    c = c + "<td>" + "7,8" + e
                    c = c + "<td>" + "9" + e
                    c = c + "<td>" + "11" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "</tr>"
                    c = c + pp + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + pp + e
                    c = c + pp + e
                    c = c + pp + e
                    c = c + pp + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + pq + e
                    c = c + pp + e
                    c = c + pp + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + e
                    c = c + "<td>" + "</tr>"
                    ' This is the same 1-to-X stage loop as type 0, so the same array length
                    ' requirement applies.
                    For i = 1 To X
                        c = c + CStr(i) + e
                        c = c + CStr(a.AxialForce(i)) + e
                        c = c + CStr(a.MomentX(i)) + e
                        c = c + CStr(a.LeftWallLoad(i)) + e
                        c = c + CStr(a.MomentY(i)) + e
                        c = c + CStr(a.Curvatures(i)) + e
                        c = c + CStr(a.NormalForces(i)) + e
                        c = c + CStr(a.Bearings(i)) + e
                        c = c + CStr(a.AxialCapacity(i)) + e
                        c = c + CStr(a.AxialCapacity(i)) + e
                        c = c + CStr(a.Moment(i)) + e
                        c = c + CStr(a.Moment(i)) + e
                        c = c + CStr(a.Moment(i)) + e
                        c = c + CStr(a.Moment(i)) + e
                        c = c + CStr(a.Load(i)) + e
                        c = c + CStr(a.Load(i)) + e
                        c = c + CStr(a.AxialValues(i)) + e
                        c = c + CStr(a.AxialValues(i)) + e
                        c = c + CStr(a.StressCheck(i)) + e
                        c = c + CStr(a.StressCheckM(i)) + e
                        c = c + CStr(a.StressCheckV(i)) + "</tr>"
                    Next
            End Select
            ' The scalar summary block is written for every section type: four rows of five, six,
            ' five and three cells, the first opening with a fixed label.
            c = c + "<td>" + "粗梁自重"
            c = c + CStr(a.LunbracedY) + e
            c = c + CStr(a.Bending) + e
            c = c + CStr(a.MaxStressMoment) + e
            c = c + CStr(a.AxialForce2) + "</tr>"
            c = c + CStr(a.MaxStageIndex) + e
            c = c + CStr(a.MaxBending) + e
            c = c + CStr(a.MaxMomentYEnvelope) + e
            c = c + CStr(a.ColumnIndexAe) + e
            c = c + CStr(a.Demand) + e
            c = c + CStr(a.Pmax) + "</tr>"
            c = c + CStr(a.Capacity) + e
            c = c + CStr(a.Allowable) + e
            c = c + CStr(a.GlobalNormal) + e
            c = c + CStr(a.Eccentricity) + e
            c = c + CStr(a.GlobalPmax) + "</tr>"
            c = c + CStr(a.GlobalStressCheck) + e
            c = c + CStr(a.GlobalStressMoment) + e
            c = c + CStr(a.GlobalStressShear) + "</tr>"
        Catch ex As Exception
            ' -1 marks a failed or empty table; text appended before the failure stays in c, so
            ' the output may hold a partial table followed by this marker.
            X = -1
            c = c + CStr(X) + "</tr>"
            c = c + "<td>"
        End Try
    End Sub
End Module
