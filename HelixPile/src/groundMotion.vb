' Holds one ground motion record as two pairs of parallel lists: a spectrum (Period with Pga) and
' a time history (time with ag). It also holds scalar settings and can copy itself, plot either
' pair into a Chart, and save the spectrum to XML and load it back. ReadNGAdatabase builds the
' time history from a text file and needs dt to be set first. GroundMotionBucket keeps a list of
' records plus a separate Mean record and passes copying, plotting and XML work on to each of
' them.
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting

Public Class groundMotion
    ''' <summary>
    ''' Period and Pga share an index; addPoints and every reader append to both so their counts
    ''' stay equal.
    ''' </summary>
    Public Period As New List(Of Double)
    Public Pga As New List(Of Double)
    Public scale As Double
    Public id As Double
    ''' <summary>
    ''' An integer code that getName splits into an event number and a component code.
    ''' </summary>
    Public Name As Integer
    Public FileName As String
    Public Sub addPoints(periodValue, pgaValue)
        Period.Add(periodValue)
        Pga.Add(pgaValue)
    End Sub
    Public dt As Double
    Public N As Integer
    ''' <summary>
    ''' time and ag share an index; time(i) is the moment of sample ag(i).
    ''' </summary>
    Public time As New List(Of Double)
    Public ag As New List(Of Double)
    ''' <summary>
    ''' Returns a new record whose lists hold the same values; it reads time at each index of ag, so
    ''' time must be at least as long as ag.
    ''' </summary>
    Function copyme()
        Dim newg As New groundMotion
        newg.id = Me.id
        newg.Name = Me.Name
        newg.scale = Me.scale
        newg.FileName = Me.FileName
        newg.dt = Me.dt
        newg.N = Me.N

        For i = 0 To Me.Period.Count - 1
            newg.Period.Add(Me.Period(i) * 1.0)
            newg.Pga.Add(Me.Pga(i) * 1.0)
        Next

        For i = 0 To Me.ag.Count - 1
            newg.ag.Add(Me.ag(i) * 1.0)
            newg.time.Add(Me.time(i) * 1.0)
        Next

        Return newg
    End Function
    ''' <summary>
    ''' Appends to GM's lists without clearing them, so a GM that already has points ends up holding
    ''' both sets; pass a fresh object for an exact copy.
    ''' </summary>
    Public Sub copyme(ByRef GM As groundMotion)
        GM.id = Me.id
        GM.Name = Me.Name
        GM.scale = Me.scale
        GM.FileName = Me.FileName
        GM.dt = Me.dt
        GM.N = Me.N

        For i = 0 To Me.Period.Count - 1
            GM.Period.Add(Me.Period(i) * 1.0)
            GM.Pga.Add(Me.Pga(i) * 1.0)
        Next
        For i = 0 To Me.ag.Count - 1
            GM.ag.Add(Me.ag(i) * 1.0)
            GM.time.Add(Me.time(i) * 1.0)
        Next
    End Sub

    ''' <summary>
    ''' Clears the time history and rebuilds it from the file.
    ''' </summary>
    Public Sub ReadNGAdatabase(path As String)
        Me.ag.Clear()
        Me.time.Clear()
        Dim objReader As New StreamReader(path)
        Dim arrText() As String
        Dim lines As String
        ' t starts at zero and grows by dt per sample, not per line, so with dt = 0.01 the fifth
        ' value on the file is stamped 0.04; with dt left at 0 every sample gets time 0.
        Dim t As Double = 0
        Do While Not objReader.EndOfStream
            lines = objReader.ReadLine
            Dim sep(2) As String
            sep(0) = " "
            sep(1) = vbTab
            ' Spaces and tabs both split values, and empty entries are dropped, so several values
            ' per line or runs of spaces still give one sample per number; CDbl throws on any
            ' token that is not numeric.
            arrText = lines.Split(sep, StringSplitOptions.RemoveEmptyEntries)

            For i = 0 To arrText.GetUpperBound(0)
                Me.ag.Add(CDbl(arrText(i)))
                Me.time.Add(t)
                t = t + Me.dt
            Next
        Loop
        objReader.Dispose()
    End Sub
    Public Sub chartPlot(ByRef chart1 As Chart, name As String, hasdash As Boolean, color As System.Drawing.Color, visiblelegend As Boolean)
        Dim ch_i As Integer

        chart1.Series.Add(New Series)
        ch_i = chart1.Series.Count - 1
        ' Appending the new series index keeps names unique when the same name is passed for
        ' several records.
        chart1.Series(ch_i).Name = name & ch_i
        chart1.Series(ch_i).ChartType = SeriesChartType.FastPoint
        chart1.Series(ch_i).MarkerStyle = MarkerStyle.None
        chart1.Series(ch_i).Color = color
        If visiblelegend = False Then chart1.Series(ch_i).IsVisibleInLegend = False
        ' hasdash True gives a solid border style and False gives a dotted one.
        If hasdash Then
            chart1.Series(ch_i).BorderDashStyle = ChartDashStyle.Solid
        Else
            chart1.Series(ch_i).BorderDashStyle = ChartDashStyle.Dot
        End If
        chart1.Series(ch_i).Points.Clear()
        For ipn = 1 To Me.Period.Count - 1
            chart1.Series(ch_i).Points.AddXY(Me.Period(ipn), Pga(ipn))
        Next
    End Sub
    Public Sub chartplotTH(ByRef chart1 As Chart, name As String, hasdash As Boolean, color As System.Drawing.Color, visiblelegend As Boolean)
        Dim ch_i As Integer

        chart1.Series.Add(New Series)
        ch_i = chart1.Series.Count - 1
        chart1.Series(ch_i).Name = name & ch_i
        chart1.Series(ch_i).ChartType = SeriesChartType.FastPoint
        chart1.Series(ch_i).MarkerStyle = MarkerStyle.None
        chart1.Series(ch_i).Color = color
        If visiblelegend = False Then chart1.Series(ch_i).IsVisibleInLegend = False
        If hasdash Then
            chart1.Series(ch_i).BorderDashStyle = ChartDashStyle.Solid
        Else
            chart1.Series(ch_i).BorderDashStyle = ChartDashStyle.Dot
        End If
        chart1.Series(ch_i).Points.Clear()
        For ipn = 1 To Me.time.Count - 1
            chart1.Series(ch_i).Points.AddXY(Me.time(ipn), ag(ipn))
        Next
    End Sub
    Public Function getName()
        Dim Magnitude As String = ""
        ' The last six digits are subtracted out before rounding. For example, 2000045 gives
        ' 20.00045 - 0.00045 = 20, so EQ is 20 and Comp is 45, and the result is "20 X".
        Dim EQ As Integer = CInt((Me.Name / 100000) - ((Me.Name Mod 1000000) / 100000))
        Dim Comp As Integer = Me.Name Mod 1000000
        ' Only the component codes 45 and 41 yield a label; any other code shows a message box and
        ' returns an empty string.
        Select Case Comp
            Case 45
                Magnitude = EQ & " X"
            Case 41
                Magnitude = EQ & " Y"
            Case Else
                MsgBox("error")
        End Select
        Return Magnitude
    End Function
    ''' <summary>
    ''' Writes the scalars and the spectrum pairs only; FileName, time and ag are not saved, so a
    ''' reload restores the spectrum but no time history.
    ''' </summary>
    Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
        w.WriteStartElement("groundMotions")
        w.WriteAttributeString("classID", ID)
        w.WriteElementString("scale", scale)
        w.WriteElementString("id", Me.id)
        w.WriteElementString("Name", Me.Name)
        w.WriteElementString("dt", Me.dt)
        w.WriteElementString("N", Me.N)
        w.WriteStartElement("Spectrum")
        w.WriteAttributeString("classID", 0)
        For i = 0 To Me.Period.Count - 1
            w.WriteStartElement("oneElement")
            ' Each spectrum element is tagged with its list index; ReadFromXML ignores this tag
            ' and relies on document order.
            w.WriteAttributeString("classID", i)
            w.WriteElementString("period", Me.Period(i))
            w.WriteElementString("pga", Me.Pga(i))
            w.WriteEndElement()
        Next
        w.WriteEndElement()
        w.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Numeric fields take the node text through implicit conversion, so non-numeric text throws.
    ''' Spectrum values are appended to the existing Pga and Period lists rather than replacing
    ''' them.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
        For Each x1 As System.Xml.XmlNode In xL.ChildNodes
            Select Case x1.LocalName
                Case "scale"
                    Me.scale = x1.InnerText
                Case "id"
                    Me.id = x1.InnerText
                Case "Name"
                    Me.Name = x1.InnerText
                Case "dt"
                    Me.dt = x1.InnerText
                Case "N"
                    Me.N = x1.InnerText
                Case "Spectrum"

                    Dim ID = x1.Attributes("classID").InnerText
                    For Each xL2 In x1
                        Select Case xL2.LocalName
                            Case "oneElement"
                                For Each x2 In xL2
                                    Select Case x2.LocalName
                                        Case "pga"
                                            Me.Pga.Add(x2.InnerText)
                                        Case "period"
                                            Me.Period.Add(x2.InnerText)
                                    End Select
                                Next


                        End Select
                    Next

            End Select
        Next
    End Sub
End Class
Public Class GroundMotionBucket
    Public GMlist As New List(Of groundMotion)
    Public Mean As New groundMotion
    ''' <summary>
    ''' Fills the list with GMnumber empty records, so a bucket can be indexed right after it is
    ''' built.
    ''' </summary>
    Public Sub New(GMnumber As Integer)
        Me.GMlist.Clear()
        For ig = 1 To GMnumber
            Me.GMlist.Add(New groundMotion)
        Next
    End Sub
    ''' <summary>
    ''' Mean is drawn first in dark red with a legend entry, then the list members in light gray
    ''' without one.
    ''' </summary>
    Public Sub PlotInChart(chart1)
        Me.Mean.chartPlot(chart1, "Spectrum_mean", True, System.Drawing.Color.DarkRed, True)

        For ig = 1 To Me.GMlist.Count - 1
            GMlist(ig).chartPlot(chart1, "Spectrum_g", False, System.Drawing.Color.LightGray, False)
        Next
    End Sub
    Public Function copyme()
        ' Built with zero members, so the list ends up holding only the copies added below.
        Dim newGBS As New GroundMotionBucket(0)

        For ig = 0 To Me.GMlist.Count - 1
            newGBS.GMlist.Add(Me.GMlist(ig).copyme)
        Next
        newGBS.Mean = Me.Mean.copyme

        Return newGBS
    End Function

    Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
        w.WriteStartElement("GroundMotionBucket")
        w.WriteAttributeString("classID", ID)
        w.WriteStartElement("GroundMotionList")
        For ig = 0 To GMlist.Count - 1
            ' Each member's list position becomes its classID attribute.
            Me.GMlist(ig).WriteToXML(w, ig)
        Next
        w.WriteEndElement()
        w.WriteStartElement("Mean")
        Me.Mean.WriteToXML(w, 0)
        w.WriteEndElement()

        w.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Every child of GroundMotionList becomes a new record appended after any records already
    ''' present, such as the placeholders made by New. Each child under Mean is read into the same
    ''' Mean object, and WriteToXML writes exactly one.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)

        For Each x1 As System.Xml.XmlNode In xL.ChildNodes
            Select Case x1.LocalName
                Case "GroundMotionList"
                    For Each xL2 In x1
                        Dim GM As New groundMotion
                        Me.GMlist.Add(GM)
                        Me.GMlist(Me.GMlist.Count - 1).ReadFromXML(xL2)
                    Next
                Case "Mean"
                    For Each xL2 In x1
                        Me.Mean.ReadFromXML(xL2)
                    Next
            End Select
        Next

    End Sub
End Class
