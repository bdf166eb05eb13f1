Partial Module SettlementFitting
    Partial Public Class SettlementFitness
        Public Shared Function EvaluateInitialSolution(ByRef InitialSolutionNew As MOD_HelicalPileResults.PYresponse, ByRef InitialSolutionBasic As MOD_HelicalPileResults.PYresponse, ByRef all_Positive As Boolean, ByRef x4 As Double, ByVal loadingRate As Double, Optional ByVal data_points As List(Of GraphDrawing2.DataPoint) = Nothing, Optional ByVal weight_X As List(Of Double) = Nothing) As LayerFlags
            Dim res = New LayerFlags()

            ' The highest index of the basic curve's arrays. Both P and y are assumed to share
            ' this bound.
            Dim u As Integer = InitialSolutionBasic.P.GetUpperBound(0)
            ' A final point with displacement exactly zero is dropped, so later steps see the last
            ' real load step. Only one such point is removed, and a one-point curve is never
            ' emptied. The arrays are replaced with ReDim Preserve, so the caller's object ends up
            ' with the shortened arrays as well.
            If InitialSolutionBasic.y(u) = 0 AndAlso u > 0 Then
                u -= 1
                ReDim Preserve InitialSolutionBasic.P(u)
                ReDim Preserve InitialSolutionBasic.y(u)
            End If

            Dim is7000primarilyCurve As Boolean = False
            ' The sign of the final displacement sets is7000primarilyCurve. The flag is printed in
            ' the summary and passed to both stiffness calls.
            If InitialSolutionBasic.y(u) < 0 Then
                is7000primarilyCurve = True
            End If

            ' The default ratio comes from ReturnInitialRatio. When all_Positive is set, it is
            ' overwritten just below.
            res.Ratio = ReturnInitialRatio(InitialSolutionNew, InitialSolutionBasic)
            If all_Positive Then
                Dim PorX4 As Double = InitialSolutionBasic.P.GetUpperBound(0)
                ' For all-positive curves, the ratio is |x4| divided by the basic curve's last
                ' load. For example, x4 = 120 and a last P of 100 give 1.2.
                res.Ratio = Math.Abs(x4) / Math.Abs(InitialSolutionBasic.P(CInt(PorX4)))
            End If

            ' The ratio computed above is passed in by value, so this call cannot change
            ' res.Ratio.
            Dim Res_VAL_SET As Double = CalculateSettlementFitness(InitialSolutionNew, InitialSolutionBasic, 0, (res.Ratio), all_Positive,
                                    x4, loadingRate, data_points, weight_X, 0.1)

            ' Limit is the fitness result less a stored threshold. Its sign shows which side of
            ' that threshold the result falls on.
            res.Limit = Res_VAL_SET - BinaryResources.GetDouble(9)

            ' Offset stays 0 unless the mixed-sign branch below computes a stiffness comparison.
            res.Offset = 0.0

            ' Curves that are not all positive are compared by their stiffness near 85% of the
            ' basic curve's peak absolute load. Both curves use that same peak, so their windows
            ' line up.
            If all_Positive = False Then
                Dim MNG_WARN As List(Of GraphDrawing2.DataPoint)
                Dim MNG_ACT As List(Of GraphDrawing2.DataPoint)

                'tải lớn nhất ở đường gốc
                Dim Dmax_Abs_Basic As Double = Math.Abs(InitialSolutionBasic.P(InitialSolutionBasic.P.GetUpperBound(0)))

                'Đưa về MnG
                MNG_ACT = New List(Of GraphDrawing2.DataPoint) 'khởi tạo sau mỗi lần chạy
                ' Each curve is copied into (load, displacement) points, with P as X and y as Y.
                ' The stiffness routine works on these points.
                For i = 0 To InitialSolutionBasic.P.GetUpperBound(0)
                    MNG_ACT.Add(New GraphDrawing2.DataPoint With {.X = InitialSolutionBasic.P(i), .Y = InitialSolutionBasic.y(i)})
                Next

                MNG_WARN = New List(Of GraphDrawing2.DataPoint) 'khởi tạo sau mỗi lần chạy
                For i = 0 To InitialSolutionNew.P.GetUpperBound(0)
                    MNG_WARN.Add(New GraphDrawing2.DataPoint With {.X = InitialSolutionNew.P(i), .Y = InitialSolutionNew.y(i)})
                Next

                Dim Get_K85_with_T_ACT As Double = CalculateStiffnessAt85PercentWithTension(
                    MNG_ACT, Dmax_Abs_Basic, is7000primarilyCurve)
                Dim Get_K85_with_T_WARN As Double = CalculateStiffnessAt85PercentWithTension(
                    MNG_WARN, Dmax_Abs_Basic, is7000primarilyCurve)

                ' Both stiffnesses must exceed 1e-6 in magnitude. This keeps the division below
                ' away from a near-zero denominator and leaves Offset at 0 otherwise.
                If (Math.Abs(Get_K85_with_T_ACT) > 10 ^ -6 AndAlso
                    Math.Abs(Get_K85_with_T_WARN) > 10 ^ -6) Then

                    ' Offset is the relative gap between the new curve's stiffness and the basic
                    ' curve's. For example, K_act = 200 and K_warn = 250 give (250 − 200) / 200 =
                    ' 0.25.
                    res.Offset = (Math.Abs(Get_K85_with_T_WARN) - Math.Abs(Get_K85_with_T_ACT)) / Math.Abs(Get_K85_with_T_ACT)
                    Console.WriteLine("")
                    Console.WriteLine("So sánh Độ cứng Filter tải trọng 85% Dmax_Abs...")
                    Console.WriteLine($"K 85% Dmax_Abs Actual: {Get_K85_with_T_ACT}")
                    Console.WriteLine($"K 85% Dmax_Abs Warning = {Get_K85_with_T_WARN}")
                    Console.WriteLine($"KhoangChenhLechVLLonNhat = {res.Offset}")

                    If res.Offset > 0.0 Then
                        Console.WriteLine("Sai lệch LỚN NHẤT rơi vào Phía Sai lệch LỚN HƠN TẢI THIẾT KẾ.")
                    ElseIf res.Offset < 0.0 Then
                        Console.WriteLine("Sai lệch LỚN NHẤT rơi vào Phía Sai lệch NHỎ HƠN TẢI THIẾT KẾ.")
                    Else
                        Console.WriteLine("Sai lệch LỚN NHẤT rơi ĐÚNG vào tải thiết kế.")
                    End If

                Else
                    Console.WriteLine("Giá trị K85% Dmax_Abs QUÁ NHỎ, KHÔNG SO SÁNH.")
                End If
            End If

            Console.WriteLine("")
            Console.WriteLine("QUÁ TRÌNH GIẢI CÁC BỘ THÔNG SỐ KHỞI TẠO BẰNG PHẦN MỀM.")
            Console.WriteLine($"Tangent_Stiffness_Final = {res.Ratio}")
            Console.WriteLine($"Số trường tham sốSettlement_Final = {Res_VAL_SET}")
            Console.WriteLine($"DeltaSettlemet(Theo ẩn độ cứng ban đầu) =  {res.Limit}")
            Console.WriteLine($"KhoangChenhLechVLLonNhat = {res.Offset}")
            Console.WriteLine($"all_Positive = {all_Positive}")
            Console.WriteLine($"is7000primarilyCurve = {is7000primarilyCurve}")

            ' KHÔNG DƯỚI SÀN
            res.IsDirty = res.Ratio > BinaryResources.GetDouble(102)

            ' KHÔNG TRÊN TRẦN
            res.IsVisible = res.Ratio < BinaryResources.GetDouble(247)

            ' Only the first matching condition in this chain runs. Inside each band, settlement
            ' is checked against its lower and upper thresholds before Offset is looked at, so a
            ' settlement outside its range wins over any Offset value. IsLocked and IsEnabled are
            ' never both set in one call.
            If all_Positive Then
                If res.Ratio >= BinaryResources.GetDouble(684) AndAlso res.Ratio <= BinaryResources.GetDouble(682) Then

                    If Res_VAL_SET < BinaryResources.GetDouble(248) Then
                        res.IsLocked = True
                        Console.WriteLine("Giá trị LÚN trong Case Tang_Stiffness_Final ~ 1: Giá trị Lún NHỎ, sai lệch VL(hoặc UL) NHIỀU. Cần phải dùng Bộ Đất Tốt hơn (Giảm Stiffness đi).")
                    ElseIf Res_VAL_SET > BinaryResources.GetDouble(681) Then
                        res.IsEnabled = True
                        Console.WriteLine("Giá trị LÚN trong Case Tang_Stiffness_Final ~ 1: Lún trong Giới hạn lún, nhưng bộ đất đang QUÁ TỐT, Chất lượng kịch bản rất Cao, giảm Stiffness lún quá Đơn.")
                    Else
                        Console.WriteLine("Giá trị LÚN trong Case Tang_Stiffness_Final ~ 1: Giá trị Lún BÌNH THƯỜNG.")
                    End If

                ElseIf res.IsVisible Then
                    Console.WriteLine("Giá trị Chất Lượng Kịch Bản QUÁ CAO.")
                ElseIf res.IsDirty Then
                    Console.WriteLine("Giá trị Chất Lượng Kịch Bản LƯNG CHỪNG.")
                End If
            ElseIf res.Ratio > 0.85 AndAlso res.Ratio < BinaryResources.GetDouble(502) Then
                If Res_VAL_SET < BinaryResources.GetDouble(248) Then
                    res.IsLocked = True
                    Console.WriteLine("Lún nhỏ nhỏ: truyền lực phần tử xuống KHÔNG HIỆU QUẢ, BỊ ĐẨY XUỐNG SÀN-->Cho thêm chày Cọc.")
                ElseIf Res_VAL_SET > BinaryResources.GetDouble(681) Then
                    res.IsEnabled = True
                    Console.WriteLine("Chất lượng kịch bản VẪN BỊ Đưa lên chơi Trên Trần. Lún to đơn lẻ: truyền lực phần tử xuống KHÔNG HIỆU QUẢ, BỊ TREO LÊN TRỜI BLOCK, Chờ Thêm chày Cọc trên Trần.")
                ElseIf res.Offset > BinaryResources.GetDouble(16) Then
                    res.IsEnabled = True
                    Console.WriteLine("Lún quá lệch về phía Đất tốt : Phải giết đất tốt đi. Phụ tải xuống sàn.")
                ElseIf res.Offset < BinaryResources.GetDouble(1686) Then
                    res.IsLocked = True
                    Console.WriteLine("Lún quá lệch về phía Đất yếu : Phải Bơm thêm đất tốt.")
                Else
                    Console.WriteLine("Lúa OK!")
                End If
            ElseIf res.IsVisible Then
                Console.WriteLine("Giá trị Chất Lượng Kịch Bản QUÁ CAO.")
            ElseIf res.IsDirty Then
                Console.WriteLine("Giá trị Chất Lượng Kịch Bản LƯNG CHỪNG.")
            End If

            Console.WriteLine("")
            Console.WriteLine("TỔNG KẾT")
            Console.WriteLine($"res.TangentStiffness_HigherThanCeiling TRÊN TRẦN  = {res.IsVisible}")
            Console.WriteLine($"res.TangentStiffness_lessThanFloor DƯỚI SÀN = {res.IsDirty}")
            Console.WriteLine($"res.LunQuaChoPhep LÚN QUÁ NHỎ = {res.IsLocked}")
            Console.WriteLine($"res.LunVuotDon LÚN QUÁ LỚN = {res.IsEnabled}")
            Console.WriteLine("")

            Return res
        End Function

        ''' <summary>
        ''' Tính toán độ cứng tiếp tuyến tại 85% tải trọng lớn nhất.
        ''' CÓ SỬ DỤNG NỘI SUY (interpolation).
        ''' </summary>
        ''' <param name="mng">Tập hợp các điểm (tải trọng, lún) của đường Secant.</param>
        ''' <param name="Dmax_Final">Giá trị tải trọng lớn nhất (chỉ lấy trị tuyệt đối, không xét âm dương).</param>
        ''' <returns></returns>
        Private Shared Function CalculateStiffnessAt85PercentWithTension(ByVal mng As List(Of GraphDrawing2.DataPoint), ByVal Dmax_Final As Double, ByVal is7000primarilyCurve As Boolean) As Double
            ' The window runs from 80% to 90% of the peak load, with both ends included. For
            ' example, Dmax_Final = 1000 gives a window of 800 to 900.
            Dim percentTarget As Double = 0.85

            Dim range_percentILSoChoNy As Double = 0.05

            Dim bottomLeft As Double = Dmax_Final * (percentTarget - range_percentILSoChoNy)
            Dim upRight As Double = Dmax_Final * (percentTarget + range_percentILSoChoNy)

            ' Tìm tất cả điểm trong khoảng, bao gồm cả biên.
            Dim s As New List(Of GraphDrawing2.DataPoint)
            Dim bottomLeftPoint As GraphDrawing2.DataPoint
            Dim deltaX, deltaY As Double
            ' Points are matched on |X|, so tension and compression loads fall into the same
            ' window.
            For Each p In mng
                Dim absX As Double = Math.Abs(p.X)
                If absX >= bottomLeft AndAlso absX <= upRight Then
                    s.Add(p)
                End If
            Next

            ' With fewer than three points in the window, two fallbacks are tried in order. First,
            ' displacement is interpolated at both window edges. If that fails, the last two
            ' points of the curve are used.
            If s.Count < 3 Then
                If mng.Count > 1 Then
                    Dim val85LowerAbs_Disp As Double = 0
                    Dim val85UpperAbs_Disp As Double = 0
                    Dim vIndex As Integer
                    Dim vLoad, vDisp As Double

                    If Find_VALatX_Abs(mng, bottomLeft, val85LowerAbs_Disp) AndAlso
                    Find_VALatX_Abs(mng, upRight, val85UpperAbs_Disp) Then
                        Dim modL_load As Double = upRight - bottomLeft
                        ' The slope is window width over the change in absolute interpolated
                        ' displacement. For example, a window of 100 with displacements 4 and 5
                        ' gives 100 / 1 = 100.
                        Dim modL_disp As Double = Math.Abs(val85UpperAbs_Disp) - Math.Abs(val85LowerAbs_Disp)

                        If Math.Abs(modL_disp) > 10 ^ -6 Then
                            Return modL_load / modL_disp
                        End If
                    End If

                    ' Dùng hai điểm cuối cùng.
                    vIndex = mng.Count - 1
                    ' The last two entries are taken in list order, not sorted by load, so this
                    ' assumes the curve was built in loading order. The enclosing check that mng
                    ' has more than one point keeps vIndex − 1 valid.
                    vLoad = Math.Abs(mng(vIndex).X) - Math.Abs(mng(vIndex - 1).X)
                    vDisp = Math.Abs(mng(vIndex).Y) - Math.Abs(mng(vIndex - 1).Y)

                    If Math.Abs(vDisp) > 10 ^ -6 Then
                        Return vLoad / vDisp
                    End If
                End If

                ' Zero means no stiffness could be formed. The caller treats any magnitude at or
                ' below 1e-6 as unusable.
                Return 0
            End If

            ' After sorting by |X|, the secant runs between the lowest-load and highest-load
            ' points in the window. Interior points do not affect the result. For example, (800,
            ' 4), (850, 4.6) and (900, 5) give 100 / 1 = 100.
            s = s.OrderBy(Function(p) Math.Abs(p.X)).ToList

            bottomLeftPoint = s.First
            Dim UpRightPoint As GraphDrawing2.DataPoint = s.Last

            deltaX = Math.Abs(UpRightPoint.X) - Math.Abs(bottomLeftPoint.X)
            deltaY = Math.Abs(UpRightPoint.Y) - Math.Abs(bottomLeftPoint.Y)

            ' A flat displacement change returns 0 instead of dividing by nearly zero.
            If Math.Abs(deltaY) < 10 ^ -6 Then
                Return 0
            End If

            Return deltaX / deltaY
        End Function

        ''' <summary>
        ''' Tìm giá trị VALUES trong bảng PAIR điểm VAL-SET nếu cho trước giá trị SET bất kỳ.
        ''' Giải thuật này tìm kiếm giá trị giữa nội suy.
        ''' </summary>
        ''' <param name="points">Đầu vào. Bảng VAL-SET, tập hợp tất cả điểm DATA POINT (tải trọng, biến dạng).</param>
        ''' <param name="x">Đầu vào. Số đã cho SET.</param>
        ''' <param name="result">Đầu ra. Số đã tìm được VAL tương ứng với SET.</param>
        ''' <returns></returns>
        Private Shared Function Find_VALatX_Abs(points As List(Of GraphDrawing2.DataPoint), ByVal x As Double, ByRef result As Double) As Boolean
            ' At least three points are required, so a shorter curve always reports failure.
            If points Is Nothing OrElse points.Count < 3 Then Return False
            ' Points are sorted by |X| and the target x is compared against absolute loads. The
            ' interpolated Y, however, keeps its sign, which is why callers take Math.Abs of the
            ' result.
            Dim sortedPoints = points.OrderBy(Function(p) Math.Abs(p.X)).ToList
            For i = 0 To sortedPoints.Count - 3
                Dim lowerX As Double = Math.Abs(sortedPoints(i).X)
                Dim upperX As Double = Math.Abs(sortedPoints(i + 1).X)
                ' The first segment whose range contains x wins. An x lying exactly on a shared
                ' point is resolved by the lower segment.
                If x >= lowerX AndAlso x <= upperX Then
                    ' Two points with the same |X| would make the slope undefined, so the first
                    ' point's Y is returned instead.
                    If Math.Abs(upperX - lowerX) < 10 ^ -6 Then
                        result = sortedPoints(i).Y
                        Return True
                    End If
                    Dim proposationPercent As Double = (x - lowerX) / (upperX - lowerX)
                    ' Linear interpolation between the two points. For example, points (800, 4)
                    ' and (900, 5) with x = 850 give 4 + 0.5 × 1 = 4.5.
                    result = sortedPoints(i).Y + proposationPercent * (sortedPoints(i + 1).Y - sortedPoints(i).Y)
                    Return True
                End If
            Next

            ' Returning False leaves result unchanged. The caller then drops to its
            ' last-two-points fallback.
            Return False
        End Function

    End Class

End Module
