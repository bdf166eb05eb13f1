' Stores a complex-valued function sampled over frequency and plots it on a Windows Forms chart.
' ImpedanceFunction keeps real parts, imaginary parts and frequencies in three parallel lists.
' AddPoint and clear keep those lists the same length. PlotInChart reads them back by shared index
' into two new series, one per part, up to frequency 1000. SectionGraphicsStorageLORNETIA is a
' separate holder for section mesh arrays with fill, side and wire index lists.
Imports System
Imports System.Numerics
Imports System.Windows.Forms.DataVisualization.Charting
Imports DeepEx2
Imports ZedGraph

Public Class SectionGraphicsStorageLORNETIA

    Public Sectionvertices As Single()
    Public Sectioncolors As Single()
    ''' <summary>
    ''' 16-bit index arrays, the same width as GraphicsObjectLORNETIA uses.
    ''' </summary>
    Public Sectionindices As Short()
    Public SideIndices As Short()

    Public Wirecolors As Single()
    Public Wireindices As Short()
    Public WireSideIndices As Short()

    Public renderingstyle As Integer = 0

End Class
Public Class ImpedanceFunction
    ''' <summary>
    ''' Parallel to ImaginaryValues and Frequency: entry i of each list describes the same sample,
    ''' and PlotInChart relies on that.
    ''' </summary>
    Public RealValues As New List(Of Double)
    Public ImaginaryValues As New List(Of Double)
    Public Frequency As New List(Of Double)

    Public name As String

    Public Sub New(ByVal Name)
        Me.name = Name
    End Sub

    Public Sub clear()
        RealValues.Clear()
        ImaginaryValues.Clear()
        Frequency.Clear()

    End Sub

    ''' <summary>
    ''' The parameters are untyped, so each value is converted to Double as it is added. If
    ''' converting imag or freq fails, the lists already appended stay one entry longer than the
    ''' rest.
    ''' </summary>
    Public Sub AddPoint(ByVal freq, ByVal real, ByVal imag)

        RealValues.Add(real)
        ImaginaryValues.Add(imag)
        Frequency.Add(freq)

    End Sub

    ''' <summary>
    ''' Each call appends two new series, name &amp; "Re" and name &amp; "Im", without removing
    ''' earlier ones; the name parameter, not the name field, labels them. WithLines gives dashed
    ''' lines without markers, otherwise solid lines with circle markers.
    ''' </summary>
    Public Sub PlotInChart(ByRef Chart1 As DataVisualization.Charting.Chart, ByVal WithLines As Boolean, ByVal name As String)

        If WithLines = True Then


            Chart1.Series.Add(New Series)
            Dim seriesID As Integer = Chart1.Series.Count - 1
            Chart1.Series(seriesID).Name = name & "Re"
            Chart1.Series(seriesID).ChartType = SeriesChartType.Line
            Chart1.Series(seriesID).MarkerStyle = MarkerStyle.None
            ' In both styles the real part is black and the imaginary part light gray.
            Chart1.Series(seriesID).Color = Color.Black
            Chart1.Series(seriesID).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
            Chart1.Series(seriesID).Points.Clear()

            ' Stops at the first frequency above 1000, so it assumes ascending frequencies: for
            ' 10, 500, 1200, 800 only 10 and 500 are plotted.
            For i = 0 To Frequency.Count - 1 Step 1
                If Frequency(i) > 1000 Then
                    Exit For
                End If
                Chart1.Series(seriesID).Points.AddXY(Frequency(i), RealValues(i))
            Next

            Chart1.Series.Add(New Series)
            seriesID = Chart1.Series.Count - 1
            Chart1.Series(seriesID).Name = name & "Im"
            Chart1.Series(seriesID).ChartType = SeriesChartType.Line
            Chart1.Series(seriesID).MarkerStyle = MarkerStyle.None
            Chart1.Series(seriesID).Color = Color.LightGray
            Chart1.Series(seriesID).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
            Chart1.Series(seriesID).Points.Clear()

            For i = 0 To Frequency.Count - 1 Step 1
                If Frequency(i) > 1000 Then
                    Exit For
                End If
                Chart1.Series(seriesID).Points.AddXY(Frequency(i), ImaginaryValues(i))
            Next


        Else
            Chart1.Series.Add(New Series)
            Dim seriesID As Integer = Chart1.Series.Count - 1
            Chart1.Series(seriesID).Name = name & "Re"
            Chart1.Series(seriesID).ChartType = SeriesChartType.Line
            Chart1.Series(seriesID).MarkerStyle = MarkerStyle.Circle
            ' MarkerSize is an integer property, so 5.3 is converted to 5.
            Chart1.Series(seriesID).MarkerSize = 5.3
            Chart1.Series(seriesID).MarkerColor = Color.Black
            Chart1.Series(seriesID).MarkerBorderColor = Color.Black
            Chart1.Series(seriesID).Color = Color.Black
            Chart1.Series(seriesID).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.NotSet
            Chart1.Series(seriesID).Points.Clear()

            For i = 0 To Frequency.Count - 1 Step 1
                If Frequency(i) > 1000 Then
                    Exit For
                End If
                Chart1.Series(seriesID).Points.AddXY(Frequency(i), RealValues(i))
            Next

            Chart1.Series.Add(New Series)
            seriesID = Chart1.Series.Count - 1
            Chart1.Series(seriesID).Name = name & "Im"
            Chart1.Series(seriesID).ChartType = SeriesChartType.Line
            Chart1.Series(seriesID).MarkerStyle = MarkerStyle.Circle
            Chart1.Series(seriesID).MarkerSize = 5.3
            Chart1.Series(seriesID).MarkerColor = Color.LightGray
            ' Imaginary markers keep a black border around their light gray fill.
            Chart1.Series(seriesID).MarkerBorderColor = Color.Black
            Chart1.Series(seriesID).Color = Color.LightGray
            Chart1.Series(seriesID).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.NotSet
            Chart1.Series(seriesID).Points.Clear()

            For i = 0 To Frequency.Count - 1 Step 1
                If Frequency(i) > 1000 Then
                    Exit For
                End If
                Chart1.Series(seriesID).Points.AddXY(Frequency(i), ImaginaryValues(i))
            Next


        End If

    End Sub

End Class
