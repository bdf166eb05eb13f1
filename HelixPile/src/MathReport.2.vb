' Turns small XML strings describing rows of fractions, roots and exponents into bitmaps, and
' optionally writes them out as JPEG files plus an HTML page that lists them. Each XML string is
' parsed by xmlMathRead into the shared mathRow, which is laid out and then measured. A bitmap is
' sized from that row, and renderMath draws the row's items onto it. The parameterless overloads
' work on the module lists mathXml and mathImg and the "tmp" folder. The other overloads take the
' caller's lists and folder. Each mathRow is overwritten by the next parse, so parse, size and
' render must run in that order for each string.
Imports System.Xml

Module MathReport
    ''' <summary>
    ''' Bitmaps produced by produceMathReport, in the order they were rendered; a string whose parse
    ''' fails adds no entry, so positions can fall out of step with mathXml.
    ''' </summary>
    Public mathImg As New List(Of Image)
    Public mathXml As New List(Of String)
    Public mathImgDump As New Bitmap(20, 20)
    ''' <summary>
    ''' Last row built by xmlMathRead; the producer loops and renderMath read it right after each
    ''' parse.
    ''' </summary>
    Public mathRow As mRow
    Public normalFont As New Font(FontFamily.GenericSerif, 20)
    Public smallFont As New Font(FontFamily.GenericSerif, 13)
    Public rootFont As New Font(FontFamily.GenericSerif, 52)

    ''' <summary>
    ''' Derives all three fonts from one font's family and size, e.g. size 12 gives small 10 and
    ''' root 32, size 20 gives small 18 and root 52; the root glyph is drawn much larger so it spans
    ''' a stacked fraction.
    ''' </summary>
    Public Sub setMathFont(ByVal fn As Font)
        Try
            Dim MyfontFam As FontFamily = fn.FontFamily
            Dim Myfontsize As Single = fn.Size
            normalFont = New Font(MyfontFam, Myfontsize)
            smallFont = New Font(MyfontFam, Myfontsize - 2)
            ' Below 14 points a smaller offset is used so the root symbol does not dwarf small
            ' text.
            If normalFont.Size < 14 Then
                rootFont = New Font(MyfontFam, Myfontsize + 20)
            Else
                rootFont = New Font(MyfontFam, Myfontsize + 32)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , "Error setting math font")
        End Try
    End Sub

    Public Sub mathClear()
    End Sub

    ''' <summary>
    ''' Queues two sample rows, each a rooted fraction, a plain "+" item and a second fraction, for
    ''' produceMathReport to render.
    ''' </summary>
    Public Sub mathReportTest()
        mathAddRow("<row><f r='1'><n><x v='55'/><e v='2'/><x v='+'/><x v='55'/></n><d><x v='sin(5x)'/></d></f><c><x v='+'/></c><f r='0'><n><x v='55'/><e v='2'/><x v='+'/><x v='55'/></n><d><x v='sin(5x)'/></d></f></row>")
        mathAddRow("<row><f r='1'><n><x v='55'/><e v='2'/><x v='+'/><x v='55'/></n><d><x v='sin(5x)'/></d></f><c><x v='+'/></c><f r='1'><n><x v='35'/><e v='2'/><x v='+'/><x v='55'/></n><d><x v='sin(5x)'/></d></f></row>")
    End Sub

    Public Sub mathAddRow(ByVal _inp As String)
        mathXml.Add(_inp)

    End Sub
    ''' <summary>
    ''' Same as the single-argument form but appends to a caller-supplied list instead of mathXml.
    ''' </summary>
    Public Sub mathAddRow(ByRef mymath As List(Of String), ByVal _inp As String)
        mymath.Add(_inp)

    End Sub

    ''' <summary>
    ''' Disposes earlier bitmaps, then for each queued string parses, measures, allocates and draws,
    ''' and finally writes everything to "tmp"; a failing string is reported and skipped, and later
    ''' images still get consecutive numbers.
    ''' </summary>
    Public Sub produceMathReport()
        FlushMathImages()
        For a = 0 To mathXml.Count - 1
            Try
                xmlMathRead(mathXml(a))
                ' Width and height are computed here and read back from w and h on the next line,
                ' so these calls must precede the Bitmap constructor.
                mathRow.getWidth()
                mathRow.getHeight()
                ' Adds margin around the row, e.g. w=200, h=60 gives a 250x80 bitmap.
                Dim bmp As New Bitmap(mathRow.w + 50, mathRow.h + 20)
                mathImg.Add(bmp)
                renderMath(mathImg.Count - 1)
            Catch ex As Exception
                ' The index shown in the message is zero-based.
                MsgBox(ex.ToString + vbCrLf + mathXml(a), , "Error: Error writing math equation " & a)
            End Try
        Next
        saveImages()
    End Sub
    ''' <summary>
    ''' Renders into the caller's list without saving files; because the list is ByRef, a Nothing
    ''' argument is replaced and the new list reaches the caller.
    ''' </summary>
    Public Sub produceMathReport(ByRef myMathXML As List(Of String), ByRef myMathImg As List(Of Image))
        FlushMathImages(myMathImg)
        ' FlushMathImages swallows the error from iterating Nothing, so the list is created here,
        ' after the flush.
        If myMathImg Is Nothing Then
            myMathImg = New List(Of Image)
        End If
        For a = 0 To myMathXML.Count - 1
            Try
                xmlMathRead(myMathXML(a).ToString)
                mathRow.getWidth()
                mathRow.getHeight()
                Dim bmp As New Bitmap(mathRow.w + 50, mathRow.h + 20)
                myMathImg.Add(bmp)
                renderMath(myMathImg.Count - 1, mathRow, myMathImg)
            Catch ex As Exception
                MsgBox(ex.ToString + vbCrLf + myMathXML(a), , "Error: Error writing math equation " & a)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Same as the two-list form, then saves the images and an HTML page named MyFname into MyDIR.
    ''' </summary>
    Public Sub produceMathReport(ByRef myMathXML As List(Of String), ByRef myMathImg As List(Of Image), ByRef MyDIR As String, ByRef MyFname As String)

        FlushMathImages(myMathImg)
        If myMathImg Is Nothing Then
            myMathImg = New List(Of Image)
        End If
        For a = 0 To myMathXML.Count - 1

            Try
                xmlMathRead(myMathXML(a).ToString)
                mathRow.getWidth()
                mathRow.getHeight()
                Dim bmp As New Bitmap(mathRow.w + 50, mathRow.h + 20)
                myMathImg.Add(bmp)
                renderMath(myMathImg.Count - 1, mathRow, myMathImg)
            Catch ex As Exception
                MsgBox(ex.ToString + vbCrLf + myMathXML(a), , "Error: Error writing math equation " & a)
            End Try
        Next
        saveImages(MyDIR, MyFname, myMathImg)
    End Sub


    ''' <summary>
    ''' Walks the XML with a forward-only reader, building mFrac items into a new mRow. Each f, c or
    ''' rt element becomes one item. Inside it, n and d select numerator or denominator, and x, s
    ''' and e add normal, subscript and exponent pieces. For the sample row, the first f receives
    ''' "55", exponent "2", "+", "55" in its numerator and "sin(5x)" in its denominator.
    ''' </summary>
    Private Sub xmlMathRead(ByVal _xmlString As Object)

        Dim reader As XmlReader = XmlReader.Create(New System.IO.StringReader(_xmlString))
        Dim curRow As mRow = Nothing
        Dim curf As mFrac = Nothing
        ' True means pieces go to the numerator; it starts True so a c element with bare x
        ' children fills its numerator.
        Dim NumricLevel As Boolean = True

        While reader.Read()
            Select Case reader.NodeType
                Case XmlNodeType.Element
                Case XmlNodeType.EndElement
            End Select

            ' Self-closing x, s and e elements report only a start node, so each adds its piece
            ' once; containers such as row and f report both start and end, which drives the Else
            ' branches.
            If reader.Name = "row" Then
                If reader.NodeType = XmlNodeType.Element Then
                    curRow = New mRow
                Else
                    ' The row becomes visible to callers only when its end tag is read.
                    mathRow = curRow
                End If
            ElseIf reader.Name = "rt" Then
                If reader.NodeType = XmlNodeType.Element Then
                    curf = New mFrac
                    NumricLevel = True
                    curf.num.setRoot()
                Else
                    curRow.el.Add(curf)
                End If
            ElseIf reader.Name = "c" Then
                If reader.NodeType = XmlNodeType.Element Then
                    curf = New mFrac
                    NumricLevel = True
                Else
                    curRow.el.Add(curf)
                End If
            ElseIf reader.Name = "f" Then
                If reader.NodeType = XmlNodeType.Element Then
                    curf = New mFrac
                    ' reader(0) is the first attribute, r in the samples: 1 roots the whole
                    ' fraction, 2 only the numerator, 3 only the denominator, and anything else
                    ' leaves it unrooted.
                    If reader(0) = "1" Then
                        curf.root = True
                    ElseIf reader(0) = "2" Then
                        curf.num.setRoot()
                    ElseIf reader(0) = "3" Then
                        curf.den.setRoot()
                    End If
                    ' Marks the item as a stacked fraction so renderMath draws its denominator and
                    ' bar.
                    curf.simple = False
                Else
                    curRow.el.Add(curf)
                End If
            ElseIf reader.Name = "d" Then
                If reader.NodeType = XmlNodeType.Element Then
                    NumricLevel = False
                Else
                    ' Closing d switches back to the numerator, so each fraction expects n before
                    ' d.
                    NumricLevel = True
                End If
            ElseIf reader.Name = "n" Then
                If reader.NodeType = XmlNodeType.Element Then
                    NumricLevel = True
                Else
                    NumricLevel = False
                End If
            ElseIf reader.Name = "x" Then
                If NumricLevel Then
                    curf.num.addNorm(reader(0))
                Else
                    curf.den.addNorm(reader(0))

                End If
            ElseIf reader.Name = "s" Then
                If NumricLevel Then
                    curf.num.addSub(reader(0))
                Else
                    curf.den.addSub(reader(0))
                End If
            ElseIf reader.Name = "e" Then
                If NumricLevel Then
                    curf.num.addExp(reader(0))
                Else
                    curf.den.addExp(reader(0))
                End If
            End If
        End While
        ' Lays out positions for the parsed row; renderMath relies on the origins and sizes set
        ' here.
        mathRow.arrange()
    End Sub
    ''' <summary>
    ''' Draws mathRow onto mathImg(indx), which must already exist and be large enough; the other
    ''' overload does the same for a given row and list.
    ''' </summary>
    Public Sub renderMath(ByVal indx As Integer)
        Dim g As Graphics = Graphics.FromImage(mathImg(indx))
        g.Clear(Color.White)
        ' VersionDemo switches the background to light cyan in place of white.
        If VersionDemo Then
            g.Clear(Color.LightCyan)
        End If
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        For a = 0 To mathRow.el.Count - 1
            Dim item As mFrac = mathRow.el(a)
            If item.root Then
                ' A rooted fraction draws its root glyph first, then a 2-pixel overbar starting 7
                ' pixels left of the fraction's middle point so it meets the glyph.
                g.DrawString(item.rt.meat, item.rt.fnt, Brushes.Black, item.rt.origin.X, item.rt.origin.Y)
                g.FillRectangle(Brushes.Black, item.middle.X - 7, item.origin.Y - 1, item.w + 7, 2)
            End If
            ' Pieces are typed as Object and their meat, fnt and origin members are resolved
            ' late-bound, so any piece type with those members works.
            For Each tou As Object In item.num.el
                g.DrawString(tou.meat, tou.fnt, Brushes.Black, tou.origin.X, tou.origin.Y)
            Next
            If item.num.root Then
                ' A rooted numerator gets a 1-pixel bar from rpoint, shortened by rcap so it does
                ' not run past the numerator's width.
                g.FillRectangle(Brushes.Black, item.num.rpoint.X, item.num.rpoint.Y, item.num.w - item.num.rcap, 1)
            End If
            If Not item.simple Then
                For Each tou As Object In item.den.el
                    g.DrawString(tou.meat, tou.fnt, Brushes.Black, tou.origin.X, tou.origin.Y)
                Next
                If item.den.root Then
                    g.FillRectangle(Brushes.Black, item.den.rpoint.X, item.den.rpoint.Y, item.den.w - item.den.rcap, 1)

                End If
                ' The 2-pixel fraction bar spans the full item width at the middle point.
                g.FillRectangle(Brushes.Black, item.middle.X, item.middle.Y, item.w, 2)
            End If
        Next
        ' The Graphics is released after each image; the bitmap itself stays in the list until
        ' flushed.
        g.Dispose()
    End Sub
    Public Sub renderMath(ByVal indx As Integer, ByRef MyMathRow As mRow, ByRef MyMathImg As List(Of Image))
        Dim g As Graphics = Graphics.FromImage(MyMathImg(indx))
        g.Clear(Color.White)
        If VersionDemo Then
            g.Clear(Color.LightCyan)
        End If
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        For a = 0 To MyMathRow.el.Count - 1
            Dim item As mFrac = MyMathRow.el(a)
            If item.root Then
                g.DrawString(item.rt.meat, item.rt.fnt, Brushes.Black, item.rt.origin.X, item.rt.origin.Y)
                g.FillRectangle(Brushes.Black, item.middle.X - 7, item.origin.Y - 1, item.w + 7, 2)
            End If
            For Each tou As Object In item.num.el
                g.DrawString(tou.meat, tou.fnt, Brushes.Black, tou.origin.X, tou.origin.Y)
            Next
            If item.num.root Then
                g.FillRectangle(Brushes.Black, item.num.rpoint.X, item.num.rpoint.Y, item.num.w - item.num.rcap, 1)
            End If
            If Not item.simple Then
                For Each tou As Object In item.den.el
                    g.DrawString(tou.meat, tou.fnt, Brushes.Black, tou.origin.X, tou.origin.Y)
                Next
                If item.den.root Then
                    g.FillRectangle(Brushes.Black, item.den.rpoint.X, item.den.rpoint.Y, item.den.w - item.den.rcap, 1)

                End If
                g.FillRectangle(Brushes.Black, item.middle.X, item.middle.Y, item.w, 2)
            End If
        Next
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Frees GDI resources of previous bitmaps before the list is emptied and reused.
    ''' </summary>
    Public Sub FlushMathImages()
        For Each obj In mathImg
            obj.Dispose()
        Next
        mathImg.Clear()
    End Sub
    ''' <summary>
    ''' Any error, including a Nothing list, is ignored, so callers must still check for Nothing
    ''' afterwards.
    ''' </summary>
    Public Sub FlushMathImages(ByRef MyImg As List(Of Image))
        Try
            For Each obj In MyImg
                obj.Dispose()
            Next
            MyImg.Clear()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Empties or creates "tmp" under the current working directory, saves each image as 1.jpg,
    ''' 2.jpg… at quality 100, and writes calc.html referencing them by relative name.
    ''' </summary>
    Public Sub saveImages()
        If IO.Directory.Exists("tmp") Then
            For Each tmpfile In New IO.DirectoryInfo("tmp").GetFiles
                tmpfile.Delete()
            Next

        Else
            IO.Directory.CreateDirectory("tmp")
        End If
        Dim intro As String = "<html><head><title>calculations</title></head><body>"
        Dim myEncoder As System.Drawing.Imaging.Encoder
        Dim myEncoderParameters As System.Drawing.Imaging.EncoderParameters
        Dim myEncoderParameter As System.Drawing.Imaging.EncoderParameter
        Dim jpegCodec As Imaging.ImageCodecInfo
        Dim indx As Integer = 0
        myEncoder = System.Drawing.Imaging.Encoder.Quality
        myEncoderParameters = New System.Drawing.Imaging.EncoderParameters(1)
        myEncoderParameter = New System.Drawing.Imaging.EncoderParameter(myEncoder, 100)
        ' Returns Nothing if no codec matches JPEG.
        jpegCodec = GetEncoder(Imaging.ImageFormat.Jpeg)
        myEncoderParameters.Param(0) = myEncoderParameter

        For Each Mitem In mathImg
            indx += 1
            ' Numbering starts at 1 because indx is incremented before use.
            Mitem.Save("tmp/" & indx & ".jpg", jpegCodec, myEncoderParameters)
            intro += "<img src='" & indx & ".jpg' /><br/>"

        Next
        intro += "</body></html>"

        ' Opening with append False creates or truncates the page.
        Dim objWriter As New System.IO.StreamWriter("tmp/calc.html", False)
        If IO.File.Exists("tmp/calc.html") Then
            objWriter.WriteLine(intro)
            objWriter.Close()
        Else
            MkDir("tmp/calc.html")
            objWriter.WriteLine(intro)
            objWriter.Close()
        End If
    End Sub
    ''' <summary>
    ''' MyDIR is joined to file names by plain concatenation, so it must end with a path separator,
    ''' e.g. "out\" gives "out\1.jpg"; existing files there are deleted first.
    ''' </summary>
    Public Sub saveImages(ByVal MyDIR As String, ByRef MyFname As String, ByRef MyMathImg As List(Of Image))

        If My.Computer.FileSystem.DirectoryExists(MyDIR) Then
            For Each tmpfile In New IO.DirectoryInfo(MyDIR).GetFiles
                tmpfile.Delete()
            Next

        Else
            My.Computer.FileSystem.CreateDirectory(MyDIR)
        End If
        Dim intro As String = "<html><head><title>calculations</title></head><body>"
        Dim indx As Integer = 0

        For Each Mitem In MyMathImg
            indx += 1
            ' Uses the default JPEG encoder settings, unlike the quality-100 setting of the
            ' parameterless overload.
            Mitem.Save(MyDIR & indx & ".jpg", Imaging.ImageFormat.Jpeg)
            intro += "<img src='" & indx & ".jpg' /><br/>"

        Next
        intro += "</body></html>"

        Dim objWriter As New System.IO.StreamWriter(MyDIR & MyFname, False)
        If My.Computer.FileSystem.FileExists(MyDIR & MyFname) Then
            objWriter.WriteLine(intro)
            objWriter.Close()
        Else
            MkDir(MyDIR & MyFname)
            objWriter.WriteLine(intro)
            objWriter.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns the first installed codec whose format ID matches the requested format's GUID, or
    ''' Nothing when none matches.
    ''' </summary>
    Private Function GetEncoder(ByVal format As Imaging.ImageFormat) As Imaging.ImageCodecInfo
        Dim codecs As Imaging.ImageCodecInfo() = Imaging.ImageCodecInfo.GetImageDecoders()
        Dim codec As Imaging.ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next codec
        Return Nothing

    End Function
End Module
