Imports System.Xml
Imports System.Drawing.Imaging

Partial Module MathReport

    ''' <summary>
    ''' Holds the row built by the latest xmlMathRead call. Callers measure it and the one-argument
    ''' renderMath draws it, so each source must be parsed before it is sized and drawn.
    ''' </summary>
    Public CurrentRow As HelixPile.mRow
    ''' <summary>
    ''' Filled by the parameterless produceMathReport. A bitmap is added only after its source
    ''' parses and is measured, and FlushMathImages empties the list at the start of each report.
    ''' </summary>
    Public RenderedImages As New List(Of System.Drawing.Image)
    ''' <summary>
    ''' MathML strings queued by the one-argument mathAddRow. They are processed in list order, and
    ''' the position of each source becomes its image number.
    ''' </summary>
    Public MathSources As New List(Of String)

    ''' <summary>
    ''' Both sides come from the same resource value, so this bitmap is square. The same value also
    ''' serves as the vertical padding in produceMathReport.
    ''' </summary>
    Public BlankImage As New System.Drawing.Bitmap(BinaryResources.GetInt(42), BinaryResources.GetInt(42))
    ''' <summary>
    ''' The three default fonts share the generic serif family and take their sizes from resource
    ''' lookups. setMathFont later replaces all three from one font.
    ''' </summary>
    Public NormalFont As New System.Drawing.Font(System.Drawing.FontFamily.GenericSerif, BinaryResources.GetFloat(17))
    Public SmallFont As New System.Drawing.Font(System.Drawing.FontFamily.GenericSerif, BinaryResources.GetFloat(11))
    Public LargeFont As New System.Drawing.Font(System.Drawing.FontFamily.GenericSerif, BinaryResources.GetFloat(36))

    ''' <summary>
    ''' Only the family and size of mfont are kept, so the new fonts use the default Regular style.
    ''' Small is the size minus a resource offset. Large is the size plus one of two resource
    ''' offsets, chosen by comparing the size with a resource threshold.
    ''' </summary>
    Public Sub setMathFont(ByVal mfont As System.Drawing.Font)
        Try
            Dim myFamily As System.Drawing.FontFamily = mfont.FontFamily
            Dim mySize As Single = mfont.Size

            NormalFont = New System.Drawing.Font(myFamily, mySize)
            ' If mySize minus the offset is zero or less, the Font constructor throws. NormalFont
            ' has already been replaced at that point, while SmallFont and LargeFont keep their
            ' earlier values.
            SmallFont = New System.Drawing.Font(myFamily, mySize - BinaryResources.GetFloat(2))
            ' NormalFont.Size equals mySize here, so the test picks the boost from the caller's
            ' size alone.
            If NormalFont.Size < BinaryResources.GetFloat(18) Then
                LargeFont = New System.Drawing.Font(myFamily, mySize + BinaryResources.GetFloat(17))
            Else
                LargeFont = New System.Drawing.Font(myFamily, mySize + BinaryResources.GetFloat(37))
            End If
        Catch ex As Exception
            ' Failures are only shown to the user and never rethrown, so a caller cannot tell
            ' whether the fonts changed.
            MsgBox(ex.ToString, vbOKOnly, "Error Font Set To Math")
        End Try


    End Sub

    Public Sub mathClear()
    End Sub
    ''' <summary>
    ''' Queues two nearly identical MathML samples into MathSources without rendering them.
    ''' produceMathReport must run afterwards to draw and save them.
    ''' </summary>
    Public Sub mathReportTest()
        mathAddRow("xml version=""1.0"" encoding=""utf-16""?  <math>    <mrow>      <mi>F-Ra</mi>      <mfrac>        <mrow>          <mrow>            <mi>V</mi>            <mo>=</mo>          </mrow>          <mfrac simple = ""true"">            <mn>1</mn>            <mn>n</mn>          </mfrac>          <mi>R</mi>          <msup>            <mrow>              <mrow>                <mi>H</mi>                <mo>.</mo>              </mrow>              <mfrac>                <mn>2</mn>                <mn>3</mn>              </mfrac>            </mrow>            <mrow>              <mrow/>              <mrow/>            </mrow>          </msup>          <mi>S</mi>          <msup>            <mrow>              <mi>Iv</mi>            </mrow>            <mrow>              <mfrac>                <mn>1</mn>                <mn>2</mn>              </mfrac>            </mrow>          </msup>        </mrow>        <mn>60</mn>      </mfrac>      <mo>=</mo>      <mfrac>        <mrow>          <mrow>            <mi>R</mi>            <mo>=</mo>          </mrow>          <mi>A</mi>          <mo>/</mo>          <mi>P</mi>        </mrow>        <mn>25</mn>      </mfrac>    </mrow>    <mrow/>    <mrow>      <mn>27</mn>      <mo>+</mo>      <mn>17</mn>      <mo>=</mo>      <mn>44</mn>    </mrow>    <mrow>      <mfrac>        <mi>A</mi>        <mi>p</mi>      </mfrac>      <mo>=</mo>      <mo>-</mo>      <mn>5</mn>    </mrow>  </math> ")
        mathAddRow("<math>    <mrow>      <mi>F-Ra</mi>      <mfrac>        <mrow>          <mrow>            <mi>V</mi>            <mo>=</mo>          </mrow>          <mfrac simple=""true"">            <mn>1</mn>            <mn>n</mn>          </mfrac>          <mi>R</mi>          <msup>            <mrow>              <mrow>                <mi>H</mi>                <mo>.</mo>              </mrow>              <mfrac>                <mn>2</mn>                <mn>3</mn>              </mfrac>            </mrow>            <mrow>              <mrow/>              <mrow/>            </mrow>          </msup>          <mi>S</mi>          <msup>            <mrow>              <mi>Iv</mi>            </mrow>            <mrow>              <mfrac>                <mn>1</mn>                <mn>2</mn>              </mfrac>            </mrow>          </msup>        </mrow>        <mn>60</mn>      </mfrac>      <mo>=</mo>      <mfrac>        <mrow>          <mrow>            <mi>R</mi>            <mo>=</mo>          </mrow>          <mi>A</mi>          <mo>/</mo>          <mi>P</mi>        </mrow>        <mn>25</mn>      </mfrac>    </mrow>    <mrow/>    <mrow>      <mn>27</mn>      <mo>+</mo>      <mn>17</mn>      <mo>=</mo>      <mn>44</mn>    </mrow>    <mrow>      <mfrac>        <mi>A</mi>        <mi>p</mi>      </mfrac>      <mo>=</mo>      <mo>-</mo>      <mn>5</mn>    </mrow>  </math>")
    End Sub

    ''' <summary>
    ''' Appends to the shared MathSources, which the parameterless produceMathReport consumes.
    ''' </summary>
    Public Sub mathAddRow(ByVal row As String)
        MathSources.Add(row)
    End Sub

    ''' <summary>
    ''' Appends to a list owned by the caller, for use with the list-taking produceMathReport
    ''' overloads.
    ''' </summary>
    Public Sub mathAddRow(ByRef m_math As List(Of String), ByVal row As String)
        m_math.Add(row)
    End Sub

    ''' <summary>
    ''' For each queued source, this parses it into CurrentRow, measures it, allocates a padded
    ''' bitmap and draws into it. saveImages then writes every bitmap to disk once the loop ends.
    ''' </summary>
    Public Sub produceMathReport()
        FlushMathImages()
        For i = 0 To MathSources.Count - 1
            Try
                xmlMathRead(MathSources(i))
                ' These calls must run before Width and Height are read for the bitmap size below.
                CurrentRow.getWidth()
                CurrentRow.getHeight()
                ' The bitmap is larger than the measured row by resource-supplied margins on each
                ' axis.
                Dim bm As New System.Drawing.Bitmap(CurrentRow.Width + BinaryResources.GetInt(54), CurrentRow.Height + BinaryResources.GetInt(42))
                RenderedImages.Add(bm)
                renderMath(i)
            Catch ex As Exception
                ' A failing row is reported with its index and source text, and the loop moves on
                ' to the next row. A bitmap added before renderMath threw stays in the list.
                MsgBox(ex.ToString & vbCrLf & "Line is-->" & MathSources(i), MsgBoxStyle.OkOnly, "Error At Math Line " & i)
            End Try
        Next
        saveImages()
    End Sub
    ''' <summary>
    ''' Same parse, measure and draw loop, but on lists owned by the caller and without saving.
    ''' ByRef lets a Nothing mathImages be replaced by a new list that the caller then sees.
    ''' </summary>
    Public Sub produceMathReport(ByRef mathRows As List(Of String), ByRef mathImages As List(Of Drawing.Image))
        ' With a Nothing list, FlushMathImages throws inside its own Try and swallows the error.
        ' The check on the next line then creates the list.
        FlushMathImages(mathImages)
        If mathImages Is Nothing Then mathImages = New List(Of Drawing.Image)
        ' A Nothing mathRows throws here, outside the Try, so the exception reaches the caller.
        For i = 0 To mathRows.Count - 1
            Try
                xmlMathRead(mathRows(i).ToString)
                CurrentRow.getWidth()
                CurrentRow.getHeight()
                Dim bm As New System.Drawing.Bitmap(CurrentRow.Width + BinaryResources.GetInt(54), CurrentRow.Height + BinaryResources.GetInt(42))
                mathImages.Add(bm)
                renderMath(i, CurrentRow, mathImages)
            Catch ex As Exception
                MsgBox(ex.ToString & vbCrLf & "Line is-->" & mathRows(i), MsgBoxStyle.OkOnly, "Error At Math Line " & i)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Works like the previous overload, then writes all images and the script file into outFolder
    ''' through the three-argument saveImages.
    ''' </summary>
    Public Sub produceMathReport(ByRef mathRows As List(Of String), ByRef mathImages As List(Of Drawing.Image), ByRef outFolder As String, ByRef outFileName As String)
        FlushMathImages(mathImages)
        If mathImages Is Nothing Then mathImages = New List(Of Drawing.Image)
        For i = 0 To mathRows.Count - 1
            Try
                xmlMathRead(mathRows(i).ToString)
                CurrentRow.getWidth()
                CurrentRow.getHeight()
                Dim bm As New System.Drawing.Bitmap(CurrentRow.Width + BinaryResources.GetInt(54), CurrentRow.Height + BinaryResources.GetInt(42))
                mathImages.Add(bm)
                renderMath(i, CurrentRow, mathImages)
            Catch ex As Exception
                MsgBox(ex.ToString & vbCrLf & "Line is-->" & mathRows(i), MsgBoxStyle.OkOnly, "Error At Math Line " & i)
            End Try
        Next
        saveImages(outFolder, outFileName, mathImages)
    End Sub

    ''' <summary>
    ''' Streams through the XML while tracking three things: the latest opened row r, the latest
    ''' opened fraction f, and fn, which sends leaf tokens to the numerator when True and to the
    ''' denominator when False. Rows are not stacked, so r always means the most recently opened
    ''' mrow.
    ''' </summary>
    Private Sub xmlMathRead(ByVal val As Object)
        ' val is declared Object, so it is converted to String at run time when passed to
        ' StringReader.
        Dim reader As XmlReader = XmlReader.Create(New IO.StringReader(val))
        Dim r As HelixPile.mRow = Nothing
        Dim f As HelixPile.mFrac = Nothing
        Dim fn As Boolean = True
        While reader.Read()
            ' reader.Name is the same for start and end tags, so each branch splits on NodeType. A
            ' self-closing tag such as <mrow/> produces only an Element node, so it replaces r
            ' without ever setting CurrentRow.
            If reader.Name = "mrow" Then
                If reader.NodeType = XmlNodeType.Element Then
                    r = New HelixPile.mRow
                Else
                    ' Every closing mrow publishes r. With nesting, the outer closing tag
                    ' publishes the same r that the inner one already set.
                    CurrentRow = r
                End If
            ElseIf reader.Name = "mfrac" Then
                If reader.NodeType = XmlNodeType.Element Then
                    f = New HelixPile.mFrac
                    fn = True
                    ' Only mfrac calls setRoot on the new numerator; msup creates the fraction
                    ' without it.
                    f.num.setRoot()
                Else
                    ' A fraction joins the row only at its closing tag, so a fraction that is
                    ' opened but never closed is dropped.
                    r.Elements.Add(f)
                End If
            ElseIf reader.Name = "msup" Then
                If reader.NodeType = XmlNodeType.Element Then
                    f = New HelixPile.mFrac
                    fn = True
                Else
                    r.Elements.Add(f)
                End If
            ElseIf reader.Name = "mfraccustom" Then
                If reader.NodeType = XmlNodeType.Element Then
                    f = New HelixPile.mFrac
                    ' reader(0) is the value of the first attribute. On a tag with no attributes
                    ' the indexer throws ArgumentOutOfRangeException, which the caller's Try
                    ' catches.
                    If reader(0) = "root" Then
                        f.root = True
                    ElseIf reader(0) = "root_num" Then
                        f.num.setRoot()
                    ElseIf reader(0) = "root_den" Then
                        f._denominator.setRoot()
                    End If
                    f.simple = False
                Else
                    r.Elements.Add(f)
                End If
            ElseIf reader.Name = "mfracsimple" Then
                If reader.NodeType = XmlNodeType.Element Then
                    ' Inside mfracsimple, tokens go to the denominator, and closing it switches
                    ' back to the numerator. msupsimple sets fn the opposite way: True inside and
                    ' False after.
                    fn = False
                Else
                    fn = True
                End If
            ElseIf reader.Name = "msupsimple" Then
                If reader.NodeType = XmlNodeType.Element Then
                    fn = True
                Else
                    fn = False
                End If
            ElseIf reader.Name = "mn" Then
                ' Token text is read from the node's first attribute, not from element content.
                ' mn, mo and mi map to addNorm, addSub and addExp. A token that comes before any
                ' fraction hits a Nothing f and throws.
                If fn Then
                    f.num.addNorm(reader(0))
                Else
                    f._denominator.addNorm(reader(0))
                End If
            ElseIf reader.Name = "mo" Then
                If fn Then
                    f.num.addSub(reader(0))
                Else
                    f._denominator.addSub(reader(0))
                End If
            ElseIf reader.Name = "mi" Then
                If fn Then
                    f.num.addExp(reader(0))
                Else
                    f._denominator.addExp(reader(0))
                End If
            End If
        End While

        ' Runs on whichever row was last published. If this source closed no mrow, that is the row
        ' left over from the previous call, or Nothing on the first call.
        CurrentRow.arrange()
    End Sub

    ''' <summary>
    ''' Draws CurrentRow into RenderedImages at the same index.
    ''' </summary>
    Public Sub renderMath(ByVal indx As Integer)
        renderMath(indx, CurrentRow, RenderedImages)
    End Sub
    ''' <summary>
    ''' MyMathImg(indx) must already exist. All positions come from the origins stored on the
    ''' objects, so arrange and the size calls must have run first. Items are drawn in Elements
    ''' order onto a cleared background.
    ''' </summary>
    Public Sub renderMath(ByVal indx As Integer, ByRef MyMathRow As HelixPile.mRow, ByRef MyMathImg As List(Of Drawing.Image))
        Dim g As Graphics = Graphics.FromImage(MyMathImg(indx))
        g.Clear(Color.White)
        ' Demo builds repaint the white background in light cyan.
        If VersionDemo Then
            g.Clear(Color.LightCyan)
        End If
        ' tou is late bound, so meat, _font and origin are resolved at run time. This needs Option
        ' Strict Off.
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        For a = 0 To MyMathRow.Elements.Count - 1
            ' Each element is treated as an mFrac, and its conversion happens at run time.
            Dim item As HelixPile.mFrac = MyMathRow.Elements(a)
            If item.root Then
                g.DrawString(item._rootElement.meat, item._rootElement._font, Brushes.Black, item._rootElement.origin.X, item._rootElement.origin.Y)
                ' The root sign is a glyph. Its 2-pixel overbar starts 7 pixels left of the
                ' fraction and is lengthened by the same 7 so it still reaches the right edge.
                g.FillRectangle(Brushes.Black, item.middle.X - 7, item.origin.Y - 1, item._width + 7, 2)
            End If
            For Each tou As Object In item.num._elements
                g.DrawString(tou.meat, tou._font, Brushes.Black, tou.origin.X, tou.origin.Y)
            Next
            If item.num.root Then
                ' A root over one part gets a 1-pixel bar, shortened by rcap.
                g.FillRectangle(Brushes.Black, item.num.rpoint.X, item.num.rpoint.Y, item.num._width - item.num.rcap, 1)
            End If
            If Not item.simple Then
                For Each tou As Object In item._denominator._elements
                    g.DrawString(tou.meat, tou._font, Brushes.Black, tou.origin.X, tou.origin.Y)
                Next
                If item._denominator.root Then
                    g.FillRectangle(Brushes.Black, item._denominator.rpoint.X, item._denominator.rpoint.Y, item._denominator._width - item._denominator.rcap, 1)

                End If
                ' The 2-pixel fraction bar is drawn only for non-simple terms, together with the
                ' denominator.
                g.FillRectangle(Brushes.Black, item.middle.X, item.middle.Y, item._width, 2)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Disposes every bitmap before clearing the list, so the next report numbers its images from
    ''' index 0 again.
    ''' </summary>
    Public Sub FlushMathImages()
        For Each MathImage As Image In RenderedImages
            MathImage.Dispose()
        Next
        RenderedImages.Clear()
    End Sub
    ''' <summary>
    ''' Any error, including a Nothing list, is swallowed silently.
    ''' </summary>
    Public Sub FlushMathImages(ByRef images As List(Of Drawing.Image))
        Try
            For Each MathImage As Image In images
                MathImage.Dispose()
            Next
            images.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Empties or creates the fixed image folder, then saves each image as a JPEG with a resource
    ''' quality level. It also builds one JavaScript declaration line. For two images the line is:
    ''' var k,imathImage1 = document.getElementById("math_equation1"),imathImage2 =
    ''' document.getElementById("math_equation2");
    ''' </summary>
    Public Sub saveImages()
        Try
            If System.IO.Directory.Exists("c:\MathImages\") Then
                Dim dir As New IO.DirectoryInfo("c:\MathImages\")
                Dim filesM() As IO.FileInfo = dir.GetFiles()
                For i As Integer = 0 To filesM.Length - 1
                    ' Every file in the folder is deleted, not just earlier math images.
                    filesM(i).Delete()
                Next
            Else
                System.IO.Directory.CreateDirectory("c:\MathImages\")
            End If
            Dim script As String = "var k"
            Dim kn As Integer = 0
            'save images
            Dim myEncoder As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.Quality
            Dim myEncoderParameters As System.Drawing.Imaging.EncoderParameters = New System.Drawing.Imaging.EncoderParameters(1)
            Dim myEncoderParameterLevel As System.Drawing.Imaging.EncoderParameter = New System.Drawing.Imaging.EncoderParameter(myEncoder, BinaryResources.GetInt(45))
            ' Returns Nothing when no codec matches the JPEG format GUID.
            Dim jgpEncoder As System.Drawing.Imaging.ImageCodecInfo = GetEncoder(ImageFormat.Jpeg)
            myEncoderParameters.Param(0) = myEncoderParameterLevel

            For Each MathImage As Image In RenderedImages
                ' kn starts from 1, so the image at list index 0 becomes IMath_1.jpg with the
                ' matching id math_equation1.
                kn += 1
                MathImage.Save("c:\MathImages\IMath_" & kn & ".jpg", jgpEncoder, myEncoderParameters)
                script &= ",imathImage" & kn & " = document.getElementById(""math_equation" & kn & """)"
            Next
            script &= ";"

            ' The script file is overwritten on every call because append is False.
            Dim objWriterX As New System.IO.StreamWriter("c:\MathText\MathJax.txt", False)
            If System.IO.File.Exists("c:\MathText\MathJax.txt") Then
                objWriterX.WriteLine(script)
                objWriterX.Close()
            Else
                MkDir("c:\MathText\MathJax.txt")
                objWriterX.WriteLine(script)
                objWriterX.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' File names are ddir joined directly to the number, so ddir needs a trailing separator. For
    ''' example, "C:\out\" gives "C:\out\1.jpg", but "C:\out" gives "C:\out1.jpg". Images are saved
    ''' with the default JPEG settings, without a quality parameter.
    ''' </summary>
    Public Sub saveImages(ByVal ddir As String, ByRef OutputFileName As String, ByRef images As List(Of Drawing.Image))
        Try
            If My.Computer.FileSystem.DirectoryExists(ddir) Then
                Dim dir As New IO.DirectoryInfo(ddir)
                ' The output folder is emptied first, so the script file from the last run is
                ' removed before being written again.
                Dim filesM() As IO.FileInfo = dir.GetFiles()
                For i As Integer = 0 To filesM.Length - 1
                    filesM(i).Delete()
                Next
            Else
                My.Computer.FileSystem.CreateDirectory(ddir)
            End If
            Dim script As String = "var k"
            Dim kn As Integer = 0
            'save images
            For Each MathImage As Image In images
                kn += 1
                ' Numbering starts at 1 here too, matching the ids in the generated script.
                MathImage.Save(ddir & kn & ".jpg", ImageFormat.Jpeg)
                script &= ",imathImage" & kn & " = document.getElementById(""math_equation" & kn & """)"
            Next
            script &= ";"

            ' The script file lives inside ddir and gets the same semicolon-terminated declaration
            ' line as the parameterless saveImages.
            Dim objWriterX As New System.IO.StreamWriter(ddir & OutputFileName, False)
            If My.Computer.FileSystem.FileExists(ddir & OutputFileName) Then
                objWriterX.WriteLine(script)
                objWriterX.Close()
            Else
                MkDir(ddir & OutputFileName)
                objWriterX.WriteLine(script)
                objWriterX.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Walks the codec list and returns the first one whose FormatID equals format.Guid, or Nothing
    ''' if there is none.
    ''' </summary>
    Private Function GetEncoder(ByVal format As System.Drawing.Imaging.ImageFormat) As System.Drawing.Imaging.ImageCodecInfo
        Dim imageEncoders As System.Drawing.Imaging.ImageCodecInfo()
        imageEncoders = System.Drawing.Imaging.ImageCodecInfo.GetImageDecoders()
        For Each codec As System.Drawing.Imaging.ImageCodecInfo In imageEncoders
            If codec.FormatID = format.Guid Then Return codec
        Next
        Return Nothing
    End Function

End Module
