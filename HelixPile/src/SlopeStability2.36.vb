Option Explicit On

Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Copies every slice from sliceA into a freshly sized slice array on sliceB. If the copy
        ''' fails partway, the elements already copied stay in sliceB. The exception is when the
        ''' upper bound was never raised above the loop's start, in which case sliceB.Slices is
        ''' cleared to Nothing.
        ''' </summary>
        Public Sub CopySlices(ByRef sliceA As SlopeAnalysis, ByRef sliceB As SlopeAnalysis)
            Dim Ubound_sliceA As Integer = 0
            Try
                ' If sliceA.Slices is Nothing, GetUpperBound throws here before the assignment.
                ' Ubound_sliceA then stays 0 and control goes straight to the Catch.
                Ubound_sliceA = sliceA.Slices.GetUpperBound(BinaryResources.GetInt(1))
                ' ReDim without Preserve discards whatever sliceB held before. The destination
                ' therefore never keeps stale elements beyond the new size.
                ReDim sliceB.Slices(0 To Ubound_sliceA + BinaryResources.GetInt(0) - 1)
                For i As Integer = BinaryResources.GetInt(1) To Ubound_sliceA Step BinaryResources.GetInt(0)
                    ' A new Slice is built for each index before CopyTo fills it, so each sliceB
                    ' element is a different object from the one in sliceA.
                    sliceB.Slices(i) = New Slice(i)
                    sliceA.Slices(i).CopyTo(sliceB.Slices(i))
                Next
            Catch ex As Exception
                ' Only a failure that left the upper bound below the first copied index clears the
                ' destination. Any later failure keeps the partial copy.
                If Ubound_sliceA < BinaryResources.GetInt(1) Then
                    Try
                        ' The inner Try swallows the error raised when sliceB itself is Nothing,
                        ' so CopySlices never throws to its caller.
                        sliceB.Slices = Nothing
                    Catch ex2 As Exception
                    End Try
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Writes the values for column index of every control point from the matching element of
        ''' four arrays on slices. Any exception, such as an array shorter than the control point
        ''' list, silently stops the loop and leaves earlier points already written.
        ''' </summary>
        Public Sub CopySoilReinfForceToSoilReinfs(ByRef index As Integer, ByRef slices As SlopeAnalysis, ByRef soil As SummaryTableBuilder.DesignSection)
            ' With no control points there is nothing to copy, and the loop bounds below would
            ' start above their end.
            If soil.ControlPoints.Count = 0 Then Exit Sub

            Try
                For i As Integer = BinaryResources.GetInt(1) To soil.ControlPoints.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    soil.ControlPoints(i).HorizontalForces(index) = slices.ExtraXs(i)
                    soil.ControlPoints(i).DisplacedXs(index) = slices.ExtraYs(i)
                    soil.ControlPoints(i).DisplacedZs(index) = slices.EarthquakeHorizontalForces(i)
                    soil.ControlPoints(i).Deflections(index) = slices.EarthquakeVerticalForces(i)
                Next
            Catch

            End Try
        End Sub

        ''' <summary>
        ''' Copies the per-nail results for column index from slices into each soil nail. An
        ''' exception ends the copy silently, leaving earlier nails updated.
        ''' </summary>
        Public Sub CopySoilNailForceToSoilNails(ByRef index As Integer, ByRef slices As SlopeAnalysis, ByRef soil As SummaryTableBuilder.DesignSection)
            If soil.SoilNails.Count = 0 Then Exit Sub

            Try
                Dim nLast As Integer = soil.SoilNails.Count - BinaryResources.GetInt(0)
                ' Fx is only overwritten when UseFE is False. Otherwise each nail keeps the Fx
                ' value it already had for this index.
                If soil.UseFE = False Then
                    For i As Integer = BinaryResources.GetInt(1) To nLast Step BinaryResources.GetInt(0)
                        soil.SoilNails(i).Fx(index) = slices.NailAxialForces(i)
                    Next
                End If

                ' This loop runs whether or not UseFE is set, so these fields always receive the
                ' values from slices.
                For i As Integer = BinaryResources.GetInt(1) To nLast Step BinaryResources.GetInt(0)
                    soil.SoilNails(i).BendingMoments(index) = slices.BaseWidths(i)
                    soil.SoilNails(i).AxialLoads(index) = slices.ActiveForce(i)
                    soil.SoilNails(i).Curvature(index) = slices.BaseLength2(i)

                    soil.SoilNails(i).Resistance2(index) = slices.AccumulatedLoad(i)
                    ' Only five rows of NailMatrix, picked by these resource indices, are carried
                    ' into the nail's InfluenceMatrix. Each is stored under the same row number
                    ' and column index.
                    soil.SoilNails(i).InfluenceMatrix(BinaryResources.GetInt(1), index) = slices.NailMatrix(BinaryResources.GetInt(1), i)
                    soil.SoilNails(i).InfluenceMatrix(BinaryResources.GetInt(0), index) = slices.NailMatrix(BinaryResources.GetInt(0), i)
                    soil.SoilNails(i).InfluenceMatrix(BinaryResources.GetInt(3), index) = slices.NailMatrix(BinaryResources.GetInt(3), i)
                    soil.SoilNails(i).InfluenceMatrix(BinaryResources.GetInt(2), index) = slices.NailMatrix(BinaryResources.GetInt(2), i)

                    soil.SoilNails(i).InfluenceMatrix(BinaryResources.GetInt(15), index) = slices.NailMatrix(BinaryResources.GetInt(15), i)
                Next
            Catch

            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds Grid as a string table with one row per quantity. One column holds labels, one
        ''' holds units, and each later column holds one slice from SliceStart to SliceEnd. Cells
        ''' left unset are filled with a placeholder at the end.
        ''' </summary>
        Public Function GenerateSlopeSliceTable(ByRef Grid(,) As String,
                                                ByRef slices As SlopeAnalysis,
                                                ByRef controller As SlipPoint,
                                                ByVal tableIndex As Integer,
                                                ByRef SliceStart As Integer, ByRef SliceEnd As Integer,
                                                ByRef soil As SummaryTableBuilder.DesignSection) As Integer
            Dim i As Integer, t As Integer
            Dim nRowMax As Integer = BinaryResources.GetInt(42)
            ' The row count is capped by a second resource constant, so the grid never exceeds
            ' that many rows.
            If nRowMax > BinaryResources.GetInt(67) Then nRowMax = BinaryResources.GetInt(67)
            ' The data width is the smaller of the slice array's upper bound and the requested
            ' range. For example, a range of 5 with an upper bound of 10 uses 5, plus the offset
            ' for the label and unit columns.
            Dim nColMax As Integer = System.Math.Min(slices.Slices.GetUpperBound(BinaryResources.GetInt(1)), SliceEnd - SliceStart) + BinaryResources.GetInt(3)
            ' ReDim without Preserve replaces the caller's array, since Grid is ByRef, so any
            ' earlier table content is lost.
            ReDim Grid(0 To nRowMax + BinaryResources.GetInt(0) - 1, 0 To nColMax + BinaryResources.GetInt(0) - 1)

            Grid(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "Lát cắt" 'slices at this number
            Grid(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Lớp đất ĐX"
            Grid(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Tâm X (m)"
            Grid(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "Tâm Y (m)"
            Grid(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "Đường kính (m)"
            Grid(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "Đường kính quay (m)"
            Grid(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = "Tâm quay (rad)"
            Grid(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = "Bề rộng lát cắt (m)"
            Grid(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = "Diện tích ướt (m²)"
            Grid(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = "Chiều cao mực nước (m)"
            Grid(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = "Lực dính C (kN/m²)"
            Grid(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = "Góc nội ma sát (độ)"
            Grid(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = "Chiều sâu mực nước (m)"
            Grid(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = "Áp lực công nén chặt đẩy(kN)"
            Grid(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = "Áp lực nước mặt(kN)"
            Grid(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = "Khối lượng đất lát cắt (kN)"
            Grid(BinaryResources.GetInt(27), BinaryResources.GetInt(1)) = "Khối lượng BT trên lát cắt (kN)"
            Grid(BinaryResources.GetInt(28), BinaryResources.GetInt(1)) = "Khối lượng BT dưới lát cắt (kN)"
            Grid(BinaryResources.GetInt(14), BinaryResources.GetInt(1)) = "Lực thẩm đẩy(kN)"
            Grid(BinaryResources.GetInt(66), BinaryResources.GetInt(1)) = "Áp lực nước lỗ rỗng (kPa)"
            Grid(BinaryResources.GetInt(42), BinaryResources.GetInt(1)) = "Hệ số an toàn"

            ' Unit-column entries are written in sequence, and later writes to the same cell
            ' overwrite earlier ones. The order of these assignments therefore decides which unit
            ' text remains.
            Grid(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = "mỗi cột "
            Grid(BinaryResources.GetInt(19), BinaryResources.GetInt(0)) = "mỗi dải "
            Grid(BinaryResources.GetInt(20), BinaryResources.GetInt(0)) = "mỗi dải "

            i = BinaryResources.GetInt(0)
            ' A Do loop tests at the bottom, so its body runs at least once even if the start row
            ' is already past the end row.
            Do
                Grid(i, BinaryResources.GetInt(0)) = soil.ProjectInfo.pan
                i += BinaryResources.GetInt(0)
            Loop While i <= BinaryResources.GetInt(18)
            Grid(BinaryResources.GetInt(21), BinaryResources.GetInt(0)) = soil.ProjectInfo.c
            i = BinaryResources.GetInt(22)
            Do
                ' The unit text joins ProjectInfo.b, a decoded separator string and
                ' ProjectInfo.pan.
                Grid(i, BinaryResources.GetInt(0)) = soil.ProjectInfo.b & TextDecoder.Decode("", 59836) & soil.ProjectInfo.pan
                i += BinaryResources.GetInt(0)
            Loop While i <= BinaryResources.GetInt(42)

            ' These come after the loop so they replace the units the loop just wrote into these
            ' rows.
            Grid(BinaryResources.GetInt(23), BinaryResources.GetInt(0)) = soil.ProjectInfo.c
            Grid(BinaryResources.GetInt(24), BinaryResources.GetInt(0)) = soil.ProjectInfo.c

            ' Slice data starts at the same column offset that was added to nColMax.
            Dim i_row As Integer = BinaryResources.GetInt(3)

            ' Slices(t) is indexed directly with no Try, so SliceStart through SliceEnd must be
            ' valid indices of slices.Slices or the exception reaches the caller.
            For t = SliceStart To SliceEnd Step BinaryResources.GetInt(0)
                ' With Option Strict off, numbers assigned to String cells are converted
                ' implicitly using the current culture's number format.
                Grid(BinaryResources.GetInt(1), i_row) = t
                Grid(BinaryResources.GetInt(0), i_row) = Math.Round(slices.Slices(t).LeftX, BinaryResources.GetInt(3))
                Grid(BinaryResources.GetInt(3), i_row) = Math.Round(slices.Slices(t).BottomLeftY, BinaryResources.GetInt(3))
                Grid(BinaryResources.GetInt(2), i_row) = Math.Round(slices.Slices(t).LeftHead, BinaryResources.GetInt(3))
                Grid(BinaryResources.GetInt(15), i_row) = Math.Round(slices.Slices(t).RightX, BinaryResources.GetInt(3))
                Grid(BinaryResources.GetInt(16), i_row) = Math.Round(slices.Slices(t).BottomLevel, BinaryResources.GetInt(3))
                Grid(BinaryResources.GetInt(17), i_row) = Math.Round(slices.Slices(t).RightHead, BinaryResources.GetInt(3))
                Grid(BinaryResources.GetInt(18), i_row) = Math.Round(slices.Slices(t).Length, BinaryResources.GetInt(3))
                ' Both angle rows are scaled by the ratio of two resource doubles before rounding,
                ' unlike the other rows.
                Grid(BinaryResources.GetInt(19), i_row) = Math.Round(slices.Slices(t).BaseAngle * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3))
                Grid(BinaryResources.GetInt(20), i_row) = Math.Round(slices.Slices(t).FrictionAngle * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3))
                Grid(BinaryResources.GetInt(21), i_row) = Math.Round(slices.Slices(t).Cohesion2, BinaryResources.GetInt(3))
                ' From this row on, values are rounded to a different digit count than the
                ' geometric rows above.
                Grid(BinaryResources.GetInt(22), i_row) = Math.Round(slices.Slices(t).LoadFactor, BinaryResources.GetInt(0))
                Grid(BinaryResources.GetInt(23), i_row) = Math.Round(slices.Slices(t).Surcharge, BinaryResources.GetInt(0))
                Grid(BinaryResources.GetInt(24), i_row) = Math.Round(slices.Slices(t).Elevation, BinaryResources.GetInt(0))
                Grid(BinaryResources.GetInt(25), i_row) = Math.Round(slices.Slices(t).EffectiveForce, BinaryResources.GetInt(0))
                Grid(BinaryResources.GetInt(26), i_row) = Math.Round(slices.Slices(t).Area, BinaryResources.GetInt(0))
                Grid(BinaryResources.GetInt(27), i_row) = Math.Round(slices.Slices(t).ExtraLoadX, BinaryResources.GetInt(0))
                Grid(BinaryResources.GetInt(28), i_row) = Math.Round(slices.Slices(t).BottomShift, BinaryResources.GetInt(0))
                Grid(BinaryResources.GetInt(14), i_row) = Math.Round(slices.Slices(t).InterSliceForceLeft, BinaryResources.GetInt(0))
                Grid(BinaryResources.GetInt(66), i_row) = Math.Round(slices.Slices(t).LeftLoad, BinaryResources.GetInt(0))
                Grid(BinaryResources.GetInt(42), i_row) = Math.Round(slices.Slices(t).BaseShearForce, BinaryResources.GetInt(0))
                i_row += BinaryResources.GetInt(0)
            Next

            For i = BinaryResources.GetInt(0) To nRowMax Step BinaryResources.GetInt(0)
                For t = BinaryResources.GetInt(1) To nColMax Step BinaryResources.GetInt(0)
                    ' In Visual Basic, comparing with = treats Nothing as equal to "", so
                    ' never-assigned cells are also replaced by the placeholder.
                    If Grid(i, t) = "" Then
                        Grid(i, t) = TextDecoder.Decode("", 63717)
                    End If
                Next
            Next

        End Function
    End Class
End Module
