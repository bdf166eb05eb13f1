' Holds a time history as two parallel lists, Times and Multipliers, that are indexed together, so
' each copy or write walks both by the same position. The constructors and ReadFromXML fill the
' lists, and copyMe duplicates them. The write methods emit the lists as OpenSees input text.
' record and recordOpensees write separate time and value files on file number 2, then a pattern
' line to file number 1, which the caller must already have open. The recordTH methods write to a
' given StreamWriter, and recordTHvel and recordTHdisp first integrate the multipliers once or
' twice by the trapezoid rule.
Imports System.IO
Imports System.Xml

Public Class timeHistoryMultiplier
    Public name As String
    Public Multipliers As New List(Of Double)
    Public Times As New List(Of Double)

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Seeds both lists with a (0, 0) point so the history starts from rest.
    ''' </summary>
    Public Sub New(name)
        Me.name = name
        Multipliers.Add(0.0)
        Times.Add(0.0)
    End Sub
    'make sinsoidal record
    Public Sub MakeSinsoidal(ByRef dt As Double, ByRef w As Double)
        'create sinusoidal record
        name = ""
        ' Appends after any points already held, sampling sin(w·t) at t = a·dt; with dt = 0.01 and
        ' w = 2π, point a = 25 gives sin(0.5π) = 1.
        For a = 0 To NumericConstants.GetInt(45)
            Times.Add(a * dt)
            Multipliers.Add(Math.Sin(w * a * dt))
        Next
    End Sub
    ''' <summary>
    ''' Copies item by item, so later changes to m or t don't reach this instance; t must hold at
    ''' least m.Count items or Item throws.
    ''' </summary>
    Public Sub New(name As String, m As List(Of Double), t As List(Of Double))
        Me.name = name
        Me.Multipliers.Clear()
        Me.Times.Clear()
        For i = 0 To m.Count - 1
            Me.Multipliers.Add(m.Item(i))
            Me.Times.Add(t.Item(i))
        Next
    End Sub

    ''' <summary>
    ''' Builds a fresh instance and copies both lists point by point.
    ''' </summary>
    Public Function copyMe()
        Dim clone As New timeHistoryMultiplier With {.name = name}
        For i = 0 To Multipliers.Count - 1
            clone.Multipliers.Add(Multipliers.Item(i))
            clone.Times.Add(Times.Item(i))
        Next
        Return clone
    End Function
    Public Sub record(id As Integer, tclsavedir As String)
        'создаем входной файл
        FileOpen(2, tclsavedir & "forcetime_" & id & ".txt", OpenMode.Output)
        For i = 0 To Times.Count - 1
            PrintLine(2, Times(i))
        Next i
        FileClose(2)
        FileOpen(2, tclsavedir & "forceval_" & id & ".txt", OpenMode.Output)
        For i = 0 To Multipliers.Count - 1
            PrintLine(2, Multipliers(i))
        Next i
        FileClose(2)
        ' Goes to file number 1, so the caller must open it before calling and close it
        ' afterwards.
        PrintLine(1, "pattern Plain " & id & " {Series -time   -values " & id & " -factor 1}" & id & ".txt")
    End Sub
    '''<summary>
    ''' запись в файл входных данных
    '''</summary>
    '''<param name="name">Namestring necessary for creating pattern in OpenSees</param>
    '''<param name="id">This id is set to time history and consider in OpenSees 'for load in pattern'</param>
    Public Sub recordTH(ByRef name As String, ByRef id As Integer, ByRef outputfile As StreamWriter)

        ' Header line is the name, a tab, the id and a fixed factor of 1, followed by one
        ' "time<tab>value" line per point.
        outputfile.WriteLine(name & vbTab & id & " -factor " & 1)
        For j = 0 To Multipliers.Count - 1
            outputfile.WriteLine(Times(j) & vbTab & Multipliers(j))
        Next j
    End Sub
    ''' <summary>
    ''' запись в файл входных данных - перемещений
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="id"></param>
    ''' <param name="outputfile"></param>
    Public Sub recordTHdisp(ByRef name As String, ByRef id As Integer, ByRef outputfile As StreamWriter)

        outputfile.WriteLine(name & vbTab & id & "   -fact " & 1)
        Dim mad, mad2 As Double
        Dim m2 As New List(Of Double)
        mad = 0
        ' mad is the running trapezoid integral of the multipliers, and m2 keeps its value at
        ' every point for the second pass.
        For j = 0 To Multipliers.Count - 1
            If j = 0 Then
                m2.Add(0.0)
            Else
                ' With multipliers 0 and 2 at times 0 and 0.5, this gives 0 + (2 + 0)/2 · 0.5 =
                ' 0.5.
                m2.Add(mad + (Multipliers(j) + Multipliers(j - 1)) / 2 * (Times(j) - Times(j - 1)))
                mad += (Multipliers(j) + Multipliers(j - 1)) / 2 * (Times(j) - Times(j - 1))
            End If
        Next
        mad2 = 0
        For j = 0 To Multipliers.Count - 1
            If j = 0 Then
                outputfile.WriteLine(Times(j) & vbTab & 0)
            Else
                ' Integrates m2 a second time, and the first point is written as 0.
                outputfile.WriteLine(Times(j) & vbTab & mad2 + (m2(j) + m2(j - 1)) / 2 * (Times(j) - Times(j - 1)))
                mad2 += (m2(j) + m2(j - 1)) / 2 * (Times(j) - Times(j - 1))
            End If
        Next j
    End Sub
    ''' <summary>
    ''' запись в файл входных данных - скоростей
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="id"></param>
    ''' <param name="outputfile"></param>
    Public Sub recordTHvel(ByRef name As String, ByRef id As Integer, ByRef outputfile As StreamWriter)

        outputfile.WriteLine(name & vbTab & id & "   -fact " & 1)
        Dim mad As Double
        mad = 0
        For j = 0 To Multipliers.Count - 1
            If j = 0 Then
                outputfile.WriteLine(Times(j) & vbTab & 0)
            Else
                ' Single trapezoid integration of the multipliers; with the same 0 and 2 at times
                ' 0 and 0.5, this writes 0.5 at t = 0.5.
                outputfile.WriteLine(Times(j) & vbTab & mad + (Multipliers(j) + Multipliers(j - 1)) / 2 * (Times(j) - Times(j - 1)))
                mad += (Multipliers(j) + Multipliers(j - 1)) / 2 * (Times(j) - Times(j - 1))
            End If
        Next
    End Sub

    '''<summary>
    ''' запись в файл входных данных
    '''</summary>
    '''<param name="id">This id is set to time history and consider in OpenSees 'for load in pattern'</param>
    Public Sub recordOpensees(id As Integer, tclsavedir As String)
        'создаем входной файл
        FileOpen(2, tclsavedir & "forcetime_" & id & ".txt", OpenMode.Output)
        For i = 0 To Times.Count - 1
            PrintLine(2, Times(i))
        Next i
        FileClose(2)
        FileOpen(2, tclsavedir & "forceval_" & id & ".txt", OpenMode.Output)
        For i = 0 To Multipliers.Count - 1
            PrintLine(2, Multipliers(i))
        Next i
        FileClose(2)
        ' Backslashes in the directory are turned into forward slashes on both paths in the
        ' pattern line.
        PrintLine(1, "pattern UniformExcitation " & id & " 1 -accel  Series_" & tclsavedir.Replace("\", "/") & "forcetime_" & id & " -fact 1.0" & tclsavedir.Replace("\", "/") & "forceval_" & id & ".txt")
    End Sub

    Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
        x.WriteStartElement("timeHistory")
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("name", name)
        For a = 0 To Multipliers.Count - 1
            ' Each Double becomes element text through implicit conversion, which uses the current
            ' culture, as does the conversion back in ReadFromXML.
            x.WriteElementString("m", Multipliers(a))
        Next
        For a = 0 To Times.Count - 1
            x.WriteElementString("t", Times(a))
        Next
        x.WriteEndElement()

    End Sub
    Public Sub ReadFromXML(ByRef xL As XmlNode)
        ' Clearing first makes the node replace the history rather than extend it; unknown
        ' elements are skipped, and m and t are paired only by their order.
        Multipliers.Clear()
        Times.Clear()
        For Each xL1 As XmlNode In xL.ChildNodes
            Select Case xL1.LocalName
                Case "name"
                    name = xL1.InnerText
                Case "m"
                    Multipliers.Add(xL1.InnerText)
                Case "t"
                    Times.Add(xL1.InnerText)
            End Select

        Next

    End Sub


End Class
