Imports System.Math

Partial Module CostReports

    ''' <summary>
    ''' First calls Draw_StageDurationBars on the same surface, then overlays cost curves over time,
    ''' optionally with a series of boundary values. g is used late-bound and must expose Graphics,
    ''' Width and Height. Each curve has one point at the first stage's start and one at every
    ''' stage's end, measured in days from the axis start date.
    ''' </summary>
    Public Sub Draw_TotalCostGraph_vs_Time(ByRef g As Object, ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef Boundaries As ConstructionTeamXml.DateBoundaries, ByRef inputs As CostInputs, ByVal UseUPB As Boolean, ByRef MainFrmMain1 As CountryLookup.ProjectModel)

        ' Minor ticks per labelled step of the cost axis, as the cost-by-stage graph divides it
        Const Axis_Tick_Count As Integer = 10
        Dim gz As Drawing.Graphics = g.Graphics
        Dim ScrnWidth As Integer
        Dim ScrnHeight As Integer
        Dim i, j As Integer 'Reserved for loop counter
        ' DataSize equals the stage count, so Xd and each Yd row have Count + 1 slots: slot 0 for
        ' the starting point and slots 1 to Count for the stage ends. Only rows 0, 1, 2, 3 and 15
        ' of Yd are filled; the rest stay zero.
        Dim DataSize As Integer = Stages.Count - 1 + 1
        Dim Posit_Dbl As Double
        Dim UBound_Int As Integer
        Dim Xd(DataSize) As Double
        Dim Yd(15, DataSize) As Double

        ScrnWidth = g.Width
        ScrnHeight = g.Height

        'Calculate Graph Drawing Area For 1st Graph
        Dim GraphHeight As Integer
        Dim XOff As Integer = 290
        Dim YOff As Integer = 364
        Dim YAxisWidth As Integer = 45
        Dim RightMargin As Integer = 290
        ScrnWidth = ScrnWidth - RightMargin
        ' The plot height works out to ScrnHeight - 686 - Count, so it shrinks by one pixel per
        ' stage. For example, four stages on a 1000-pixel surface give 1000 - 686 - 4 = 310.
        GraphHeight = ScrnHeight - YOff - (Stages.Count - 42 + 364)

        Dim Xaxis_StartDate, Xaxis_EndDate As DateTime
        Dim TmpGraphChart As GraphDrawing2.GraphSettings
        ' Xaxis_StartDate and Xaxis_EndDate are read below and are not set anywhere else in this
        ' method, so this call has to run before any x value is computed.
        Call ConstructionTeamXml.Draw_StageDurationBars(g, Stages, Boundaries, UseUPB, XOff, GraphHeight, ScrnWidth, ScrnHeight, True, Xaxis_StartDate, Xaxis_EndDate)

        ' Setting j to -1 makes j + 1 address slot 0. The first point therefore sits at the first
        ' stage's start with zero in every filled row, so each curve starts on the x axis.
        j = -1
        Xd(j + 1) = Stages(0).Stage_StartDate.ToOADate - Xaxis_StartDate.ToOADate
        Yd(0, j + 1) = 0
        Yd(1, j + 1) = 0
        Yd(3, j + 1) = 0
        Yd(2, j + 1) = 0
        Yd(15, j + 1) = 0

        ' Row 3 holds the sum of Factor38, Factor53 and Factor59, row 2 holds Factor106 and row 15
        ' holds Factor75. Rows 2 and 3 are in the opposite order from the stage-index graph.
        For j = 0 To DataSize - 1
            ' ToOADate values count days, so each x is the stage end's day offset from the axis
            ' start. A stage ending 10.5 days after that start gives x = 10.5.
            Xd(j + 1) = Stages(j).Stage_EndDate.ToOADate - Xaxis_StartDate.ToOADate
            Yd(0, j + 1) = Stages(j).PileLayerData.Factor1
            Yd(1, j + 1) = Stages(j).PileLayerData.Factor7
            Posit_Dbl = Stages(j).PileLayerData.Factor38
            Posit_Dbl += Stages(j).PileLayerData.Factor53
            Posit_Dbl += Stages(j).PileLayerData.Factor59
            Yd(3, j + 1) = Posit_Dbl
            Yd(2, j + 1) = Stages(j).PileLayerData.Factor106
            Yd(15, j + 1) = Stages(j).PileLayerData.Factor75
        Next

        ' Only values above 35 are rounded to whole numbers. Values of 35 or less, including
        ' negatives, keep their decimals: 35.4 becomes 35, but 12.7 stays 12.7.
        For j = 0 To DataSize
            For i = 0 To 15
                If Yd(i, j) > 35 Then
                    Yd(i, j) = Round(Yd(i, j), 0)
                End If
            Next
        Next

        ' A filled row and its own copy of Xd are put into a pair of buffers and passed to
        ' SetGraphStageDates_And_Costs. The blocks below repeat this for rows 1, 3, 2 and 15.
        j = 0
        UBound_Int = Yd.GetUpperBound(1)
        Dim Y1d_Buffer(UBound_Int) As Double
        Dim Y2d_Buffer(UBound_Int) As Double
        For i = 0 To UBound_Int
            Y1d_Buffer(i) = Yd(j, i)
            Y2d_Buffer(i) = Xd(i)
        Next
        Call SetGraphStageDates_And_Costs(Stages, Xaxis_StartDate, Y2d_Buffer, Y1d_Buffer)

        j = 1
        UBound_Int = Yd.GetUpperBound(1)
        Dim Y1d_Buffer_1(UBound_Int) As Double
        Dim Y2d_Buffer_1(UBound_Int) As Double
        For i = 0 To UBound_Int
            Y1d_Buffer_1(i) = Yd(j, i)
            Y2d_Buffer_1(i) = Xd(i)
        Next
        Call SetGraphStageDates_And_Costs(Stages, Xaxis_StartDate, Y2d_Buffer_1, Y1d_Buffer_1)

        j = 3
        UBound_Int = Yd.GetUpperBound(1)
        Dim Y1d_Buffer_3(UBound_Int) As Double
        Dim Y2d_Buffer_3(UBound_Int) As Double
        For i = 0 To UBound_Int
            Y1d_Buffer_3(i) = Yd(j, i)
            Y2d_Buffer_3(i) = Xd(i)
        Next
        Call SetGraphStageDates_And_Costs(Stages, Xaxis_StartDate, Y2d_Buffer_3, Y1d_Buffer_3)

        j = 2
        UBound_Int = Yd.GetUpperBound(1)
        Dim Y1d_Buffer_2(UBound_Int) As Double
        Dim Y2d_Buffer_2(UBound_Int) As Double
        For i = 0 To UBound_Int
            Y1d_Buffer_2(i) = Yd(j, i)
            Y2d_Buffer_2(i) = Xd(i)
        Next
        Call SetGraphStageDates_And_Costs(Stages, Xaxis_StartDate, Y2d_Buffer_2, Y1d_Buffer_2)

        j = 15
        UBound_Int = Yd.GetUpperBound(1)
        Dim Y1d_Buffer_15(UBound_Int) As Double
        Dim Y2d_Buffer_15(UBound_Int) As Double
        For i = 0 To UBound_Int
            Y1d_Buffer_15(i) = Yd(j, i)
            Y2d_Buffer_15(i) = Xd(i)
        Next
        Call SetGraphStageDates_And_Costs(Stages, Xaxis_StartDate, Y2d_Buffer_15, Y1d_Buffer_15)

        ' Xd and Yd are rebuilt to the upper bound of Y2d_Buffer, the x buffer of the row-0 pass,
        ' and every row takes its x from that one buffer. ReDim without Preserve clears both
        ' arrays, so rows 4 to 14 are zero again. If any y buffer is shorter, the copy throws
        ' outside any Try and the exception leaves the method.
        UBound_Int = Y2d_Buffer.GetUpperBound(0)
        ReDim Xd(UBound_Int)
        ReDim Yd(15, UBound_Int)

        For j = 0 To UBound_Int
            Xd(j) = Y2d_Buffer(j)
            Yd(0, j) = Y1d_Buffer(j)
            Yd(1, j) = Y1d_Buffer_1(j)
            Yd(3, j) = Y1d_Buffer_3(j)
            Yd(2, j) = Y1d_Buffer_2(j)
            Yd(15, j) = Y1d_Buffer_15(j)
        Next

        ' Seventeen styles: indices 0 to 15 match the Yd rows, and index 16 is used for the
        ' boundary series.
        Dim Lines(16) As GraphDrawing2.SeriesStyle
        Dim gph_LM_Pen As Pen
        gph_LM_Pen = New Pen(Color.Black)
        gph_LM_Pen.Color = Color.Black
        gph_LM_Pen.Width = 1
        For j = 0 To 16
            Lines(j).MarkerSize = 18
            Lines(j).LineWidth = j
            Lines(j).LinePen = New Pen(System.Drawing.Color.Black)
            Lines(j).LineStyle = DataSize
            Lines(j).LinePen.Width = 2
            Lines(j).ShowDataLabels = True
            Lines(j).ShowCaption = False
            Lines(j).ShowLine = True
            Lines(j).BackColor = Color.Yellow
            Lines(j).UseBackColor = True
        Next

        Lines(0).LinePen.Width = 1
        Lines(0).LineColor = Color.Black
        Lines(1).LineColor = Color.Gray
        Lines(3).LineColor = Color.DarkGray
        Lines(2).LineColor = Color.Blue
        Lines(15).LineColor = Color.Brown
        Lines(16).LineColor = Color.Red

        Lines(0).Title = "Ke"
        Lines(1).Title = "wl"
        Lines(3).Title = "Am.total"
        Lines(2).Title = "Ge.t"
        Lines(15).Title = "Esta"
        Lines(16).Title = "Casca"

        Lines(0).LinePen.Color = Color.Black
        Lines(1).LinePen.Color = Color.Gray
        Lines(3).LinePen.Color = Color.DarkGray
        Lines(2).LinePen.Color = Color.Blue
        Lines(15).LinePen.Color = Color.Brown
        Lines(16).LinePen.Color = Color.Red

        ' The boundary series (index 16) gets a thinner pen and no data labels.
        Lines(16).LinePen.Width = 1
        Lines(16).ShowDataLabels = False

        Dim d_Amax As Double
        Dim Yax_Year As Integer
        Dim Overflow_Double As Double

        ' From here on any exception ends the drawing silently, and the bars drawn earlier stay on
        ' the surface.
        Try
            TmpGraphChart.DrawCurve = False
            TmpGraphChart.ReverseXAxis = True
            TmpGraphChart.YTickSpacing = 0
            TmpGraphChart.XTickSpacing = 0
            TmpGraphChart.SelectedIndex = 0
            TmpGraphChart.MinorGridPen = New Pen(Color.Black)
            TmpGraphChart.TickPen = New Pen(Color.LightGray)
            TmpGraphChart.ZeroLinePen = New Pen(Color.Black)
            TmpGraphChart.MajorGridPen = New Pen(Color.LightGray)

            TmpGraphChart.MinorGridPen.Color = Color.DarkGray
            TmpGraphChart.ZeroLinePen.Color = Color.DarkGray

            ' These MinValue and MaxValue settings are replaced below once the axis span is known.
            TmpGraphChart.MinValue = 0.3

            TmpGraphChart.MajorGridPen.Color = Color.LightGray
            TmpGraphChart.TickPen.Color = Color.LightGray
            TmpGraphChart.MaxValue = 0.3

            TmpGraphChart.PlotWidth = 21
            TmpGraphChart.PlotHeight = 21
            TmpGraphChart.IsSelected = False
            TmpGraphChart.ShowGrid = True
            TmpGraphChart.ShowPoints = False
            TmpGraphChart.Enabled = False
            TmpGraphChart.Visible = False
            TmpGraphChart.ShowAxisNames = True
            TmpGraphChart.AutoScale = False
            TmpGraphChart.ShowAxisNames = False

            TmpGraphChart.FramePen = New Pen(Color.Black)
            TmpGraphChart.AxisPen = New Pen(Color.Black)

            TmpGraphChart.FramePen.Color = Color.Black
            TmpGraphChart.AxisPen.Color = Color.Black

            ' Xmin and Xmax are measured from the first stage's start, while the points in Xd are
            ' measured from the axis start. XShift_Int below shifts every curve by -Xd(0) days,
            ' converted to pixels.
            TmpGraphChart.Xmax = Xaxis_EndDate.ToOADate - Stages(0).Stage_StartDate.ToOADate
            TmpGraphChart.Xmin = Xaxis_StartDate.ToOADate - Stages(0).Stage_StartDate.ToOADate
            TmpGraphChart.XLabel = "Velocidad Avance Ciclo"

            Dim XShift_Int As Integer
            Dim T_Str As String
            Dim T_Font As System.Drawing.Font
            Dim T_Font2 As System.Drawing.Font
            Dim T_Brush As System.Drawing.SolidBrush

            Try

                ' A span of 35 days or more sets MinValue 35 and MaxValue 30; shorter spans set 30
                ' and 20.
                If (Xaxis_EndDate.ToOADate() - Xaxis_StartDate.ToOADate()) >= 35 Then
                    TmpGraphChart.MinValue = 35
                    TmpGraphChart.MaxValue = 30
                Else
                    TmpGraphChart.MinValue = 30
                    TmpGraphChart.MaxValue = 20
                End If

            Catch ex As Exception

            End Try

            Try

                ' If the currency designation is Nothing, ToString throws and the fallback label
                ' is used.
                TmpGraphChart.YLabel = inputs.CUR.DES.ToString

            Catch ex As Exception
                TmpGraphChart.YLabel = "Tiempo (Días)"
            End Try

            ' DataSize is now the last column index of the rebuilt Yd, not the stage count.
            DataSize = Yd.GetUpperBound(1)

            Try

                ' With UseUPB, the top comes from the larger of the final row-0 value and the last
                ' boundary value, floored to a multiple of 30. For example, 100 and 140 give 120,
                ' with Posit_Dbl = 140. If reading the boundaries throws, the catch applies the
                ' row-0-only rule instead.
                If UseUPB Then

                    Yax_Year = Boundaries.Values.GetUpperBound(0)
                    d_Amax = Boundaries.Values(Yax_Year)

                    TmpGraphChart.Ymin = 0
                    TmpGraphChart.Ymax = Int(Max(Yd(0, DataSize), d_Amax) / 30) * 30
                    Posit_Dbl = Max(Yd(0, DataSize), d_Amax)

                Else

                    TmpGraphChart.Ymin = 0
                    TmpGraphChart.Ymax = Int(Yd(0, DataSize) / 30) * 30
                    Posit_Dbl = Yd(0, DataSize)

                End If

            Catch ex As Exception

                TmpGraphChart.Ymin = 0
                TmpGraphChart.Ymax = Int(Yd(0, DataSize) / 30) * 30
                Posit_Dbl = Yd(0, DataSize)

            End Try

            ' The bands map Posit_Dbl to a step. With a step, Ymax = Round(Posit_Dbl / step + 0.3)
            ' × step, Offset is the step and Spacing is a tenth of it. For example, 60 falls in
            ' the 45 band and Round(1.63) = 2, giving Ymax 90, Offset 45 and Spacing 4.5.
            If (Posit_Dbl >= 0) = True And (Posit_Dbl <= 35) = True Then
                Overflow_Double = 30
            End If

            If Posit_Dbl > 35 And (Posit_Dbl <= 45) = True Then
                Overflow_Double = 35
            End If

            If Posit_Dbl > 45 And (Posit_Dbl <= 75) = True Then
                Overflow_Double = 45
            End If

            If Posit_Dbl > 75 And (Posit_Dbl <= 100) = True Then
                Overflow_Double = 75
            End If

            If Posit_Dbl > 100 And (Posit_Dbl <= 125) = True Then
                Overflow_Double = 100
            End If

            If Posit_Dbl > 125 And (Posit_Dbl <= 150) = True Then
                Overflow_Double = 125
            End If

            If Posit_Dbl > 150 And (Posit_Dbl <= 200) = True Then
                Overflow_Double = 150
            End If

            ' With no band (a negative value or one above 200), the floored top stays, Offset is a
            ' thirtieth of it and Spacing a tenth of Offset. For example, 250 gives Ymax 240,
            ' Offset 8 and Spacing 0.8.
            If Overflow_Double > 0 Then
                TmpGraphChart.Ymax = Round(Posit_Dbl / Overflow_Double + 0.3, 0) * Overflow_Double
                TmpGraphChart.Offset = Overflow_Double
                TmpGraphChart.Spacing = Overflow_Double / Axis_Tick_Count
            Else
                TmpGraphChart.Offset = TmpGraphChart.Ymax / 30
                TmpGraphChart.Spacing = TmpGraphChart.Offset / Axis_Tick_Count
            End If

            'To avoid last option with zero
            If TmpGraphChart.Ymax = 0 Then
                ' Small values can round the top down to zero: Posit_Dbl 3 gives Round(0.1 + 0.3)
                ' = 0. That zero is replaced by 35, while Offset and Spacing stay at 30 and 3.
                TmpGraphChart.Ymax = 35
            End If

            ' These are pixels per day and pixels per cost unit. ScrnWidth already excludes
            ' RightMargin, so a width of 1200 leaves 1200 - 290 - 290 - 45 = 575 pixels, which is
            ' 5 per day over a 115-day span. A zero-day span gives an infinite scale rather than
            ' an exception, because / is floating division.
            TmpGraphChart.XScale = (ScrnWidth - XOff - YAxisWidth) / (Xaxis_EndDate.ToOADate - Xaxis_StartDate.ToOADate)
            TmpGraphChart.YScale = (GraphHeight - YOff - 42) / (TmpGraphChart.Ymax - TmpGraphChart.Ymin)

            ' Converts the day offset of the first stage's start into pixels and negates it. For
            ' example, Xd(0) = 3 days at 5 pixels per day gives -15.
            XShift_Int = CInt(-Xd(0) * TmpGraphChart.XScale)

            Try

                Call GraphDrawing2.DrawGraphAxes(gz, XOff + YAxisWidth, YOff, TmpGraphChart, UnitConversions.LabelFont, UnitConversions.LabelFont)

            Catch ex As Exception

            End Try

            Dim AxisTxtOffset_Int As Integer = XOff + YAxisWidth + (TmpGraphChart.Xmax - TmpGraphChart.Xmin) * TmpGraphChart.XScale + 20

            DataSize = Yd.GetUpperBound(1)
            Dim seriesY(DataSize) As Double
            ' All sixteen rows are drawn, including rows 4 to 14, which hold zeros. Each series is
            ' shifted by XShift_Int, and DataSize is passed as the last index.
            For j = 0 To 15
                For i = 0 To DataSize
                    seriesY(i) = Yd(j, i)
                Next
                GraphDrawing2.DrawDataSeries(gz, XOff + YAxisWidth + XShift_Int, YOff, Lines(j), TmpGraphChart, Xd, seriesY, DataSize, UnitConversions.LabelFont)
            Next

            ' Each boundary point is placed at its date's day offset from the axis start, with its
            ' value rounded to a whole number. Yax_Year, the last index, is passed in the same
            ' position as DataSize above.
            If UseUPB Then
                Dim m_Xcm_Y2d(Yax_Year) As Double
                Dim m_Xcm_Y1d(Yax_Year) As Double
                For j = 0 To Yax_Year
                    m_Xcm_Y2d(j) = Boundaries.Dates(j).ToOADate - Xaxis_StartDate.ToOADate
                    m_Xcm_Y1d(j) = Round(Boundaries.Values(j), 0)
                Next
                GraphDrawing2.DrawDataSeries(gz, XOff + YAxisWidth + XShift_Int, YOff, Lines(16), TmpGraphChart, m_Xcm_Y2d, m_Xcm_Y1d, Yax_Year, UnitConversions.LabelFont)
            End If

            Call GraphDrawing2.DrawLegendAtXY(gz, XOff + YAxisWidth, YOff, TmpGraphChart, Lines, XOff + YAxisWidth + 42, YOff + 42)

            T_Str = "Figure 1. Cost per day of construction."
            T_Font = New Drawing.Font("Arial", 18, FontStyle.Bold)
            T_Font2 = New Drawing.Font("Arial", 14, FontStyle.Bold)
            T_Brush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

            ' The title's x is a third of the surface width less 17 pixels per character. The
            ' caption line below uses 27 pixels per character and sits at y 19.
            gz.DrawString(T_Str, T_Font, T_Brush, g.Width / 3 - T_Str.Length * 17, 14)

            ' The caption takes the city and state from the first CostInputs entry of
            ' MainFrmMain1, so that entry must exist.
            T_Str = "Figura 1. Progreso del proyecto" & MainFrmMain1.GeneralInfo.Name
            T_Str &= " en " & MainFrmMain1.CostInputs(0).CityCST.City
            T_Str &= " and " & MainFrmMain1.CostInputs(0).StateDes

            gz.DrawString(T_Str, T_Font2, T_Brush, g.Width / 3 - T_Str.Length * 27, 19)

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Builds the caption with the stage number, lets Cost_PrepareExcavationCostTable fill Tbl from
    ''' the stage's result and inputs, then draws the table at (XScrn, YScrn). Tbl starts as Nothing
    ''' and is drawn only after the preparation call.
    ''' </summary>
    Public Sub Draw_ExcavationCostTable(ByRef g As Object, ByRef mSTG As Integer, ByRef result As CostResult, ByRef inputs As CostInputs, ByVal XScrn As Integer, ByVal YScrn As Integer,
                                        ByRef cs As ProjectInfoHelper.ProjectInfo2)

        Dim CaptionStr As String = "Tabla.2: Costo y cantidad para etapa No. " & mSTG
        Dim Tbl(,) As String = Nothing
        Cost_PrepareExcavationCostTable(Tbl, mSTG, result, inputs, cs)
        GraphDrawing2.DrawTable(g, XScrn, YScrn, Tbl, True, CaptionStr, 21)

    End Sub

End Module
