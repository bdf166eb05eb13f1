''' <summary>
''' Draws the graphs and tables of laboratory soil-test reports onto a System.Drawing Graphics
''' surface: a grain-size chart with band rows and per-boring rows, a plasticity chart,
''' consolidation curves, triaxial plots with Mohr circles and strength envelopes, and tabular
''' summaries, and it also feeds the triaxial curves into a CorrelationValuePicker control. Each
''' graph method builds a fresh GraphDrawing2.GraphSettings, sets its limits, pens and flags, draws
''' the axes first and then layers series and annotations on top. Nearly every number and caption is
''' fetched by key through BinaryResources and TextDecoder, so the layout follows those stored
''' tables rather than literals. The two table methods only describe columns and hand drawing to
''' DrawGeobaseTable. DrawTriaxialTestGraphFull prepares styles and settings for
''' DrawTriaxialTestGraph, which passes the same mutable settings object to DrawMohrCircle,
''' DrawCFparameters and the GraphDrawing2 routines in turn.
''' </summary>
Module SoilTestGraphs
    Public Class GraphRenderer
        'Drawing routines that draw the graphs and tables of the laboratory test reports

        Public Const Zero As Integer = 0
        ''' <summary>
        ''' Named integer constants. Ten and Eleven are passed below as keys to
        ''' BinaryResources.GetDouble, so changing them changes which stored number is read, not a
        ''' literal 10 or 11 in any formula.
        ''' </summary>
        Public Const One As Integer = 1
        Public Const Two As Integer = 2
        Public Const Three As Integer = 3
        Public Const Four As Integer = 4
        Public Const Five As Integer = 5
        Public Const Six As Integer = 6
        Public Const Seven As Integer = 7
        Public Const Eight As Integer = 8
        Public Const Nine As Integer = 9
        Public Const Ten As Integer = 10
        Public Const Eleven As Integer = 11

        ''' <summary>
        ''' Draws the grain-size chart: log axes labelled with the standard US sieve openings, one
        ''' curve per sieve test, then two band rows starting at the plot top, one row per boring
        ''' with its fetched values, and a row of arrow labels near the bottom. The name boxes end
        ''' at gXX and the arrow row sits a stored offset above gYY. BoringTestNames is read by
        ''' position alongside SieveTestData, so both lists must be in the same order. The ByRef
        ''' coordinates are only read here, never reassigned.
        ''' </summary>
        Public Shared Sub DrawSieveTest(ByRef gx As Graphics, ByRef XT As Integer, ByRef YT As Integer, ByRef gXX As Integer, ByRef gYY As Integer, ByRef SieveTestData As List(Of SieveTestingModule.SieveTestRawData), ByRef BoringTestNames As List(Of TestDataModule.TestRecord2))
            ' A new settings object per call, so flag changes made here never carry over into
            ' other graphs.
            Dim g As New GraphDrawing2.GraphSettings
            ' Axis limits come from the stored number table. Xmax is also reused as the first
            ' boundary of every band row drawn after the curves, so the boxes start at that edge
            ' of the plot.
            g.Xmin = BinaryResources.GetDouble(240)
            g.Xmax = BinaryResources.GetDouble(88)
            g.Ymax = BinaryResources.GetDouble(88)
            g.Ymin = BinaryResources.GetDouble(8)

            g.FramePen = New Pen(Color.Black)

            g.AxisPen = New Pen(Color.Black)

            ' Pen widths and display flags are read from stored values rather than literals, like
            ' most settings in this file.
            g.FramePen.Width = BinaryResources.GetFloat(0)
            g.AxisPen.Width = BinaryResources.GetFloat(0)

            g.ShowGrid = BinaryResources.GetInt(0)
            g.ShowLegend = BinaryResources.GetInt(0)
            g.ShowTicks = BinaryResources.GetInt(0)
            g.XScale = BinaryResources.GetDouble(9)
            g.YScale = BinaryResources.GetDouble(9)
            g.LogXAxis = BinaryResources.GetInt(0)
            g.ShowFill = BinaryResources.GetInt(0)
            g.AbsoluteLabels = BinaryResources.GetInt(0)
            g.PlotWidth = BinaryResources.GetInt(21)
            g.ShowBorder = BinaryResources.GetInt(0)
            g.ShowAxisNames = BinaryResources.GetInt(0)
            g.PlotHeight = BinaryResources.GetInt(21)
            g.ShowPoints = BinaryResources.GetInt(1)
            g.AutoScale = BinaryResources.GetInt(1)
            g.MinValue = BinaryResources.GetDouble(9)
            g.MaxValue = BinaryResources.GetDouble(1)
            g.Enabled = BinaryResources.GetInt(1)
            g.Visible = BinaryResources.GetInt(1)
            g.Offset = BinaryResources.GetDouble(85)
            g.Spacing = BinaryResources.GetDouble(101)
            g.ReverseXAxis = BinaryResources.GetInt(1)
            g.DrawCurve = BinaryResources.GetInt(0)

            g.MinorGridPen = New Pen(Color.DarkGray)
            g.MajorGridPen = New Pen(Color.Gray)
            g.MinorGridPen.Width = BinaryResources.GetFloat(0)
            g.MajorGridPen.Width = BinaryResources.GetFloat(0)

            g.ZeroLinePen = New Pen(Color.DarkGray)
            g.TickPen = New Pen(Color.Gray)
            g.ZeroLinePen.Width = BinaryResources.GetFloat(0)
            g.TickPen.Width = BinaryResources.GetFloat(0)

            ' Axis captions are fetched by numeric key through TextDecoder.
            g.XLabel = TextDecoder.Decode("", 59174)
            g.YLabel = TextDecoder.Decode("", 62654)

            ' This second block overrides ShowPoints, Enabled, AutoScale and ReverseXAxis, which
            ' were assigned earlier. Only these later values are in effect when DrawLogGraphAxesGR
            ' and DrawDataSeries read the settings.
            g.IsSelected = BinaryResources.GetInt(0)
            g.SelectedIndex = BinaryResources.GetInt(15)
            g.ShowPoints = BinaryResources.GetInt(0)
            g.Enabled = BinaryResources.GetInt(0)
            g.AutoScale = BinaryResources.GetInt(0)
            g.ShowHeader = BinaryResources.GetInt(0)
            g.ReverseXAxis = BinaryResources.GetInt(0)

            ' SetStandardSievesForUS fills the list passed to it. Those sieves become the labelled
            ' ticks of the size axis.
            Dim UnifiedSieveTestSizes As New List(Of SieveTestingModule.StandardSieve)
            SieveTestingModule.StandardSieve.SetStandardSievesForUS(UnifiedSieveTestSizes)
            Dim YValues As New List(Of GraphDrawing2.AxisLabel)
            ' This is the last index the label loop visits: the sieve count reduced by a stored
            ' offset. The list must hold more entries than this bound, or UnifiedSieveTestSizes(i)
            ' throws.
            Dim iftbl As Integer = UnifiedSieveTestSizes.Count - BinaryResources.GetInt(0)
            Dim i As Integer
            Dim sieveLabel As GraphDrawing2.AxisLabel
            ' Each label pairs a sieve's opening in millimetres, which gives its position on the
            ' axis, with its name, which is the printed text. The same sieveLabel variable is
            ' refilled and added on every pass.
            For i = BinaryResources.GetInt(1) To iftbl
                sieveLabel.Value = UnifiedSieveTestSizes(i).SieveOpeningMm
                sieveLabel.Text = UnifiedSieveTestSizes(i).Name
                YValues.Add(sieveLabel)
            Next

            ' Axes are drawn before the empty-data check, so a report with no sieve tests still
            ' shows the labelled frame. YValues supplies the custom size labels.
            GraphDrawing2.DrawLogGraphAxesGR(gx, XT, YT, gXX, gYY, g, UnitConversions.LabelFont, UnitConversions.TitleFont, YValues)

            ' With no tests the method stops here, after the axes. None of the band rows, boring
            ' rows or arrows below are drawn.
            If SieveTestData.Count = 0 Then Exit Sub

            ' One style slot per test. The array bound is the test count adjusted by a stored
            ' offset, and slots are addressed by DataseriesIndex.
            Dim s(SieveTestData.Count - BinaryResources.GetInt(0)) As GraphDrawing2.SeriesStyle

            ' DataseriesIndex starts at -1 and is advanced before the Lines check. It therefore
            ' counts every test, drawn or skipped, and stays aligned with the same position in
            ' BoringTestNames and in s.
            Dim DataseriesIndex As Integer = -1
            Dim O As SieveTestingModule.SieveTestRawData
            For Each O In SieveTestData
                DataseriesIndex = DataseriesIndex + BinaryResources.GetInt(0)

                ' Only tests whose Lines count exceeds a stored threshold get a curve. Other tests
                ' leave their style slot untouched.
                If O.Lines.Count > BinaryResources.GetInt(1) Then

                    ' Each slot is first reset to the library defaults. Title, colours, fill, bars
                    ' and smoothing are then overridden for the report's look.
                    GraphDrawing2.DefaultSingleDataSeriesSettings(s(DataseriesIndex), Color.Black)
                    ' The legend title and subtitle are a decoded prefix plus the boring name at
                    ' the same list position. Without a name list, the prefix is followed by the
                    ' series position plus a stored offset, giving a running number.
                    If BoringTestNames IsNot Nothing Then
                        s(DataseriesIndex).Title = TextDecoder.Decode("", 61534) & BoringTestNames(DataseriesIndex).name
                        s(DataseriesIndex).Subtitle = TextDecoder.Decode("", 61534) & BoringTestNames(DataseriesIndex).name
                    Else
                        s(DataseriesIndex).Title = TextDecoder.Decode("", 61534) & CStr(DataseriesIndex + BinaryResources.GetInt(0))
                        s(DataseriesIndex).Subtitle = TextDecoder.Decode("", 61534) & CStr(DataseriesIndex + BinaryResources.GetInt(0))
                    End If
                    ' LineWidth receives the series position, so each curve gets a distinct value.
                    ' The picker code in this file copies this field into a curve's Symbol, using
                    ' it as a style number.
                    s(DataseriesIndex).LineWidth = DataseriesIndex
                    s(DataseriesIndex).LineColor = Color.Black

                    s(DataseriesIndex).LinePen.Color = Color.Black
                    s(DataseriesIndex).FillBrush = New SolidBrush(Color.Yellow)
                    s(DataseriesIndex).FillArea = BinaryResources.GetInt(1)
                    s(DataseriesIndex).ShowBars = BinaryResources.GetInt(1)
                    s(DataseriesIndex).Smooth = BinaryResources.GetInt(1)

                    ' Percent passing goes on the vertical axis and sieve size on the log
                    ' horizontal axis. The Nothing check below skips the curve when either array
                    ' is missing.
                    Dim y_values() As Double = O.ReturnSievePercentPassing
                    Dim x_values() As Double = O.ReturnSieveSize

                    If x_values IsNot Nothing And y_values IsNot Nothing Then
                        ' DataLength is the upper bound of the size array along a stored
                        ' dimension, passed as the last point index. The percent array must be at
                        ' least that long.
                        Dim DataLength As Integer = x_values.GetUpperBound(BinaryResources.GetInt(1))

                        GraphDrawing2.DrawDataSeries(gx, gXX, gYY, s(DataseriesIndex), g, x_values, y_values, DataLength, UnitConversions.TitleFont)
                    End If
                End If

            Next

            ' These scratch arrays are shared by every band row below. InstrumentReadings holds
            ' boundary positions in graph x-units and AllDataLabels holds the text of each box.
            ' Each block overwrites only the slots it uses, so slots a block does not touch keep
            ' earlier contents.
            Dim InstrumentReadings(BinaryResources.GetInt(19) - 1) As Double
            Dim AllDataLabels(BinaryResources.GetInt(19) - 1) As String
            ' First band row. Box z spans from InstrumentReadings(z) to the next boundary slot.
            ' Because the positions are in graph units, DrawRectBoxOnGraphScale converts them
            ' through g so the boxes line up with the sieve-size axis.
            InstrumentReadings(BinaryResources.GetInt(1)) = g.Xmax
            InstrumentReadings(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(2870)
            InstrumentReadings(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(1866)
            InstrumentReadings(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(240)

            AllDataLabels(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57524)
            AllDataLabels(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61864)
            AllDataLabels(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60109)

            Dim z As Integer

            ' y is the running pixel row for the tables. It starts at the plot's top coordinate
            ' and moves down one stored row height per row.
            Dim y As Integer = YT  ' y coordinate of table
            For z = BinaryResources.GetInt(1) To BinaryResources.GetInt(3)
                ' Each box is drawn with the same stored height that later advances y, so
                ' consecutive rows meet without gaps.
                GraphDrawing2.DrawRectBoxOnGraphScale(gx, AllDataLabels(z), UnitConversions.LabelFont, Brushes.Black, Pens.Black, g, gXX, y, InstrumentReadings(z), InstrumentReadings(z + BinaryResources.GetInt(0)), BinaryResources.GetInt(42))
            Next

            y = y + BinaryResources.GetInt(42)

            ' Second, finer band row, reusing the shared arrays with more boundaries. Two pairs of
            ' boxes share a decoded label, because the same TextDecoder keys appear twice.
            InstrumentReadings(BinaryResources.GetInt(1)) = g.Xmax
            InstrumentReadings(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(2871)
            InstrumentReadings(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2872)
            InstrumentReadings(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(Eleven)
            InstrumentReadings(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(2782)
            InstrumentReadings(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(1866)
            InstrumentReadings(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(1756)
            InstrumentReadings(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(240)

            AllDataLabels(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62798)
            AllDataLabels(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61343)
            AllDataLabels(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62798)
            AllDataLabels(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63031)
            AllDataLabels(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61343)
            AllDataLabels(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 57468)
            AllDataLabels(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 58531)

            For z = BinaryResources.GetInt(1) To BinaryResources.GetInt(17)
                GraphDrawing2.DrawRectBoxOnGraphScale(gx, AllDataLabels(z), UnitConversions.LabelFont, Brushes.Black, Pens.Black, g, gXX, y, InstrumentReadings(z), InstrumentReadings(z + BinaryResources.GetInt(0)), BinaryResources.GetInt(42))
            Next

            Dim boringIndex As Integer = -1
            ' xpx is gXX less the stored width that DrawRectTextBox receives below, so each boring
            ' name box ends exactly at gXX.
            Dim xpx As Integer = gXX - BinaryResources.GetInt(54)

            Dim boringTest As TestDataModule.TestRecord2
            ' One row per boring record, each one row height below the previous row. This loop
            ' enumerates BoringTestNames directly, so this part needs a non-Nothing list even
            ' though the curve loop above tolerates Nothing.
            For Each boringTest In BoringTestNames
                y = y + BinaryResources.GetInt(42)
                boringIndex = boringIndex + BinaryResources.GetInt(0)
                GraphDrawing2.DrawRectTextBox(gx, boringTest.name, UnitConversions.LabelFont, Brushes.Black, Pens.Black, g, xpx, y, BinaryResources.GetInt(54), BinaryResources.GetInt(42))
                ' Two values, fetched by type code, decide the row layout. When both are below a
                ' stored threshold, the row uses the shorter layout and these two values are not
                ' shown.
                Dim firstFinesValue As Double = boringTest.GetValByType(BinaryResources.GetInt(80))
                Dim secondFinesValue As Double = boringTest.GetValByType(BinaryResources.GetInt(81))

                ' Shorter layout: this branch fills one fewer boundary slot and six data values.
                ' The other branch fills the extra boundary and seven values, which include the
                ' two values tested here.
                If firstFinesValue < BinaryResources.GetDouble(8) And secondFinesValue < BinaryResources.GetDouble(8) Then
                    InstrumentReadings(BinaryResources.GetInt(1)) = g.Xmax
                    InstrumentReadings(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(2871)
                    InstrumentReadings(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2872)
                    InstrumentReadings(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(Eleven)
                    InstrumentReadings(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(2782)
                    InstrumentReadings(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(1866)
                    InstrumentReadings(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(240)

                    ' Each slot is filled from GetValByType with a different type code and is read
                    ' back by the same index in the drawing loop, so the slot index ties a value
                    ' to its box.
                    Dim boringData(BinaryResources.GetInt(17) - 1) As Double
                    boringData(BinaryResources.GetInt(1)) = boringTest.GetValByType(BinaryResources.GetInt(76))
                    boringData(BinaryResources.GetInt(0)) = boringTest.GetValByType(BinaryResources.GetInt(43))
                    boringData(BinaryResources.GetInt(3)) = boringTest.GetValByType(BinaryResources.GetInt(77))
                    boringData(BinaryResources.GetInt(2)) = boringTest.GetValByType(BinaryResources.GetInt(78))
                    boringData(BinaryResources.GetInt(15)) = boringTest.GetValByType(BinaryResources.GetInt(79))
                    boringData(BinaryResources.GetInt(16)) = boringTest.GetValByType(BinaryResources.GetInt(75))

                    For z = BinaryResources.GetInt(1) To BinaryResources.GetInt(16)
                        ' Each cell starts with a decoded placeholder. It shows the value, rounded
                        ' to a stored number of digits, only when the value is at or above the
                        ' stored threshold, so lower values print the placeholder instead.
                        AllDataLabels(z) = TextDecoder.Decode("", 58262)
                        If boringData(z) >= BinaryResources.GetDouble(8) Then AllDataLabels(z) = CStr(Math.Round(boringData(z), BinaryResources.GetInt(0)))
                        GraphDrawing2.DrawRectBoxOnGraphScale(gx, AllDataLabels(z), UnitConversions.LabelFont, Brushes.Black, Pens.Black, g, gXX, y, InstrumentReadings(z), InstrumentReadings(z + BinaryResources.GetInt(0)), BinaryResources.GetInt(42))
                    Next
                Else
                    ' Full layout: the extra boundary slot gives the two values fetched above
                    ' their own cells in this row.
                    InstrumentReadings(BinaryResources.GetInt(1)) = g.Xmax
                    InstrumentReadings(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(2871)
                    InstrumentReadings(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2872)
                    InstrumentReadings(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(Eleven)
                    InstrumentReadings(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(2782)
                    InstrumentReadings(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(1866)
                    InstrumentReadings(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(1756)
                    InstrumentReadings(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(240)

                    Dim boringData(BinaryResources.GetInt(17)) As Double
                    boringData(BinaryResources.GetInt(1)) = boringTest.GetValByType(BinaryResources.GetInt(76))
                    boringData(BinaryResources.GetInt(0)) = boringTest.GetValByType(BinaryResources.GetInt(43))
                    boringData(BinaryResources.GetInt(3)) = boringTest.GetValByType(BinaryResources.GetInt(77))
                    boringData(BinaryResources.GetInt(2)) = boringTest.GetValByType(BinaryResources.GetInt(78))
                    boringData(BinaryResources.GetInt(15)) = boringTest.GetValByType(BinaryResources.GetInt(79))
                    boringData(BinaryResources.GetInt(16)) = boringTest.GetValByType(BinaryResources.GetInt(80))
                    boringData(BinaryResources.GetInt(17)) = boringTest.GetValByType(BinaryResources.GetInt(81))

                    For z = BinaryResources.GetInt(1) To BinaryResources.GetInt(17)
                        AllDataLabels(z) = TextDecoder.Decode("", 58262)
                        If boringData(z) >= BinaryResources.GetDouble(8) Then AllDataLabels(z) = CStr(Math.Round(boringData(z), BinaryResources.GetInt(0)))
                        GraphDrawing2.DrawRectBoxOnGraphScale(gx, AllDataLabels(z), UnitConversions.LabelFont, Brushes.Black, Pens.Black, g, gXX, y, InstrumentReadings(z), InstrumentReadings(z + BinaryResources.GetInt(0)), BinaryResources.GetInt(42))
                    Next

                End If

            Next

            ' Final row of arrow labels, drawn with DrawXaxisArrowsOnGraphScale. Its boundaries
            ' are the same four stored values as the first band row.
            InstrumentReadings(BinaryResources.GetInt(1)) = g.Xmax
            InstrumentReadings(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(2870)
            InstrumentReadings(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(1866)
            InstrumentReadings(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(240)

            AllDataLabels(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58548)
            AllDataLabels(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58584)
            AllDataLabels(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60705)

            ' y is reset here rather than advanced, so the arrow row's position does not depend on
            ' how many boring rows were drawn.
            y = gYY - BinaryResources.GetInt(37)
            For z = BinaryResources.GetInt(1) To BinaryResources.GetInt(3)
                GraphDrawing2.DrawXaxisArrowsOnGraphScale(gx, AllDataLabels(z), UnitConversions.LabelFont, Brushes.Black, Pens.Black, g, gXX, y, InstrumentReadings(z), InstrumentReadings(z + BinaryResources.GetInt(0)), BinaryResources.GetInt(42))
            Next

        End Sub
        ''' <summary>
        ''' Draws the plasticity chart: linear axes, fixed boundary segments and the A-line in one
        ''' series style, and zone captions placed at graph coordinates. It then adds one marker per
        ''' boring whose two fetched values both exceed a stored threshold. BoringTestNames is the
        ''' only data source; everything else is fixed layout from stored numbers and decoded text.
        ''' </summary>
        Public Shared Sub DrawAtterbergLimitsPlasticityVsLL(ByRef gx As Graphics, ByRef XT As Integer, ByRef YT As Integer, ByRef gXX As Integer, ByRef gYY As Integer, ByRef BoringTestNames As List(Of TestDataModule.TestRecord2))
            Dim g As New GraphDrawing2.GraphSettings
            g.Xmin = BinaryResources.GetDouble(8)
            g.Xmax = BinaryResources.GetDouble(2873)
            g.Ymax = BinaryResources.GetDouble(98)
            g.Ymin = BinaryResources.GetDouble(8)

            g.FramePen = New Pen(Color.Black)

            g.AxisPen = New Pen(Color.Black)

            g.FramePen.Width = BinaryResources.GetFloat(0)
            g.AxisPen.Width = BinaryResources.GetFloat(0)

            g.ShowGrid = BinaryResources.GetInt(0)
            g.ShowLegend = BinaryResources.GetInt(0)
            g.ShowTicks = BinaryResources.GetInt(0)
            g.XScale = BinaryResources.GetDouble(9)
            g.YScale = BinaryResources.GetDouble(9)
            g.ShowFill = BinaryResources.GetInt(1)
            g.AbsoluteLabels = BinaryResources.GetInt(1)
            g.PlotWidth = BinaryResources.GetInt(21)
            g.ShowBorder = BinaryResources.GetInt(0)
            g.ShowAxisNames = BinaryResources.GetInt(0)
            g.PlotHeight = BinaryResources.GetInt(21)
            g.ShowPoints = BinaryResources.GetInt(1)
            g.AutoScale = BinaryResources.GetInt(1)
            g.MinValue = BinaryResources.GetDouble(85)
            g.MaxValue = BinaryResources.GetDouble(Eleven)
            g.Enabled = BinaryResources.GetInt(1)
            g.Visible = BinaryResources.GetInt(1)
            g.Offset = BinaryResources.GetDouble(85)
            g.Spacing = BinaryResources.GetDouble(Eleven)
            g.ReverseXAxis = BinaryResources.GetInt(1)
            g.DrawCurve = BinaryResources.GetInt(0)

            g.MinorGridPen = New Pen(Color.DarkGray)
            g.MajorGridPen = New Pen(Color.Gray)
            g.MinorGridPen.Width = BinaryResources.GetFloat(0)
            g.MajorGridPen.Width = BinaryResources.GetFloat(0)

            g.ZeroLinePen = New Pen(Color.DarkGray)
            g.TickPen = New Pen(Color.Gray)
            g.ZeroLinePen.Width = BinaryResources.GetFloat(0)
            g.TickPen.Width = BinaryResources.GetFloat(0)

            g.XLabel = TextDecoder.Decode("", 58005)
            g.YLabel = TextDecoder.Decode("", 62861)

            ' These overrides, not the earlier assignments, are what DrawGraphAxesGR sees.
            g.IsSelected = BinaryResources.GetInt(1)
            g.SelectedIndex = BinaryResources.GetInt(15)
            g.ShowPoints = BinaryResources.GetInt(0)
            g.Enabled = BinaryResources.GetInt(0)
            g.AutoScale = BinaryResources.GetInt(1)
            g.AbsoluteLabels = BinaryResources.GetInt(1)
            g.ShowHeader = BinaryResources.GetInt(0)
            g.ShowGrid = BinaryResources.GetInt(0)

            ' A small polyline drawn as one series. The array named with Yaxis is passed in the
            ' first data position, the slot ALineX takes for the A-line, so its values act as that
            ' series' first coordinate. Any slot not assigned keeps the .NET default of 0.0.
            Dim BoringTestYaxisLable(BinaryResources.GetInt(15) - 1) As Double
            Dim BoringTestXaxisLable(BinaryResources.GetInt(15) - 1) As Double

            BoringTestYaxisLable(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(15)
            BoringTestXaxisLable(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(15)

            BoringTestYaxisLable(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(901)
            BoringTestXaxisLable(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(15)

            BoringTestYaxisLable(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(2874)
            BoringTestXaxisLable(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(98)

            g.ShowGrid = BinaryResources.GetInt(0)

            ' Axes are drawn with the grid flag as set here. The grid, tick and legend flags
            ' changed just after this only affect the series calls that follow.
            GraphDrawing2.DrawGraphAxesGR(gx, XT, YT, gXX, gYY, g, UnitConversions.ValueFont, UnitConversions.LabelFont)

            '=========PlasticityChart=========================
            g.ShowGrid = BinaryResources.GetInt(1)
            g.ShowTicks = BinaryResources.GetInt(1)
            g.ShowLegend = BinaryResources.GetInt(1)

            ' These small arrays are reused for several separate segments. Each DrawDataSeriesGR
            ' call draws whatever the arrays hold at that moment, so reassigning between calls
            ' gives disjoint segments in the same style.
            Dim PlasticityChartYaxisLable(BinaryResources.GetInt(3) - 1) As Double
            Dim PlasticityChartXaxisLable(BinaryResources.GetInt(3) - 1) As Double
            PlasticityChartYaxisLable(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(98)
            PlasticityChartXaxisLable(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(98)
            Dim AtterbergPenSettingForGeobase As New Pen(Color.Black, BinaryResources.GetFloat(2))

            Dim s As New GraphDrawing2.SeriesStyle
            GraphDrawing2.DefaultSingleDataSeriesSettings(s, Color.Black)
            ' The series pen is replaced with a black pen whose width is a stored float. The
            ' A-line step below changes this same pen's DashStyle, and that dash setting stays on
            ' for the boring markers, because they are drawn later with s as well.
            s.LinePen = New Pen(Color.Black, BinaryResources.GetFloat(2))
            s.LineWidth = BinaryResources.GetInt(1)
            s.MarkerSize = BinaryResources.GetInt(0)

            ' The count argument is the array's upper bound along a stored dimension. The two
            ' trailing stored integers are passed the same way in every DrawDataSeriesGR call in
            ' this method.
            GraphDrawing2.DrawDataSeriesGR(gx, XT, YT, gXX, gYY, s, g, BoringTestYaxisLable, BoringTestXaxisLable, BoringTestYaxisLable.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), BinaryResources.GetInt(1), UnitConversions.TitleFont)

            GraphDrawing2.DrawDataSeriesGR(gx, XT, YT, gXX, gYY, s, g, PlasticityChartYaxisLable, PlasticityChartXaxisLable, PlasticityChartYaxisLable.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), BinaryResources.GetInt(1), UnitConversions.TitleFont)

            PlasticityChartYaxisLable(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(94)
            PlasticityChartXaxisLable(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(94)
            PlasticityChartYaxisLable(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(2875)
            PlasticityChartXaxisLable(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(94)

            GraphDrawing2.DrawDataSeriesGR(gx, XT, YT, gXX, gYY, s, g, PlasticityChartYaxisLable, PlasticityChartXaxisLable, PlasticityChartYaxisLable.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), BinaryResources.GetInt(1), UnitConversions.TitleFont)

            PlasticityChartYaxisLable(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(87)
            PlasticityChartXaxisLable(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            PlasticityChartYaxisLable(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(87)
            PlasticityChartXaxisLable(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(87)

            GraphDrawing2.DrawDataSeriesGR(gx, XT, YT, gXX, gYY, s, g, PlasticityChartYaxisLable, PlasticityChartXaxisLable, PlasticityChartYaxisLable.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), BinaryResources.GetInt(1), UnitConversions.TitleFont)

            'A-line
            s.LinePen.DashStyle = BinaryResources.GetInt(0)

            ' A-line vertices: x positions in ALineX and y positions in ALineY, drawn as one
            ' polyline with the pen's new dash style.
            Dim ALineX(BinaryResources.GetInt(2) - 1) As Double
            Dim ALineY(BinaryResources.GetInt(2) - 1) As Double
            ALineX(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(487)
            PlasticityChartXaxisLable(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            ALineX(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(487)
            ALineY(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(94)
            ALineX(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2876)
            ALineY(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(98)
            GraphDrawing2.DrawDataSeriesGR(gx, XT, YT, gXX, gYY, s, g, ALineX, ALineY, ALineX.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(1), BinaryResources.GetInt(1), UnitConversions.TitleFont)

            ' One point per boring. The values land in Integer locals, so fractional readings are
            ' rounded half-to-even before plotting: 24.5 becomes 24 and 25.5 becomes 26.
            Dim data As New List(Of GraphDrawing2.DataPoint)
            For Each o As TestDataModule.TestRecord2 In BoringTestNames
                ' The value read into x becomes the point's .Y and the value read into y becomes
                ' its .X.
                Dim x As Integer = o.GetValByType(BinaryResources.GetInt(18))
                Dim y As Integer = o.GetValByType(BinaryResources.GetInt(19))

                ' Borings with either value at or below the stored threshold are left off the
                ' chart.
                If x > BinaryResources.GetInt(1) And y > BinaryResources.GetInt(1) Then
                    data.Add(New GraphDrawing2.DataPoint With {.X = y, .Y = x})
                End If

            Next

            ' add text
            Dim TableAtterbergLimitYaxisTxtFont As New Font(TextDecoder.Decode("", 63659), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(0), FontStyle))

            ' Zone captions are placed in graph units, so they move with the axes if the limits
            ' change. The last two captions use LabelFont and a different value in the argument
            ' after the text.
            GraphDrawing2.DrawTextOnGraphCoordinates(gx, g, BinaryResources.GetDouble(89), BinaryResources.GetDouble(288), gXX, gYY, BinaryResources.GetInt(1), BinaryResources.GetInt(1), TextDecoder.Decode("", 61256), BinaryResources.GetDouble(8), TableAtterbergLimitYaxisTxtFont)
            GraphDrawing2.DrawTextOnGraphCoordinates(gx, g, BinaryResources.GetDouble(89), BinaryResources.GetDouble(309), gXX, gYY, BinaryResources.GetInt(1), BinaryResources.GetInt(1), TextDecoder.Decode("", 60870), BinaryResources.GetDouble(8), TableAtterbergLimitYaxisTxtFont)

            GraphDrawing2.DrawTextOnGraphCoordinates(gx, g, BinaryResources.GetDouble(96), BinaryResources.GetDouble(60), gXX, gYY, BinaryResources.GetInt(1), BinaryResources.GetInt(1), TextDecoder.Decode("", 58794), BinaryResources.GetDouble(8), TableAtterbergLimitYaxisTxtFont)
            GraphDrawing2.DrawTextOnGraphCoordinates(gx, g, BinaryResources.GetDouble(195), BinaryResources.GetDouble(96), gXX, gYY, BinaryResources.GetInt(1), BinaryResources.GetInt(1), TextDecoder.Decode("", 62854), BinaryResources.GetDouble(8), TableAtterbergLimitYaxisTxtFont)

            GraphDrawing2.DrawTextOnGraphCoordinates(gx, g, BinaryResources.GetDouble(309), BinaryResources.GetDouble(60), gXX, gYY, BinaryResources.GetInt(1), BinaryResources.GetInt(1), TextDecoder.Decode("", 60188), BinaryResources.GetDouble(8), TableAtterbergLimitYaxisTxtFont)
            GraphDrawing2.DrawTextOnGraphCoordinates(gx, g, BinaryResources.GetDouble(317), BinaryResources.GetDouble(316), gXX, gYY, BinaryResources.GetInt(1), BinaryResources.GetInt(1), TextDecoder.Decode("", 58493), BinaryResources.GetDouble(2877), UnitConversions.LabelFont)
            GraphDrawing2.DrawTextOnGraphCoordinates(gx, g, BinaryResources.GetDouble(316), BinaryResources.GetDouble(288), gXX, gYY, BinaryResources.GetInt(1), BinaryResources.GetInt(1), TextDecoder.Decode("", 63604), BinaryResources.GetDouble(2878), UnitConversions.LabelFont)

            ' Markers are drawn only when more points than a stored threshold were collected. The
            ' style s is reconfigured for symbols, and the List(Of DataPoint) overload is used.
            If data.Count > BinaryResources.GetInt(1) Then

                s.ShowSymbols = BinaryResources.GetInt(1)
                s.MarkerSize = BinaryResources.GetInt(17)
                s.LineWidth = BinaryResources.GetInt(15)
                s.BackColor = System.Drawing.Color.Red
                s.UseBackColor = BinaryResources.GetInt(0)
                GraphDrawing2.DrawDataSeriesGR(gx, XT, YT, gXX, gYY, s, g, data, BinaryResources.GetInt(1), BinaryResources.GetInt(1), UnitConversions.TitleFont)
            End If
        End Sub


        ''' <summary>
        ''' Describes the Atterberg summary table: column widths, headings and, for each column, the
        ''' code pair that selects what its cells show. DrawGeobaseTable then draws it.
        ''' ConverionFactor scales every width; the other inputs pass straight through.
        ''' </summary>
        Public Shared Sub DrawTableAtterbergLimits(ByRef gx As Graphics, ByRef all As List(Of TestDataModule.TestRecord2), ByRef ProjectGeneralInfo As TestDataHolder.ProjectTests, ByRef soiltype As List(Of BoringHelpers.Boring), ByRef XT As Integer, ByRef YT As Integer, FONTIN As System.Drawing.Font, FONTINboring As System.Drawing.Font, Optional ConverionFactor As Double = 1.0)
            Dim TotalRows As Integer = all.Count - BinaryResources.GetInt(0)

            ' Widths are in pixels, one per column. DrawGeobaseTable walks this array to its upper
            ' bound and reads AllDataHeadings, ColumnNumbersStart and RowNumberCellStart at the
            ' same index, so those lists need an entry for every index here.
            Dim AllXwidths(BinaryResources.GetInt(19) - 1) As Integer

            AllXwidths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(899)
            AllXwidths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(16)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(17)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(18)) = BinaryResources.GetInt(290)

            ' Widths are scaled only when the factor differs from a stored reference value.
            ' Assigning the product back to Integer rounds half-to-even: a width of 50 with a
            ' factor of 1.25 gives 62.5, stored as 62.
            If ConverionFactor <> BinaryResources.GetDouble(9) Then
                Dim i As Integer
                For i = BinaryResources.GetInt(1) To AllXwidths.GetUpperBound(BinaryResources.GetInt(1))
                    AllXwidths(i) = AllXwidths(i) * ConverionFactor
                Next
            End If

            'For values in INT table
            Dim AllDataHeadings As New List(Of String)
            AllDataHeadings.Add(TextDecoder.Decode("", 58752))
            AllDataHeadings.Add(TextDecoder.Decode("", 59155))
            ' The third heading wraps the project's Panel text from CountryLookup.GeneralInfo
            ' between two decoded fragments.
            AllDataHeadings.Add(TextDecoder.Decode("", 60274) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 59653))
            AllDataHeadings.Add(TextDecoder.Decode("", 59324))
            AllDataHeadings.Add(TextDecoder.Decode("", 59186))
            AllDataHeadings.Add(TextDecoder.Decode("", 58906))
            AllDataHeadings.Add(TextDecoder.Decode("", 61588))
            AllDataHeadings.Add(TextDecoder.Decode("", 57751))

            'column number, row number of each cell
            Dim ColumnNumbersStart As New List(Of Integer)
            ' Each pair of Add calls below describes one table column, in heading order. The two
            ' codes tell ReturnBoringDataAtDepth which entry of the boring data to fetch for that
            ' column.
            Dim RowNumberCellStart As New List(Of Integer)

            ColumnNumbersStart.Add(BinaryResources.GetInt(3))
            RowNumberCellStart.Add(BinaryResources.GetInt(1))

            ColumnNumbersStart.Add(BinaryResources.GetInt(16))
            RowNumberCellStart.Add(BinaryResources.GetInt(68))

            ColumnNumbersStart.Add(BinaryResources.GetInt(1))
            RowNumberCellStart.Add(BinaryResources.GetInt(15))

            ColumnNumbersStart.Add(BinaryResources.GetInt(2))
            RowNumberCellStart.Add(BinaryResources.GetInt(2))

            ColumnNumbersStart.Add(BinaryResources.GetInt(15))
            RowNumberCellStart.Add(BinaryResources.GetInt(66))

            ColumnNumbersStart.Add(BinaryResources.GetInt(15))
            RowNumberCellStart.Add(BinaryResources.GetInt(27))

            ColumnNumbersStart.Add(BinaryResources.GetInt(15))
            RowNumberCellStart.Add(BinaryResources.GetInt(26))

            ColumnNumbersStart.Add(BinaryResources.GetInt(15))
            RowNumberCellStart.Add(BinaryResources.GetInt(67))

            'main table layout
            DrawGeobaseTable(gx, all, ProjectGeneralInfo, soiltype, XT, YT, FONTIN, FONTINboring, AllXwidths, ColumnNumbersStart, RowNumberCellStart, AllDataHeadings, BinaryResources.GetInt(37), BinaryResources.GetInt(42))

        End Sub
        ''' <summary>
        ''' Draws a grid table: one heading row across all columns, then one row per record. Each
        ''' cell's text comes from BoreholeRenderer.ReturnBoringDataAtDepth using that column's code
        ''' pair. Columns run left to right from XT by adding widths, and rows run down from YT,
        ''' first by HeadingRowHeight and then by RowHeight per record. Adding a column means adding
        ''' a width, a heading and a code pair together.
        ''' </summary>
        Public Shared Sub DrawGeobaseTable(ByRef gx As Graphics, ByRef all As List(Of TestDataModule.TestRecord2), ByRef ProjectGeneralInfo As TestDataHolder.ProjectTests, ByRef soiltype As List(Of BoringHelpers.Boring), ByRef XT As Integer, ByRef YT As Integer, FONTIN As System.Drawing.Font, FONTINboring As System.Drawing.Font, ByRef AllXwidths() As Integer, ByRef ColumnNumbersStart As List(Of Integer), ByRef RowNumberCellStart As List(Of Integer), ByRef AllDataHeadings As List(Of String), ByRef HeadingRowHeight As Integer, ByRef RowHeight As Integer)

            ' The two formats differ only in LineAlignment. The first is used for data cells, the
            ' second for headings.
            Dim stringFormatINGO As New StringFormat()
            stringFormatINGO.Alignment = BinaryResources.GetInt(0)
            stringFormatINGO.LineAlignment = BinaryResources.GetInt(0)

            Dim stringFormatTitleDataAfterMOh As New StringFormat()
            stringFormatTitleDataAfterMOh.Alignment = BinaryResources.GetInt(0)
            stringFormatTitleDataAfterMOh.LineAlignment = BinaryResources.GetInt(3)

            Dim i, iii As Integer

            ' startx is the running left edge of the current cell and is reset to XT at the start
            ' of each data row.
            Dim startx As Double = XT

            Dim Yt1 As Integer = YT  ' y coordinate of table

            ' draw heading first
            For i = BinaryResources.GetInt(1) To AllXwidths.GetUpperBound(BinaryResources.GetInt(1))
                ' Headings are drawn in FONTIN at the heading height, one per width entry.
                GraphDrawing2.DrawRectTextBox(gx, AllDataHeadings(i), FONTIN, Brushes.Black, Pens.Black, stringFormatTitleDataAfterMOh, startx, Yt1, AllXwidths(i), HeadingRowHeight)
                startx = startx + AllXwidths(i)
            Next

            ' Data rows start directly under the heading row.
            Yt1 = Yt1 + HeadingRowHeight

            Dim SoiT3 As BoringHelpers.Boring
            For Each boringdata As TestDataModule.TestRecord2 In all

                startx = XT
                For iii = BinaryResources.GetInt(1) To AllXwidths.GetUpperBound(BinaryResources.GetInt(1))

                    ' soilt stays -1 unless the record's BoringIndex passes a stored threshold; in
                    ' that case the boring at that index in soiltype is used. SoiT3 is declared
                    ' outside the loops and assigned only here. When the test fails, it therefore
                    ' still holds the last boring assigned, or Nothing before any.
                    Dim soilt As Integer = -1
                    If boringdata.BoringIndex > BinaryResources.GetInt(1) Then
                        SoiT3 = soiltype(boringdata.BoringIndex)
                        soilt = boringdata.BoringIndex
                    End If
                    ' The lookup window runs from the record's depth to that depth plus a stored
                    ' increment. The whole record is also passed so the callee can read its other
                    ' fields.
                    Dim cellText As String = BoreholeDrawing.BoreholeRenderer.ReturnBoringDataAtDepth(SoiT3, soilt, boringdata.Position.Depth, boringdata.Position.Depth + BinaryResources.GetDouble(241), ColumnNumbersStart(iii), RowNumberCellStart(iii), ProjectGeneralInfo, boringdata)

                    GraphDrawing2.DrawRectTextBox(gx, cellText, FONTINboring, Brushes.Black, Pens.Black, stringFormatINGO, startx, Yt1, AllXwidths(iii), RowHeight)

                    startx = startx + AllXwidths(iii)
                Next
                Yt1 = Yt1 + RowHeight
            Next

        End Sub

        ''' <summary>
        ''' Draws void ratio against stress on a log axis, one curve per consolidation test. The
        ''' vertical range is fitted to the data and snapped to a stored step. DirectShearTestData
        ''' must not be Nothing, because it is enumerated before its emptiness is checked.
        ''' BoringTestNames, when given, is read by position alongside it.
        ''' </summary>
        Public Shared Sub DrawConsolidationTests(ByRef gx As Graphics, ByRef XT As Integer, ByRef YT As Integer, ByRef gXX As Integer, ByRef gYY As Integer, ByRef DirectShearTestData As List(Of ConsolidationData.ConsolidationRawData), ByRef BoringTestNames As List(Of TestDataModule.TestRecord2), ByRef ProjectGeneralInfo As ProjectInfoHelper.ProjectInfo2)
            Dim g As New GraphDrawing2.GraphSettings
            g.FramePen = New Pen(Color.Black)

            g.AxisPen = New Pen(Color.Black)

            g.FramePen.Width = BinaryResources.GetFloat(0)
            g.AxisPen.Width = BinaryResources.GetFloat(0)

            g.ShowGrid = BinaryResources.GetInt(0)
            g.ShowLegend = BinaryResources.GetInt(0)
            g.ShowTicks = BinaryResources.GetInt(0)
            g.XScale = BinaryResources.GetDouble(9)
            g.YScale = BinaryResources.GetDouble(9)
            g.LogXAxis = BinaryResources.GetInt(0)
            g.ShowFill = BinaryResources.GetInt(0)
            g.AbsoluteLabels = BinaryResources.GetInt(0)
            g.PlotWidth = BinaryResources.GetInt(21)
            g.ShowBorder = BinaryResources.GetInt(0)
            g.ShowAxisNames = BinaryResources.GetInt(0)
            g.PlotHeight = BinaryResources.GetInt(21)
            g.ShowPoints = BinaryResources.GetInt(1)
            g.AutoScale = BinaryResources.GetInt(1)
            g.MinValue = BinaryResources.GetDouble(9)
            g.MaxValue = BinaryResources.GetDouble(1)
            g.Enabled = BinaryResources.GetInt(1)
            g.Visible = BinaryResources.GetInt(1)
            g.Offset = BinaryResources.GetDouble(16)
            g.Spacing = BinaryResources.GetDouble(69)
            g.ReverseXAxis = BinaryResources.GetInt(1)
            g.DrawCurve = BinaryResources.GetInt(0)

            g.MinorGridPen = New Pen(Color.DarkGray)
            g.MajorGridPen = New Pen(Color.Gray)
            g.MinorGridPen.Width = BinaryResources.GetFloat(0)
            g.MajorGridPen.Width = BinaryResources.GetFloat(0)

            g.ZeroLinePen = New Pen(Color.DarkGray)
            g.TickPen = New Pen(Color.Gray)
            g.ZeroLinePen.Width = BinaryResources.GetFloat(0)
            g.TickPen.Width = BinaryResources.GetFloat(0)

            ' The stress caption embeds ProjectGeneralInfo.Grade between two decoded fragments.
            g.XLabel = TextDecoder.Decode("", 63034) & ProjectGeneralInfo.Grade & TextDecoder.Decode("", 59507)
            g.YLabel = TextDecoder.Decode("", 58720)

            g.IsSelected = BinaryResources.GetInt(0)
            g.SelectedIndex = BinaryResources.GetInt(15)
            g.ShowPoints = BinaryResources.GetInt(0)
            g.Enabled = BinaryResources.GetInt(0)
            g.AutoScale = BinaryResources.GetInt(0)
            g.ShowHeader = BinaryResources.GetInt(0)

            ' Default stress range. The maximum switches to another stored value when UnitSystem
            ' exceeds a stored threshold.
            g.Xmin = BinaryResources.GetDouble(16) : g.Xmax = BinaryResources.GetDouble(85)
            If ProjectGeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then g.Xmax = BinaryResources.GetDouble(86)
            ' Ymax and Ymin start from stored values that the loop below widens. The checks after
            ' the loop compare against the same stored values to tell whether any test moved them.
            g.Ymax = BinaryResources.GetDouble(8) : g.Ymin = BinaryResources.GetDouble(Eleven)

            ' After this loop Ymax holds the largest and Ymin the smallest void ratio over all
            ' tests and the starting values. A test that returns Nothing for either leaves that
            ' limit as it was.
            For Each consolidationTest As ConsolidationData.ConsolidationRawData In DirectShearTestData

                Dim maxVoidRatio As Object = consolidationTest.ReturnMaxVoidRatio
                If maxVoidRatio IsNot Nothing Then g.Ymax = Math.Max(g.Ymax, CType(maxVoidRatio, Double))

                Dim minVoidRatio As Object = consolidationTest.ReturnMinVoidRatio
                If minVoidRatio IsNot Nothing Then g.Ymin = Math.Min(g.Ymin, CType(minVoidRatio, Double))

            Next

            ' If no test raised Ymax, it gets a stored default. Otherwise, with step S and margin
            ' M, Ymax becomes Int(Ymax/S)*S + M, plus one more S if that is still below the data
            ' maximum. With S = 2, M = 1 and a maximum of 7.5: Int(3.75) = 3, so 6 + 1 = 7, which
            ' is below 7.5, so Ymax ends at 9.
            If g.Ymax = BinaryResources.GetDouble(8) Then
                g.Ymax = BinaryResources.GetDouble(9)
            Else
                Dim temp As Double = g.Ymax
                g.Ymax = ((Int(g.Ymax / BinaryResources.GetDouble(16))) * BinaryResources.GetDouble(16)) + BinaryResources.GetDouble(82)
                If temp > g.Ymax Then g.Ymax = g.Ymax + BinaryResources.GetDouble(16)
            End If

            ' If no test lowered Ymin, it becomes Ymax less the margin, capped at its current
            ' value and held at or above a stored floor. Otherwise it is floored to a multiple of
            ' S; VB Int rounds toward negative infinity, so -0.3 with S = 1 gives -1.
            If g.Ymin = BinaryResources.GetDouble(Eleven) Then
                g.Ymin = Math.Max(Math.Min(g.Ymax - BinaryResources.GetDouble(82), g.Ymin), BinaryResources.GetDouble(8))
            Else
                g.Ymin = ((Int(g.Ymin / BinaryResources.GetDouble(16))) * BinaryResources.GetDouble(16))
            End If

            ' Axes are drawn first, with no custom labels, so an empty test list still leaves a
            ' drawn frame.
            GraphDrawing2.DrawLogGraphAxesGR(gx, XT, YT, gXX, gYY, g, UnitConversions.LabelFont, UnitConversions.TitleFont, Nothing)

            If DirectShearTestData.Count = 0 Then Exit Sub

            Dim s(DirectShearTestData.Count - BinaryResources.GetInt(0)) As GraphDrawing2.SeriesStyle

            ' Same counting scheme as the sieve chart. The index advances for every test, so it
            ' stays aligned with BoringTestNames even when a test has too few readings to draw.
            Dim DataseriesIndex As Integer = -1
            Dim O As ConsolidationData.ConsolidationRawData
            For Each O In DirectShearTestData
                DataseriesIndex = DataseriesIndex + BinaryResources.GetInt(0)

                ' Only tests with more readings than a stored threshold are drawn.
                If O.Readings.Count > BinaryResources.GetInt(1) Then

                    GraphDrawing2.DefaultSingleDataSeriesSettings(s(DataseriesIndex), Color.Black)
                    If BoringTestNames IsNot Nothing Then
                        s(DataseriesIndex).Title = TextDecoder.Decode("", 61178) & BoringTestNames(DataseriesIndex).name
                        s(DataseriesIndex).Subtitle = TextDecoder.Decode("", 61178) & BoringTestNames(DataseriesIndex).name
                    Else
                        s(DataseriesIndex).Title = TextDecoder.Decode("", 61178) & CStr(DataseriesIndex + BinaryResources.GetInt(0))
                        s(DataseriesIndex).Subtitle = TextDecoder.Decode("", 61178) & CStr(DataseriesIndex + BinaryResources.GetInt(0))
                    End If
                    s(DataseriesIndex).LineWidth = DataseriesIndex
                    s(DataseriesIndex).LineColor = Color.Black

                    s(DataseriesIndex).LinePen.Color = Color.Black
                    s(DataseriesIndex).FillBrush = New SolidBrush(Color.Yellow)
                    s(DataseriesIndex).FillArea = BinaryResources.GetInt(1)
                    s(DataseriesIndex).ShowBars = BinaryResources.GetInt(1)
                    s(DataseriesIndex).Smooth = BinaryResources.GetInt(1)

                    ' Void ratio goes on the vertical axis and stress on the log horizontal axis.
                    ' A missing array skips the curve.
                    Dim y_values() As Double = O.ReturnVoidRatioPTS
                    Dim x_values() As Double = O.ReturnStressPTS

                    If x_values IsNot Nothing And y_values IsNot Nothing Then
                        Dim DataLength As Integer = x_values.GetUpperBound(BinaryResources.GetInt(1))

                        GraphDrawing2.DrawDataSeries(gx, gXX, gYY, s(DataseriesIndex), g, x_values, y_values, DataLength, UnitConversions.TitleFont)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Prepares a full triaxial graph. It gives each test a style slot with cycling style
        ''' numbers, sets default graph settings, fills unit divisions for the chosen x and y
        ''' quantities, lets SetDefault_TestGraphSettings configure g from the tests, and then
        ''' delegates to DrawTriaxialTestGraph. NewIndex picks the x quantity and OldIndex the y
        ''' quantity.
        ''' </summary>
        Public Shared Sub DrawTriaxialTestGraphFull(ByRef gx As Graphics, ByRef ALLTriaxialTests As List(Of GeotacImporter.TriaxialTest), ByRef NewIndex As Integer, ByRef OldIndex As Integer, ByRef XT As Integer, ByRef YT As Integer, ByRef gXX As Integer, ByRef gYY As Integer, ByRef FontIN As System.Drawing.Font, ByRef FontLeg As System.Drawing.Font, ByRef PlotsToSkipStart As Integer, ByRef NumberOfInstrumentToSkip As Integer, ByRef AllTestStrengthData As List(Of GeotacImporter.StrengthRecord))

            ' Highest style index: the test count adjusted by a stored offset, but never below a
            ' stored floor, so an empty test list still yields a valid array bound.
            Dim countofplot As Integer = Math.Max(ALLTriaxialTests.Count - BinaryResources.GetInt(0), BinaryResources.GetInt(1))

            Dim s(countofplot) As GraphDrawing2.SeriesStyle

            Dim g As New GraphDrawing2.GraphSettings
            Dim styleIndex As Integer = BinaryResources.GetInt(0)
            Dim UnitDiv1 As Double
            Dim UnitDiv2 As Double
            Dim seriesNumber As Integer
            ' styleIndex wraps back to a stored start once it passes a stored limit, so style
            ' numbers repeat across many tests. The number is stored in LineWidth, which the
            ' drawing and picker code use to tell series apart.
            For seriesNumber = BinaryResources.GetInt(1) To countofplot
                If styleIndex > BinaryResources.GetInt(16) Then styleIndex = BinaryResources.GetInt(1)

                GraphDrawing2.DefaultSingleDataSeriesSettings(s(seriesNumber), Color.Black)
                s(seriesNumber).LineWidth = styleIndex
                styleIndex = styleIndex + BinaryResources.GetInt(0)
            Next

            g.Xmin = BinaryResources.GetDouble(8)
            g.Xmax = BinaryResources.GetDouble(2873)
            g.Ymax = BinaryResources.GetDouble(98)
            g.Ymin = BinaryResources.GetDouble(8)

            g.FramePen = New Pen(Color.Black)

            g.AxisPen = New Pen(Color.Black)

            g.FramePen.Width = BinaryResources.GetFloat(0)
            g.AxisPen.Width = BinaryResources.GetFloat(0)

            g.ShowGrid = BinaryResources.GetInt(0)
            g.ShowLegend = BinaryResources.GetInt(0)
            g.ShowTicks = BinaryResources.GetInt(0)
            g.XScale = BinaryResources.GetDouble(9)
            g.YScale = BinaryResources.GetDouble(9)
            g.ShowFill = BinaryResources.GetInt(1)
            g.AbsoluteLabels = BinaryResources.GetInt(1)
            g.PlotWidth = BinaryResources.GetInt(21)
            g.ShowBorder = BinaryResources.GetInt(0)
            g.ShowAxisNames = BinaryResources.GetInt(0)
            g.PlotHeight = BinaryResources.GetInt(21)
            g.ShowPoints = BinaryResources.GetInt(1)
            g.AutoScale = BinaryResources.GetInt(1)
            g.MinValue = BinaryResources.GetDouble(85)
            g.MaxValue = BinaryResources.GetDouble(Eleven)
            g.Enabled = BinaryResources.GetInt(1)
            g.Visible = BinaryResources.GetInt(1)
            g.Offset = BinaryResources.GetDouble(85)
            g.Spacing = BinaryResources.GetDouble(Eleven)
            g.ReverseXAxis = BinaryResources.GetInt(1)
            g.DrawCurve = BinaryResources.GetInt(0)

            g.MinorGridPen = New Pen(Color.DarkGray)
            g.MajorGridPen = New Pen(Color.Gray)
            g.MinorGridPen.Width = BinaryResources.GetFloat(0)
            g.MajorGridPen.Width = BinaryResources.GetFloat(0)

            g.ZeroLinePen = New Pen(Color.DarkGray)
            g.TickPen = New Pen(Color.Gray)
            g.ZeroLinePen.Width = BinaryResources.GetFloat(0)
            g.TickPen.Width = BinaryResources.GetFloat(0)

            g.IsSelected = BinaryResources.GetInt(1)
            g.SelectedIndex = BinaryResources.GetInt(15)
            g.ShowPoints = BinaryResources.GetInt(0)
            g.Enabled = BinaryResources.GetInt(0)
            g.AutoScale = BinaryResources.GetInt(1)
            g.AbsoluteLabels = BinaryResources.GetInt(1)
            g.ShowHeader = BinaryResources.GetInt(0)
            g.ShowGrid = BinaryResources.GetInt(0)
            g.ShowGrid = BinaryResources.GetInt(0)
            g.DrawCurve = BinaryResources.GetInt(0)
            g.ShowLegend = BinaryResources.GetInt(0)
            g.ShowTicks = BinaryResources.GetInt(0)

            ' UnitDiv1 and UnitDiv2 are filled by reference for the x and y quantities under the
            ' current unit system, then passed with the tests to configure g.
            GeotacImporter.TriaxialTest.GetDefaultUnitDivisions(NewIndex, UnitDiv1, CountryLookup.GeneralInfo().UnitSystem)

            GeotacImporter.TriaxialTest.GetDefaultUnitDivisions(OldIndex, UnitDiv2, CountryLookup.GeneralInfo().UnitSystem)

            GeotacImporter.TriaxialTest.SetDefault_TestGraphSettings(ALLTriaxialTests, g, NewIndex, OldIndex, UnitDiv1, UnitDiv2, BinaryResources.GetInt(0), CountryLookup.GeneralInfo().UnitSystem)

            ' Drawing uses the UnitConversions fonts and stored skip values, together with the
            ' style array built above.
            DrawTriaxialTestGraph(gx, g, ALLTriaxialTests, NewIndex, OldIndex, XT, YT, gXX, gYY, UnitConversions.LabelFont, UnitConversions.TitleFont, s, BinaryResources.GetInt(1), BinaryResources.GetInt(1), AllTestStrengthData)

        End Sub
        ''' <summary>
        ''' Draws triaxial results in one of two modes. When NewIndex and OldIndex equal a
        ''' particular pair of stored codes, it draws Mohr circles and strength envelopes;
        ''' otherwise, for each included test, it plots the quantity chosen by OldIndex against the
        ''' one chosen by NewIndex. The whole body sits in a Try with an empty Catch, so any
        ''' exception ends drawing silently and leaves whatever was already painted.
        ''' </summary>
        Public Shared Sub DrawTriaxialTestGraph(ByRef gx As Graphics, ByRef g As GraphDrawing2.GraphSettings, ByRef ALLTriaxialTests As List(Of GeotacImporter.TriaxialTest), ByRef NewIndex As Integer, ByRef OldIndex As Integer, ByRef XT As Integer, ByRef YT As Integer, ByRef gXX As Integer, ByRef gYY As Integer, ByRef FontIN As System.Drawing.Font, ByRef FontLeg As System.Drawing.Font, ByRef s() As GraphDrawing2.SeriesStyle, ByRef PlotsToSkipStart As Integer, ByRef NumberOfInstrumentToSkip As Integer, ByRef AllTestStrengthData As List(Of GeotacImporter.StrengthRecord))
            Try

                ' GenerateCorrControlTriaxialGraph uses this same pair of stored codes to choose
                ' its circle mode, so both stay consistent.
                If Not (NewIndex = BinaryResources.GetInt(0) And OldIndex = BinaryResources.GetInt(20)) Then
                    GraphDrawing2.DrawGraphAxesGR(gx, gXX, gYY, XT, YT, g, FontIN, FontLeg)
                    ' Ticks and legend are switched on after the axes are drawn, so they only
                    ' affect the series and legend calls that follow.
                    g.ShowTicks = BinaryResources.GetInt(1)
                    g.ShowLegend = BinaryResources.GetInt(1)

                    Dim DataLength As Integer

                    Dim x_values(DataLength) As Double
                    Dim y_values(DataLength) As Double

                    Dim i As Integer
                    For i = BinaryResources.GetInt(1) To ALLTriaxialTests.Count - BinaryResources.GetInt(0)
                        If ALLTriaxialTests(i).Include_InGraphs = True Then

                            ' DataLength is this test's last reading index and is what
                            ' DrawDataSeriesGR receives as the point bound.
                            DataLength = (ALLTriaxialTests(i).Readings.Count - BinaryResources.GetInt(0))

                            ReDim x_values(DataLength)
                            ReDim y_values(DataLength)

                            ' Codes 0 to 11 each pick a per-reading array from the test. Any other
                            ' code leaves x_values as the zero-filled array from the ReDim above,
                            ' and the same holds for OldIndex and y_values.
                            Select Case NewIndex
                                Case 0
                                    x_values = ALLTriaxialTests(i).GetAxialStrains()
                                Case 1
                                    x_values = ALLTriaxialTests(i).GetEffectiveStress1s()
                                Case 2
                                    x_values = ALLTriaxialTests(i).GetTotalStress1s()
                                Case 3
                                    x_values = ALLTriaxialTests(i).GetEffectiveStress3s()
                                Case 4
                                    x_values = ALLTriaxialTests(i).GetTotalStress3s()
                                Case 5
                                    x_values = ALLTriaxialTests(i).GetPoreStresses()
                                Case 6
                                    x_values = ALLTriaxialTests(i).uExcess()
                                Case 7
                                    x_values = ALLTriaxialTests(i).GetMeanStresses()
                                Case 8
                                    x_values = ALLTriaxialTests(i).GetTotalMeanStresses()
                                Case 9
                                    x_values = ALLTriaxialTests(i).GetDeviatorStresses()
                                Case 10
                                    x_values = ALLTriaxialTests(i).OBLIQUITY()
                                Case 11
                                    x_values = ALLTriaxialTests(i).TestTimeMin()
                            End Select
                            Select Case OldIndex
                                Case 0
                                    y_values = ALLTriaxialTests(i).GetAxialStrains()
                                Case 1
                                    y_values = ALLTriaxialTests(i).GetEffectiveStress1s()
                                Case 2
                                    y_values = ALLTriaxialTests(i).GetTotalStress1s()
                                Case 3
                                    y_values = ALLTriaxialTests(i).GetEffectiveStress3s()
                                Case 4
                                    y_values = ALLTriaxialTests(i).GetTotalStress3s()
                                Case 5
                                    y_values = ALLTriaxialTests(i).GetPoreStresses()
                                Case 6
                                    y_values = ALLTriaxialTests(i).uExcess()
                                Case 7
                                    y_values = ALLTriaxialTests(i).GetMeanStresses()
                                Case 8
                                    y_values = ALLTriaxialTests(i).GetTotalMeanStresses()
                                Case 9
                                    y_values = ALLTriaxialTests(i).GetDeviatorStresses()
                                Case 10
                                    y_values = ALLTriaxialTests(i).OBLIQUITY()
                                Case 11
                                    y_values = ALLTriaxialTests(i).TestTimeMin()
                            End Select

                            ' s(i) is indexed by test position, so the style array needs a slot
                            ' for every test index, which DrawTriaxialTestGraphFull provides.
                            GraphDrawing2.DrawDataSeriesGR(gx, gXX, gYY, XT, YT, s(i), g, x_values, y_values, DataLength, PlotsToSkipStart, NumberOfInstrumentToSkip, FontLeg)

                        End If
                    Next

                    ' The legend is drawn once, after all series, from the whole style array.
                    GraphDrawing2.DrawLegend(gx, XT, YT, g, s, gXX, gYY)

                Else

                    ' Mohr-circle mode: labels are turned off before the axes, and grid, legend
                    ' and ticks are set afterwards. DrawMohrCircle reads ShowLegend and ShowTicks
                    ' to decide whether to recompute the pixel scales.
                    g.ShowLabels = BinaryResources.GetInt(0)
                    GraphDrawing2.DrawGraphAxesGR(gx, gXX, gYY, XT, YT, g, FontIN, FontLeg)

                    g.ShowGrid = BinaryResources.GetInt(1)
                    g.ShowLegend = BinaryResources.GetInt(1)
                    g.ShowTicks = BinaryResources.GetInt(1)

                    Dim k As Integer

                    For k = BinaryResources.GetInt(1) To ALLTriaxialTests.Count - BinaryResources.GetInt(0)
                        ' DrawMohrCircle can overwrite g.XScale and g.YScale, so both are saved
                        ' and restored around each circle. Every circle therefore starts from the
                        ' same scale, and the envelope lines drawn afterwards see the scale from
                        ' before the loop.
                        Dim holdXScale As Double = g.XScale
                        Dim holdYScale As Double = g.YScale
                        ' A per-test Try, so a failing test skips only its own circle.
                        Try
                            If ALLTriaxialTests(k).Include_InGraphs = True Then
                                DrawMohrCircle(gx, g, ALLTriaxialTests(k), XT, YT, s(k), gXX, gYY)
                            End If
                        Catch ex As Exception
                        End Try
                        g.XScale = holdXScale : g.YScale = holdYScale

                    Next

                    ' Envelopes: each strength record draws the line Cohesion + tan(FR)·x clipped
                    ' to the graph, followed by its text. Math.Tan takes radians, so FR is held in
                    ' radians.
                    If AllTestStrengthData.Count > BinaryResources.GetInt(1) Then
                        ' i starts at -1 and is advanced at the top of each pass to pick the style
                        ' slot for the current record.
                        Dim i As Integer = -1

                        Dim o As GeotacImporter.StrengthRecord
                        For Each o In AllTestStrengthData

                            i = i + BinaryResources.GetInt(0)

                            Try
                                GraphDrawing2.DrawLineWithinGraphLimits(gx, gXX, gYY, g, Math.Tan(o.FR), o.Cohesion, XT, YT, s(i))
                                DrawCFparameters(gx, g, o, XT, YT, CountryLookup.GeneralInfo())
                            Catch ex As Exception
                            End Try

                        Next
                    End If
                    ' Legend overload used for this mode, drawn after the circles and envelopes.
                    GraphDrawing2.DrawLegendGR(gx, gXX, gYY, XT, YT, g, s)

                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Marks each included test's failure point with style s, using scalar failure values for
        ''' the quantities selected by NewIndex and OldIndex, which use the same codes as the curve
        ''' mode. Codes 10 and 11 instead read the per-reading array at FailureIndex. All errors are
        ''' swallowed by the surrounding Try.
        ''' </summary>
        Public Sub DrawStrenthPoints(ByRef gx As Graphics, ByRef g As GraphDrawing2.GraphSettings, ByRef ALLTriaxialTests As List(Of GeotacImporter.TriaxialTest), ByRef NewIndex As Integer, ByRef OldIndex As Integer, ByRef XT As Integer, ByRef YT As Integer, ByVal s As GraphDrawing2.SeriesStyle, ByRef gXX As Integer, ByRef gYY As Integer, ByRef FontIN As System.Drawing.Font)

            ' Declared outside the loop, so when a code matches no case, the value left from the
            ' previous test is plotted, or 0.0 for the first test.
            Dim x_value As System.Double
            Dim y_value As System.Double
            Try

                Dim i As Integer

                For i = BinaryResources.GetInt(1) To ALLTriaxialTests.Count - BinaryResources.GetInt(0)

                    If ALLTriaxialTests(i).Include_InGraphs = True Then

                        Select Case NewIndex
                            Case 0 : x_value = ALLTriaxialTests(i).AxialStrain
                            Case 1 : x_value = ALLTriaxialTests(i).EffectiveStress1AtFailure
                            Case 2 : x_value = ALLTriaxialTests(i).MajorTotalStressAtFailure
                            Case 3 : x_value = ALLTriaxialTests(i).EffectiveStress3AtFailure
                            Case 4 : x_value = ALLTriaxialTests(i).MinorTotalStressAtFailure
                            Case 5 : x_value = ALLTriaxialTests(i).PoreAtFailure
                            Case 6 : x_value = ALLTriaxialTests(i).ExcessPoreAtFailure
                            Case 7 : x_value = ALLTriaxialTests(i).Constants
                            ' Code 8 is Constants plus PoreAtFailure, while code 7 is Constants
                            ' alone.
                            Case 8 : x_value = ALLTriaxialTests(i).Constants + ALLTriaxialTests(i).PoreAtFailure
                            Case 9 : x_value = ALLTriaxialTests(i).DeviatorStress
                            Case 10
                                x_value = ALLTriaxialTests(i).OBLIQUITY()(ALLTriaxialTests(i).FailureIndex)
                            Case 11
                                x_value = ALLTriaxialTests(i).TestTimeMin()(ALLTriaxialTests(i).FailureIndex)
                        End Select

                        Select Case OldIndex
                            Case 0 : y_value = ALLTriaxialTests(i).AxialStrain
                            Case 1 : y_value = ALLTriaxialTests(i).EffectiveStress1AtFailure
                            Case 2 : y_value = ALLTriaxialTests(i).MajorTotalStressAtFailure
                            Case 3 : y_value = ALLTriaxialTests(i).EffectiveStress3AtFailure
                            Case 4 : y_value = ALLTriaxialTests(i).MinorTotalStressAtFailure
                            Case 5 : y_value = ALLTriaxialTests(i).PoreAtFailure
                            Case 6 : y_value = ALLTriaxialTests(i).ExcessPoreAtFailure
                            Case 7 : y_value = ALLTriaxialTests(i).Constants
                            Case 8 : y_value = ALLTriaxialTests(i).Constants + ALLTriaxialTests(i).PoreAtFailure
                            Case 9 : y_value = ALLTriaxialTests(i).DeviatorStress
                            Case 10
                                y_value = ALLTriaxialTests(i).OBLIQUITY()(ALLTriaxialTests(i).FailureIndex)
                            Case 11
                                y_value = ALLTriaxialTests(i).TestTimeMin()(ALLTriaxialTests(i).FailureIndex)
                        End Select

                        GraphDrawing2.DrawMarkAtXYGR(gx, gXX, gYY, XT, YT, s, g, x_value, y_value, FontIN)

                    End If
                Next

            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Draws one Mohr circle for test t as an arc, positioned from the pixel position of
        ''' Constants and sized from DeviatorStress. It is skipped entirely unless (Constants,
        ''' DeviatorStress) lies inside the axis limits. When ShowLegend or ShowTicks is set, it
        ''' recomputes pixel-per-unit scales and writes them into g, so callers that need the
        ''' earlier scales must save and restore them, as DrawTriaxialTestGraph does.
        ''' </summary>
        Public Shared Sub DrawMohrCircle(ByRef gx As Graphics, ByRef g As GraphDrawing2.GraphSettings, ByRef t As GeotacImporter.TriaxialTest, ByRef XT As Integer, ByRef YT As Integer, ByVal s As GraphDrawing2.SeriesStyle, ByRef gXX As Integer, ByRef gYY As Integer)

            Dim pp As New Pen(Color.Black)
            Dim sbb As New SolidBrush(Color.Empty)
            sbb.Color = s.BackColor
            pp.Width = BinaryResources.GetFloat(0)

            pp.DashStyle = BinaryResources.GetInt(1)
            pp.Color = s.LineColor

            Dim labelFont As New Font(TextDecoder.Decode("", 60209), BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))

            Dim mxx As Double = t.Constants
            Dim mxy As Double = t.DeviatorStress

            ' The test uses the point (Constants, DeviatorStress), not the circle's extent, so a
            ' circle whose centre point lies outside the limits is skipped even if part of it
            ' would be visible.
            If mxx <= g.Xmax And mxx >= g.Xmin And mxy <= g.Ymax And mxy >= g.Ymin Then
                Try
                    Dim circleD As Integer
                    Dim xPerUnit As Double = g.XScale
                    Dim yPerUnit As Double = g.YScale
                    ' With ShowLegend set, x pixels per unit = (gXX - XT - stored margin) / |Xmax
                    ' - Xmin|. For example, 550 pixels over a 0-to-275 range gives 2 pixels per
                    ' unit.
                    If g.ShowLegend Then
                        xPerUnit = (gXX - XT - BinaryResources.GetInt(37)) / Math.Abs(g.Xmax - g.Xmin)
                        g.XScale = xPerUnit
                    End If
                    ' With ShowTicks set, the y scale comes from the plot height (gYY - YT less a
                    ' margin) when DrawCurve is set. Otherwise it comes from a stored value minus
                    ' (YT less the margin). Either way it is divided by the y range.
                    If g.ShowTicks Then
                        If g.DrawCurve Then
                            yPerUnit = (gYY - YT - BinaryResources.GetInt(54)) / Math.Abs(g.Ymax - g.Ymin)
                        Else
                            yPerUnit = (BinaryResources.GetInt(1) - (YT - BinaryResources.GetInt(54))) / Math.Abs(g.Ymax - g.Ymin)
                        End If
                        g.YScale = yPerUnit
                    End If
                    'same scale on both axes so that the circle stays round
                    If g.ShowLegend Or g.ShowTicks Then
                        ' Both scales take the smaller magnitude and keep their own signs. For
                        ' example, xPerUnit 4 and yPerUnit -2.5 become 2.5 and -2.5.
                        Dim minPerUnit As Double = Math.Min(Math.Abs(xPerUnit), Math.Abs(yPerUnit))
                        xPerUnit = minPerUnit * xPerUnit / Math.Abs(xPerUnit)
                        yPerUnit = minPerUnit * yPerUnit / Math.Abs(yPerUnit)
                        g.XScale = xPerUnit
                        g.YScale = yPerUnit
                    End If

                    ' Data-to-pixel mapping: a reversed x axis measures from Xmax with sign -1,
                    ' otherwise from Xmin with a stored sign. DrawCurve makes the same choice for
                    ' y between Ymax and Ymin.
                    Dim xSign, ySign As Integer
                    Dim xOrigin As Double
                    If g.ReverseXAxis = False Then
                        xSign = BinaryResources.GetInt(0)
                        xOrigin = g.Xmin
                    Else
                        xSign = -1
                        xOrigin = g.Xmax
                    End If
                    Dim yOrigin As Double
                    If g.DrawCurve = False Then
                        ySign = BinaryResources.GetInt(0)
                        yOrigin = g.Ymin
                    Else
                        ySign = -1
                        yOrigin = g.Ymax
                    End If

                    pp = s.LinePen
                    ' Pixel values are Integer, so each conversion rounds. The radius uses only
                    ' the y scale, whose magnitude matches the x scale after equalising.
                    Dim centerX As Integer = XT + ((mxx - xOrigin) * xSign * xPerUnit)
                    Dim YPos As Integer = YT + ((mxy - yOrigin) * ySign * yPerUnit)
                    Dim rc As Integer = Math.Abs(mxy * yPerUnit)
                    Dim baseY As Integer = YT - (yOrigin * ySign * yPerUnit)

                    Dim xMH As Integer = centerX - rc
                    Dim rTB As Integer = centerX + rc
                    Dim rTTR As Integer = baseY + rc
                    circleD = BinaryResources.GetInt(3) * rc

                    Try
                        ' Graphics.DrawArc takes the bounding rectangle's left, top, width and
                        ' height, then start and sweep angles in degrees measured clockwise from
                        ' the x-axis. Both angles come from stored values, and errors are
                        ' swallowed so one bad circle does not abort the caller's loop.
                        gx.DrawArc(pp, xMH, YPos, circleD, circleD, BinaryResources.GetInt(373), BinaryResources.GetInt(373))
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                End Try

            End If
        End Sub

        ''' <summary>
        ''' Writes the cohesion and friction text for one strength record at XT plus a stored
        ''' offset. Cohesion is rounded to ProjectGeneralInfo.Style digits and followed by the
        ''' Thickness text. FR is scaled by the ratio of two stored values and rounded.
        ''' </summary>
        Public Shared Sub DrawCFparameters(ByRef gx As Graphics, ByVal g As GraphDrawing2.GraphSettings, ByRef cfRecord As GeotacImporter.StrengthRecord, ByRef XT As Integer, ByRef YT As Integer, ByRef ProjectGeneralInfo As ProjectInfoHelper.ProjectInfo2)

            Dim pp As New Pen(Color.Black)
            Dim sbb As New SolidBrush(Color.Black)

            Dim textFont As New Font(TextDecoder.Decode("", 60167), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(0), FontStyle))

            Dim yPerUnit As Double = g.YScale

            Dim yFactor, yOrigin As Double
            If g.DrawCurve = False Then
                yFactor = BinaryResources.GetDouble(9)
                yOrigin = g.Ymin
            Else
                yFactor = BinaryResources.GetDouble(3) : yOrigin = g.Ymax
            End If

            Dim XCoord As Integer = XT + BinaryResources.GetInt(42)
            ' Vertical position: YT + (Ymax - yOrigin)·yFactor·YScale + a stored offset. With
            ' DrawCurve set the origin is Ymax, so the middle term is zero and the text sits at YT
            ' plus the offset. Otherwise it is measured from Ymin with the current YScale.
            Dim YCoord As Integer = YT + (g.Ymax - yOrigin) * yFactor * yPerUnit + BinaryResources.GetDouble(85)

            Dim Str2 As String
            Dim StrFr As String = CStr(Math.Round(cfRecord.Cohesion, ProjectGeneralInfo.Style)) & TextDecoder.Decode("", 61449) & ProjectGeneralInfo.Thickness
            Str2 = TextDecoder.Decode("", 60110) & StrFr & TextDecoder.Decode("", 60705)

            ' GeometryHelpers.ConfigTextTwo is inserted between the cohesion part and the friction
            ' part of the string.
            Str2 = Str2 & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59750) & CStr(Math.Round(cfRecord.FR * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(Ten), BinaryResources.GetInt(0))) & TextDecoder.Decode("", 58041)

            gx.DrawString(Str2, textFont, sbb, XCoord, YCoord)

        End Sub
        ''' <summary>
        ''' Writes the logarithmic-fit text for a strength record, using the same placement rule as
        ''' DrawCFparameters, so the two texts land on the same spot if both are drawn. It shows
        ''' OverburdenPressure and Depth4, rounded to stored digits, with the Grade text.
        ''' </summary>
        Public Sub DrawLN_FIT_Parameters(ByRef gx As Graphics, ByVal g As GraphDrawing2.GraphSettings, ByRef lnRecord As GeotacImporter.StrengthRecord, ByRef XT As Integer, ByRef YT As Integer, ByRef ProjectGeneralInfo As ProjectInfoHelper.ProjectInfo2)

            Dim pp As New Pen(Color.Black)
            Dim sbb As New SolidBrush(Color.Black)

            Dim textFont As New Font(TextDecoder.Decode("", 61475), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(0), FontStyle))

            Dim yPerUnit As Double = g.YScale

            Dim yFactor, yOrigin As Double
            If g.DrawCurve = False Then
                yFactor = BinaryResources.GetDouble(9)
                yOrigin = g.Ymin
            Else
                yFactor = BinaryResources.GetDouble(3) : yOrigin = g.Ymax
            End If

            Dim XCoord As Integer = XT + BinaryResources.GetInt(42)
            Dim YCoord As Integer = YT + (g.Ymax - yOrigin) * yFactor * yPerUnit + BinaryResources.GetDouble(85)

            Dim Str2 As String
            Dim StrFr As String = CStr(Math.Round(lnRecord.Depth4, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58276) & ProjectGeneralInfo.Grade
            Dim StrCohesion As String
            ' The connector text depends on whether Depth4 exceeds a stored threshold. Depth4
            ' itself is printed, rounded, in both cases.
            If lnRecord.Depth4 > BinaryResources.GetDouble(8) Then StrCohesion = TextDecoder.Decode("", 63692) Else StrCohesion = TextDecoder.Decode("", 58276)

            Str2 = TextDecoder.Decode("", 58485) & CStr(Math.Round(lnRecord.OverburdenPressure, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58010) & StrCohesion & StrFr & TextDecoder.Decode("", 59468)

            gx.DrawString(Str2, textFont, sbb, XCoord, YCoord)

        End Sub
        ''' <summary>
        ''' Draws the curve y = m·ln(Nt + x) + Sn across the plot as straight segments. It first
        ''' finds the x end points where the curve enters and leaves the axis box, solving for x at
        ''' a given y with GeometryHelpers.LN1_X_AT_Y, and draws only when the end-point counter
        ''' holds the expected value. Points map to pixels as XT + (x - Xmin)·XScale and YT + (y -
        ''' Ymin)·YScale.
        ''' </summary>
        Public Sub Draw_LN_Envelope(ByRef gx As Graphics, ByRef lnRecord As Object, ByRef g As GraphDrawing2.GraphSettings, ByRef m As Double, ByRef Nt As Double, ByRef Sn As Double, ByRef XT As Double, ByRef YT As Double, ByRef s As GraphDrawing2.SeriesStyle)
            Dim x_values() As Double
            Dim y_values() As Double

            ' CompSum is the number of equal steps the curve is split into between its two end
            ' points.
            Dim CompSum As Double = BinaryResources.GetDouble(195)
            Dim x_values_coord As Integer = -1
            Dim EnvStart As Integer
            Dim EnvY As Integer
            Dim EnvEnd As Integer
            Dim CurveRestraint As Integer
            ' Start: solve for the x where the curve reaches a stored y value. EnvStart is
            ' Integer, so the solution is rounded to a whole axis unit and then raised to at least
            ' Xmin.
            If GeometryHelpers.LN1_X_AT_Y(m, Nt, Sn, EnvStart, BinaryResources.GetDouble(8)) Then
                EnvStart = Math.Max(EnvStart, g.Xmin)

                EnvY = m * Math.Log(Nt + EnvStart) + Sn
                ' If the curve at that x lies inside the y range, that x is the first end point.
                ' If it lies below Ymin, the start moves to where the curve reaches Ymin, provided
                ' that x is inside the x range. Above Ymax no start is recorded.
                If EnvY <= g.Ymax And EnvY >= g.Ymin Then
                    ' x_values_coord counts recorded end points from -1. Each record grows both
                    ' arrays by ReDim Preserve before storing the x.
                    x_values_coord = x_values_coord + BinaryResources.GetInt(0)

                    ReDim Preserve x_values(x_values_coord)
                    ReDim Preserve y_values(x_values_coord)
                    x_values(x_values_coord) = EnvStart
                ElseIf EnvY < g.Ymin Then
                    If GeometryHelpers.LN1_X_AT_Y(m, Nt, Sn, EnvStart, g.Ymin) Then
                        If EnvStart >= g.Xmin And EnvStart <= g.Xmax Then
                            x_values_coord = x_values_coord + BinaryResources.GetInt(0)

                            ReDim Preserve x_values(x_values_coord)
                            ReDim Preserve y_values(x_values_coord)
                            x_values(x_values_coord) = EnvStart
                        End If
                    End If
                End If

                ' End candidate: a stored value added to Xmax. If the curve there is inside the y
                ' range, that x is recorded; otherwise the x where the curve reaches Ymax is used
                ' when it falls inside the x range.
                EnvEnd = BinaryResources.GetDouble(9) + g.Xmax
                If EnvEnd > BinaryResources.GetInt(1) Then
                    CurveRestraint = m * Math.Log(Nt + EnvEnd) + Sn
                    If CurveRestraint <= g.Ymax And CurveRestraint >= g.Ymin Then
                        x_values_coord = x_values_coord + BinaryResources.GetInt(0)

                        ReDim Preserve x_values(x_values_coord)
                        ReDim Preserve y_values(x_values_coord)
                        x_values(x_values_coord) = EnvEnd
                    Else
                        If GeometryHelpers.LN1_X_AT_Y(m, Nt, Sn, EnvStart, g.Ymax) Then

                            If EnvStart <= g.Xmax And EnvStart >= g.Xmin Then
                                x_values_coord = x_values_coord + BinaryResources.GetInt(0)

                                ReDim Preserve x_values(x_values_coord)
                                ReDim Preserve y_values(x_values_coord)
                                x_values(x_values_coord) = EnvStart
                            End If
                        End If
                    End If

                End If

                ' The curve is drawn only when x_values_coord equals the stored value used as its
                ' increment. The two end-point slots are then read as start and finish.
                If x_values_coord = BinaryResources.GetInt(0) Then
                    ' The start y is computed here because the end-point search recorded only x
                    ' values.
                    y_values(BinaryResources.GetInt(1)) = m * Math.Log(Nt + x_values(BinaryResources.GetInt(1))) + Sn
                    EnvStart = XT + (x_values(BinaryResources.GetInt(1)) - g.Xmin) * g.XScale
                    EnvY = YT + (y_values(BinaryResources.GetInt(1)) - g.Ymin) * g.YScale
                    ' The loop walks from the start x to the end x in CompSum equal steps, joining
                    ' each evaluated point to the previous one. EnvStart/EnvY and
                    ' EnvEnd/CurveRestraint are reused here as the pixel ends of each segment.
                    Dim stepc As Double = (x_values(BinaryResources.GetInt(0)) - x_values(BinaryResources.GetInt(1))) / CompSum
                    Dim i As Double
                    For i = x_values(BinaryResources.GetInt(1)) To x_values(BinaryResources.GetInt(0)) Step stepc
                        EnvEnd = XT + (i - g.Xmin) * g.XScale
                        CurveRestraint = YT + (m * Math.Log(Nt + i) + Sn - g.Ymin) * g.YScale
                        gx.DrawLine(s.LinePen, EnvStart, EnvY, EnvEnd, CurveRestraint)
                        EnvY = CurveRestraint
                        EnvStart = EnvEnd
                    Next

                End If

            End If

        End Sub
        ''' <summary>
        ''' Rebuilds the curves of a CorrelationValuePicker from the triaxial tests. It clears the
        ''' control, sets axis and graph titles for the selected quantities, then adds one curve per
        ''' included test, or one Mohr-circle curve per test in circle mode. When hasGraph is true
        ''' it also adds an envelope from OBmohrLNenv: a straight line in circle mode, or a line or
        ''' logarithmic curve chosen by st.CF_Type for a second selector pair.
        ''' </summary>
        Public Sub GenerateCorrControlTriaxialGraph(ByRef cvp As correlationControl.CorrelationValuePicker, ByRef ALLTriaxialTests As List(Of GeotacImporter.TriaxialTest), ByRef NewIndex As Integer, ByRef OldIndex As Integer, ByRef s() As GraphDrawing2.SeriesStyle, ByRef OBmohrLNenv As GeotacImporter.StrengthRecord, ByRef st As GeotacImporter.TriaxialStrengthEstimateSettings)
            Dim x_values() As Double
            Dim y_values() As Double

            Dim DataLength As Integer

            Dim c As correlationControl.GraphCurve = Nothing

            ' Existing curves are removed first, so each call replaces what the control shows.
            cvp.clearCurves()

            Dim xaxistitle As String = Nothing
            Dim yaxistitle As String = Nothing
            Dim boringunits As String = Nothing
            Dim newyaxistitle As String = Nothing

            Dim hasGraph As Boolean
            Try

                If Not (NewIndex = BinaryResources.GetInt(0) And OldIndex = BinaryResources.GetInt(20)) Then

                    ReDim x_values(DataLength)
                    ReDim y_values(DataLength)

                    ' Sets the x title and its unit suffix by selector code. Codes 10 and 11 leave
                    ' the unit Nothing, and & treats Nothing as an empty string, so those titles
                    ' carry no suffix. A code outside 0 to 11 leaves both parts Nothing and the
                    ' title empty.
                    Select Case NewIndex
                        Case 0
                            xaxistitle = TextDecoder.Decode("", 60667) & GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 59307)
                            boringunits = TextDecoder.Decode("", 58864)
                        Case 1
                            xaxistitle = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 62502)
                            boringunits = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 2
                            xaxistitle = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61898)
                            boringunits = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 3
                            xaxistitle = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61656)
                            boringunits = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 4
                            xaxistitle = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61191)
                            boringunits = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 5
                            xaxistitle = TextDecoder.Decode("", 58509)
                            boringunits = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 6
                            xaxistitle = TextDecoder.Decode("", 57794)
                            boringunits = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 7
                            xaxistitle = TextDecoder.Decode("", 58484)
                            boringunits = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 8
                            xaxistitle = TextDecoder.Decode("", 59818)
                            boringunits = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 9
                            xaxistitle = TextDecoder.Decode("", 59977)
                            boringunits = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 10
                            xaxistitle = TextDecoder.Decode("", 63617)
                        Case 11
                            xaxistitle = TextDecoder.Decode("", 60102)
                    End Select

                    ' Same table for the y selector, with the unit suffix held in newyaxistitle.
                    Select Case OldIndex
                        Case 0
                            yaxistitle = GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 59307)
                            newyaxistitle = TextDecoder.Decode("", 58864)
                        Case 1
                            yaxistitle = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 62502)
                            newyaxistitle = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 2
                            yaxistitle = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61898)
                            newyaxistitle = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 3
                            yaxistitle = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61656)
                            newyaxistitle = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 4
                            yaxistitle = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61191)
                            newyaxistitle = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 5
                            yaxistitle = TextDecoder.Decode("", 58509)
                            newyaxistitle = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 6
                            yaxistitle = TextDecoder.Decode("", 57794)
                            newyaxistitle = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 7
                            yaxistitle = TextDecoder.Decode("", 58484)
                            newyaxistitle = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 8
                            yaxistitle = TextDecoder.Decode("", 59818)
                            newyaxistitle = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 9
                            yaxistitle = TextDecoder.Decode("", 59977)
                            newyaxistitle = TextDecoder.Decode("", 60253) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 63283)
                        Case 10
                            yaxistitle = TextDecoder.Decode("", 63617)
                        Case 11
                            yaxistitle = TextDecoder.Decode("", 60102)
                    End Select

                    cvp.XAxisTitle = xaxistitle & boringunits
                    cvp.YAxisTitle = yaxistitle & newyaxistitle
                    ' The graph title is the y title, a decoded separator, then the x title.
                    cvp.GraphTitle = yaxistitle & TextDecoder.Decode("", 59845) & xaxistitle

                    Dim i As Integer
                    For i = BinaryResources.GetInt(1) To ALLTriaxialTests.Count - BinaryResources.GetInt(0)
                        If ALLTriaxialTests(i).Include_InGraphs = True Then

                            DataLength = ALLTriaxialTests(i).TestTimeMin().GetUpperBound(BinaryResources.GetInt(1))

                            ReDim x_values(DataLength)
                            ReDim y_values(DataLength)

                            Select Case NewIndex
                                Case 0
                                    x_values = ALLTriaxialTests(i).GetAxialStrains()
                                Case 1
                                    x_values = ALLTriaxialTests(i).GetEffectiveStress1s()
                                Case 2
                                    x_values = ALLTriaxialTests(i).GetTotalStress1s()
                                Case 3
                                    x_values = ALLTriaxialTests(i).GetEffectiveStress3s()
                                Case 4
                                    x_values = ALLTriaxialTests(i).GetTotalStress3s()
                                Case 5
                                    x_values = ALLTriaxialTests(i).GetPoreStresses()
                                Case 6
                                    x_values = ALLTriaxialTests(i).uExcess()
                                Case 7
                                    x_values = ALLTriaxialTests(i).GetMeanStresses()
                                Case 8
                                    x_values = ALLTriaxialTests(i).GetTotalMeanStresses()
                                Case 9
                                    x_values = ALLTriaxialTests(i).GetDeviatorStresses()
                                Case 10
                                    x_values = ALLTriaxialTests(i).OBLIQUITY()
                                Case 11
                                    x_values = ALLTriaxialTests(i).TestTimeMin()
                            End Select
                            Select Case OldIndex
                                Case 0
                                    y_values = ALLTriaxialTests(i).GetAxialStrains()
                                Case 1
                                    y_values = ALLTriaxialTests(i).GetEffectiveStress1s()
                                Case 2
                                    y_values = ALLTriaxialTests(i).GetTotalStress1s()
                                Case 3
                                    y_values = ALLTriaxialTests(i).GetEffectiveStress3s()
                                Case 4
                                    y_values = ALLTriaxialTests(i).GetTotalStress3s()
                                Case 5
                                    y_values = ALLTriaxialTests(i).GetPoreStresses()
                                Case 6
                                    y_values = ALLTriaxialTests(i).uExcess()
                                Case 7
                                    y_values = ALLTriaxialTests(i).GetMeanStresses()
                                Case 8
                                    y_values = ALLTriaxialTests(i).GetTotalMeanStresses()
                                Case 9
                                    y_values = ALLTriaxialTests(i).GetDeviatorStresses()
                                Case 10
                                    y_values = ALLTriaxialTests(i).OBLIQUITY()
                                Case 11
                                    y_values = ALLTriaxialTests(i).TestTimeMin()
                            End Select

                            ' The curve takes the test's name, the colour of its series pen, and,
                            ' as its symbol, the series LineWidth style number cycled in
                            ' DrawTriaxialTestGraphFull.
                            c = New correlationControl.GraphCurve(ALLTriaxialTests(i).Name, s(i).LinePen.Color, x_values, y_values)

                            c.Width = BinaryResources.GetFloat(0)
                            c.Symbol = s(i).LineWidth
                            c.ShowMarker = BinaryResources.GetInt(0)
                            cvp.addCurve(c)
                        End If

                    Next

                Else

                    ' Circle mode adds one curve per included test, each guarded so a failing test
                    ' is skipped.
                    Dim i As Integer
                    For i = BinaryResources.GetInt(1) To ALLTriaxialTests.Count - BinaryResources.GetInt(0)
                        Try
                            If ALLTriaxialTests(i).Include_InGraphs = True Then
                                GenerateCorrControlMohrCircle(cvp, ALLTriaxialTests(i), s(i))
                            End If
                        Catch ex As Exception
                        End Try

                    Next
                End If

                ' hasGraph is set from a stored integer. Converting to Boolean gives True for any
                ' nonzero value, and only then are envelopes added.
                hasGraph = BinaryResources.GetInt(0)

                ' Envelope for circle mode: the straight line Cohesion + tan(FR)·x from the y-axis
                ' to the right end of the control's x scale. Its legend text shows the rounded
                ' cohesion and the scaled FR.
                If hasGraph And NewIndex = BinaryResources.GetInt(0) And OldIndex = BinaryResources.GetInt(20) Then
                    Dim CorrColl As GraphDrawing2.SeriesStyle
                    ' Red, symbol-less style shared by both envelope blocks. The picker helpers
                    ' read only its pen colour.
                    GraphDrawing2.DefaultSingleDataSeriesSettings(CorrColl, Color.Black)
                    CorrColl.LinePen.Color = Color.Red
                    CorrColl.ShowSymbols = BinaryResources.GetInt(0)
                    CorrColl.LineColor = Color.Red
                    CorrColl.LinePen.Width = BinaryResources.GetFloat(2)
                    CorrColl.MarkerSize = BinaryResources.GetInt(21)
                    CorrColl.LineWidth = BinaryResources.GetInt(1)
                    Try
                        Dim txtName As String = TextDecoder.Decode("", 60375) & CStr(Math.Round(OBmohrLNenv.Cohesion, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58504) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 58169)
                        txtName = txtName & TextDecoder.Decode("", 61378) & CStr(Math.Round(OBmohrLNenv.FR * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(Ten), BinaryResources.GetInt(0))) & TextDecoder.Decode("", 63537)

                        GenCVPLineWithinGraphLimits(cvp, Math.Tan(OBmohrLNenv.FR), OBmohrLNenv.Cohesion, CorrColl, txtName)
                    Catch ex As Exception
                        ' Unlike the other handlers in this file, a failure here is shown to the
                        ' user in a message box instead of being swallowed.
                        MsgBox(ex.ToString)
                    End Try
                End If
                ' Envelope for a second selector pair, chosen by st.CF_Type. Types 0 and 2 draw a
                ' straight line and type 1 draws the logarithmic envelope; other types add
                ' nothing.
                If hasGraph And NewIndex = BinaryResources.GetInt(18) And OldIndex = BinaryResources.GetInt(20) Then
                    Dim CorrColl As GraphDrawing2.SeriesStyle
                    GraphDrawing2.DefaultSingleDataSeriesSettings(CorrColl, Color.Black)
                    CorrColl.LinePen.Color = Color.Red
                    CorrColl.ShowSymbols = BinaryResources.GetInt(0)
                    CorrColl.LineColor = Color.Red
                    CorrColl.LinePen.Width = BinaryResources.GetFloat(2)
                    CorrColl.MarkerSize = BinaryResources.GetInt(21)
                    CorrColl.LineWidth = BinaryResources.GetInt(1)
                    Try

                        Select Case st.CF_Type
                            Case 0

                                ' For a circle with centre p and radius q, tangency to the line τ
                                ' = Cohesion + σ·tan(FR) means q = Cohesion·cos(FR) + p·sin(FR).
                                ' These slope and intercept values are that envelope expressed in
                                ' centre-radius axes.
                                Dim tangentXCoord As Double = Math.Sin(OBmohrLNenv.FR)
                                Dim tangentYCoord As Double = OBmohrLNenv.Cohesion * Math.Cos(OBmohrLNenv.FR)

                                Dim txtName As String = TextDecoder.Decode("", 60375) & CStr(Math.Round(OBmohrLNenv.Cohesion, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58504) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 58169)
                                txtName = txtName & TextDecoder.Decode("", 61378) & CStr(Math.Round(OBmohrLNenv.FR * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(Ten), BinaryResources.GetInt(0))) & TextDecoder.Decode("", 63537)

                                GenCVPLineWithinGraphLimits(cvp, tangentXCoord, tangentYCoord, CorrColl, txtName)
                            Case 1
                                ' Logarithmic envelope with m = OverburdenPressure, a stored Nt
                                ' and Sn = Depth4. The legend connector depends on whether Depth4
                                ' exceeds a stored threshold.
                                Dim txtName As String = CStr(Math.Round(OBmohrLNenv.Depth4, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58504) & CountryLookup.GeneralInfo().Grade
                                Dim StrCohesion As String
                                If OBmohrLNenv.Depth4 > BinaryResources.GetDouble(8) Then StrCohesion = TextDecoder.Decode("", 62673) Else StrCohesion = TextDecoder.Decode("", 58504)
                                txtName = TextDecoder.Decode("", 59355) & CStr(Math.Round(OBmohrLNenv.OverburdenPressure, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58581) & StrCohesion & txtName & TextDecoder.Decode("", 57619)

                                GenCVP_LN_Envelope(cvp, OBmohrLNenv.OverburdenPressure, BinaryResources.GetDouble(9), OBmohrLNenv.Depth4, CorrColl, txtName)
                            Case 2
                                Dim tangentXCoord As Double = Math.Sin(OBmohrLNenv.FR)
                                Dim tangentYCoord As Double = OBmohrLNenv.Cohesion * Math.Cos(OBmohrLNenv.FR)

                                Dim txtName As String = TextDecoder.Decode("", 60375) & CStr(Math.Round(OBmohrLNenv.Cohesion, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 58504) & CountryLookup.GeneralInfo().Grade & TextDecoder.Decode("", 58169)
                                txtName = txtName & TextDecoder.Decode("", 61378) & CStr(Math.Round(OBmohrLNenv.FR * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(Ten), BinaryResources.GetInt(0))) & TextDecoder.Decode("", 63537)

                                GenCVPLineWithinGraphLimits(cvp, tangentXCoord, tangentYCoord, CorrColl, txtName)
                        End Select

                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Adds one Mohr circle for test t to the picker as sampled points, centred at (Constants,
        ''' 0) with radius DeviatorStress. TriaxialPoints2, a stored count, is N, the number of
        ''' angular steps.
        ''' </summary>
        Public Sub GenerateCorrControlMohrCircle(ByRef cvp As correlationControl.CorrelationValuePicker, ByRef t As GeotacImporter.TriaxialTest, ByVal s As GraphDrawing2.SeriesStyle)

            Dim TriaxialPoints2 As Integer = BinaryResources.GetInt(81)
            Dim x_values(TriaxialPoints2) As Double
            Dim y_values2(TriaxialPoints2) As Double

            Dim c As correlationControl.GraphCurve

            Dim k8 As Integer
            For k8 = BinaryResources.GetInt(1) To TriaxialPoints2

                ' The angle for step k is A - k·A/N, with A a stored value, so it falls linearly
                ' and reaches 0 at k = N. Math.Cos and Math.Sin take radians.
                x_values(k8) = t.Constants + t.DeviatorStress * Math.Cos(BinaryResources.GetDouble(Ten) - k8 * BinaryResources.GetDouble(Ten) / TriaxialPoints2)

                y_values2(k8) = t.DeviatorStress * Math.Sin(BinaryResources.GetDouble(Ten) - k8 * BinaryResources.GetDouble(Ten) / TriaxialPoints2)

            Next

            c = Nothing

            ' The curve name is a decoded prefix plus the test name, and the curve uses the series
            ' pen colour and style number like the test curves.
            c = New correlationControl.GraphCurve(TextDecoder.Decode("", 58323) & t.Name, s.LinePen.Color, x_values, y_values2)
            c.Width = BinaryResources.GetFloat(0)
            c.Symbol = s.LineWidth
            c.ShowMarker = BinaryResources.GetInt(1)
            cvp.addCurve(c)

        End Sub
        ''' <summary>
        ''' Adds the straight line y = yIntercept + slope·x to the picker as two points. The first
        ''' is the intercept, whose x slot is left at the array default 0.0; the second sits at the
        ''' maximum of the control's x scale as it stands when this runs. The ends are fixed, so a
        ''' later change of that scale does not stretch the line.
        ''' </summary>
        Public Sub GenCVPLineWithinGraphLimits(ByRef cvp As correlationControl.CorrelationValuePicker, ByRef slope As Double, ByRef yIntercept As Double, ByRef s As GraphDrawing2.SeriesStyle, ByRef PTC As String)
            Dim XVals(BinaryResources.GetInt(3) - 1) As Double
            Dim YVals(BinaryResources.GetInt(3) - 1) As Double

            YVals(BinaryResources.GetInt(1)) = yIntercept
            XVals(BinaryResources.GetInt(0)) = cvp.GraphControl.GraphPane.XAxis.Scale.Max
            YVals(BinaryResources.GetInt(0)) = yIntercept + slope * cvp.GraphControl.GraphPane.XAxis.Scale.Max

            Dim c As correlationControl.GraphCurve = Nothing

            c = New correlationControl.GraphCurve(PTC, s.LinePen.Color, XVals, YVals)
            c.Width = BinaryResources.GetFloat(0)
            c.Symbol = BinaryResources.GetInt(23)
            c.ShowMarker = BinaryResources.GetInt(1)
            cvp.addCurve(c)

        End Sub
        ''' <summary>
        ''' Picker counterpart of Draw_LN_Envelope. It runs the same end-point search on y = m·ln(Nt
        ''' + x) + Sn, but against the control's current axis scale limits, and adds one curve built
        ''' from the recorded end points instead of drawing segments.
        ''' </summary>
        Public Sub GenCVP_LN_Envelope(ByRef cvp As correlationControl.CorrelationValuePicker, ByRef m As Double, ByRef Nt As Double, ByRef Sn As Double, ByRef s As GraphDrawing2.SeriesStyle, ByRef PTC As String)
            Dim x_values() As Double
            Dim y_values() As Double
            Dim x_values_coord As Integer = -1

            Dim EnvX As Integer
            ' Start: the x where the curve reaches a stored y. Because EnvX is Integer, the
            ' solution is rounded to a whole axis unit before being raised to at least the x scale
            ' minimum.
            If GeometryHelpers.LN1_X_AT_Y(m, Nt, Sn, EnvX, BinaryResources.GetDouble(8)) Then

                EnvX = Math.Max(EnvX, cvp.GraphControl.GraphPane.XAxis.Scale.Min)

                Dim EnvY As Integer = m * Math.Log(Nt + EnvX) + Sn
                If EnvY <= cvp.GraphControl.GraphPane.YAxis.Scale.Max And EnvY >= cvp.GraphControl.GraphPane.YAxis.Scale.Min Then
                    x_values_coord = x_values_coord + BinaryResources.GetInt(0)

                    ReDim Preserve x_values(x_values_coord)
                    ReDim Preserve y_values(x_values_coord)
                    x_values(x_values_coord) = EnvX
                ElseIf EnvY < cvp.GraphControl.GraphPane.YAxis.Scale.Min Then
                    If GeometryHelpers.LN1_X_AT_Y(m, Nt, Sn, EnvX, cvp.GraphControl.GraphPane.YAxis.Scale.Min) Then
                        If EnvX >= cvp.GraphControl.GraphPane.XAxis.Scale.Min And EnvX <= cvp.GraphControl.GraphPane.XAxis.Scale.Max Then
                            x_values_coord = x_values_coord + BinaryResources.GetInt(0)

                            ReDim Preserve x_values(x_values_coord)
                            ReDim Preserve y_values(x_values_coord)
                            x_values(x_values_coord) = EnvX
                        End If
                    End If
                End If

                ' End candidate: a stored value added to the x scale maximum. If the curve there
                ' falls outside the y scale, the x where it reaches the y maximum is tried
                ' instead.
                Dim a As Integer = BinaryResources.GetDouble(9) + cvp.GraphControl.GraphPane.XAxis.Scale.Max
                If a > BinaryResources.GetInt(1) Then
                    Dim CurveRestraint As Integer = m * Math.Log(Nt + a) + Sn
                    If CurveRestraint <= cvp.GraphControl.GraphPane.YAxis.Scale.Max And CurveRestraint >= cvp.GraphControl.GraphPane.YAxis.Scale.Min Then

                        x_values_coord = x_values_coord + BinaryResources.GetInt(0)

                        ReDim Preserve x_values(x_values_coord)
                        ReDim Preserve y_values(x_values_coord)
                        x_values(x_values_coord) = a
                    Else
                        If GeometryHelpers.LN1_X_AT_Y(m, Nt, Sn, EnvX, cvp.GraphControl.GraphPane.YAxis.Scale.Max) Then

                            If EnvX <= cvp.GraphControl.GraphPane.XAxis.Scale.Max And EnvX >= cvp.GraphControl.GraphPane.XAxis.Scale.Min Then
                                x_values_coord = x_values_coord + BinaryResources.GetInt(0)

                                ReDim Preserve x_values(x_values_coord)
                                ReDim Preserve y_values(x_values_coord)
                                x_values(x_values_coord) = EnvX
                            End If

                        End If
                    End If
                End If

                ' Same rule as Draw_LN_Envelope: the curve is added only when x_values_coord
                ' equals the stored value used as its increment.
                If x_values_coord = BinaryResources.GetInt(0) Then

                    Dim f As correlationControl.GraphCurve = Nothing
                    f = New correlationControl.GraphCurve(PTC, s.LinePen.Color, x_values, y_values)
                    f.Width = BinaryResources.GetFloat(0)
                    f.Symbol = BinaryResources.GetInt(23)
                    f.ShowMarker = BinaryResources.GetInt(1)
                    cvp.addCurve(f)

                End If

            End If

        End Sub

        ''' <summary>
        ''' Describes the triaxial summary table the same way DrawTableAtterbergLimits does: same
        ''' column widths, different headings and cell code pairs. DrawGeobaseTable draws it, and no
        ''' width scaling is applied here.
        ''' </summary>
        Public Shared Sub DrawTableTriaxialTests(ByRef gx As Graphics, ByRef all As List(Of TestDataModule.TestRecord2), ByRef ProjectGeneralInfo As TestDataHolder.ProjectTests, ByRef XT As Integer, ByRef YT As Integer, FONTIN As System.Drawing.Font, FONTINboring As System.Drawing.Font, ByRef soiltype As List(Of BoringHelpers.Boring))
            Dim TotalRows As Integer = all.Count - BinaryResources.GetInt(0)

            ' Same stored widths as the Atterberg table. The heading and code lists below need an
            ' entry for every index of this array.
            Dim AllXwidths(BinaryResources.GetInt(19) - 1) As Integer

            AllXwidths(BinaryResources.GetInt(1)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(0)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(3)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(2)) = BinaryResources.GetInt(899)
            AllXwidths(BinaryResources.GetInt(15)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(16)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(17)) = BinaryResources.GetInt(290)
            AllXwidths(BinaryResources.GetInt(18)) = BinaryResources.GetInt(290)

            'For values in INT table
            Dim AllDataHeadings As New List(Of String)

            ' The headings embed Panel, Coating and Thickness from CountryLookup.GeneralInfo and
            ' configured text from GeometryHelpers.
            AllDataHeadings.Add(TextDecoder.Decode("", 57712))
            AllDataHeadings.Add(TextDecoder.Decode("", 63544))
            AllDataHeadings.Add(TextDecoder.Decode("", 60896) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 61967))
            AllDataHeadings.Add(TextDecoder.Decode("", 61702))
            AllDataHeadings.Add(TextDecoder.Decode("", 59434))
            AllDataHeadings.Add(GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 62400) & CountryLookup.GeneralInfo().Coating & TextDecoder.Decode("", 61967))
            AllDataHeadings.Add(TextDecoder.Decode("", 62243) & CountryLookup.GeneralInfo().Thickness & TextDecoder.Decode("", 61967))
            AllDataHeadings.Add(TextDecoder.Decode("", 59020) & GeometryHelpers.ConfigTextTwelve & TextDecoder.Decode("", 60436))

            'column number, row number of each cell
            Dim ColumnNumbersStart As New List(Of Integer)
            ' The first four code pairs match the Atterberg table; the last four select different
            ' entries for the triaxial values.
            Dim RowNumberCellStart As New List(Of Integer)

            ColumnNumbersStart.Add(BinaryResources.GetInt(3))
            RowNumberCellStart.Add(BinaryResources.GetInt(1))

            ColumnNumbersStart.Add(BinaryResources.GetInt(16))
            RowNumberCellStart.Add(BinaryResources.GetInt(68))

            ColumnNumbersStart.Add(BinaryResources.GetInt(1))
            RowNumberCellStart.Add(BinaryResources.GetInt(15))

            ColumnNumbersStart.Add(BinaryResources.GetInt(2))
            RowNumberCellStart.Add(BinaryResources.GetInt(2))

            ColumnNumbersStart.Add(BinaryResources.GetInt(15))
            RowNumberCellStart.Add(BinaryResources.GetInt(25))

            ColumnNumbersStart.Add(BinaryResources.GetInt(15))
            RowNumberCellStart.Add(BinaryResources.GetInt(42))

            ColumnNumbersStart.Add(BinaryResources.GetInt(15))
            RowNumberCellStart.Add(BinaryResources.GetInt(24))

            ColumnNumbersStart.Add(BinaryResources.GetInt(15))
            RowNumberCellStart.Add(BinaryResources.GetInt(69))

            'main table layout
            DrawGeobaseTable(gx, all, ProjectGeneralInfo, soiltype, XT, YT, FONTIN, FONTINboring, AllXwidths, ColumnNumbersStart, RowNumberCellStart, AllDataHeadings, BinaryResources.GetInt(37), BinaryResources.GetInt(42))

        End Sub
    End Class
End Module
