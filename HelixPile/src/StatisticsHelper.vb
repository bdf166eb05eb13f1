Module StatisticsHelper
    Public Function GetAverage(ByRef a() As Double) As Double
        'calculate average of array
        Dim i As Integer
        Dim b As Integer : b = a.GetUpperBound(0)
        Dim s As Double
        For i = 0 To b
            s += a(i)
        Next
        s /= (b + 1)
        Return s
    End Function
    Public Function GetAverage(ByRef a As List(Of Double)) As Double
        'calculate average of list
        Dim i As Integer
        Dim c As Integer
        Dim s As Double
        If a.Count = 0 Then Return 0.0#
        c = a.Count - 1
        For i = 0 To c
            s += a(i)
        Next
        s /= (c + 1)
        Return s
    End Function
    Public Function GetStandardDeviation(ByRef a() As Double) As Double
        'slan lech dau ben trai vs phai chi la 1 Deviation
        'ket qua = 30 el chi lam tron trong nay
        'standard deviation can tinh bang cong thuc new tyle nhu nay
        Dim i As Integer
        Dim sum As Double
        Dim average As Double = GetAverage(a)
        Dim c As Integer = a.GetUpperBound(0)
        For i = 0 To c
            sum += Math.Sqrt((Math.Abs(a(i) - average)) ^ 2)
        Next
        Return sum / (c + 1)
    End Function
    Public Function GetStandardDeviation(ByRef a As List(Of Double)) As Double
        'slan lech dau ben trai vs phai chi la 1 Deviation
        'ket qua = 30 el chi lam tron trong nay
        Dim i As Integer
        Dim sum As Double
        Dim average As Double = GeometryHelpers.List_FindAverage(a)
        Dim c As Integer = a.Count - 1
        For i = 0 To c
            sum += Math.Sqrt((Math.Abs(a(i) - average)) ^ 2)
        Next
        Return sum / (c + 1)
    End Function
    Public Function FindX_NormalDist(ByRef u As Double, ByRef std_deviation As Double, ByVal p As Double) As Double
        Dim x As Double
        'dung bang tra hoac chi bang excel: *=-normsinv(p)
        p = Math.Min(Math.Max(p, 0.0001), 1.0)
        'neu x< average thi dung normsinv, nguoc lai x> average thi dung ham xu ly
        If p <= 0.5 Then
            x = u - Math.Sqrt(-2 * std_deviation * Math.Log(p * Math.Sqrt(2 * Math.PI)))
        Else
            x = u + Math.Sqrt(-2 * std_deviation * Math.Log(p * Math.Sqrt(2 * Math.PI)))
        End If
        Return x
    End Function
    Public Sub GetRangePercentages(ByRef BaseArray() As Double, ByRef LimitsDownArray() As Double, ByRef LimitsUpArray() As Double, ByRef PercentageArray() As Double)
        Dim i, j As Integer
        Dim amountOfItemsElementInBaseAray As Integer = BaseArray.GetUpperBound(0) + 1 'lay so phan tu cua vector da co kieu mau Ebarray() As double=BaseArray()
        Dim amountOfIntervalBarsInPercentageAray As Integer = LimitsDownArray.GetUpperBound(0)
        'dim mang chua ty le xuat hien
        ReDim PercentageArray(amountOfIntervalBarsInPercentageAray)
        Dim AmountOfItemsHavingSameValuesInBaseArray(amountOfIntervalBarsInPercentageAray) As Integer
        'su dung vong lap	
        For i = 0 To amountOfIntervalBarsInPercentageAray
            For j = 0 To amountOfItemsElementInBaseAray - 1
                If BaseArray(j) >= LimitsDownArray(i) And BaseArray(j) < LimitsUpArray(i) Then
                    AmountOfItemsHavingSameValuesInBaseArray(i) += 1
                End If
            Next
        Next
        For i = 0 To amountOfIntervalBarsInPercentageAray
            'va tinh ty le %
            PercentageArray(i) = ((AmountOfItemsHavingSameValuesInBaseArray(i)) / amountOfItemsElementInBaseAray) * 100
        Next
    End Sub
    Public Sub SetStandardPercentageLimits(ByRef BaseArray() As Double, ByRef Range_Division As Double, ByVal MinimumNumberOfParts As Integer, ByVal MaximumNumberOfParts As Integer, ByRef LimitsDownArray() As Double, ByRef LimitsUpArray() As Double)
        'tim chieu dai mang co so
        Dim i As Integer
        Dim c As Integer = BaseArray.GetUpperBound(0)
        'tim gia tri lon nhat va nho nhat trong mang
        Dim DayXuong As Double = BaseArray(0)
        Dim DinhLen As Double = BaseArray(0)
        For i = 0 To c
            DayXuong = Math.Min(DayXuong, BaseArray(i))
            DinhLen = Math.Max(DinhLen, BaseArray(i))
        Next
        'chuyen hoa Daxuong=(int(daxuong/Range_Division)+Range_Division)
        'divide whole Arrayrange. Find the largest number that can divide Arrayrange up
        Dim NumberOfParts As Integer
        Dim Daxuong_standard = Int(DayXuong / Range_Division) * Range_Division
        Dim Dinhlen_standard As Double
        If (DayXuong < Daxuong_standard) Then
            Daxuong_standard = Daxuong_standard - Range_Division
        End If
        Dinhlen_standard = Int(DinhLen / Range_Division) * Range_Division + Range_Division
        NumberOfParts = (Dinhlen_standard - Daxuong_standard) / Range_Division
        Dim NewDivision As Double : NewDivision = Range_Division
        If Dinhlen_standard <> Daxuong_standard Then
            'divide too much, need to recalculate => chia ra qua nhieu phan thi tang len
            Do While NumberOfParts > MaximumNumberOfParts
                NewDivision = NewDivision * 2
                NumberOfParts = (Dinhlen_standard - Daxuong_standard) / NewDivision
            Loop
            'divide too little, need to recalculate => chia qua it phan thi giam di
            Do While NumberOfParts < MinimumNumberOfParts
                NewDivision = NewDivision * 0.5
                NumberOfParts = (Dinhlen_standard - Daxuong_standard) / NewDivision
            Loop
        End If
        'assign the result to LimitsDownArray,LimitsUpArray 
        ReDim LimitsDownArray(NumberOfParts)
        ReDim LimitsUpArray(NumberOfParts)
        For i = 0 To NumberOfParts
            LimitsDownArray(i) = Daxuong_standard + NewDivision * i
            LimitsUpArray(i) = LimitsDownArray(i) + NewDivision
        Next
    End Sub
    Public Sub DrawBarStatisticsGraph(ByRef g As Graphics, ByRef drawControl As GraphDrawing2.SeriesStyle, ByRef tkv As GraphDrawing2.GraphSettings, ByRef PercentageArray() As Double, ByRef LimitsDownArray() As Double, ByRef LimitsUpArray() As Double,
                                      ByRef width As Integer, ByRef height As Integer, ByRef offsetX As Integer, ByRef offsetY As Integer, font_Normal As Font, font_Bolder As Font)
        Try
            GraphDrawing2.DrawGraphAxesGR(g, offsetX, offsetY, width, height, tkv, font_Normal, font_Bolder)
            DrawSingleStaticsBarsGR(g, offsetX, offsetY, width, height, PercentageArray, LimitsDownArray, LimitsUpArray, drawControl, tkv)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub DrawSingleStaticsBarsGR(ByRef g As Graphics, ByRef cw As Integer, ByRef ch As Integer, ByVal tw As Double, ByVal th As Double,
                                              ByVal Percentages() As Double, ByRef Lefts() As Double, ByRef Rights() As Double, ByRef ActiveDrawPad As GraphDrawing2.SeriesStyle, ByRef vOi As GraphDrawing2.GraphSettings)
        'su dung cac tham so mac dinh cua iVOi
        've tu xmin, neu zoom thi di theo chieu xmin, ymin
        Dim pX1, pX2, pY1, pY2 As Integer
        Dim tmpScaleX As Double = vOi.XScale
        Dim tmpScaleY As Double = vOi.YScale
        Dim tmpDirectionX As Integer
        Dim tmpDirectionY As Integer
        Dim tmpStartUnitX As Double
        Dim tmpStartUnitY As Double
        Dim tmpNumberOfRecs As Integer
        Dim i As Integer
        Dim tmpText As String
        'font
        Dim FontValues As New Font("", 8.5, FontStyle.Regular)
        'brush
        Dim SolidBrush1 As New SolidBrush(Color.Black)
        Dim rounding As Integer = 3
        Dim tmpX As Integer
        SolidBrush1.Color = ActiveDrawPad.BackColor
        Try
            'determine scaleX
            If (vOi.ShowLegend) Then
                tmpScaleX = (cw - tw - 359) / Math.Abs(vOi.Xmax - vOi.Xmin)
                vOi.XScale = tmpScaleX
            End If
            'determine scaleY
            If (vOi.ShowTicks) Then
                If (vOi.DrawCurve) Then
                    tmpScaleY = (ch - th - 87) / Math.Abs(vOi.Ymax - vOi.Ymin)
                Else
                    tmpScaleY = (-(th - 87)) / Math.Abs(vOi.Ymax - vOi.Ymin)
                End If
                vOi.YScale = tmpScaleY
            End If
            'determine direction when drawing( NAM CHINH XAC KICH THUOC )
            If (Not vOi.ReverseXAxis) Then
                tmpDirectionX = 1
                tmpStartUnitX = vOi.Xmin
            Else
                tmpDirectionX = -1
                tmpStartUnitX = vOi.Xmax
            End If
            'determine direction when drawing
            If vOi.DrawCurve = False Then
                tmpDirectionY = 1
                tmpStartUnitY = vOi.Ymin
            Else
                tmpDirectionY = -1
                tmpStartUnitY = vOi.Ymax
            End If
            Dim mrkPen As Pen
            mrkPen = ActiveDrawPad.LinePen
            'lay so luong phan tu
            tmpNumberOfRecs = Percentages.GetUpperBound(0)
            've bar
            Dim Rect1 As New Drawing2D.GraphicsPath

            For i = 0 To tmpNumberOfRecs
                'chi ve khi co ty le
                If Percentages(i) > 0 Then
                    pX1 = tw + (Lefts(i) - tmpStartUnitX) * tmpDirectionX * tmpScaleX + 1
                    pX2 = tw + (Rights(i) - tmpStartUnitX) * tmpDirectionX * tmpScaleX - 1
                    'get the screen values of mark at =>height
                    pY1 = th
                    pY2 = th + (Percentages(i) - tmpStartUnitY) * tmpDirectionY * tmpScaleY
                    'fill the bar the choosen color
                    Rect1.AddLine(pX1, pY1, pX1, pY2)
                    Rect1.AddLine(pX1, pY2, pX2, pY2)
                    Rect1.AddLine(pX2, pY2, pX2, pY1)
                    Rect1.AddLine(pX2, pY1, pX1, pY1)
                    g.FillPath(SolidBrush1, Rect1)
                    g.DrawPath(mrkPen, Rect1)
                    Rect1.Reset()
                    'draw option and get most upper value and most left value of the Bar to draw the percentages of the BarX value

                    If ActiveDrawPad.LineWidth > 0 Then
                        GraphDrawing2.DrawMarkGR(g, cw, ch, pX1, pY2, ActiveDrawPad)
                        GraphDrawing2.DrawMarkGR(g, cw, ch, pX2, pY2, ActiveDrawPad)
                    End If
                End If
            Next
            've %
            If ActiveDrawPad.ShowDataLabels Then
                've ty le khi co ty le
                For i = 0 To tmpNumberOfRecs
                    If Percentages(i) > 0 Then
                        pX1 = tw + (Lefts(i) - tmpStartUnitX) * tmpDirectionX * tmpScaleX + 1
                        pX2 = tw + (Rights(i) - tmpStartUnitX) * tmpDirectionX * tmpScaleX - 1
                        'get the screen values of mark at =>height
                        pY1 = th
                        pY2 = th + (Percentages(i) - tmpStartUnitY) * tmpDirectionY * tmpScaleY
                        tmpText = CStr(Math.Round(Percentages(i), rounding))
                        tmpX = ((pX2 + pX1) / 2) - (tmpText.Length * 7)
                        g.DrawString(tmpText, FontValues, SolidBrush1, tmpX, pY2 - 13 * 2)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Function xAtCumulativeDensityFunction(ByVal mean, ByVal standardDeviation, ByVal percentage)
        'p is percentage <=1
        Return mean + standardDeviation * Math.Sqrt(2.0) * inverf(2 * percentage - 1)
    End Function
    Public Function inverf(ByVal a As Double)
        'inverse error function

        Return Math.Sqrt(Math.PI) / 2.0 * a * (1.0 - Math.PI * (a ^ 2) / 12.0 + 7.0 * Math.PI ^ 2 * a ^ 4 / 480.0) / (1.0 - 4.0 * Math.PI * (a ^ 2) / 12.0 + (Math.PI ^ 2) * (a ^ 4) / 10.0)
    End Function
    Public Function NORMAL_Integrate(ByVal limit1 As Double, ByVal limit2 As Double, avarage_u As Double, standard_deviation_dd As Double, n As Integer) As Double
        'limit1,limit2=gioi han tich
        'sigma=standard_deviation_dd=do lech chuan
        'u=avarage_u=gia tri trung binh
        'n number of zick zack. Bigger n is more accurate
        Dim integrateValue As Double
        Dim temporary As Double
        Dim dL As Double
        Dim adjacentX1, adjacentX2 As Double
        dL = (limit1 - limit2) / n
        integrateValue = 0.0#
        Dim coefficient As Double = 1.0 / (standard_deviation_dd * Math.Sqrt(2.0 * Math.PI))
        adjacentX2 = limit2
        For i = 0 To n
            adjacentX1 = limit2 + i * dL
            adjacentX2 = adjacentX1 - dL
            temporary = coefficient _
            * (Math.Exp(-(adjacentX1 - avarage_u) ^ 2 / (2.0 * standard_deviation_dd ^ 2)) _
            + Math.Exp(-(adjacentX2 - avarage_u) ^ 2 / (2.0 * standard_deviation_dd ^ 2))) * dL / 2.0
            integrateValue = integrateValue + temporary
        Next
        Return integrateValue
    End Function
    Function GetGausse(ByRef caseHz As Double, ByRef case_HsD As Double, ByVal OnlyPositive As Boolean, ByVal CaseMin As Double, ByVal CaseMax As Double) As Double
        Dim x1, x2 As Double
        Dim w As Double = 2
        Dim X_ave As Double
        'make w<1
        Do While w >= 1
            x1 = 2 * Rnd() - 1
            x2 = 2 * Rnd() - 1
            w = x1 * x1 + x2 * x2
        Loop
        w = Math.Sqrt((-2 * Math.Log(w)) / w)
        X_ave = x1 * w * case_HsD + caseHz
        If OnlyPositive Then
            X_ave = Math.Max(X_ave, CaseMin)
            X_ave = Math.Min(X_ave, CaseMax)
        End If
        Return X_ave
    End Function
    Public Sub GenerateGauseRandom(ByRef array As Double(), ByVal number_of_rec As Integer, ByRef expected_value As Double,
                                   ByRef Standard_Deviation As Double, ByRef onlyPositive As Boolean, ByRef CaseMin As Double, ByRef CaseMax As Double)
        Try
            'tao mang roi tinh gausse tung phan tu
            ReDim array(number_of_rec - 1)
            Dim rec As Integer
            For rec = 0 To number_of_rec
                array(rec) = GetGausse(expected_value, Standard_Deviation, onlyPositive, CaseMin, CaseMax)
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Calculate_StatisticsForX(ByRef BaseValueX() As Double, ByRef allBaseValuesX As Double(), ByRef PercentageArray() As Double, ByRef Lefts() As Double, ByRef Rights() As Double, ByRef for_m As Integer, ByRef int_g As Integer, ByRef minimumNumberOfParts As Integer, ByRef maximumNumberOfParts As Integer)

        'get x in barx of ty le
        Dim rec As Integer
        Dim tmpNumberOfRecs As Integer = BaseValueX.GetUpperBound(0)
        Dim X As Double
        Dim CounterX As Integer = -1
        Dim XMinValue As Double
        Dim XMaxValue As Double
        Dim divideUnit As Double
        'start with collecting the values of Xs
        'System_MinValue --- base value --- System_Value
        For rec = 0 To tmpNumberOfRecs
            X = BaseValueX(rec)
            'first collect the values into array
            CounterX += 1
            ReDim Preserve allBaseValuesX(CounterX)
            allBaseValuesX(CounterX) = X
            'find the min value to the variable XMin, and the max value to XMax
            XMinValue = Math.Min(BaseValueX(rec), XMinValue)
            XMaxValue = Math.Max(BaseValueX(rec), XMaxValue)
        Next
        If CounterX >= 0 Then
            'after finishing calculating the arrayBaseValue, now calculate the Lefts and Rights
            divideUnit = GetUnitDivision_Parameter(int_g, for_m, XMinValue, XMaxValue, minimumNumberOfParts, maximumNumberOfParts)
            'neu ko co dieu kien ke tren thi tu dong chinh sao cho phu hop voi ve nhieu nhat la 40 divisions (floatingbar), 25 neu co so va %
            SetStandardPercentageLimits(allBaseValuesX, divideUnit, minimumNumberOfParts, maximumNumberOfParts, Lefts, Rights)
            GetRangePercentages(allBaseValuesX, Lefts, Rights, PercentageArray)
        End If
    End Sub
    Public Function GetUnitDivision_Parameter(ByRef int_g As Integer, ByRef for_m As Integer, ByRef DataMinValue As Double, ByRef DataMaxValue As Double, ByRef minUnitDive As Integer, ByRef maxUnitDiv As Integer) As Double
        Dim maxDivision As Double
        Select Case int_g
            Case 0 'a (dec)
                If for_m = 1 Then maxDivision = 0.05
                If for_m >= 3 Then maxDivision = 0.1
            Case 1 'u (g/cm2)
                If for_m = 1 Then maxDivision = 0.05
                If for_m >= 3 Then maxDivision = 0.1
            Case 2 'q (pa)
                If for_m = 1 Then maxDivision = 0.5
                If for_m >= 3 Then maxDivision = 1
            Case 3 'co (j/cg*dec)
                maxDivision = 1000

        End Select
        Dim unit3 As Double = (DataMaxValue - DataMinValue) / minUnitDive
        Dim unit4 As Double = (DataMaxValue - DataMinValue) / maxUnitDiv
        'check limit for continue dividing
        Dim numberOfPartsTemp As Integer = CInt((DataMaxValue - DataMinValue) / maxDivision)
        If DataMaxValue <> DataMinValue Then
            Do While numberOfPartsTemp < minUnitDive
                'qua it phan thi giam buoc chia
                maxDivision = maxDivision * 0.5
                numberOfPartsTemp = CInt((DataMaxValue - DataMinValue) / maxDivision)
            Loop
            Do While numberOfPartsTemp > maxUnitDiv
                'qua nhieu phan thi tang buoc chia
                maxDivision = maxDivision * 2
                numberOfPartsTemp = CInt((DataMaxValue - DataMinValue) / maxDivision)
            Loop
        End If
        Return maxDivision
    End Function
    Sub SetDefault_StatisticsGraphSettings(minDivDetent() As Double, minDivBorder() As Double, MinDetentBorder() As Double, dk As Double, minD As Double, ByRef av As GraphDrawing2.GraphSettings,
                                   nTmp As Integer, outLy As Boolean, tmpFor As Integer, scaleText As String)
        av.XLabel = Nothing
        av.YLabel = ""
        Dim rec, RecNum As Integer
        Dim amin = minDivBorder(0) - dk
        RecNum = minDivBorder.GetUpperBound(0)
        Dim amax = MinDetentBorder(RecNum) + dk
        Dim bmin As Double
        Dim bmax As Double
        For rec = 0 To RecNum
            bmax = Math.Max(minDivDetent(rec), bmax)
        Next
        bmax = Int(bmax / minD) * minD + minD
        bmax = Math.Min(100, bmax)
        'fill into ivoi
        av.Xmax = amax
        av.Xmin = amin
        av.Ymax = bmax
        av.Ymin = bmin
        If outLy Then
            av.FramePen = New Pen(Color.Black)
            av.AxisPen = New Pen(Color.Black)
            av.FramePen.Width = 0
            av.AxisPen.Width = 0
            av.MinorGridPen = New Pen(Color.Gray)
            av.ZeroLinePen = New Pen(Color.Gray)
            av.MajorGridPen = New Pen(Color.LightGray)
            av.TickPen = New Pen(Color.LightGray)
            av.PlotWidth = 21
            av.PlotHeight = 21
            av.ShowGrid = True
            av.ShowLegend = True
            av.ShowTicks = True
            av.ShowPoints = True
            av.Enabled = True
            av.AutoScale = False
            av.ShowAxisNames = False
            av.MinValue = dk
            av.Offset = minD
            av.MaxValue = dk * 0.5
            av.Spacing = minD * 0.5
        End If
    End Sub
    Public Function Calculate_ConfidenceLevels(ByRef allBaseValuesX() As Double, ByVal mean As Double, ByRef MinDetent As Double, ByRef downA As Double, ByRef topB As Double) As Boolean

        Dim rec, tmpRec, recNum As Integer
        Dim tmptatich As Double
        Calculate_ConfidenceLevels = False
        recNum = allBaseValuesX.GetUpperBound(0)
        Dim mhs_k_nho_hon_mean As Double = (100 - MinDetent) / 100
        'co the co nhieu so giong nhau
        'neu trong khoang dai thi can 2 duong va fill mau, con hep thi chi can duong trung (9-28 days)
        '====truong hop binh thuong===== 1% usa=0.10% en
        If mean / (mean + recNum + 1) > mhs_k_nho_hon_mean Then
            Exit Function
        End If
        'clasify
        Dim ValueX() As Double
        ReDim ValueX(recNum)
        For rec = 0 To recNum
            ValueX(rec) = allBaseValuesX(rec)
        Next
        'sort
        For rec = 0 To recNum - 1
            For tmpRec = rec + 1 To recNum
                If ValueX(rec) > ValueX(tmpRec) Then
                    GeometryHelpers.SwapValues(ValueX(rec), ValueX(tmpRec))
                End If
            Next
        Next
        'each value of Ximg is intersection
        For rec = 0 To recNum
            'Ximgx ty le luy tich % tim tam to co x0>=p
            tmptatich = ((rec + 1 + mean) / (recNum + 1 + mean)) * 100
            If tmptatich >= MinDetent Then
                downA = ValueX(rec)
                Exit For
            End If
        Next
        For rec = recNum To 0 Step -1
            'Ximgx ty le luy tich % tim tam to co x0>=p
            tmptatich = ((rec + 1 + mean) / (recNum + 1 + mean)) * 100
            If tmptatich <= (100 - MinDetent) Then
                topB = ValueX(rec)
                Exit For
            End If
        Next
        'open tatich duong vao ivoi
        Calculate_ConfidenceLevels = True
    End Function
End Module
