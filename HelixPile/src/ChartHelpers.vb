' Adds styled line series to a Windows Forms chart and plots points on them. ChartDefine and
' NewPointChart each append a new series and style it through its index, Count - 1, the last slot
' in the collection; ChartaddLine then adds an (x, y) point to the series at a given index, so
' callers must keep track of which index each series received.
Imports System.Windows.Forms.DataVisualization

Module ChartHelpers
    Public Sub ChartDefine(ByRef ZChart As DataVisualization.Charting.Chart, ZName As String, Isdash As Boolean,
                           ZColor As System.Drawing.Color, SeriesNoLegend As Boolean)


        ZChart.Series.Add(New DataVisualization.Charting.Series)
        Dim dp As Integer = ZChart.Series.Count - 1
        ' The index is appended to the name, so ZName "Load" with two existing series yields
        ' "Load2".
        ZChart.Series(dp).Name = ZName + CStr(dp)
        ZChart.Series(dp).ChartType = DataVisualization.Charting.SeriesChartType.Line
        ZChart.Series(dp).MarkerStyle = DataVisualization.Charting.MarkerStyle.Circle
        ZChart.Series(dp).Color = ZColor
        ' When SeriesNoLegend is True, the legend setting is left as the new series has it.
        If SeriesNoLegend = False Then
            ZChart.Series(dp).IsVisibleInLegend = True
        End If
        If Isdash = True Then
            ZChart.Series(dp).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        Else
            ZChart.Series(dp).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid
        End If
    End Sub
    Public Sub ChartaddLine(ByRef ZChart As DataVisualization.Charting.Chart, ByRef dp As Integer, p As Double, Weight As Double)
        ' p is plotted on x and Weight on y.
        ZChart.Series(dp).Points.AddXY(p, Weight)
    End Sub
    '//用于数据可视化
    Public Sub NewPointChart(ByRef ZChart As DataVisualization.Charting.Chart)

        ' Colours and marker look are fixed here rather than passed in, unlike ChartDefine.
        ZChart.Series.Add(New DataVisualization.Charting.Series)
        Dim dp As Integer = ZChart.Series.Count - 1
        ZChart.Series(dp).Name = ""
        ZChart.Series(dp).ChartType = DataVisualization.Charting.SeriesChartType.Line
        ZChart.Series(dp).MarkerStyle = DataVisualization.Charting.MarkerStyle.Circle
        ZChart.Series(dp).MarkerSize = 21
        ZChart.Series(dp).MarkerColor = System.Drawing.Color.IndianRed
        ZChart.Series(dp).MarkerBorderColor = System.Drawing.Color.Black
        ZChart.Series(dp).Color = System.Drawing.Color.Black
        ZChart.Series(dp).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.DashDot


    End Sub
End Module
