' Holds a ground-motion selection: a list of PGA levels, one bucket of selected motions per level,
' and a response spectrum. PerformGMselectionBuckets splits the PGA range into levels, creates one
' bucket per level, then for each level exports the spectrum and calls PerformGMselection.
' PerformGMselection writes a parameter file, runs an external selector and parses its output
' table into that level's bucket. copyMe and ModifyTo copy the state into another instance, and
' WriteToXML and ReadFromXML persist it.
Imports System.Xml

Public Class GMselection
    Public SelectionCompleted As Boolean
    Public GMbuckets As List(Of GroundMotionBucket)
    Public responseSpectrum As ResponseSpectrum
    Public PgaIntervals As List(Of Double)
    Public NumberofGMsPerPga As Double
    ''' <summary>
    ''' Builds a new instance and refills its lists element by element, so the copy does not share
    ''' list objects with this one.
    ''' </summary>
    Public Function copyMe() As Object
        Dim GMsel = New GMselection
        GMsel.SelectionCompleted = SelectionCompleted
        GMsel.NumberofGMsPerPga = NumberofGMsPerPga
        For i = 0 To PgaIntervals.Count - 1
            GMsel.PgaIntervals.Add(1.0 * PgaIntervals(i))
        Next
        For i = 0 To GMbuckets.Count - 1
            GMsel.GMbuckets.Add(GMbuckets(i).copyme)
        Next
        GMsel.responseSpectrum = responseSpectrum.copyme
        Return GMsel
    End Function
    ''' <summary>
    ''' Overwrites this instance in place. The lists are cleared first so entries from the previous
    ''' state do not remain.
    ''' </summary>
    Public Sub ModifyTo(ByRef gmselection As GMselection)
        Me.SelectionCompleted = gmselection.SelectionCompleted
        Me.NumberofGMsPerPga = gmselection.NumberofGMsPerPga
        Me.PgaIntervals.Clear()
        For i = 0 To gmselection.PgaIntervals.Count - 1
            Me.PgaIntervals.Add(1.0 * gmselection.PgaIntervals(i))
        Next
        Me.GMbuckets.Clear()
        For i = 0 To gmselection.GMbuckets.Count - 1
            Me.GMbuckets.Add(gmselection.GMbuckets(i).copyme)
        Next
        Me.responseSpectrum = gmselection.responseSpectrum.copyme
    End Sub

    ''' <summary>
    ''' Produces intervals + 1 evenly spaced values that include both ends. For example, 0.1, 0.5, 4
    ''' gives 0.1, 0.2, 0.3, 0.4, 0.5.
    ''' </summary>
    Public Sub DefinePGAintervals(minPga As Double, maxPga As Double, intervals As Integer)
        PgaIntervals.Clear()
        For i = 0 To intervals
            PgaIntervals.Add(minPga + (maxPga - minPga) * i / intervals)
        Next
    End Sub
    ''' <summary>
    ''' Parameters are untyped, so they arrive as Object and are converted where they are used. One
    ''' bucket is created per PGA value, each sized by numGMs.
    ''' </summary>
    Public Sub PerformGMselectionBuckets(url, soil, minpga, maxpga, intervals, numGMs)
        Dim id = 0
        NumberofGMsPerPga = numGMs
        DefinePGAintervals(minpga, maxpga, intervals)
        For i = 0 To PgaIntervals.Count - 1
            GMbuckets.Add(New GroundMotionBucket(numGMs))
        Next
        For i = 0 To PgaIntervals.Count - 1
            ' The parameter file written by PerformGMselection does not depend on the level, so
            ' the exported spectrum is what differs between the runs of the executable.
            responseSpectrum.exportSpectrum(url, PgaIntervals(i))
            ' Passes fixed limits in this order: Mw 1 to 18, R 1 to 44, and scale 0.5 to 3.
            PerformGMselection(url, i, soil, 1, 18, 1, 44, 0.5, 3)
            For j = 0 To GMbuckets(i).GMlist.Count - 1
                ' Ids run on across buckets. With 3 motions per bucket, the first bucket gets 0 to
                ' 2 and the second gets 3 to 5.
                GMbuckets(i).GMlist(j).id = id
                id += 1
            Next
        Next
        SelectionCompleted = True
    End Sub
    Public Sub PerformGMselection(url, PgaIteration, soil, Mwmin, Mwmax, Rmin, Rmax, scalemin, scalemax)
        ' Uses file number 1. The eight values are written in a fixed order, one per line, in the
        ' Write format, which quotes strings.
        FileOpen(1, url & "\exe\input.txt", OpenMode.Output)
        Call WriteLine(1, soil)
        Call WriteLine(1, NumberofGMsPerPga)
        Call WriteLine(1, Mwmin)
        Call WriteLine(1, Mwmax)
        Call WriteLine(1, Rmin)
        Call WriteLine(1, Rmax)
        Call WriteLine(1, scalemin)
        Call WriteLine(1, scalemax)
        FileClose(1)
        Dim p As Process = Process.Start(New ProcessStartInfo() With {.FileName = url + "\exe\GMSelect.exe",
                                                                               .WorkingDirectory = url,
                                                                               .WindowStyle = ProcessWindowStyle.Hidden})
        ' Blocks until the selector exits. A non-zero exit code only shows a message, and the
        ' output file is still parsed afterwards.
        p.WaitForExit()
        Dim exitCode As Integer = p.ExitCode
        If exitCode <> 0 Then
            MsgBox("Program terminated with exit code: " & exitCode)
        End If
        Dim path As String = url + "\exe\outputGM.txt"
        Dim inputStr As System.IO.StreamReader = New System.IO.StreamReader(path)
        ' The first four rows hold names, dt, N and scale. In each row the first and last tokens
        ' are skipped, and tokens 1 to Count-2 fill motions 0 to Count-3. A row of 5 tokens
        ' therefore fills motions 0 to 2.
        Dim Str = inputStr.ReadLine
        Dim tok = Str.Split(New String() {" ", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To tok.Count - 2
            GMbuckets(PgaIteration).GMlist(i - 1).Name = tok(i)
        Next
        Str = inputStr.ReadLine
        tok = Str.Split(New String() {" ", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To tok.Count - 2
            GMbuckets(PgaIteration).GMlist(i - 1).dt = tok(i)
        Next
        Str = inputStr.ReadLine
        tok = Str.Split(New String() {" ", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To tok.Count - 2
            GMbuckets(PgaIteration).GMlist(i - 1).N = tok(i)
        Next
        Str = inputStr.ReadLine
        tok = Str.Split(New String() {" ", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
        For i = 1 To tok.Count - 2
            GMbuckets(PgaIteration).GMlist(i - 1).scale = tok(i)
        Next

        ' Each remaining row holds an abscissa, one ordinate per motion, and a final column that
        ' goes to the bucket's Mean.
        Do Until inputStr.EndOfStream
            Str = inputStr.ReadLine
            tok = Str.Split(New String() {" ", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
            ' The String to Double conversion is implicit and follows the current culture's number
            ' format.
            Dim xa As Double = tok(0)
            For i = 1 To tok.Count - 2
                GMbuckets(PgaIteration).GMlist(i - 1).addPoints(xa, tok(i))
            Next
            GMbuckets(PgaIteration).Mean.addPoints(xa, tok(tok.Count - 1))
        Loop
        inputStr.Close()
    End Sub

    ''' <summary>
    ''' Writes the buckets with their list index as ID, then the spectrum with ID 1, then every PGA
    ''' value with its index as ID.
    ''' </summary>
    Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
        w.WriteStartElement("GMselection")
        w.WriteAttributeString("ID", ID)
        w.WriteElementString("SelectionCompleted", SelectionCompleted)
        w.WriteElementString("NumberofGMsPerPga", NumberofGMsPerPga)
        w.WriteStartElement("GroundMotionBuckets")
        For i = 0 To GMbuckets.Count - 1
            GMbuckets(i).WriteToXML(w, i)
        Next
        w.WriteEndElement()
        responseSpectrum.WriteToXML(w, 1)
        w.WriteStartElement("PGAintervals")
        w.WriteAttributeString("ID", 1)
        For i = 0 To PgaIntervals.Count - 1
            w.WriteStartElement("PGA")
            w.WriteAttributeString("ID", i)
            w.WriteElementString("Value", PgaIntervals.Item(i))
            w.WriteEndElement()
        Next
        w.WriteEndElement()

        w.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Appends to the existing lists without clearing them. PGA values come from the Value children
    ''' of each GroundMotionBucket found inside GroundMotionBuckets.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As XmlNode)
        For Each x1 As XmlNode In xL.ChildNodes
            Select Case x1.LocalName
                Case "SelectionCompleted"
                    SelectionCompleted = x1.InnerText
                Case "NumberofGMsPerPga"
                    NumberofGMsPerPga = x1.InnerText
                Case "GroundMotionBuckets"
                    Dim id = x1.Attributes("ID").InnerText
                    For Each x2 As XmlNode In x1
                        Select Case x2.LocalName
                            Case "GroundMotionBucket"
                                For Each x3 As XmlNode In x2
                                    Select Case x3.LocalName
                                        Case "Value"
                                            PgaIntervals.Add(x3.InnerText)
                                    End Select
                                Next
                        End Select
                    Next
                Case "GroundMotionBucket"
                    For Each x2 As XmlNode In x1
                        ' Each child of a top-level GroundMotionBucket element becomes one bucket.
                        ' The bucket is created with size 1 and then filled by its own
                        ' ReadFromXML.
                        GMbuckets.Add(New GroundMotionBucket(1))
                        GMbuckets.Last.ReadFromXML(x2)
                    Next
                Case "ResponseSpectrum"
                    responseSpectrum.ReadFromXML(x1)
            End Select
        Next
    End Sub

End Class
