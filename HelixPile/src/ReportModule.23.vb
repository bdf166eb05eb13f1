Partial Module ReportModule

    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Generates Pilecap Strip Method Design Report
        ''' </summary>
        Public Shared Function PileCapSlabStripsSummaryResults(ByRef sectionID As Integer, addVersionAndOwnerInfoLine As Boolean) As DevExpress.XtraReports.UI.XtraReport
            Try
                ' The section is looked up by index. As in the contour reports, a section with no
                ' footings yields Nothing.
                Dim Section As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(sectionID)
                If Section.Footings.Count = 0 Then Return Nothing
                Dim Rep As New Reports.XtraReportBuilder
                Rep.addPageBreak()


                'SECTION NAME
                Dim SectionLabel As DevExpress.XtraReports.UI.XRLabel = Rep.addLine(70, "Section: " & Section.Name, TitleFont)
                ' Plain literals are used here: all four borders, a border width of 2 and a label
                ' width of 340.
                SectionLabel.Borders = DevExpress.XtraPrinting.BorderSide.All
                SectionLabel.BorderWidth = 2
                SectionLabel.Width = 340

                For Each Footing As FootingModule.Footing In Section.Footings
                    ' The slab strip summary table is built before any drawing. It is rendered
                    ' only after all images for this footing, at the end of the loop body.
                    Dim sectionSummaryTable(,) As String = Footing.GenerateSlabStripSummaryTable(Section.ProjectInfo)


                    'X BOT
                    Rep.addLine(0, "Pilecap '" & Footing.Name & "' - Stress Resultants (Bottom Layer / Direction X)", BodyFont)
                    ' Every image gets its own 2120×861 bitmap and Graphics. Each bitmap is kept
                    ' by the report after addImage, so none is reused.
                    Dim bmp As New Bitmap(2120, 861)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    ' The three drawing calls before the stage loop use stage 0 and mode argument
                    ' 0. They differ only in the Boolean arguments, whose combinations produce the
                    ' X-bottom, X-top and Y-bottom views named in the captions.
                    Footing.DrawReportPlanReinforcements(0, g, 2120, 861, Section, False, 0, 0, True, False, False, 0, False)

                    Rep.addImage(0, bmp)

                    'X TOP
                    Rep.addLine(0, "Pilecap '" & Footing.Name & "' - Stress Resultants (Top Layer / Direction X)", BodyFont)
                    bmp = New Bitmap(2120, 861)
                    g = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    Footing.DrawReportPlanReinforcements(0, g, 2120, 861, Section, False, 0, 0, False, False, True, 0, True)
                    Rep.addImage(0, bmp)


                    'Y BOT
                    Rep.addLine(0, "Pilecap '" & Footing.Name & "' - Stress Resultants (Bottom Layer / Direction Y)", BodyFont)
                    bmp = New Bitmap(2120, 861)
                    g = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    Footing.DrawReportPlanReinforcements(0, g, 2120, 861, Section, False, 0, 0, False, True, False, 0, True)
                    Rep.addImage(0, bmp)

                    'Y TOP
                    Rep.addLine(0, "Pilecap '" & Footing.Name & "' - Stress Resultants (Top Layer / Direction Y)", BodyFont)


                    'Add stage by stage Stress resultants
                    For i As Integer = 0 To Section.GetNumberOfStages
                        If Section.Stages(i).IncludeInReport Then
                            If Footing.IsActive(i) = True Then
                                bmp = New Bitmap(2120, 861)
                                g = Graphics.FromImage(bmp)
                                g.Clear(Color.White)
                                ' Stage-specific drawings pass the stage index i. Mode 1 here and
                                ' mode 2 below select the two per-stage views.
                                Footing.DrawReportPlanReinforcements(i, g, 2120, 861, Section, False, 0, 0, True, False, False, 1, False)
                                Rep.addImage(0, bmp)
                                Rep.addLine(0, "Pilecap '" & Footing.Name & "' - Punching Check for Stage:" & Section.Stages(i).Name, BodyFont)


                                'NO BOT REINFORCEMENT on X-Y
                                bmp = New Bitmap(2120, 861)
                                g = Graphics.FromImage(bmp)
                                g.Clear(Color.White)
                                Footing.DrawReportPlanReinforcements(i, g, 2120, 861, Section, False, 0, 0, True, False, False, 2, False)
                                Rep.addImage(0, bmp)
                                Rep.addLine(0, "Pilecap '" & Footing.Name & "' - Stress Resultants (NO Bottom Layer / Directions X,Y)  for Stage:" & Section.Stages(i).Name, BodyFont)
                            End If
                        End If
                    Next
                    Dim SizeX As Integer = sectionSummaryTable.GetUpperBound(0)

                    ' The summary table is copied element by element into a new array with the
                    ' same bounds. addTable receives this copy, not the array the footing
                    ' generated.
                    Dim nRows As Integer = sectionSummaryTable.GetUpperBound(0)
                    Dim nCols As Integer = sectionSummaryTable.GetUpperBound(1)
                    Dim ColumnsWidth(nRows) As Integer
                    Dim data(nRows, nCols) As String
                    For tx As Integer = 0 To nRows
                        ' Every width starts at 364. Indices 1 to 4 are then narrowed to 54, so
                        ' nRows must be at least 4. A smaller table throws, and the Catch turns
                        ' the whole report into Nothing.
                        ColumnsWidth(tx) = 364
                        For ty As Integer = 0 To nCols
                            data(tx, ty) = sectionSummaryTable(tx, ty)
                        Next
                    Next

                    ColumnsWidth(1) = 54
                    ColumnsWidth(2) = 54
                    ColumnsWidth(3) = 54
                    ColumnsWidth(4) = 54

                    ' The table is drawn with all borders and TableFont. The last two arguments
                    ' are 2 and True.
                    Rep.addTable(0, ColumnsWidth, data, DevExpress.XtraPrinting.BorderSide.All, TableFont, 2, True)


                Next


                Return Rep.getReport
            Catch ex As Exception
                ' Any failure, including a bad table shape or a drawing error, makes the method
                ' return Nothing.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Generates Pilecap Punching Check Report
        ''' </summary>
        Public Shared Function PileCapPunchingChecks(ByRef sectionID As Integer, addVersionAndOwnerInfoLine As Boolean) As DevExpress.XtraReports.UI.XtraReport
            ' ShowDimensions is shared static state read by footing drawing code. It is set before
            ' the Try, so it is already True if the section lookup fails. Only the Catch block
            ' sets it back to False, so after a successful run it stays True.
            FootingModule.Footing.ShowDimensions = True
            Try
                Dim Section As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(sectionID)
                If Section.Footings.Count = 0 Then Return Nothing
                Dim Rep As New Reports.XtraReportBuilder
                Rep.addPageBreak()

                'SECTION NAME
                Dim SectionLabel As DevExpress.XtraReports.UI.XRLabel = Rep.addLine(70, "Section: " & Section.Name, TitleFont)
                SectionLabel.Borders = DevExpress.XtraPrinting.BorderSide.All
                SectionLabel.BorderWidth = 2
                SectionLabel.Width = 340

                For Each Footing As FootingModule.Footing In Section.Footings
                    Dim sectionSummaryTable(,) As String = Footing.PunchingShearData.GenerateSummaryTable(Section.ProjectInfo, False)
                    Rep.addLine(0, "Pilecap '" & Footing.Name & "' - Punching Check", BodyFont)
                    Dim bmp As New Bitmap(2120, 861)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    ' This drawing passes stage 0, mode 0 and all three layer flags False. That
                    ' differs from each of the strip-method views above.
                    Footing.DrawReportPlanReinforcements(0, g, 2120, 861, Section, False, 0, 0, False, False, False, 0, False)

                    Rep.addImage(0, bmp)
                    Rep.addLine(0, "Pilecap '" & Footing.Name & "' - Results Table", BodyFont)
                    ' The results table goes through the same copy-and-width routine as the strip
                    ' report, with a uniform width of 364.
                    Dim SizeX As Integer = sectionSummaryTable.GetUpperBound(0)

                    Dim nRows As Integer = sectionSummaryTable.GetUpperBound(0)
                    Dim nCols As Integer = sectionSummaryTable.GetUpperBound(1)
                    Dim ColumnsWidth(nRows) As Integer
                    Dim data(nRows, nCols) As String
                    For tx As Integer = 0 To nRows
                        ColumnsWidth(tx) = 364
                        For ty As Integer = 0 To nCols
                            data(tx, ty) = sectionSummaryTable(tx, ty)
                        Next
                    Next

                    Rep.addTable(0, ColumnsWidth, data, DevExpress.XtraPrinting.BorderSide.All, TableFont, 2, True)

                    'Formulae
                    Dim formulaTable(,) As String = Footing.PunchingShearData.GenerateSummaryTable(Section.ProjectInfo, True)
                    Rep.addLine(0, "Pilecap '" & Footing.Name & "' - Formulae", BodyFont)


                    Dim nRowsF As Integer = formulaTable.GetUpperBound(0)
                    Dim nColsF As Integer = formulaTable.GetUpperBound(1)
                    Dim ColumnsWidthF(nRowsF) As Integer
                    For tx As Integer = 0 To nRowsF
                        ColumnsWidthF(tx) = 364
                        For ty As Integer = 0 To nColsF
                            data(tx, ty) = sectionSummaryTable(tx, ty)
                        Next
                    Next

                    ' formulaTable itself is passed to addTable, with a width array sized from its
                    ' own row bound.
                    Rep.addTable(0, ColumnsWidthF, formulaTable, DevExpress.XtraPrinting.BorderSide.All, TableFont, 2, True)

                Next


                Return Rep.getReport
            Catch ex As Exception
                ' This is the only place the shared dimension flag is reset.
                FootingModule.Footing.ShowDimensions = False
                Return Nothing
            End Try
        End Function
    End Class


    ''' <summary>
    ''' TextBlocks holds named text blocks loaded from per-category files in the application
    ''' directory. It can substitute project placeholders into them and can resolve a block as an
    ''' image path.
    ''' </summary>
    Public Class TextBlocks
        ''' <summary>
        ''' The cache is keyed first by category, then by the bracketed header line, for example
        ''' "[INTRO]". It is shared by all callers.
        ''' </summary>
        Public Shared TemplateCache As New Dictionary(Of String, Dictionary(Of String, String))
        ''' <summary>
        ''' The value is computed once, at type initialisation, from Application.StartupPath. IIf
        ''' evaluates both branches, so the Substring that drops the last four characters runs
        ''' either way.
        ''' </summary>
        Public Shared AppDirectory As String = IIf(Application.StartupPath.EndsWith(""), Application.StartupPath.Substring(0, Application.StartupPath.Length - 4), Application.StartupPath) & ""
        Public Shared SharedDirectory As String = AppDirectory & ""
        ''' <summary>
        ''' While this is True, every getBlock call re-reads the category file. The cache then only
        ''' serves as a fallback when the file is missing.
        ''' </summary>
        Public Shared ForceReload As Boolean = True
        ''' <summary>
        ''' When True, loadFile substitutes placeholders as each block is stored, using
        ''' DefaultSectionId and DefaultStageIndex. createReportFromTemplateSelDS sets this flag.
        ''' </summary>
        Public Shared ReplaceVariablesOnLoad As Boolean = False
        Public Shared DefaultSectionId As Integer = 0
        Public Shared DefaultStageIndex As Integer = 0

        ''' <summary>
        ''' Gets the custom code Block.
        ''' </summary>
        ''' <returns>If a value is not found, the fucntion return an empty string.</returns>
        Public Shared Function getBlock(ByRef category As String, ByRef TitleBlock As String) As String
            ' Or evaluates both sides. A load is attempted when the category is absent or when
            ' ForceReload is set. loadFile leaves an existing entry untouched if the file does not
            ' exist.
            If TemplateCache.ContainsKey(category) = False Or ForceReload = True Then loadFile(category)
            If TemplateCache.ContainsKey(category) Then
                Dim DictionaryTitleBlock As Dictionary(Of String, String) = TemplateCache.Item(category)
                ' Headers are stored exactly as trimmed from the file, but the lookup upper-cases
                ' the title. getBlock(cat, "Intro") finds "[INTRO]", while a file header written
                ' "[Intro]" is never matched.
                Dim BlockKey As String = "[" & TitleBlock.ToUpper & "]"
                If DictionaryTitleBlock.ContainsKey(BlockKey) Then Return DictionaryTitleBlock.Item(BlockKey)
            End If
            ' A missing category and a missing key both give the same empty string.
            Return ""
        End Function

        ''' <summary>
        ''' The block text is treated as a file name. Several locations are tried in turn, and the
        ''' first existing file is loaded.
        ''' </summary>
        Public Shared Function getImage(ByRef category As String, ByRef TitleBlock As String) As Bitmap
            Try
                Dim text As String = getBlock(category, TitleBlock)
                If text Is Nothing = True Or text = "" = True Then Return Nothing

                ' Both placeholder markers are removed before the path is resolved, leaving a path
                ' relative to the candidate roots below.
                text = text.Replace("[AppPath]", "")
                text = text.Replace("[AppData]", "")
                Dim path As String = text
                ' The text is tried first as given, then under AppDirectory. The Temp00 rewrite
                ' then applies to whichever candidate is current, before the SharedDirectory and
                ' ProjectReportImages fallbacks.
                If System.IO.File.Exists(path) = False Then path = AppDirectory & text

                path = path.Replace("Temp00", "Temp")


                If System.IO.File.Exists(path) = False Then path = SharedDirectory & text
                If System.IO.File.Exists(path) = False Then path = AppDirectory & "\ProjectReportImages\" & text


                ' Image.FromFile keeps the file open for as long as the returned image exists.
                If System.IO.File.Exists(path) Then Return System.Drawing.Image.FromFile(path) Else Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Shared Sub loadFile(ByRef category As String)
            ' For category "Cover", with a model name beginning "eng", this builds AppDirectory &
            ' "Cover_ENG_Custom.xml".
            Dim path As String = AppDirectory & category & "_" & fileLang() & "_Custom.xml"
            Dim stream As System.IO.StreamReader

            If System.IO.File.Exists(path) = True Then
                Try
                    stream = New System.IO.StreamReader(path, System.Text.Encoding.Default)

                    Dim DictionaryTitleBlock As New Dictionary(Of String, String)
                    ' The old entry is replaced before parsing starts. If parsing fails partway,
                    ' the cache keeps only the blocks read so far.
                    If TemplateCache.ContainsKey(category) Then
                        TemplateCache.Remove(category)
                    End If
                    TemplateCache.Add(category, DictionaryTitleBlock)
                    Dim str As String
                    Dim row As String
                    Dim KeyName As String = Nothing
                    Dim blockText As String = ""
                    While Not stream.EndOfStream()
                        row = stream.ReadLine
                        str = row.Trim
                        ' A trimmed line wrapped in brackets starts a new block and stores the
                        ' previous one. Non-empty body lines are joined untrimmed with "##", so
                        ' the lines "A", "" and "B" become "A##B".
                        If str.StartsWith("[") And str.EndsWith("]") Then
                            If Not KeyName Is Nothing Then
                                If ReplaceVariablesOnLoad Then blockText = replaceVariables(blockText)

                                ' Dictionary.Add throws on a repeated header. The empty Catch then
                                ' ends parsing, so later blocks in the file are not loaded.
                                DictionaryTitleBlock.Add(KeyName, blockText)
                                blockText = ""
                            End If
                            KeyName = str
                        ElseIf row <> "" Then
                            'les empty lines are skipped
                            blockText = IIf(blockText = "", "", blockText & "##") & row
                        End If
                    End While

                    ' The last block has no following header, so it is stored here once the stream
                    ' ends.
                    If Not KeyName Is Nothing Then
                        If ReplaceVariablesOnLoad Then blockText = replaceVariables(blockText)

                        DictionaryTitleBlock.Add(KeyName, blockText)
                    End If
                Catch ex As Exception

                End Try
            End If

            Try
                stream.Close()
            Catch ex As Exception

            End Try


        End Sub

        Private Shared Function fileLang() As String
            ' The language code is the first three characters of the active model's name,
            ' upper-cased. A name shorter than three characters throws.
            Return UnitConversions.ActiveModel.name.Substring(0, 3).ToUpper
        End Function

        Private Shared Function replaceVariables(ByRef str As String) As String
            ' This overload fills in both the section and the stage from the shared defaults.
            Return replaceVariables(str, DefaultSectionId, DefaultStageIndex)
        End Function

        Private Shared Function replaceVariables(ByRef str As String, ByVal sectionID As Integer) As String
            ' This overload takes the section explicitly and uses the default stage.
            Return replaceVariables(str, sectionID, DefaultStageIndex)
        End Function

        Private Shared Function replaceVariables(str As String, sectionID As Integer, mesas As Integer) As String

            ' Each placeholder is replaced with data from the given design section's ProjectInfo.
            ' The sectionID must index an existing section.
            str = str.Replace("[ProjectName]", CountryLookup.DesignSections(sectionID).ProjectInfo.Name)
            str = str.Replace("[ProjectDescName]", CountryLookup.DesignSections(sectionID).ProjectInfo.Company)
            str = str.Replace("[ProjectEngineer]", CountryLookup.DesignSections(sectionID).ProjectInfo.Engineer)
            str = str.Replace("[ProjectFileIdentifier]", CountryLookup.DesignSections(sectionID).ProjectInfo.FileNumber)
            ' [Time] and [Date] take the local clock when substitution runs. With
            ' ReplaceVariablesOnLoad set, that is at file load time.
            str = str.Replace("[Time]", DateTime.Now.ToString)
            str = str.Replace("[Date]", DateTime.Now.ToShortDateString)
            ' [MESAS] receives the numeric section index, not a name.
            str = str.Replace("[MESAS]", sectionID.ToString)
            str = str.Replace("[SectionName]", CountryLookup.DesignSections(sectionID).Name)

            ' [FileName] is replaced with the full stored project path, unchanged.
            str = str.Replace("[FileName]", SummaryTableBuilder.ProjectFilePath)

            Try
                If SummaryTableBuilder.ProjectFilePath = "" Or SummaryTableBuilder.ProjectFilePath Is Nothing Then
                    str.Replace("[ProjectName]", "Demo")
                Else
                    Dim s As Integer = Math.Max(SummaryTableBuilder.ProjectFilePath.LastIndexOf(".sections"), SummaryTableBuilder.ProjectFilePath.LastIndexOf(".sectionsZ"))
                    Dim p As Integer = SummaryTableBuilder.ProjectFilePath.LastIndexOf(".project")
                    If s > 0 Then
                        str = str.Replace("[ProjectName]", IIf(p > 0, SummaryTableBuilder.ProjectFilePath.Substring(s + 1, p - s - 1), SummaryTableBuilder.ProjectFilePath.Substring(s + 1)))
                    Else
                        str = str.Replace("[ProjectName]", SummaryTableBuilder.ProjectFilePath)

                    End If
                End If
            Catch ex As Exception

            End Try


            Return str
        End Function
    End Class


    Partial Public Class InfoRectangles
        Public Shared Function infoRectOwner() As String
            Return ""
        End Function

        Public Shared Function infoRectVersion() As String
            If UnitConversions.ShowWarnings Then
                Return ""
            Else
                Return ""
            End If
        End Function
    End Class


End Module
