' Loads hatch pattern definitions from ".ptn" text files into a name-keyed store and renders them
' as 76×76 bitmap tiles for TextureBrush fills. ImportFromDir scans a folder and feeds each
' matching file to ImportPatternFile, which turns header lines and semicolon-separated line-family
' records into sDxfHatchPattern objects. GetTextureBrushFromPattern then looks a pattern up by
' name and passes it to GenerateTextureFromPattern. That method draws each line family as repeated
' dash runs, shifted along and across the line direction. The dictionary is the only state shared
' between import and drawing, so import must run before any pattern can be found.
Namespace obbeNia
Public Class HatchPatternStorage

    ''' <summary>
    ''' Pattern store keyed by pattern name with the default case-sensitive comparer; filled only by
    ''' ImportFromDir and read by GetPattern and GetHatchPatternNames.
    ''' </summary>
    Private ptDict As Dictionary(Of String, sDxfHatchPattern)


    Public Sub New()
        ptDict = New Dictionary(Of String, sDxfHatchPattern)
    End Sub

    ''' <summary>
    ''' Despite the name, fname is a folder path. The returned text reports how many patterns were
    ''' added, how many matching files were read and how many patterns were skipped because their
    ''' name was already stored.
    ''' </summary>
    Public Function ImportFromDir(ByVal fname As String, ByVal reset As Boolean) As String
        If reset Then ptDict.Clear()
        Dim fFiles As String() = New String() {}
        ' A missing folder leaves the file list empty, so the loop below imports nothing and the
        ' counts come back as zero.
        If IO.Directory.Exists(fname) Then
            fFiles = IO.Directory.GetFiles(fname)
        End If

        ptDict.Clear()
        Dim noFiles As Integer = 0
        Dim noImported As Integer = 0
        Dim noAlreadyPresent As Integer = 0
        For Each file As String In fFiles
            ' The extension is lower-cased first, so ".PTN" and ".Ptn" files are read too.
            If IO.Path.GetExtension(file).ToLower = ".ptn" Then
                noFiles = noFiles + 1
                Dim pptList As List(Of sDxfHatchPattern) = ImportPatternFile(file)
                For Each ppt As sDxfHatchPattern In pptList
                    ' The first pattern seen with a given name wins; later ones with the same
                    ' name, from the same or another file, are only counted.
                    If ptDict.ContainsKey(ppt.Name) Then
                        noAlreadyPresent += 1
                    Else
                        noImported += 1
                        ptDict.Add(ppt.Name, ppt)
                    End If
                Next
            End If
        Next
        Return String.Format("Imported no. {0} Hatch patterns from no. {1} files, removed {2} files with already present patterns", noImported, noFiles, noAlreadyPresent)
    End Function

    ''' <summary>
    ''' Reads one pattern file, not a folder, and parses it with the same header and line-record
    ''' rules as ImportPatternFile.
    ''' </summary>
    Public Function GetPatternsFromDir(ByVal fname As String) As List(Of sDxfHatchPattern)
        Dim sr = New System.IO.StreamReader(fname)
        Dim ln As String
        Dim tk As String()
        Dim pptList As New List(Of sDxfHatchPattern)
        Dim currentImportPattern As sDxfHatchPattern
        currentImportPattern = Nothing
        Do While (Not sr.EndOfStream)
            ln = sr.ReadLine
            tk = ln.Split(New Char() {";"c})
            Try
                If tk.Length > 0 Then
                    Select Case tk(0).Substring(0, 1)
                        Case "*"
                            If currentImportPattern IsNot Nothing Then pptList.Add(currentImportPattern)

                            currentImportPattern = New sDxfHatchPattern
                            currentImportPattern.Name = tk(0).TrimStart("*"c)
                            currentImportPattern.Description = tk(1)

                        Case ";"

                        Case "$"
                            Beep()

                        Case Else
                            If tk.Length > 15 Then
                                Dim line As New sDxfHatchPattern.sDxfHatchPatternLine
                                line.Angle = Val(tk(0))
                                line.Xorigin = Val(tk(1))
                                line.Yorigin = Val(tk(2))
                                line.DeltaAlong = Val(tk(3))
                                line.DeltaParallel = Val(tk(15))
                                For i As Integer = 16 To tk.Length - 1
                                    line.Values.Add(Val(tk(i)))
                                Next
                                If line.Values.Count = 0 Then
                                    line.Values.Add(20)
                                    line.Values.Add(0)
                                End If
                                currentImportPattern.LinesList.Add(line)
                            End If

                    End Select
                End If
            Catch ex As Exception

            End Try
        Loop

        If currentImportPattern IsNot Nothing Then pptList.Add(currentImportPattern)

        sr.Close()
        Return pptList

    End Function


    ''' <summary>
    ''' Each "*Name;Description" line starts a new pattern. Each other line with at least 16
    ''' semicolon-separated fields adds one line family to the current pattern. Any line that throws
    ''' while parsing is silently skipped.
    ''' </summary>
    Public Function ImportPatternFile(ByVal fname As String) As List(Of sDxfHatchPattern)
        Dim sr = New System.IO.StreamReader(fname)
        Dim ln As String
        Dim tk As String()
        Dim pptList As New List(Of sDxfHatchPattern)
        Dim currentImportPattern As sDxfHatchPattern
        currentImportPattern = Nothing
        Do While (Not sr.EndOfStream)
            ln = sr.ReadLine
            tk = ln.Split(New Char() {";"c})
            Try
                If tk.Length > 0 Then
                    ' An empty line makes Substring throw; the Catch below swallows it, so blank
                    ' lines are simply skipped.
                    Select Case tk(0).Substring(0, 1)
                        Case "*"
                            ' Opening a new header is what commits the previous pattern to the
                            ' list.
                            If currentImportPattern IsNot Nothing Then pptList.Add(currentImportPattern)

                            currentImportPattern = New sDxfHatchPattern
                            currentImportPattern.Name = tk(0).TrimStart("*"c)
                            ' A header with no ';' throws here after the new pattern has already
                            ' become current, so it keeps its name, gets no description and still
                            ' collects the lines that follow.
                            currentImportPattern.Description = tk(1)

                        Case " "


                        Case "$"
                            Beep()

                        Case Else
                            ' Field 0 is the angle, fields 1 and 2 the origin, field 3 the
                            ' along-line step and field 15 the parallel step; fields 4 to 14 are
                            ' not read. Val returns 0 for text that does not start with a number.
                            If tk.Length > 15 Then
                                Dim line As New sDxfHatchPattern.sDxfHatchPatternLine
                                line.Angle = Val(tk(0))
                                line.Xorigin = Val(tk(1))
                                line.Yorigin = Val(tk(2))
                                line.DeltaAlong = Val(tk(3))
                                line.DeltaParallel = Val(tk(15))
                                For i As Integer = 16 To tk.Length - 1
                                    line.Values.Add(Val(tk(i)))
                                Next
                                ' A record with no dash values gets 20 then 0: a 20-unit stroke
                                ' with a zero gap, which draws as a continuous line.
                                If line.Values.Count = 0 Then
                                    line.Values.Add(20)
                                    line.Values.Add(0)
                                End If
                                ' A data record before any header has no current pattern; the
                                ' resulting exception is caught and the record is dropped.
                                currentImportPattern.LinesList.Add(line)
                            End If

                    End Select
                End If
            Catch ex As Exception

            End Try
        Loop

        ' The last pattern has no following header to commit it, so it is added once the end of
        ' the file is reached.
        If currentImportPattern IsNot Nothing Then pptList.Add(currentImportPattern)

        sr.Close()
        Return pptList

    End Function
    ''' <summary>
    ''' Returns Nothing for a name that is not stored; matching is exact and case-sensitive.
    ''' </summary>
    Public Function GetPattern(ByRef name As String) As sDxfHatchPattern

        If ptDict.ContainsKey(name) Then
            Return ptDict.Item(name)
        Else
            Return Nothing
        End If


    End Function


    Public Function GetHatchPatternNames() As List(Of String)

        Dim patternNames As New List(Of String)

        For Each kvp As KeyValuePair(Of String, sDxfHatchPattern) In ptDict
            patternNames.Add(kvp.Key)
        Next

        Return patternNames



    End Function


    ''' <summary>
    ''' The pen is 14 units wide before the tile's own scale transform. For an unknown name the
    ''' brush tiles a plain 76×76 bitmap filled with foreColor. Scale text is converted to Single
    ''' when it is passed to GenerateTextureFromPattern.
    ''' </summary>
    Public Function GetTextureBrushFromPattern(ByRef patternName As String, ByRef foreColor As Color, ByRef backColor As Color, ByVal scale As String) As TextureBrush

        Dim drPen As New Pen(foreColor, 14.0!)

        Dim pt As sDxfHatchPattern = GetPattern(patternName)
        If pt Is Nothing Then
            Dim bm As New Bitmap(76, 76)
            Dim grph As Graphics = Graphics.FromImage(bm)
            grph.Clear(foreColor)
            Return New TextureBrush(bm)
        Else
            Return New TextureBrush(GenerateTextureFromPattern(pt, drPen, backColor, scale))
        End If

    End Function


    ''' <summary>
    ''' Draws every line family of the pattern into a 76×76 bitmap cleared to backColor and returns
    ''' it. The Graphics object applies a uniform scale to all drawing.
    ''' </summary>
    Public Function GenerateTextureFromPattern(ByRef pattern As sDxfHatchPattern, ByRef drPen As Pen, ByRef backColor As Color, scale As Single) As Bitmap

        Dim w As Integer = 76
        Dim h As Integer = 76
        Dim bm = New Bitmap(w, h)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.Clear(backColor)

        Dim mat As New Drawing2D.Matrix
        ' 1.65 / 0.115 ≈ 14.35, so one pattern unit covers about 14 pixels of the tile.
        Dim sc As Single = 1.65 / 0.115
        mat.Scale(sc, sc, Drawing2D.MatrixOrder.Append)
        gr.Transform = mat
        Dim scaleAngle = 0.0!

        For Each hatchpatternLine As sDxfHatchPattern.sDxfHatchPatternLine In pattern.LinesList

            ' The angle is mapped as 10·angle/360 before Cos and Sin; for example, 90 becomes 2.5
            ' and 0 becomes 0.
            Dim ss As Single = 10.0 * (hatchpatternLine.Angle - scaleAngle) / 360.0
            Dim cosa As Single = Math.Cos(ss)
            Dim sina As Single = Math.Sin(ss)

            ' Adding 270 to the angle gives the offset direction used to step successive copies of
            ' the line across the tile.
            Dim ss2 As Single = 10.0 * (hatchpatternLine.Angle + 270.0! - scaleAngle) / 360.0
            Dim cosa2 As Single = Math.Cos(ss2)
            Dim sina2 As Single = Math.Sin(ss2)

            With hatchpatternLine
                ' Each of the 457 values from -380 to 76 places one copy of the line, shifted by
                ' i1 steps both along the line and across it. The wide negative range lets copies
                ' reach the tile from outside it.
                For i1 As Integer = -380 To 76

                    Dim xAlongShift = i1 * hatchpatternLine.DeltaAlong * cosa
                    Dim yAlongShift = i1 * hatchpatternLine.DeltaAlong * sina

                    Dim xParShift = (i1) * hatchpatternLine.DeltaParallel * cosa2
                    Dim yParShift = (i1) * hatchpatternLine.DeltaParallel * sina2

                    Dim y = 0.0!
                    ' The dash sequence is repeated 77 times from the copy's origin. Positive
                    ' values draw a stroke and advance; zero or negative values advance by their
                    ' magnitude without drawing.
                    For j As Integer = 0 To 76
                        For k As Integer = 0 To .Values.Count - 1
                            Dim v = .Values(k)
                            If v > 0.0! Then
                                gr.DrawLine(drPen, xAlongShift + xParShift + hatchpatternLine.Xorigin + y * cosa, yAlongShift + yParShift + hatchpatternLine.Yorigin + y * sina, xAlongShift + xParShift + hatchpatternLine.Xorigin + (y + v) * cosa, yAlongShift + yParShift + hatchpatternLine.Yorigin + (y + v) * sina)
                                y = y + v
                            Else
                                y = y - v
                            End If
                        Next
                    Next
                    y = 0.0!
                    ' A second run starts again at the origin and walks the dash list backwards in
                    ' the opposite direction, so the line extends both ways. Only this run
                    ' multiplies its coordinates by scale, on top of the Graphics transform.
                    For j As Integer = 0 To 76
                        For k As Integer = .Values.Count - 1 To 0 Step -1
                            Dim v = .Values(k)
                            If v > 0.0! Then
                                gr.DrawLine(drPen, (xAlongShift + xParShift + hatchpatternLine.Xorigin + y * cosa) * scale, (yAlongShift + yParShift + hatchpatternLine.Yorigin + y * sina) * scale, (xAlongShift + xParShift + hatchpatternLine.Xorigin + (y - v) * cosa) * scale, (yAlongShift + yParShift + hatchpatternLine.Yorigin + (y - v) * sina) * scale)
                                y = y - v
                            Else
                                y = y + v
                            End If
                        Next
                    Next

                Next


            End With
        Next
        Return bm

    End Function

End Class


''' <summary>
''' One named hatch pattern: a description plus the line families that make it up.
''' </summary>
Public Class sDxfHatchPattern

    Public Name As String
    Public Description As String
    Public LinesList As List(Of sDxfHatchPatternLine)

    Public Sub New()
        LinesList = New List(Of sDxfHatchPatternLine)
    End Sub

    ''' <summary>
    ''' One family of parallel lines: angle, origin, step along and across the line, and the dash
    ''' sequence in Values, where positive entries are strokes and others are gaps.
    ''' </summary>
    Public Class sDxfHatchPatternLine
        Public Angle As Single
        Public Xorigin, Yorigin As Single
        Public DeltaAlong As Single
        Public DeltaParallel As Single
        Public Values As List(Of Single)

        Public Sub New()
            Values = New List(Of Single)
        End Sub

    End Class
End Class


End Namespace
