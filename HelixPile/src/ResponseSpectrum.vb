' Builds and handles an acceleration response spectrum held in two parallel lists, where entry i
' of Period matches entry i of SpectralAccelerations. EurocodeSpectrum fills both lists from one
' of four soil parameter arrays, and these must be assigned before it is called. The other members
' only read the lists: they write a CSV file, add a chart series, copy the spectrum, or write and
' read it as XML.
Imports System.Xml
Imports OpenTK

Public Class ResponseSpectrum
    Public SpectralAccelerations As New List(Of Double)
    Public Period As New List(Of Double)
    Public SSRSfactor As Double
    Sub UserDefinedSpectrum()

    End Sub
    Sub EurocodeSpectrum(SoilType As Integer, SpectrumType As Integer, importanceFactor As Double)
        Period.Clear()
        SpectralAccelerations.Clear()
        'omologo da sito  http://geoberkeley.shinyapps.io/ddsApp/


        'Inputs
        Dim amax As Double
        Dim TB As Double
        Dim TC As Double
        Dim TD As Double
        ' SoilType 0 to 3 picks ParsSoilA to ParsSoilD, each read as amax, TB, TC and TD at
        ' indices 0 to 3. Any other value leaves all four at zero.
        If SoilType = 0 Then
            amax = parsSoilA(0)
            TB = parsSoilA(1)

            TD = parsSoilA(3)

            TC = parsSoilA(2)
        ElseIf SoilType = 1 Then
            amax = parsSoilB(0)
            TB = parsSoilB(1)

            TD = parsSoilB(3)

            TC = parsSoilB(2)
        ElseIf SoilType = 2 Then
            amax = parsSoilC(0)
            TB = parsSoilC(1)

            TD = parsSoilC(3)

            TC = parsSoilC(2)
        ElseIf SoilType = 3 Then
            amax = parsSoilD(0)
            TB = parsSoilD(1)

            TD = parsSoilD(3)

            TC = parsSoilD(2)

        End If


        Dim Counter As Integer


        ' This gives 61 periods from 0 to 3 in steps of 0.05.
        For Counter = 0 To 60
            Dim currentPeriod As Double
            currentPeriod = Counter * 5 / 100
            Period.Add(currentPeriod)
            ' The curve rises linearly from amax to 2.5·amax up to TB, stays flat up to TC, falls
            ' as TC/T up to TD, then falls as TC·TD/T². Each branch is scaled by 9.81. For
            ' example, amax=0.3, TB=0.15 and T=0.05 give 9.81·0.3·1.5 = 4.4145.
            If currentPeriod <= TB Then
                SpectralAccelerations.Add(9.81 * amax * (1 + currentPeriod / TB * 1.5))
            ElseIf currentPeriod <= TC Then

                SpectralAccelerations.Add(9.81 * amax * 2.5)
            ElseIf currentPeriod <= TD Then
                SpectralAccelerations.Add(9.81 * amax * 2.5 * (TC / currentPeriod))
            Else
                SpectralAccelerations.Add(9.81 * amax * 2.5 * (TC * TD / currentPeriod ^ 2))
            End If

        Next

    End Sub


    ''' <summary>
    ''' These values match the SoilType codes tested in EurocodeSpectrum.
    ''' </summary>
    Public Const typeA = 0
    Public Const typeB = 1
    Public Const typeC = 2
    Public Const typeD = 3
    Public ParsSoilA, ParsSoilB, ParsSoilC, ParsSoilD, parssoilE
    Sub exportSpectrum(url, pga)
        ' Each line holds the period and the acceleration scaled by pga, separated by a comma.
        FileOpen(1, url & "_ImportedSpectrumtoMeaster.csv", OpenMode.Output)
        For i = 0 To Period.Count - 1
            PrintLine(1, Period.Item(i) & "," & pga * SpectralAccelerations(i))


        Next

        FileClose(1)

    End Sub
    Sub chartPlot(ByRef chart1 As System.Windows.Forms.DataVisualization.Charting.Chart, ByRef factor As Double, name As String, hasdash As Boolean, color As Drawing.Color)

        ' The new series is configured through the last index, and that index is appended to its
        ' name so repeated names stay distinct. Plotted values are multiplied by SSRSfactor, which
        ' is 0 until it is set.
        chart1.Series.Add(New System.Windows.Forms.DataVisualization.Charting.Series)
        With chart1.Series(chart1.Series.Count - 1)
            .Name = name & (chart1.Series.Count - 1).ToString
            .ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
            .MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.None
            .Color = color
            If hasdash = True Then
                .BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
            Else
                .BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
            End If
            .Points.Clear()
            For i = 0 To Period.Count - 1
                .Points.AddXY(Period.Item(i), SSRSfactor * factor * SpectralAccelerations(i))

            Next
        End With

    End Sub
    Function copyme()
        Dim Spect = New ResponseSpectrum
        ' Only the two lists are copied, so the copy's SSRSfactor and soil arrays stay at their
        ' defaults.
        For i = 0 To SpectralAccelerations.Count - 1
            Spect.SpectralAccelerations.Add(SpectralAccelerations(i))
            Spect.Period.Add(Period(i))
        Next
        Return Spect
    End Function
    Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)


        ' The layout is ResponseSpectrum > Sa > Point (Count = index) > Period, Sa, and
        ' ReadFromXML reads this same layout.
        w.WriteStartElement("ResponseSpectrum")
        w.WriteStartElement("Sa")
        w.WriteAttributeString("Count", 0)
        For i = 0 To Period.Count - 1
            w.WriteStartElement("Point")
            w.WriteAttributeString("Count", i)
            w.WriteElementString("Period", Period(i))
            w.WriteElementString("Sa", SpectralAccelerations(i))
            w.WriteEndElement()
        Next
        w.WriteEndElement()
        w.WriteEndElement()
    End Sub

    Sub ReadFromXML(ByRef xL As XmlNode)
        ' Values are appended to the existing lists without clearing them first, so reading into a
        ' filled spectrum lengthens it.
        For Each x1 As XmlNode In xL.ChildNodes
            Select Case x1.LocalName
                Case "Sa"

                    Dim Count As Integer = x1.Attributes("Count").InnerText
                    For Each x2 As XmlNode In x1
                        Select Case x2.LocalName
                            Case "Point"
                                For Each point As XmlNode In x2
                                    Select Case point.LocalName
                                        Case "Period"
                                            Period.Add(point.InnerText)
                                        Case "Sa"
                                            SpectralAccelerations.Add(point.InnerText)
                                    End Select
                                Next
                        End Select
                    Next


            End Select
        Next

    End Sub


End Class
