''' <summary>
''' Fits a straight line to log-transformed observed pairs, turns that fit into a lognormal
''' fragility curve, and draws the fit or the curve on a Windows Forms chart with PGA on the X axis.
''' RegressionApproach must run first. It stores the observed samples and sets poly and betaSTD,
''' which polyCalc and FragilityCalculation read. ChartPlotFragility plots exceedance probability
''' for each supplied PGA. ChartPlotDistribution draws the fitted curve, the stored observations and
''' a horizontal limit-state line on one chart.
''' </summary>
Public Class Fragility
    Public Prob As New List(Of Double)
    Public ObservedX As New List(Of Double)
    Public ObservedY As New List(Of Double)
    ''' <summary>
    ''' Two elements: index 0 is the intercept and index 1 the slope of the log-log line, as
    ''' polyCalc uses them.
    ''' </summary>
    Public poly(1) As Double
    ''' <summary>
    ''' Root-mean-square residual of ln(y) about the fitted line and the divisor in
    ''' FragilityCalculation, so it stays zero until RegressionApproach has run.
    ''' </summary>
    Public betaSTD As Double

    ''' <summary>
    ''' Empties only Prob; the fit, betaSTD and observed lists keep their values.
    ''' </summary>
    Public Sub clear()
        Prob.Clear()
    End Sub

    Sub RegressionApproach(x, y)
        ObservedX = x
        ObservedY = y
        ' VB array bounds are upper indices, so these are (Count+1) by 2; row 0 and column 0 stay
        ' zero and the data fills rows 1 to Count of column 1. Every x and y must be positive, or
        ' Math.Log returns NaN or -Infinity.
        Dim logX(x.Count, 1) As Single
        Dim logY(y.Count, 1) As Single

        For i = 1 To x.Count
            logX(i, 1) = Math.Log(x(i - 1))
            logY(i, 1) = Math.Log(y(i - 1))
        Next

        Dim Polynomial = LatinHypercubeSampler.LSfittingLog(logX, logY)
        ' Row 1 of the returned matrix becomes the intercept and row 2 the slope.
        poly(0) = Polynomial(1, 1)
        poly(1) = Polynomial(2, 1)
        betaSTD = 0.0
        ' Example: log residuals of 0.1 and -0.1 sum to 0.02 when squared, 0.02/2 = 0.01, and the
        ' square root gives betaSTD = 0.1; the divisor is n, not n-2.
        For i = 0 To x.Count - 1
            betaSTD += ((polyCalc(Math.Log(x(i))) - Math.Log(y(i))) ^ 2)
        Next
        betaSTD = Math.Sqrt(betaSTD / x.Count)
    End Sub

    Public Sub ChartPlotFragility(ByRef chart1 As System.Windows.Forms.DataVisualization.Charting.Chart, ByVal name As String, ByRef pga As List(Of Double), ByRef limitstate As Double)
        ' Replaces every existing series with one black line, with the Y axis fixed to 0..1
        ' because the values are probabilities.
        chart1.Series.Clear()
        chart1.Series.Add(New System.Windows.Forms.DataVisualization.Charting.Series)
        Dim nseries = chart1.Series.Count - 1
        chart1.ChartAreas(0).AxisX.Title = "PGA [g]"
        chart1.ChartAreas(0).AxisY.Title = name
        chart1.Series(nseries).ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        chart1.Series(nseries).MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.None
        chart1.Series(nseries).Color = Color.Black
        chart1.Series(nseries).IsVisibleInLegend = True
        chart1.Series(nseries).BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        chart1.Legends(0).Enabled = False
        chart1.Series(nseries).Points.Clear()
        chart1.ChartAreas(0).AxisY.Minimum = 0
        chart1.ChartAreas(0).AxisY.Maximum = 1
        'Data
        Dim value As New List(Of Double)
        For i = 0 To pga.Count - 1
            value.Add(FragilityCalculation(pga(i),
                                                  limitstate))
            ' Each point is the probability that the fitted response at that PGA exceeds
            ' limitstate.
            chart1.Series(nseries).Points.AddXY(pga(i),
                                                FragilityCalculation(pga(i),
                                                                         limitstate))
        Next
    End Sub

    Public Sub ChartPlotDistribution(ByRef chart1 As System.Windows.Forms.DataVisualization.Charting.Chart, ByVal name As String, ByRef pga As List(Of Double), ByRef limitstate As Double)
        chart1.ChartAreas(0).AxisX.Title = "LH Samples"
        chart1.ChartAreas(0).AxisY.Title = name
        chart1.Series.Clear()

        chart1.Series.Add(New System.Windows.Forms.DataVisualization.Charting.Series)
        Dim nseries = chart1.Series.Count - 1
        'Chart
        chart1.Series(nseries).Name = "Log-Log Line"
        chart1.Series(nseries).ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        chart1.Series(nseries).MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.None
        chart1.Series(nseries).Color = Color.Black
        chart1.Series(nseries).IsVisibleInLegend = True
        chart1.Series(nseries).BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        chart1.Series(nseries).Points.Clear()
        'Data
        Dim value As New List(Of Double)
        For i = 0 To pga.Count - 1
            value.Add(Math.Exp(polyCalc(Math.Log(pga(i)))))
            ' exp(polyCalc(ln pga)) is the fitted power law e^poly(0) · pga^poly(1); pga values
            ' must be positive.
            chart1.Series(nseries).Points.AddXY(pga(i), Math.Exp(polyCalc(Math.Log(pga(i)))))
        Next

        chart1.Series.Add(New System.Windows.Forms.DataVisualization.Charting.Series)
        nseries = chart1.Series.Count - 1
        chart1.Series(nseries).Name = "Median Values"
        chart1.Series(nseries).ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        chart1.Series(nseries).MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        chart1.Series(nseries).MarkerSize = 25
        chart1.Series(nseries).MarkerColor = Color.Gray
        chart1.Series(nseries).MarkerBorderColor = Color.Black
        chart1.Series(nseries).Color = Color.Black
        chart1.Series(nseries).BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.NotSet
        chart1.Series(nseries).Points.Clear()
        chart1.Series(nseries).Points.Clear()
        ' ObservedX and ObservedY must be the same length; the points appear as gray circles
        ' joined in stored order.
        For i = 0 To ObservedX.Count - 1
            chart1.Series(nseries).Points.AddXY(ObservedX(i), ObservedY(i))
        Next

        chart1.Series.Add(New System.Windows.Forms.DataVisualization.Charting.Series)
        nseries = chart1.Series.Count - 1
        chart1.Series(nseries).Name = "RC Limit State"
        chart1.Series(nseries).ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        chart1.Series(nseries).MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.None
        chart1.Series(nseries).Color = Color.PaleVioletRed
        chart1.Series(nseries).IsVisibleInLegend = True
        chart1.Series(nseries).BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.DashDot
        chart1.Series(nseries).Points.Clear()
        ' A flat line from the first to the last pga, so pga needs at least one value or indexing
        ' fails.
        chart1.Series(nseries).Points.AddXY(pga(0), limitstate)
        chart1.Series(nseries).Points.AddXY(pga(pga.Count - 1), limitstate)
    End Sub

    Function FragilityCalculation(pga As Object, limitstate As Object)
        ' Example: when polyCalc(ln pga) equals ln(limitstate) the argument is 0 and the result is
        ' 0.5; a larger fitted response pushes it toward 1.
        Return NormalCumulativeDistributionFunction((polyCalc(Math.Log(pga)) - Math.Log(limitstate)) / betaSTD)
    End Function

    Function polyCalc(x As Object)
        Return poly(1) * x + poly(0)
    End Function

    Function NormalCumulativeDistributionFunction(x As Object)
        ' Closed-form tanh/atan approximation of the standard normal CDF; both functions are odd,
        ' so f(0) = 0.5 exactly, f(-x) = 1 - f(x), and the result tends to 0 or 1 as |x| grows.
        Return 0.5 * Math.Tanh(179 * x / 23 - 111 * Math.Atan(37 * x / 294)) + 0.5
    End Function

End Class
