' Removes one construction stage from a wall solver's per-stage data. It moves each stage from
' StartStage+1 through EndStage down one slot, then shrinks the stage dimension of the solver's
' arrays. The arrays are indexed either as (element, stage) or as one spring object per element
' holding its own per-stage arrays. Both the shift and the shrink take their element count from
' the second dimension of RES.EL. The shift must run before the shrink, because ReDim Preserve
' drops the highest stage slot, which by then holds a copy of its neighbour. Most steps sit inside
' Try blocks that discard their exceptions.
Partial Module StageArrayUtils

    ''' <summary>
    ''' Treats EndStage as the current highest stage index. Each stage i from StartStage to
    ''' EndStage-1 takes the values of stage i+1, and then the stage dimension is cut to upper bound
    ''' EndStage-1. Example: with stages 0..4, StartStage=2 and EndStage=4, stage 2 gets 3's values
    ''' and 3 gets 4's, then the arrays end at index 3. Old stage 2 is gone, and old stages 3 and 4
    ''' now sit at 2 and 3.
    ''' </summary>
    Public Sub Del_Stage_Wall(ByRef Solver As WallAnalysis.WallSolver, ByVal StartStage As Integer, ByVal EndStage As Integer)
        With Solver
            ' RES.EL is the only source of the element count n, so without it nothing can size the
            ' loops or the resize, and the routine leaves the solver untouched.
            If .RES.EL Is Nothing Then Return
            Dim i, j, k As Integer
            ' n is the upper bound of the second dimension of RES.EL and serves as the
            ' first-dimension upper bound for the (element, stage) arrays below. The element loops
            ' start at 1, so index 0 of that dimension is not shifted.
            Dim n As Integer = .RES.EL.GetUpperBound(1)
            ' When StartStage is not below EndStage no data moves and the routine only trims the
            ' stage dimension to EndStage-1. With StartStage equal to EndStage this simply drops
            ' the last stage.
            If StartStage < EndStage Then
                ' Ascending order matters: stage i is overwritten from i+1 before i+1 is itself
                ' overwritten from i+2, so each value moves down exactly one slot. Walking
                ' downward instead would copy the EndStage values into every slot from StartStage
                ' on.
                For i = StartStage To EndStage - 1
                    k = i + 1
                    n = .RES.EL.GetUpperBound(1)
                    ' bb and bc hold one value per stage with no element index. A failure here,
                    ' such as either array being Nothing or too short for k, is swallowed so the
                    ' element arrays below are still shifted.
                    Try
                        .RES.bb(i) = .RES.bb(k)
                        .RES.bc(i) = .RES.bc(k)
                    Catch ex As Exception
                    End Try
                    ' Element arrays are shifted in three independent Try groups per element. An
                    ' exception in one group abandons the rest of that group for this element but
                    ' does not stop the other groups or later elements.
                    For j = 1 To n
                        Try
                            ' Kept alone in its own Try so that a missing or undersized stiffness
                            ' table cannot block the copies that follow.
                            .FlexuralStiffness(j, i) = .FlexuralStiffness(j, k)
                        Catch ex As Exception
                        End Try
                        Try
                            ' This group runs in the listed order. If any assignment throws, the
                            ' remaining lines of the group are skipped for element j only, and
                            ' those arrays keep their old stage-i value at that element.
                            .PoreWaterI(j, i) = .PoreWaterI(j, k)
                            .PoreWaterJ(j, i) = .PoreWaterJ(j, k)
                            .WaterPressureO(j, i) = .WaterPressureO(j, k)
                            .WaterPressureP(j, i) = .WaterPressureP(j, k)
                            .WaveLoad(j, i) = .WaveLoad(j, k)
                            .LoadZ(j, i) = .LoadZ(j, k)
                            .SurchargeK(j, i) = .SurchargeK(j, k)
                            .SurchargeL(j, i) = .SurchargeL(j, k)
                            .AtRestV(j, i) = .AtRestV(j, k)
                            .ResultsRa(j, i) = .ResultsRa(j, k)
                            .AtRestT(j, i) = .AtRestT(j, k)
                            .AtRestU(j, i) = .AtRestU(j, k)
                            .PassivePressureQ(j, i) = .PassivePressureQ(j, k)
                            .PassivePressureR(j, i) = .PassivePressureR(j, k)
                            .RES.CapacityPositive(j, i) = .RES.CapacityPositive(j, k)
                            .RES.CapacityNegative(j, i) = .RES.CapacityNegative(j, k)
                            .RES.ReserveRatioPositive(j, i) = .RES.ReserveRatioPositive(j, k)
                            .RES.ReserveRatioNegative(j, i) = .RES.ReserveRatioNegative(j, k)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Result forces, displacement and the two soil stress arrays form a
                            ' separate group, so a failure in the group above does not prevent
                            ' these from moving.
                            .RES.Pressure(j, i) = .RES.Pressure(j, k)
                            .RES.ShearI(j, i) = .RES.ShearI(j, k)
                            .RES.ShearJ(j, i) = .RES.ShearJ(j, k)
                            .RES.Moment(j, i) = .RES.Moment(j, k)
                            .DisplacementDx(j, i) = .DisplacementDx(j, k)
                            .SoilStressAq(j, i) = .SoilStressAq(j, k)
                            .SoilStressAn(j, i) = .SoilStressAn(j, k)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Spring objects are indexed by element, and each holds its own
                    ' one-dimensional per-stage arrays, so the stage index here sits on the inner
                    ' array rather than a second dimension.
                    For j = 1 To n
                        ' All four spring sets share one Try per element. A failure on
                        ' ActiveSpringsB(j), for example, leaves that element's PassiveSpringsA
                        ' and PassiveSpringsB arrays unshifted for stage i.
                        Try
                            .ActiveSpringsA(j).BulkDensity(i) = .ActiveSpringsA(j).BulkDensity(k)
                            .ActiveSpringsA(j).Moisture(i) = .ActiveSpringsA(j).Moisture(k)
                            .ActiveSpringsA(j).BackPressure(i) = .ActiveSpringsA(j).BackPressure(k)
                            .ActiveSpringsA(j).IsActive(i) = .ActiveSpringsA(j).IsActive(k)
                            .ActiveSpringsA(j).IsFixed(i) = .ActiveSpringsA(j).IsFixed(k)
                            .ActiveSpringsA(j).R(i) = .ActiveSpringsA(j).R(k)
                            .ActiveSpringsA(j).Rmin(i) = .ActiveSpringsA(j).Rmin(k)
                            .ActiveSpringsA(j).Weight(i) = .ActiveSpringsA(j).Weight(k)
                            .ActiveSpringsA(j).Rmax(i) = .ActiveSpringsA(j).Rmax(k)
                            .ActiveSpringsA(j).Porosity(i) = .ActiveSpringsA(j).Porosity(k)
                            .ActiveSpringsA(j).Pressure(i) = .ActiveSpringsA(j).Pressure(k)
                            .ActiveSpringsA(j).Flow(i) = .ActiveSpringsA(j).Flow(k)
                            .ActiveSpringsA(j).Sv(i) = .ActiveSpringsA(j).Sv(k)
                            .ActiveSpringsA(j).XValues(i) = .ActiveSpringsA(j).XValues(k)
                            .ActiveSpringsA(j).YValues(i) = .ActiveSpringsA(j).YValues(k)
                            .ActiveSpringsA(j).xMin(i) = .ActiveSpringsA(j).xMin(k)
                            .ActiveSpringsA(j).xMax(i) = .ActiveSpringsA(j).xMax(k)
                            .ActiveSpringsA(j).OCR(i) = .ActiveSpringsA(j).OCR(k)
                            .ActiveSpringsB(j).BulkDensity(i) = .ActiveSpringsB(j).BulkDensity(k)
                            .ActiveSpringsB(j).Moisture(i) = .ActiveSpringsB(j).Moisture(k)
                            .ActiveSpringsB(j).BackPressure(i) = .ActiveSpringsB(j).BackPressure(k)
                            .ActiveSpringsB(j).IsActive(i) = .ActiveSpringsB(j).IsActive(k)
                            .ActiveSpringsB(j).IsFixed(i) = .ActiveSpringsB(j).IsFixed(k)
                            .ActiveSpringsB(j).R(i) = .ActiveSpringsB(j).R(k)
                            .ActiveSpringsB(j).Rmin(i) = .ActiveSpringsB(j).Rmin(k)
                            .ActiveSpringsB(j).Weight(i) = .ActiveSpringsB(j).Weight(k)
                            .ActiveSpringsB(j).Rmax(i) = .ActiveSpringsB(j).Rmax(k)
                            .ActiveSpringsB(j).Porosity(i) = .ActiveSpringsB(j).Porosity(k)
                            .ActiveSpringsB(j).Pressure(i) = .ActiveSpringsB(j).Pressure(k)
                            .ActiveSpringsB(j).Flow(i) = .ActiveSpringsB(j).Flow(k)
                            .ActiveSpringsB(j).Sv(i) = .ActiveSpringsB(j).Sv(k)
                            .ActiveSpringsB(j).XValues(i) = .ActiveSpringsB(j).XValues(k)
                            .ActiveSpringsB(j).YValues(i) = .ActiveSpringsB(j).YValues(k)
                            .ActiveSpringsB(j).xMin(i) = .ActiveSpringsB(j).xMin(k)
                            .ActiveSpringsB(j).xMax(i) = .ActiveSpringsB(j).xMax(k)
                            .ActiveSpringsB(j).OCR(i) = .ActiveSpringsB(j).OCR(k)
                            .PassiveSpringsA(j).BulkDensity(i) = .PassiveSpringsA(j).BulkDensity(k)
                            .PassiveSpringsA(j).Moisture(i) = .PassiveSpringsA(j).Moisture(k)
                            .PassiveSpringsA(j).BackPressure(i) = .PassiveSpringsA(j).BackPressure(k)
                            .PassiveSpringsA(j).IsActive(i) = .PassiveSpringsA(j).IsActive(k)
                            .PassiveSpringsA(j).IsFixed(i) = .PassiveSpringsA(j).IsFixed(k)
                            .PassiveSpringsA(j).R(i) = .PassiveSpringsA(j).R(k)
                            .PassiveSpringsA(j).Rmin(i) = .PassiveSpringsA(j).Rmin(k)
                            .PassiveSpringsA(j).Weight(i) = .PassiveSpringsA(j).Weight(k)
                            .PassiveSpringsA(j).Rmax(i) = .PassiveSpringsA(j).Rmax(k)
                            .PassiveSpringsA(j).Porosity(i) = .PassiveSpringsA(j).Porosity(k)
                            .PassiveSpringsA(j).Pressure(i) = .PassiveSpringsA(j).Pressure(k)
                            .PassiveSpringsA(j).Flow(i) = .PassiveSpringsA(j).Flow(k)
                            .PassiveSpringsA(j).Sv(i) = .PassiveSpringsA(j).Sv(k)
                            .PassiveSpringsA(j).XValues(i) = .PassiveSpringsA(j).XValues(k)
                            .PassiveSpringsA(j).YValues(i) = .PassiveSpringsA(j).YValues(k)
                            .PassiveSpringsA(j).xMin(i) = .PassiveSpringsA(j).xMin(k)
                            .PassiveSpringsA(j).xMax(i) = .PassiveSpringsA(j).xMax(k)
                            .PassiveSpringsA(j).OCR(i) = .PassiveSpringsA(j).OCR(k)
                            .PassiveSpringsB(j).BulkDensity(i) = .PassiveSpringsB(j).BulkDensity(k)
                            .PassiveSpringsB(j).Moisture(i) = .PassiveSpringsB(j).Moisture(k)
                            .PassiveSpringsB(j).BackPressure(i) = .PassiveSpringsB(j).BackPressure(k)
                            .PassiveSpringsB(j).IsActive(i) = .PassiveSpringsB(j).IsActive(k)
                            .PassiveSpringsB(j).IsFixed(i) = .PassiveSpringsB(j).IsFixed(k)
                            .PassiveSpringsB(j).R(i) = .PassiveSpringsB(j).R(k)
                            .PassiveSpringsB(j).Rmin(i) = .PassiveSpringsB(j).Rmin(k)
                            .PassiveSpringsB(j).Weight(i) = .PassiveSpringsB(j).Weight(k)
                            .PassiveSpringsB(j).Rmax(i) = .PassiveSpringsB(j).Rmax(k)
                            .PassiveSpringsB(j).Porosity(i) = .PassiveSpringsB(j).Porosity(k)
                            .PassiveSpringsB(j).Pressure(i) = .PassiveSpringsB(j).Pressure(k)
                            .PassiveSpringsB(j).Flow(i) = .PassiveSpringsB(j).Flow(k)
                            .PassiveSpringsB(j).Sv(i) = .PassiveSpringsB(j).Sv(k)
                            .PassiveSpringsB(j).XValues(i) = .PassiveSpringsB(j).XValues(k)
                            .PassiveSpringsB(j).YValues(i) = .PassiveSpringsB(j).YValues(k)
                            .PassiveSpringsB(j).xMin(i) = .PassiveSpringsB(j).xMin(k)
                            .PassiveSpringsB(j).xMax(i) = .PassiveSpringsB(j).xMax(k)
                            .PassiveSpringsB(j).OCR(i) = .PassiveSpringsB(j).OCR(k)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            End If
            ' k is reused as the new highest stage index. In the earlier example (EndStage=4) it
            ' becomes 3, so each array keeps five slots minus one: indices 0..3.
            k = EndStage - 1
            ' One Try covers the whole resize, so the first ReDim that throws ends the trimming,
            ' and every array after it keeps its old stage length.
            Try
                ' ReDim Preserve keeps indices 0..k and discards the highest slot. After a shift
                ' that slot holds a copy of its neighbour; when nothing was shifted it is the last
                ' stage itself.
                ReDim Preserve .RES.bb(k)
                ReDim Preserve .RES.bc(k)
                ' For a two-dimensional array ReDim Preserve may change only the last dimension,
                ' so n must equal the array's existing first-dimension upper bound. If it does
                ' not, the runtime throws, and the catch below silently stops the resize at this
                ' point.
                ReDim Preserve .FlexuralStiffness(n, k)
                ReDim Preserve .PoreWaterI(n, k)
                ReDim Preserve .PoreWaterJ(n, k)
                ReDim Preserve .WaterPressureO(n, k)
                ReDim Preserve .WaterPressureP(n, k)
                ReDim Preserve .SurchargeK(n, k)
                ReDim Preserve .SurchargeL(n, k)
                ReDim Preserve .EarthquakeM(n, k)
                ReDim Preserve .EarthquakeN(n, k)
                ReDim Preserve .AtRestV(n, k)
                ReDim Preserve .ResultsRa(n, k)
                ReDim Preserve .AtRestT(n, k)
                ReDim Preserve .AtRestU(n, k)
                ReDim Preserve .PassivePressureQ(n, k)
                ReDim Preserve .PassivePressureR(n, k)
                ReDim Preserve .RES.CapacityPositive(n, k)
                ReDim Preserve .RES.CapacityNegative(n, k)
                ' The spring arrays are resized to upper bound n so that their element index range
                ' matches the one used by the (n, k) arrays before each element's per-stage arrays
                ' are trimmed.
                ReDim Preserve .ActiveSpringsA(n)
                ReDim Preserve .ActiveSpringsB(n)
                ReDim Preserve .PassiveSpringsA(n)
                ReDim Preserve .PassiveSpringsB(n)
                ' Each spring object's per-stage arrays, for elements 1..n, are trimmed to upper
                ' bound k one after another. A Nothing spring object throws here and ends the
                ' resize for it and everything after it.
                For j = 1 To n
                    ReDim Preserve .ActiveSpringsA(j).BulkDensity(k)
                    ReDim Preserve .ActiveSpringsA(j).Moisture(k)
                    ReDim Preserve .ActiveSpringsA(j).BackPressure(k)
                    ReDim Preserve .ActiveSpringsA(j).IsActive(k)
                    ReDim Preserve .ActiveSpringsA(j).IsFixed(k)
                    ReDim Preserve .ActiveSpringsA(j).R(k)
                    ReDim Preserve .ActiveSpringsA(j).Rmin(k)
                    ReDim Preserve .ActiveSpringsA(j).Weight(k)
                    ReDim Preserve .ActiveSpringsA(j).Rmax(k)
                    ReDim Preserve .ActiveSpringsA(j).Porosity(k)
                    ReDim Preserve .ActiveSpringsA(j).Overburden(k)
                    ReDim Preserve .ActiveSpringsA(j).Pressure(k)
                    ReDim Preserve .ActiveSpringsA(j).Ratio(k)
                    ReDim Preserve .ActiveSpringsA(j).TotalForce(k)
                    ReDim Preserve .ActiveSpringsA(j).Settlement(k)
                    ReDim Preserve .ActiveSpringsA(j).Time(k)
                    ReDim Preserve .ActiveSpringsA(j).Strain(k)
                    ReDim Preserve .ActiveSpringsA(j).Flow(k)
                    ReDim Preserve .ActiveSpringsA(j).Sv(k)
                    ReDim Preserve .ActiveSpringsA(j).XValues(k)
                    ReDim Preserve .ActiveSpringsA(j).YValues(k)
                    ReDim Preserve .ActiveSpringsA(j).xMin(k)
                    ReDim Preserve .ActiveSpringsA(j).xMax(k)
                    ReDim Preserve .ActiveSpringsA(j).OCR(k)
                    ReDim Preserve .ActiveSpringsB(j).BulkDensity(k)
                    ReDim Preserve .ActiveSpringsB(j).Moisture(k)
                    ReDim Preserve .ActiveSpringsB(j).BackPressure(k)
                    ReDim Preserve .ActiveSpringsB(j).IsActive(k)
                    ReDim Preserve .ActiveSpringsB(j).IsFixed(k)
                    ReDim Preserve .ActiveSpringsB(j).R(k)
                    ReDim Preserve .ActiveSpringsB(j).Rmin(k)
                    ReDim Preserve .ActiveSpringsB(j).Weight(k)
                    ReDim Preserve .ActiveSpringsB(j).Rmax(k)
                    ReDim Preserve .ActiveSpringsB(j).Porosity(k)
                    ReDim Preserve .ActiveSpringsB(j).Overburden(k)
                    ReDim Preserve .ActiveSpringsB(j).Ratio(k)
                    ReDim Preserve .ActiveSpringsB(j).Pressure(k)
                    ReDim Preserve .ActiveSpringsB(j).TotalForce(k)
                    ReDim Preserve .ActiveSpringsB(j).Settlement(k)
                    ReDim Preserve .ActiveSpringsB(j).Time(k)
                    ReDim Preserve .ActiveSpringsB(j).Strain(k)
                    ReDim Preserve .ActiveSpringsB(j).Flow(k)
                    ReDim Preserve .ActiveSpringsB(j).Sv(k)
                    ReDim Preserve .ActiveSpringsB(j).XValues(k)
                    ReDim Preserve .ActiveSpringsB(j).YValues(k)
                    ReDim Preserve .ActiveSpringsB(j).xMin(k)
                    ReDim Preserve .ActiveSpringsB(j).xMax(k)
                    ReDim Preserve .ActiveSpringsB(j).OCR(k)
                    ReDim Preserve .PassiveSpringsA(j).BulkDensity(k)
                    ReDim Preserve .PassiveSpringsA(j).Moisture(k)
                    ReDim Preserve .PassiveSpringsA(j).BackPressure(k)
                    ReDim Preserve .PassiveSpringsA(j).IsActive(k)
                    ReDim Preserve .PassiveSpringsA(j).IsFixed(k)
                    ReDim Preserve .PassiveSpringsA(j).R(k)
                    ReDim Preserve .PassiveSpringsA(j).Rmin(k)
                    ReDim Preserve .PassiveSpringsA(j).Weight(k)
                    ReDim Preserve .PassiveSpringsA(j).Rmax(k)
                    ReDim Preserve .PassiveSpringsA(j).Porosity(k)
                    ReDim Preserve .PassiveSpringsA(j).Overburden(k)
                    ReDim Preserve .PassiveSpringsA(j).Pressure(k)
                    ReDim Preserve .PassiveSpringsA(j).Ratio(k)
                    ReDim Preserve .PassiveSpringsA(j).TotalForce(k)
                    ReDim Preserve .PassiveSpringsA(j).Settlement(k)
                    ReDim Preserve .PassiveSpringsA(j).Time(k)
                    ReDim Preserve .PassiveSpringsA(j).Strain(k)
                    ReDim Preserve .PassiveSpringsA(j).Flow(k)
                    ReDim Preserve .PassiveSpringsA(j).Sv(k)
                    ReDim Preserve .PassiveSpringsA(j).XValues(k)
                    ReDim Preserve .PassiveSpringsA(j).YValues(k)
                    ReDim Preserve .PassiveSpringsA(j).xMin(k)
                    ReDim Preserve .PassiveSpringsA(j).xMax(k)
                    ReDim Preserve .PassiveSpringsA(j).OCR(k)
                    ReDim Preserve .PassiveSpringsB(j).BulkDensity(k)
                    ReDim Preserve .PassiveSpringsB(j).Moisture(k)
                    ReDim Preserve .PassiveSpringsB(j).BackPressure(k)
                    ReDim Preserve .PassiveSpringsB(j).IsActive(k)
                    ReDim Preserve .PassiveSpringsB(j).IsFixed(k)
                    ReDim Preserve .PassiveSpringsB(j).R(k)
                    ReDim Preserve .PassiveSpringsB(j).Rmin(k)
                    ReDim Preserve .PassiveSpringsB(j).Weight(k)
                    ReDim Preserve .PassiveSpringsB(j).Rmax(k)
                    ReDim Preserve .PassiveSpringsB(j).Porosity(k)
                    ReDim Preserve .PassiveSpringsB(j).Overburden(k)
                    ReDim Preserve .PassiveSpringsB(j).Pressure(k)
                    ReDim Preserve .PassiveSpringsB(j).Ratio(k)
                    ReDim Preserve .PassiveSpringsB(j).TotalForce(k)
                    ReDim Preserve .PassiveSpringsB(j).Settlement(k)
                    ReDim Preserve .PassiveSpringsB(j).Time(k)
                    ReDim Preserve .PassiveSpringsB(j).Strain(k)
                    ReDim Preserve .PassiveSpringsB(j).Flow(k)
                    ReDim Preserve .PassiveSpringsB(j).Sv(k)
                    ReDim Preserve .PassiveSpringsB(j).XValues(k)
                    ReDim Preserve .PassiveSpringsB(j).YValues(k)
                    ReDim Preserve .PassiveSpringsB(j).xMin(k)
                    ReDim Preserve .PassiveSpringsB(j).xMax(k)
                    ReDim Preserve .PassiveSpringsB(j).OCR(k)
                Next
                ' The result and stress arrays follow the same (n, k) rule. NodeForceBf and
                ' NodeForceBg hold one value per stage and are trimmed like bb and bc.
                ReDim Preserve .RES.Pressure(n, k)
                ReDim Preserve .StressBb(n, k)
                ReDim Preserve .StressBc(n, k)
                ReDim Preserve .StressBd(n, k)
                ReDim Preserve .StressBe(n, k)
                ReDim Preserve .NodeForceBf(k)
                ReDim Preserve .NodeForceBg(k)
                ReDim Preserve .RES.ShearI(n, k)
                ReDim Preserve .RES.ShearJ(n, k)
                ReDim Preserve .RES.StressCheckM(n, k)
                ReDim Preserve .RES.StressCheckV(n, k)
                ReDim Preserve .RES.Moment(n, k)
                ReDim Preserve .RES.StressCheck(n, k)
                ReDim Preserve .DisplacementDx(n, k)
                ReDim Preserve .SoilStressAq(n, k)
                ReDim Preserve .SoilStressAn(n, k)
            Catch ex As Exception

            End Try
        End With
    End Sub

End Module
