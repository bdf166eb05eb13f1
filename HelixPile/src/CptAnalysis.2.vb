' Turns the sounding's array of SoilLayer2 points into string tables and rows for display, and
' builds that array by importing a line-based drilling record. LogPoints is the shared state.
' ImportGregDrillingRecord grows it one point at a time through AddCPTlogPoint and fills each
' point through ReadGregSample, and the table builders then read it back. CreateCPTTable and
' CreateCPTTableSample copy per-layer means, standard deviations and soil classification.
' CreateCPTGeneralTable and CreateCPTTableRawDataRow copy per-point raw readings and correlations.
' Column positions and rounding digits come from BinaryResources.GetInt, so a column must be read
' and written with the same index expression everywhere.
Partial Module CptAnalysis
    Partial Public Class CptSounding
        ''' <summary>
        ''' Holds the points that every method here reads or grows. It stays Nothing until
        ''' AddCPTlogPoint first allocates it, and the import sets it back to Nothing when the only
        ''' point it held is discarded.
        ''' </summary>
        Public LogPoints() As SoilLayer2
        ''' <summary>
        ''' Public integer codes of the class, declared together on one line.
        ''' </summary>
        Public Const ModeOne As Integer = 1, FieldCodeZero As Integer = 0, FieldCodeOneAlt As Integer = 1, FieldCodeTwo As Integer = 2, FieldCodeThree As Integer = 3, FieldCodeFour As Integer = 4, FieldCodeFive As Integer = 5, FieldCodeSix As Integer = 6
        ''' <summary>
        ''' Replaces Data with a fresh grid in which the first dimension selects the field and the
        ''' second selects the point, then copies each point's layer statistics into its slot
        ''' unrounded. Data is ByRef, so the caller receives the new array. LogPoints must not be
        ''' Nothing here, because GetUpperBound is called on it without a check. Numeric values
        ''' become strings through Visual Basic's implicit conversion on assignment.
        ''' </summary>
        Public Function CreateCPTTable(ByRef Data(,) As String) As Object
            ' UB is the last valid point index. The loop below runs up to it from a resource-given
            ' start.
            Dim UB As Integer = LogPoints.GetUpperBound(BinaryResources.GetInt(1))
            ' Plain ReDim, not Preserve, so every call starts from an empty grid whatever Data
            ' held before.
            ReDim Data(BinaryResources.GetInt(77) - 1, UB + BinaryResources.GetInt(0) - 1)
            For i As Integer = BinaryResources.GetInt(1) To UB Step BinaryResources.GetInt(0)
                Data(BinaryResources.GetInt(1), i) = LogPoints(i).StartDepth
                Data(BinaryResources.GetInt(0), i) = LogPoints(i).EndDepth
                ' Color and the two SBTn fields are copied as they are. The other fields are
                ' numeric means.
                Data(BinaryResources.GetInt(3), i) = LogPoints(i).Color
                Data(BinaryResources.GetInt(2), i) = LogPoints(i).MeanQt
                Data(BinaryResources.GetInt(15), i) = LogPoints(i).MeanFriction
                Data(BinaryResources.GetInt(16), i) = LogPoints(i).MeanPhi
                Data(BinaryResources.GetInt(17), i) = LogPoints(i).MeanSu
                Data(BinaryResources.GetInt(18), i) = LogPoints(i).MeanGamma
                Data(BinaryResources.GetInt(19), i) = LogPoints(i).MeanOCR
                Data(BinaryResources.GetInt(20), i) = LogPoints(i).MeanEs
                Data(BinaryResources.GetInt(21), i) = LogPoints(i).MeanDr
                Data(BinaryResources.GetInt(22), i) = LogPoints(i).MeanN60
                Data(BinaryResources.GetInt(23), i) = LogPoints(i).MeanIc
                Data(BinaryResources.GetInt(24), i) = LogPoints(i).MeanG0
                Data(BinaryResources.GetInt(25), i) = LogPoints(i).MeanKsbt
                Data(BinaryResources.GetInt(26), i) = LogPoints(i).MeanSuRatio
                Data(BinaryResources.GetInt(27), i) = LogPoints(i).MeanM
                Data(BinaryResources.GetInt(28), i) = LogPoints(i).SBTnDescription
                Data(BinaryResources.GetInt(14), i) = LogPoints(i).SBTn
                ' Standard deviations go into the same point slot as the means, so each spread can
                ' be paired with its mean by field.
                Data(BinaryResources.GetInt(66), i) = LogPoints(i).StdDevSu
                Data(BinaryResources.GetInt(42), i) = LogPoints(i).StdDevPhi
                Data(BinaryResources.GetInt(67), i) = LogPoints(i).StdDevDr
                Data(BinaryResources.GetInt(68), i) = LogPoints(i).StdDevQt
                Data(BinaryResources.GetInt(69), i) = LogPoints(i).StdDevOCR
                Data(BinaryResources.GetInt(70), i) = LogPoints(i).StdDevN60
                Data(BinaryResources.GetInt(71), i) = LogPoints(i).StdDevM
                Data(BinaryResources.GetInt(72), i) = LogPoints(i).StdDevKsbt
                Data(BinaryResources.GetInt(73), i) = LogPoints(i).StdDevGamma
                Data(BinaryResources.GetInt(74), i) = LogPoints(i).StdDevFriction
                Data(BinaryResources.GetInt(75), i) = LogPoints(i).StdDevG0
                Data(BinaryResources.GetInt(76), i) = LogPoints(i).StdDevSuRatio
                Data(BinaryResources.GetInt(43), i) = LogPoints(i).StdDevEs
            Next
        End Function
        ''' <summary>
        ''' Builds the raw-reading table: optional header rows, then one row per point holding
        ''' depth, cone, sleeve and pore readings and the derived correlations. i first holds the
        ''' number of header slots to reserve, chosen by TwoLinesHeader and GraphStyle, and is later
        ''' reused as the loop index. Unlike CreateCPTTable, it tolerates LogPoints being Nothing:
        ''' UB stays -1, so only headers are written. Rows are the second dimension and columns the
        ''' first.
        ''' </summary>
        Public Sub CreateCPTGeneralTable(ByRef Data(,) As String, ByRef TwoLinesHeader As Boolean, ByRef GraphStyle As Boolean, ByRef Pressure As ProjectInfoHelper.ProjectInfo2)
            ' A value of -1 means there are no points. It keeps the point loop from running and
            ' limits the resize to the header slots.
            Dim UB As Integer = -1 'upperbound
            Dim i As Integer = BinaryResources.GetInt(1)
            ' CurrentRow is advanced before every row is written, so the first row lands at -1
            ' plus the resource step.
            Dim CurrentRow As Integer = -1
            ' Without TwoLinesHeader, i keeps its initial resource value. With it, the style flag
            ' picks one of two other header counts.
            If TwoLinesHeader Then
                If GraphStyle Then
                    i = BinaryResources.GetInt(0)
                Else
                    i = BinaryResources.GetInt(3)
                End If
            End If
            If LogPoints Is Nothing = False Then UB = LogPoints.GetUpperBound(BinaryResources.GetInt(1))
            ' NewUB is the last slot needed, covering the point rows plus the reserved header
            ' rows.
            Dim NewUB As Integer = UB + i
            ' ReDim Preserve on a two-dimensional array may change only the last bound. An
            ' incoming Data must therefore be Nothing or already have this first bound, or the
            ' resize throws.
            ReDim Preserve Data(BinaryResources.GetInt(23) - 1, NewUB + BinaryResources.GetInt(0) - 1)
            If TwoLinesHeader Then
                ' Graph style writes two header rows: a title row over the first five columns,
                ' then a units row. In the units row, the depth column shows Pressure.Panel, the
                ' four reading columns show Pressure.Grade, and the correlation columns share one
                ' decoded label.
                If GraphStyle Then
                    CurrentRow += BinaryResources.GetInt(0)
                    Data(BinaryResources.GetInt(1), CurrentRow) = TextDecoder.Decode("deom", 61108)
                    Data(BinaryResources.GetInt(0), CurrentRow) = TextDecoder.Decode("deom", 59039)
                    Data(BinaryResources.GetInt(3), CurrentRow) = TextDecoder.Decode("deom", 63623)
                    Data(BinaryResources.GetInt(2), CurrentRow) = TextDecoder.Decode("deom", 60719)
                    Data(BinaryResources.GetInt(15), CurrentRow) = TextDecoder.Decode("deom", 59279)
                    CurrentRow += BinaryResources.GetInt(0)
                    ' Each unit is wrapped between the same pair of decoded strings, so the prefix
                    ' and suffix change in one place for all columns.
                    Data(BinaryResources.GetInt(1), CurrentRow) = TextDecoder.Decode("deom", 61126) & Pressure.Panel & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(0), CurrentRow) = TextDecoder.Decode("deom", 61126) & Pressure.Grade & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(3), CurrentRow) = TextDecoder.Decode("deom", 61126) & Pressure.Grade & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(2), CurrentRow) = TextDecoder.Decode("deom", 61126) & Pressure.Grade & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(15), CurrentRow) = TextDecoder.Decode("deom", 61126) & Pressure.Grade & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(16), CurrentRow) = TextDecoder.Decode("deom", 62149)
                    Data(BinaryResources.GetInt(17), CurrentRow) = TextDecoder.Decode("deom", 62149)
                    Data(BinaryResources.GetInt(18), CurrentRow) = TextDecoder.Decode("deom", 62149)
                    Data(BinaryResources.GetInt(19), CurrentRow) = TextDecoder.Decode("deom", 62149)
                    Data(BinaryResources.GetInt(20), CurrentRow) = TextDecoder.Decode("deom", 62149)
                    Data(BinaryResources.GetInt(21), CurrentRow) = TextDecoder.Decode("deom", 62149)
                    Data(BinaryResources.GetInt(22), CurrentRow) = TextDecoder.Decode("deom", 62149)
                Else
                    ' Without graph style, a single header row joins each column title to its
                    ' unit, so this branch reserves fewer rows than the graph branch.
                    CurrentRow += BinaryResources.GetInt(0)
                    Data(BinaryResources.GetInt(1), CurrentRow) = TextDecoder.Decode("deom", 57956) & Pressure.Panel & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(0), CurrentRow) = TextDecoder.Decode("deom", 62239) & Pressure.Grade & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(3), CurrentRow) = TextDecoder.Decode("deom", 62216) & Pressure.Grade & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(2), CurrentRow) = TextDecoder.Decode("deom", 60289) & Pressure.Grade & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(15), CurrentRow) = TextDecoder.Decode("deom", 58035) & Pressure.Grade & TextDecoder.Decode("deom", 61533)
                    Data(BinaryResources.GetInt(16), CurrentRow) = TextDecoder.Decode("deom", 60838)
                    Data(BinaryResources.GetInt(17), CurrentRow) = TextDecoder.Decode("deom", 60382)
                    Data(BinaryResources.GetInt(18), CurrentRow) = TextDecoder.Decode("deom", 60470)
                    Data(BinaryResources.GetInt(19), CurrentRow) = TextDecoder.Decode("deom", 60147)
                    Data(BinaryResources.GetInt(20), CurrentRow) = TextDecoder.Decode("deom", 60540)
                    Data(BinaryResources.GetInt(21), CurrentRow) = TextDecoder.Decode("deom", 61814)
                    Data(BinaryResources.GetInt(22), CurrentRow) = TextDecoder.Decode("deom", 60928)
                End If
            End If
            Dim tmpDecimals As Integer
            ' The four pressure-like columns round to Pressure.Style offset by a resource integer.
            ' Depth and the correlations use a fixed resource digit count. Math.Round throws
            ' ArgumentOutOfRangeException if the digit count falls outside 0 to 15, so
            ' Pressure.Style must keep the sum in that range.
            tmpDecimals = Pressure.Style + BinaryResources.GetInt(0)
            ' Skipped when UB is below the start index, which includes the case where LogPoints is
            ' Nothing.
            If UB >= BinaryResources.GetInt(1) Then
                ' i is reset here and no longer holds the header count.
                For i = BinaryResources.GetInt(1) To UB Step BinaryResources.GetInt(0)
                    CurrentRow += BinaryResources.GetInt(0)
                    ' Only EndDepth is written for depth; StartDepth does not appear in this
                    ' table.
                    Data(BinaryResources.GetInt(1), CurrentRow) = Math.Round(LogPoints(i).EndDepth, BinaryResources.GetInt(2))
                    Data(BinaryResources.GetInt(0), CurrentRow) = Math.Round(LogPoints(i).Correlations.ConeResistance, tmpDecimals)
                    Data(BinaryResources.GetInt(3), CurrentRow) = Math.Round(LogPoints(i).Correlations.SleeveFriction, tmpDecimals)
                    Data(BinaryResources.GetInt(2), CurrentRow) = Math.Round(LogPoints(i).Correlations.PoreWaterPressure, tmpDecimals)
                    Data(BinaryResources.GetInt(15), CurrentRow) = Math.Round(LogPoints(i).Correlations.Qt, tmpDecimals)
                    Data(BinaryResources.GetInt(16), CurrentRow) = Math.Round(LogPoints(i).Correlations.FrictionRatio, BinaryResources.GetInt(2))
                    Data(BinaryResources.GetInt(17), CurrentRow) = Math.Round(LogPoints(i).Correlations.NormalizedQt, BinaryResources.GetInt(2))
                    Data(BinaryResources.GetInt(18), CurrentRow) = Math.Round(LogPoints(i).Correlations.SampleDepth, BinaryResources.GetInt(2))
                    Data(BinaryResources.GetInt(19), CurrentRow) = Math.Round(LogPoints(i).Correlations.TotalStress, BinaryResources.GetInt(2))
                    Data(BinaryResources.GetInt(20), CurrentRow) = Math.Round(LogPoints(i).Correlations.EffectiveStress, BinaryResources.GetInt(2))
                    Data(BinaryResources.GetInt(21), CurrentRow) = Math.Round(LogPoints(i).Correlations.FrictionRatioPercent, BinaryResources.GetInt(2))
                    Data(BinaryResources.GetInt(22), CurrentRow) = Math.Round(LogPoints(i).Correlations.SoilSensitivity, BinaryResources.GetInt(2))
                Next
            End If
        End Sub
        ''' <summary>
        ''' Fills one row for the point at itemIndex with the same columns and rounding as a point
        ''' row of CreateCPTGeneralTable, so the two must change together when a column is added.
        ''' Data is replaced by a new one-dimensional array on each call. itemIndex must lie within
        ''' LogPoints, and LogPoints must not be Nothing.
        ''' </summary>
        Public Function CreateCPTTableRawDataRow(ByRef Data() As String, ByRef itemIndex As Integer, ByRef TwoLinesHeader As Boolean, ByRef Pressure As ProjectInfoHelper.ProjectInfo2) As Object
            Dim tmpDecimals As Integer
            ' Uses the same Pressure.Style offset as the general table, with the same 0 to 15
            ' limit from Math.Round.
            tmpDecimals = Pressure.Style + BinaryResources.GetInt(0)
            ReDim Data(BinaryResources.GetInt(23) - 1)
            Data(BinaryResources.GetInt(1)) = Math.Round(LogPoints(itemIndex).EndDepth, BinaryResources.GetInt(2))
            Data(BinaryResources.GetInt(0)) = Math.Round(LogPoints(itemIndex).Correlations.ConeResistance, tmpDecimals)
            Data(BinaryResources.GetInt(3)) = Math.Round(LogPoints(itemIndex).Correlations.SleeveFriction, tmpDecimals)
            Data(BinaryResources.GetInt(2)) = Math.Round(LogPoints(itemIndex).Correlations.PoreWaterPressure, tmpDecimals)
            Data(BinaryResources.GetInt(15)) = Math.Round(LogPoints(itemIndex).Correlations.Qt, tmpDecimals)
            Data(BinaryResources.GetInt(16)) = Math.Round(LogPoints(itemIndex).Correlations.FrictionRatio, BinaryResources.GetInt(2))
            Data(BinaryResources.GetInt(17)) = Math.Round(LogPoints(itemIndex).Correlations.NormalizedQt, BinaryResources.GetInt(2))
            Data(BinaryResources.GetInt(18)) = Math.Round(LogPoints(itemIndex).Correlations.SampleDepth, BinaryResources.GetInt(2))
            Data(BinaryResources.GetInt(19)) = Math.Round(LogPoints(itemIndex).Correlations.TotalStress, BinaryResources.GetInt(2))
            Data(BinaryResources.GetInt(20)) = Math.Round(LogPoints(itemIndex).Correlations.EffectiveStress, BinaryResources.GetInt(2))
            Data(BinaryResources.GetInt(21)) = Math.Round(LogPoints(itemIndex).Correlations.FrictionRatioPercent, BinaryResources.GetInt(2))
            Data(BinaryResources.GetInt(22)) = Math.Round(LogPoints(itemIndex).Correlations.SoilSensitivity, BinaryResources.GetInt(2))
        End Function
        ''' <summary>
        ''' Builds one layer row with the same column layout as CreateCPTTable, but rounded. A first
        ''' pass rounds every numeric field with one resource digit count, since all six tmp
        ''' variables are given the same value. When TwoLinesHeader is True, a second pass rewrites
        ''' the whole row with per-field digits, tying the pressure-like fields to Pressure.Style.
        ''' In both passes Color, MeanIc, SBTnDescription and SBTn are copied without rounding.
        ''' </summary>
        Public Function CreateCPTTableSample(ByRef Data() As String, ByRef i As Integer, ByRef TwoLinesHeader As Boolean, ByRef Pressure As ProjectInfoHelper.ProjectInfo2) As Object
            ' Kept as separate variables per field group, so that one group's digits can differ
            ' from the rest without touching the others.
            Dim tmpGeneralDecimals As Integer = BinaryResources.GetInt(18)
            Dim tmpSoftSoilStrDecimals As Integer = BinaryResources.GetInt(18)
            Dim tmpAltPhiDecimals As Integer = BinaryResources.GetInt(18)
            Dim tmpSoftSoilStressDecimals As Integer = BinaryResources.GetInt(18)
            Dim tmpDrDecimals As Integer = BinaryResources.GetInt(18)
            Dim tmpKSBTDecimals As Integer = BinaryResources.GetInt(18)
            ' A fresh array on each call, so no value from an earlier row survives.
            ReDim Data(BinaryResources.GetInt(77) - 1)
            Data(BinaryResources.GetInt(1)) = Math.Round(LogPoints(i).StartDepth, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(0)) = Math.Round(LogPoints(i).EndDepth, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(3)) = LogPoints(i).Color
            Data(BinaryResources.GetInt(2)) = Math.Round(LogPoints(i).MeanQt, tmpDrDecimals)
            Data(BinaryResources.GetInt(15)) = Math.Round(LogPoints(i).MeanFriction, tmpSoftSoilStrDecimals)
            Data(BinaryResources.GetInt(16)) = Math.Round(LogPoints(i).MeanPhi, tmpAltPhiDecimals)
            Data(BinaryResources.GetInt(17)) = Math.Round(LogPoints(i).MeanSu, tmpSoftSoilStrDecimals)
            Data(BinaryResources.GetInt(18)) = Math.Round(LogPoints(i).MeanGamma, tmpSoftSoilStressDecimals)
            Data(BinaryResources.GetInt(19)) = Math.Round(LogPoints(i).MeanOCR, tmpDrDecimals)
            Data(BinaryResources.GetInt(20)) = Math.Round(LogPoints(i).MeanEs, tmpDrDecimals)
            Data(BinaryResources.GetInt(21)) = Math.Round(LogPoints(i).MeanDr, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(22)) = Math.Round(LogPoints(i).MeanN60, tmpGeneralDecimals)
            ' MeanIc is stored exactly, unlike the fields around it.
            Data(BinaryResources.GetInt(23)) = LogPoints(i).MeanIc
            Data(BinaryResources.GetInt(24)) = Math.Round(LogPoints(i).MeanG0, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(25)) = Math.Round(LogPoints(i).MeanKsbt, tmpKSBTDecimals)
            Data(BinaryResources.GetInt(26)) = Math.Round(LogPoints(i).MeanSuRatio, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(27)) = Math.Round(LogPoints(i).MeanM, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(28)) = LogPoints(i).SBTnDescription
            Data(BinaryResources.GetInt(14)) = LogPoints(i).SBTn
            ' Each spread uses the same digit variable as its mean, except StdDevOCR, which uses
            ' the general count where MeanOCR uses tmpDrDecimals.
            Data(BinaryResources.GetInt(66)) = Math.Round(LogPoints(i).StdDevSu, tmpSoftSoilStrDecimals)
            Data(BinaryResources.GetInt(42)) = Math.Round(LogPoints(i).StdDevPhi, tmpAltPhiDecimals)
            Data(BinaryResources.GetInt(67)) = Math.Round(LogPoints(i).StdDevDr, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(68)) = Math.Round(LogPoints(i).StdDevQt, tmpDrDecimals)
            Data(BinaryResources.GetInt(69)) = Math.Round(LogPoints(i).StdDevOCR, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(70)) = Math.Round(LogPoints(i).StdDevN60, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(71)) = Math.Round(LogPoints(i).StdDevM, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(72)) = Math.Round(LogPoints(i).StdDevKsbt, tmpKSBTDecimals)
            Data(BinaryResources.GetInt(73)) = Math.Round(LogPoints(i).StdDevGamma, tmpSoftSoilStressDecimals)
            Data(BinaryResources.GetInt(74)) = Math.Round(LogPoints(i).StdDevFriction, tmpSoftSoilStrDecimals)
            Data(BinaryResources.GetInt(75)) = Math.Round(LogPoints(i).StdDevG0, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(76)) = Math.Round(LogPoints(i).StdDevSuRatio, tmpGeneralDecimals)
            Data(BinaryResources.GetInt(43)) = Math.Round(LogPoints(i).StdDevEs, tmpDrDecimals)
            ' The second pass overwrites every slot the first pass wrote. In this mode the first
            ' pass's values are never kept.
            If TwoLinesHeader = True Then
                Data(BinaryResources.GetInt(1)) = Math.Round(LogPoints(i).StartDepth, BinaryResources.GetInt(3))
                Data(BinaryResources.GetInt(0)) = Math.Round(LogPoints(i).EndDepth, BinaryResources.GetInt(3))
                Data(BinaryResources.GetInt(3)) = LogPoints(i).Color
                ' Pressure.Style is used here without the offset applied in the raw-reading
                ' tables, so these columns get a different digit count from those tables.
                Data(BinaryResources.GetInt(2)) = Math.Round(LogPoints(i).MeanQt, Pressure.Style)
                Data(BinaryResources.GetInt(15)) = Math.Round(LogPoints(i).MeanFriction, Pressure.Style)
                ' MeanPhi keeps tmpAltPhiDecimals in this pass, while StdDevPhi below switches to
                ' a fixed resource count.
                Data(BinaryResources.GetInt(16)) = Math.Round(LogPoints(i).MeanPhi, tmpAltPhiDecimals)
                Data(BinaryResources.GetInt(17)) = Math.Round(LogPoints(i).MeanSu, Pressure.Style)
                Data(BinaryResources.GetInt(18)) = Math.Round(LogPoints(i).MeanGamma, BinaryResources.GetInt(3))
                Data(BinaryResources.GetInt(19)) = Math.Round(LogPoints(i).MeanOCR, Pressure.Style)
                Data(BinaryResources.GetInt(20)) = Math.Round(LogPoints(i).MeanEs, Pressure.Style)
                Data(BinaryResources.GetInt(21)) = Math.Round(LogPoints(i).MeanDr, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(22)) = Math.Round(LogPoints(i).MeanN60, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(23)) = LogPoints(i).MeanIc
                Data(BinaryResources.GetInt(24)) = Math.Round(LogPoints(i).MeanG0, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(25)) = Math.Round(LogPoints(i).MeanKsbt, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(26)) = Math.Round(LogPoints(i).MeanSuRatio, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(27)) = Math.Round(LogPoints(i).MeanM, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(28)) = LogPoints(i).SBTnDescription
                Data(BinaryResources.GetInt(14)) = LogPoints(i).SBTn
                Data(BinaryResources.GetInt(66)) = Math.Round(LogPoints(i).StdDevSu, Pressure.Style)
                Data(BinaryResources.GetInt(42)) = Math.Round(LogPoints(i).StdDevPhi, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(67)) = Math.Round(LogPoints(i).StdDevDr, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(68)) = Math.Round(LogPoints(i).StdDevQt, Pressure.Style)
                Data(BinaryResources.GetInt(69)) = Math.Round(LogPoints(i).StdDevOCR, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(70)) = Math.Round(LogPoints(i).StdDevN60, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(71)) = Math.Round(LogPoints(i).StdDevM, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(72)) = Math.Round(LogPoints(i).StdDevKsbt, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(73)) = Math.Round(LogPoints(i).StdDevGamma, BinaryResources.GetInt(3))
                Data(BinaryResources.GetInt(74)) = Math.Round(LogPoints(i).StdDevFriction, Pressure.Style)
                Data(BinaryResources.GetInt(75)) = Math.Round(LogPoints(i).StdDevG0, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(76)) = Math.Round(LogPoints(i).StdDevSuRatio, BinaryResources.GetInt(2))
                Data(BinaryResources.GetInt(43)) = Math.Round(LogPoints(i).StdDevEs, Pressure.Style)
            End If
        End Function
        ''' <summary>
        ''' Reads a line-oriented record from an already open file number and appends one point for
        ''' each accepted data line. The first line is discarded and the second is split on a
        ''' resource character. Lines with either of two decoded prefixes are skipped. A unit line
        ''' passes its units to HandleGregUnits and consumes the following line as a header. Data
        ''' lines with the expected field count become points: ReadGregSample fills each one, and
        ''' StartDepth is chained from earlier end depths. Reading stops at EOF.
        ''' </summary>
        Public Sub ImportGregDrillingRecord(ByRef FileNum As Integer, ByRef Pressure As ProjectInfoHelper.ProjectInfo2) 'in depth tip Qt Fs Fratio
            Dim tmpNextLine As String
            Dim line As String
            ' Discards the first line unread.
            LineInput(FileNum) '"CLIENT:"""
            line = LineInput(FileNum) 'Depth()	Tip(bar)	Side(bar)	Rf(%)
            ' A Char array sized and filled from resource values, used only to split the second
            ' line.
            Dim strSeparator = New Char(BinaryResources.GetInt(0) - 1) {}
            strSeparator(BinaryResources.GetInt(1)) = ChrW(BinaryResources.GetInt(77))
            Dim spltr = line.Split(strSeparator)
            ' Stays -1 until the first point is appended.
            Dim currentItem As Integer = -1
            ' Carries an end depth forward so that the next point's StartDepth can be set from it.
            Dim tmpCurrentDepth As Double
            While Not EOF(FileNum)
                tmpNextLine = LineInput(FileNum)
                If tmpNextLine Is Nothing = False Then
                    ' Both prefixes are tested before anything else, so a matching line is ignored
                    ' even if it would otherwise look like a unit or data line.
                    If tmpNextLine.StartsWith(TextDecoder.Decode("deom", 57445)) = False AndAlso tmpNextLine.StartsWith(TextDecoder.Decode("deom", 57884)) = False Then
                        ' For a unit line, characters are removed at a resource-given start and
                        ' count, and the rest is split on the field separator into unit tokens.
                        If tmpNextLine.StartsWith(TextDecoder.Decode("deom", 61676)) = True Then
                            tmpNextLine = tmpNextLine.Remove(BinaryResources.GetInt(1), BinaryResources.GetInt(18))
                            Dim GregUnits = tmpNextLine.Split(ChrW(BinaryResources.GetInt(259)))
                            HandleGregUnits(GregUnits, Pressure)
                            ' The line after a unit line is taken as the header and is never read
                            ' as data.
                            Dim tmpPlaceHolder = LineInput(FileNum)
                            ' The header is split on one character and one piece is kept, then
                            ' that piece is split again on the field separator.
                            Dim GregHeadder = tmpPlaceHolder.Split(ChrW(BinaryResources.GetInt(296)))(BinaryResources.GetInt(1))
                            spltr = GregHeadder.Split(ChrW(BinaryResources.GetInt(259)))
                        ElseIf tmpNextLine.Length = 0 Then
                            'do nothing
                        Else
                            ' Data lines are split on the same separator as unit lines. Lines with
                            ' any other field count are dropped without notice.
                            Dim spltr2 = tmpNextLine.Split(ChrW(BinaryResources.GetInt(259)))
                            If spltr2.Length = BinaryResources.GetInt(15) Then
                                'newline thus new Item
                                Me.AddCPTlogPoint()
                                ' The new point is taken to sit at the array's upper bound.
                                currentItem = LogPoints.GetUpperBound(BinaryResources.GetInt(1))
                                Dim ReadReturn = ReadGregSample(spltr2, LogPoints(currentItem))
                                ' Points after the first get StartDepth from tmpCurrentDepth; the
                                ' first point keeps the default from its constructor.
                                If currentItem > BinaryResources.GetInt(1) Then LogPoints(currentItem).StartDepth = tmpCurrentDepth
                                ' A False result drops the new point. Its EndDepth is saved first,
                                ' then the array is shrunk by one. If nothing would remain,
                                ' LogPoints becomes Nothing, and the next AddCPTlogPoint call
                                ' allocates it again.
                                If ReadReturn = False Then
                                    tmpCurrentDepth = LogPoints(currentItem).EndDepth
                                    currentItem = LogPoints.GetUpperBound(BinaryResources.GetInt(1))
                                    currentItem -= 1
                                    If currentItem < BinaryResources.GetInt(1) Then
                                        LogPoints = Nothing
                                    Else
                                        ReDim Preserve LogPoints(currentItem + BinaryResources.GetInt(0) - 1)
                                    End If
                                Else
                                    ' For a kept point, tmpCurrentDepth takes the EndDepth of the
                                    ' point before the new one. That value then becomes the
                                    ' StartDepth of the next kept point.
                                    If currentItem > BinaryResources.GetInt(1) Then tmpCurrentDepth = LogPoints(currentItem - BinaryResources.GetInt(0)).EndDepth
                                End If
                            End If
                        End If
                    End If
                End If
            End While
        End Sub
        ''' <summary>
        ''' Appends a new SoilLayer2 to LogPoints and allocates the array on first use, so callers
        ''' need no Nothing check. Each ReDim Preserve copies the existing elements into a new
        ''' array, so adding n points one at a time costs n copies.
        ''' </summary>
        Public Sub AddCPTlogPoint()
            If LogPoints Is Nothing Then
                ReDim Preserve LogPoints(BinaryResources.GetInt(0) - 1)
                ' The element is created explicitly, so the new slot never holds Nothing.
                LogPoints(BinaryResources.GetInt(1)) = New SoilLayer2
                Exit Sub
            End If
            ' The new slot index is the current upper bound plus the resource step, and the array
            ' is grown to hold it.
            Dim tmpUB = LogPoints.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
            ReDim Preserve LogPoints(tmpUB + BinaryResources.GetInt(0) - 1)
            LogPoints(tmpUB) = New SoilLayer2
        End Sub
        ''' <summary>
        ''' Assigns the first four fields, as strings, to EndDepth and the cone, sleeve and pore
        ''' readings, leaving Visual Basic to convert them to the property types. It then compares
        ''' the three readings with resource constants. The returned flag is built from one resource
        ''' integer when all three match and from another otherwise. The caller drops the point when
        ''' the flag is False.
        ''' </summary>
        Private Function ReadGregSample(ByRef Data() As String, ByRef CPT As SoilLayer2) As Boolean
            CPT.EndDepth = Data(BinaryResources.GetInt(1))
            CPT.Correlations.ConeResistance = Data(BinaryResources.GetInt(0))
            CPT.Correlations.SleeveFriction = Data(BinaryResources.GetInt(3))
            CPT.Correlations.PoreWaterPressure = Data(BinaryResources.GetInt(2))
            Dim NullValueFound As Boolean
            ' And, not AndAlso, so all three comparisons are evaluated even after one fails.
            If CPT.Correlations.ConeResistance = BinaryResources.GetDouble(241) And CPT.Correlations.SleeveFriction = BinaryResources.GetDouble(8) And CPT.Correlations.PoreWaterPressure = BinaryResources.GetDouble(8) Then
                NullValueFound = CBool(BinaryResources.GetInt(1))
            Else
                NullValueFound = CBool(BinaryResources.GetInt(0))
            End If
            Return NullValueFound
        End Function
        ''' <summary>
        ''' Copies one split line into a point by column role: DataFormat(i) names what Data(i)
        ''' holds, using the codes in the Select Case. Any other code leaves that column unused.
        ''' DataFormat must have an entry for every index the loop visits, or the lookup throws.
        ''' </summary>
        Private Sub ReadTabFile(ByRef Data() As String, ByRef CPTfinal As SoilLayer2, ByRef DataFormat() As Integer) '0 depth, 1 Qt, 2 Fs, 3 ratio
            Dim ColSpan As Integer = Data.GetUpperBound(BinaryResources.GetInt(1))
            For i As Integer = BinaryResources.GetInt(1) To ColSpan Step BinaryResources.GetInt(0)
                ' A later column with the same code overwrites an earlier one, because the columns
                ' are visited in order.
                Select Case DataFormat(i)
                    Case 0 'Depth
                        CPTfinal.EndDepth = Data(i)
                    Case 1 'Qt
                        CPTfinal.Correlations.Qt = Data(i)
                    Case 2 'Fs
                        CPTfinal.Correlations.SleeveFriction = Data(i)
                    Case 3
                        CPTfinal.Correlations.PoreWaterPressure = Data(i)
                    Case 4
                        CPTfinal.Correlations.ConeResistance = Data(i)
                End Select
            Next
        End Sub
    End Class
End Module
