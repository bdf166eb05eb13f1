' Builds pile cap report sections for one design section and returns each as an XtraReport. Each
' section draws footing plan views into fresh bitmaps and adds the tables produced by the
' footings' summary generators through XtraReportBuilder. ReportContent reads bracketed text
' blocks from per-language files in a Report folder, keeps them in a shared cache and can fill
' placeholders from the project data. Utils adds an info strip under a bitmap and writes bitmaps
' into XML as base64. Each report function returns Nothing when there are no footings or any step
' throws, so callers must handle a missing section.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports
Imports Word = Microsoft.Office.Interop.Word
Imports ProjectFileClass
Partial Module Reports
Partial Public Class SubReport

    ''' <summary>
    ''' Starts on a new page with an underlined title. It then adds a caption and a 622x600 plan
    ''' drawn by DrawReportPlan for each footing and each stage that is both marked for the report
    ''' and active for that footing. The stage loop is bounded by the footing's IsActive array, so
    ''' ds.Stages must have at least that many entries; otherwise the exception is caught and
    ''' Nothing is returned.
    ''' </summary>
    Public Shared Function PileGroupPileCapMyycontours(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
        Try
            ' An index outside DesignSections throws here and ends in the catch block, which
            ' returns Nothing.
            Dim ds As SummaryTableBuilder.DesignSection = MOD_3D_Project.DesignSections(dsIndex)
            If ds.Footings.Count = 0 Then Return Nothing
            Dim report As New XtraReportBuilder
            report.addPageBreak()

            Dim label = report.addLine(SECTION_TITLE_LEFT, "PILE CAP MOMENT Y-Y CONTOURS, DESIGN SECTION: " & ds.Name, SECTION_TITLE_FONT)
            label.Borders = BorderSide.Bottom
            label.BorderWidth = 2
            label.Width = 600

            Dim numberOfStages As Integer = DrawMyResults.GetUpperBound(0)
            For Each FTG As FootingModule.Footing In ds.Footings
                For s As Integer = 0 To FTG.IsActive.GetUpperBound(0)
                    If ds.Stages(s).IncludeInReport And FTG.IsActive(s) Then
                        report.addLine(0, "Moment contours y-y pile cap:" & FTG.Name & ", stage: " & ds.Stages(s).Name, SECTION_TEXT_FONT)
                        ' A new bitmap is made for each image so every added figure keeps its own
                        ' pixels; clearing to white gives the plan an opaque background.
                        Dim gbm As New Bitmap(622, 600)
                        Dim g As Graphics = Graphics.FromImage(gbm)
                        g.Clear(Color.White)
                        ' Draw contours
                        FTG.DrawReportPlan(0, g, 622, 600, ds, True, 7, 0)
                        report.addImage(0, gbm)
                    End If
                Next
            Next

            Return report.getReport
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Loops over the stages from 0 through GetNumberOfStages inclusive and skips those not marked
    ''' for the report. For each footing it adds a pile reaction table and a group interaction
    ''' factor table. Unlike the contour section, it does not check whether the footing is active in
    ''' that stage.
    ''' </summary>
    Public Shared Function PileGroupPileIndividualStageSummary(ByRef ds As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
        Try
            Dim report As New XtraReportBuilder
            If ds.Footings.Count = 0 Then Return Nothing

            Dim numberOfStages As Integer = ds.GetNumberOfStages
            ' GetNumberOfStages is used as the last valid index, not as a count.
            For s As Integer = 0 To numberOfStages
                If ds.Stages(s).IncludeInReport Then
                    ' text, y-longitudinal F1 F2 P1 P2 Pt Pb UFz 
                    Dim table(,) As String
                    For Each FTG As FootingModule.Footing In ds.Footings
                        'summary table message
                        report.addText(0, "Pile reactions for pile cap: " & FTG.Name & ", stage: " & ds.Stages(s).Name, SECTION_TEXT_FONT)
                        ' summary table for each stage
                        table = FTG.GeneratePileStageSummary(s, ds.ProjectInfo)
                        If Not table Is Nothing Then
                            ' The first array dimension indexes columns, so it sets the number of
                            ' widths; for example, an upper bound of 8 gives nine columns of 70
                            ' each.
                            Dim len As Integer = table.GetUpperBound(0)
                            Dim w(len) As Integer
                            For i = 0 To len
                                w(i) = 70
                            Next
                            report.addTable(0, w, table, BorderSide.All, TABLE_FONT, 2, True)
                        End If
                        report.addText(0, "Pile group interaction factors for cap: " & FTG.Name & ", stage: " & ds.Stages(s).Name, SECTION_TEXT_FONT)
                        ' The table variable is reused; a Nothing result only skips this table,
                        ' and the stage loop carries on.
                        table = FTG.GeneratePileStageGroupFactorSummary(s, ds.ProjectInfo)
                        If Not table Is Nothing Then
                            Dim len As Integer = table.GetUpperBound(0)
                            Dim w(len) As Integer
                            For i = 0 To len
                                w(i) = 100
                            Next
                            report.addTable(0, w, table, BorderSide.All, TABLE_FONT, 2, True)
                        End If
                    Next
                End If
            Next

            Return report.getReport
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Adds one table per footing with no stage loop, so GeneratePileCriticalSummary must already
    ''' cover every stage. It passes 1 where the stage tables pass 2 to addTable.
    ''' </summary>
    Public Shared Function PileGroupPileCriticalSummary(ByRef ds As SummaryTableBuilder.DesignSection) As DevExpress.XtraReports.UI.XtraReport
        Try
            Dim report As New XtraReportBuilder
            If ds.Footings.Count = 0 Then Return Nothing
            ' text, y-longitudinal F1 F2 P1 P2 Pt Pb UFz 
            Dim table(,) As String
            For Each FTG As FootingModule.Footing In ds.Footings
                'summary table message
                report.addText(0, "Critical Pile results for pile cap: " & FTG.Name, SECTION_TEXT_FONT)
                ' summary table for each stage
                table = FTG.GeneratePileCriticalSummary(ds.ProjectInfo)
                If Not table Is Nothing Then
                    Dim len As Integer = table.GetUpperBound(0)
                    Dim w(len) As Integer
                    For i = 0 To len
                        w(i) = 70
                    Next
                    report.addTable(0, w, table, BorderSide.All, TABLE_FONT, 1, True)
                End If
            Next
            Return report.getReport
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' For each footing it adds three stage-0 plans (strip layout, bottom bars, top bars), then
    ''' moment and shear plans for each reported stage where the footing is active, and finally the
    ''' strip summary table.
    ''' </summary>
    Public Shared Function PileCapSlabStripsSummaryResults(ByRef dsIndex As Integer, ByVal OptShowGraphs As Boolean) As DevExpress.XtraReports.UI.XtraReport
        Try
            Dim ds As SummaryTableBuilder.DesignSection = MOD_3D_Project.DesignSections(dsIndex)
            If ds.Footings.Count = 0 Then Return Nothing
            Dim report As New XtraReportBuilder
            report.addPageBreak()
            Dim label = report.addLine(SECTION_TITLE_LEFT, "PILE CAP REINFORCEMENT SUMMARY: " & ds.Name, SECTION_TITLE_FONT)
            label.Borders = BorderSide.Bottom
            label.BorderWidth = 2
            label.Width = 600
            For Each FTG As FootingModule.Footing In ds.Footings
                ' The summary is generated before any drawing; if it is Nothing, GetUpperBound
                ' throws further down and the whole section becomes Nothing.
                Dim stripSummary(,) As String = FTG.GenerateSlabStripSummaryTable(ds.ProjectInfo)

                report.addLine(0, "Pile cap: " & FTG.Name & " Reinforcement Checks Summary:", SECTION_TEXT_FONT)

                ' '''''''''''''''''''''''
                ' Draw slab strip details
                ' '''''''''''''''''''''''
                Dim gbm As New Bitmap(622, 500)
                Dim g As Graphics = Graphics.FromImage(gbm)
                g.Clear(Color.White)
                ' draw geometry only
                FTG.DrawReportPlanReinforcements(0, g, 622, 500, ds, False, 0, 0, True, False, False, 0, False)
                report.addImage(0, gbm)
                report.addLine(0, "Figure: Pile cap " & FTG.Name & " Slab strips", SECTION_TEXT_FONT)

                gbm = New Bitmap(622, 500)
                g = Graphics.FromImage(gbm)
                g.Clear(Color.White)
                FTG.DrawReportPlanReinforcements(0, g, 622, 500, ds, False, 0, 0, False, False, True, 0, True)
                report.addImage(0, gbm)
                report.addLine(0, "Figure: Pile cap " & FTG.Name & " Slab strip bottom reinforcements", SECTION_TEXT_FONT)

                gbm = New Bitmap(622, 500)
                g = Graphics.FromImage(gbm)
                g.Clear(Color.White)
                FTG.DrawReportPlanReinforcements(0, g, 622, 500, ds, False, 0, 0, False, True, False, 0, True)
                report.addImage(0, gbm)
                report.addLine(0, "Figure: Pile cap " & FTG.Name & " Slab strip top reinforcements", SECTION_TEXT_FONT)

                ' The bound is inclusive, so FTG.IsActive must hold an entry for GetNumberOfStages
                ' itself.
                For stage = 0 To ds.GetNumberOfStages
                    If ds.Stages(stage).IncludeInReport Then
                        If FTG.IsActive(stage) Then

                            gbm = New Bitmap(622, 500)
                            g = Graphics.FromImage(gbm)
                            g.Clear(Color.White)
                            ' The integer argument is 1 here and 2 in the shear figure below; the
                            ' captions identify these as moments and shears.
                            FTG.DrawReportPlanReinforcements(stage, g, 622, 500, ds, False, 0, 0, True, False, False, 1, False)
                            report.addImage(0, gbm)
                            report.addLine(0, "Figure: Pile cap " & FTG.Name & " Slab strip moments, stage " & ds.Stages(stage).Name, SECTION_TEXT_FONT)

                            gbm = New Bitmap(622, 500)
                            g = Graphics.FromImage(gbm)
                            g.Clear(Color.White)
                            FTG.DrawReportPlanReinforcements(stage, g, 622, 500, ds, False, 0, 0, True, False, False, 2, False)
                            report.addImage(0, gbm)
                            report.addLine(0, "Figure: Pile cap " & FTG.Name & " Slab strip shears, stage " & ds.Stages(stage).Name, SECTION_TEXT_FONT)
                        End If
                    End If
                Next

                ' The table is copied into s2 cell by cell with an 80-pixel default width for
                ' every column.
                Dim numCol = stripSummary.GetUpperBound(0)
                Dim numRow = stripSummary.GetUpperBound(1)
                Dim w(numCol) As Integer
                Dim s2(numCol, numRow) As String
                For i = 0 To numCol
                    w(i) = 80
                    For j = 0 To numRow
                        s2(i, j) = stripSummary(i, j)
                    Next
                Next
                ' reduce col widths
                w(1) = 50
                w(2) = 50
                w(3) = 50
                w(4) = 50

                ' print on report
                report.addTable(0, w, s2, BorderSide.All, TABLE_FONT, 2, True)
            Next

            Return report.getReport
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Adds each footing's punching plan, then its compression table and its tension table.
    ''' </summary>
    Public Shared Function PileCapPunchingChecks(ByRef dsIndex As Integer, ByVal OptShowGraphs As Boolean) As DevExpress.XtraReports.UI.XtraReport
        ' The shared flag is set before any drawing so the punching plans show dimensions; it
        ' affects every footing drawn while it stays set, and the catch block clears it.
        FootingModule.Footing.ShowDimensions = True
        Try
            Dim ds As SummaryTableBuilder.DesignSection = MOD_3D_Project.DesignSections(dsIndex)
            If ds.Footings.Count = 0 Then Return Nothing
            Dim report As New XtraReportBuilder
            report.addPageBreak()
            Dim label = report.addLine(SECTION_TITLE_LEFT, "PILE CAP PUNCHING CHECK SUMMARY: " & ds.Name, SECTION_TITLE_FONT)
            label.Borders = BorderSide.Bottom
            label.BorderWidth = 2
            label.Width = 600

            For Each FTG As FootingModule.Footing In ds.Footings
                ' compression checks
                Dim punchingSummary(,) As String = FTG.PunchingShearData.GenerateSummaryTable(ds.ProjectInfo, False)
                report.addLine(0, "Pile cap: " & FTG.Name & " Compression Punching Checks Summary:", SECTION_TEXT_FONT)

                ' '''''''''''''''''''''''
                ' Draw punching shear geometry and checks
                ' '''''''''''''''''''''''
                Dim gbm As New Bitmap(622, 500)
                Dim g As Graphics = Graphics.FromImage(gbm)
                g.Clear(Color.White)
                ' draw geometry and data for punching shear
                FTG.DrawReportPlanReinforcements(0, g, 622, 500, ds, False, 0, 0, False, False, False, 0, False)
                report.addImage(0, gbm)
                report.addLine(0, "Figure: Pile cap " & FTG.Name & " Punching Checks", SECTION_TEXT_FONT)

                Dim numCol = punchingSummary.GetUpperBound(0)
                Dim numRow = punchingSummary.GetUpperBound(1)
                Dim w(numCol) As Integer
                Dim s2(numCol, numRow) As String
                For i = 0 To numCol
                    w(i) = 80
                    For j = 0 To numRow
                        s2(i, j) = punchingSummary(i, j)
                    Next
                Next

                ' print on report
                report.addTable(0, w, s2, BorderSide.All, TABLE_FONT, 2, True)

                ' tension checks
                Dim punchingSummaryTension(,) As String = FTG.PunchingShearData.GenerateSummaryTable(ds.ProjectInfo, True)
                report.addLine(0, "Pile cap: " & FTG.Name & " Tension Punching Checks Summary:", SECTION_TEXT_FONT)

                numCol = punchingSummaryTension.GetUpperBound(0)
                numRow = punchingSummaryTension.GetUpperBound(1)
                ' The width array is resized to the tension table's own column count, which may
                ' differ from the compression table.
                ReDim w(numCol)
                For i = 0 To numCol
                    w(i) = 80
                    For j = 0 To numRow
                        s2(i, j) = punchingSummary(i, j)
                    Next
                Next

                ' print on report
                report.addTable(0, w, punchingSummaryTension, BorderSide.All, TABLE_FONT, 2, True)
            Next

            Return report.getReport
        Catch ex As Exception
            FootingModule.Footing.ShowDimensions = False
            Return Nothing
        End Try
    End Function

End Class
''' <summary>
''' Serves named text blocks from files called &lt;name&gt;_&lt;LANG&gt;.txt under fileDir, where a
''' block is every line after a bracketed header line up to the next header.
''' </summary>
Public Class ReportContent
    ''' <summary>
    ''' The outer key is the file name as passed. The inner key is the trimmed header line exactly
    ''' as written, such as "[INTRO]". Because getBlock upper-cases the name it looks up, headers
    ''' written in lower case are never found.
    ''' </summary>
    Public Shared files As New Dictionary(Of String, Dictionary(Of String, String))

    ''' <summary>
    ''' When the startup path ends in "bin", the last four characters are dropped (the separator and
    ''' "bin"). For example, "C:\App\bin" becomes "C:\App", so fileDir is "C:\App\Report\".
    ''' </summary>
    Public Shared fileDir As String = VB.IIf(Application.StartupPath.EndsWith("bin"), Application.StartupPath.Substring(0, Application.StartupPath.Length - 4), Application.StartupPath) & "\Report\"
    Public Shared imageDir As String = fileDir & "Images\"
    ''' <summary>
    ''' While True, every getBlock call reads the file from disk again, so edits to the text files
    ''' appear without a restart.
    ''' </summary>
    Public Shared reloadContentsEveryTime As Boolean = True
    ''' <summary>
    ''' Substitution runs at load time using the default design section and stage indexes below, not
    ''' the section being reported.
    ''' </summary>
    Public Shared enableVariableReplacement As Boolean = False
    Public Shared defaultDesignSectionIndex As Integer = 0
    Public Shared defaultStageIndex As Integer = 0
    ''' <summary>
    ''' Returns "" when the file does not exist, could not be parsed or lacks the block, so callers
    ''' never receive Nothing.
    ''' </summary>
    Public Shared Function getBlock(ByRef fileName As String, ByRef blockName As String) As String
        If Not files.ContainsKey(fileName) Or reloadContentsEveryTime Then
            loadFile(fileName)
        End If
        If files.ContainsKey(fileName) Then
            Dim fileContent As Dictionary(Of String, String) = files(fileName)
            ' A request for "intro" looks up the key "[INTRO]".
            Dim block As String = "[" & blockName.ToUpper & "]"
            If fileContent.ContainsKey(block) Then
                Return fileContent(block)
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Treats the block's text as an image path. It tries several locations in turn and returns
    ''' Nothing when none exists or loading throws.
    ''' </summary>
    Public Shared Function getImage(ByRef fileName As String, ByRef blockName As String) As Bitmap
        Try
            Dim file As String = getBlock(fileName, blockName)
            If file Is Nothing Or file = "" Then
                Return Nothing
            End If
            ' Both slash styles of the short folder prefix are mapped to the real "Report\Images\"
            ' folder.
            file = file.Replace("report/image/", "Report\Images\")
            file = file.Replace("report\image\", "Report\Images\")
            Dim imgFname As String = file
            ' If the path is not found as given (absolute, or relative to the current directory),
            ' it is retried under fileDir. For "report/image/logo.png" this gives fileDir &
            ' "Report\Images\logo.png".
            If Not System.IO.File.Exists(imgFname) Then imgFname = fileDir & file
            ' Removes the doubled folder that the previous step creates, so the example above
            ' resolves to "...\Report\Images\logo.png".
            imgFname = imgFname.Replace("Report\Report\", "Report\")
            If Not System.IO.File.Exists(imgFname) Then imgFname = imageDir & file
            ' The last attempt looks in the folder above fileDir.
            If Not System.IO.File.Exists(imgFname) Then imgFname = fileDir & "..\" & file
            If System.IO.File.Exists(imgFname) Then Return System.Drawing.Image.FromFile(imgFname)
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Parses the language-specific file into a fresh block dictionary under fileName. Lines that
    ''' are exactly empty are dropped. Whitespace-only lines are kept, and content lines keep their
    ''' indentation. A missing file leaves the cache untouched.
    ''' </summary>
    Private Shared Sub loadFile(ByRef fileName As String)
        Dim file As String = fileDir & fileName & "_" & fileLang() & ".txt"
        Dim oReader As StreamReader
        If System.IO.File.Exists(file) Then
            Try
                ' Encoding.Default reads the file in the system's default code page, so the files
                ' must be saved in that encoding.
                oReader = New StreamReader(file, System.Text.Encoding.Default)
                Dim lines As New Dictionary(Of String, String)
                ' The old entry is removed and the new dictionary is registered before parsing. If
                ' parsing throws part way, for example on a duplicate header, which makes
                ' Dictionary.Add fail, the blocks read so far stay cached and the error is
                ' swallowed.
                If files.ContainsKey(fileName) Then
                    files.Remove(fileName)
                End If
                files.Add(fileName, lines)
                Dim currentBlock As String = Nothing
                Dim currentContent As String = ""

                While Not oReader.EndOfStream
                    Dim line As String = oReader.ReadLine()
                    Dim t As String = line.Trim
                    ' Header detection uses the trimmed line, so indented headers still count.
                    If (t.StartsWith("[")) And t.EndsWith("]") Then
                        If currentBlock IsNot Nothing Then
                            If enableVariableReplacement Then
                                currentContent = replaceVariables(currentContent)
                            End If
                            lines.Add(currentBlock, currentContent)
                            currentContent = ""
                        End If
                        currentBlock = t
                    ElseIf line <> "" Then
                        ' Lines are joined with vbNewLine and no separator comes first; "A", "",
                        ' "B" becomes "A" and "B" on two lines.
                        currentContent = currentContent & IIf(currentContent = "", "", vbNewLine) & line
                    End If
                End While
                ' The last block has no following header, so it is stored here once the stream
                ' ends. A file without any header stores nothing.
                If currentBlock Is Nothing Then
                Else
                    If enableVariableReplacement Then
                        currentContent = replaceVariables(currentContent)
                    End If
                    lines.Add(currentBlock, currentContent)
                End If
            Catch e As Exception
            End Try
        End If
        ' Closing sits in its own Try so a reader that was never opened cannot raise out of the
        ' method.
        Try
            oReader.Close()
        Catch e As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Takes the first three characters of the current language name in upper case; a name such as
    ''' "english" selects files ending "_ENG.txt". Names shorter than three characters throw.
    ''' </summary>
    Private Shared Function fileLang() As String
        Return CurrentLanguage.name.Substring(0, 3).ToUpper
    End Function
    ''' <summary>
    ''' This overload and the next fill the missing indexes from the shared defaults.
    ''' </summary>
    Private Shared Function replaceVariables(ByRef text As String) As String
        Return replaceVariables(text, defaultDesignSectionIndex, defaultStageIndex)
    End Function
    Private Shared Function replaceVariables(ByRef text As String, ByVal designSectionIndex As Integer) As String
        Return replaceVariables(text, designSectionIndex, defaultStageIndex)
    End Function
    ''' <summary>
    ''' Replaces each placeholder token with data from the chosen design section or the clock, with
    ''' dates formatted for the current culture. These first lookups are outside the Try, so a bad
    ''' index throws to the caller, which is loadFile's catch during a load.
    ''' </summary>
    Private Shared Function replaceVariables(text As String, designSectionIndex As Integer, stageIndex As Integer) As String
        text = text.Replace("{project_name}", MOD_3D_Project.DesignSections(designSectionIndex).ProjectInfo.Name)
        text = text.Replace("{company_name}", MOD_3D_Project.DesignSections(designSectionIndex).ProjectInfo.Company)
        text = text.Replace("{engineer_name}", MOD_3D_Project.DesignSections(designSectionIndex).ProjectInfo.Engineer)
        text = text.Replace("{file_number}", MOD_3D_Project.DesignSections(designSectionIndex).ProjectInfo.FileNumber)
        text = text.Replace("{current_time_stamp}", Date.Now().ToString)
        text = text.Replace("{current_date}", Date.Now().ToShortDateString)
        text = text.Replace("{design_section_number}", designSectionIndex.ToString)
        text = text.Replace("{design_section_name}", MOD_3D_Project.DesignSections(designSectionIndex).Name)
        text = text.Replace("{file_name_full}", MyProjectFilename)
        Try
            If MyProjectFilename = "" Or MyProjectFilename Is Nothing Then
                text.Replace("{project_name}", "Untitled")
            Else
                ' The name lies between the last slash of either kind and the last dot. For
                ' "C:\p\job.hpf", idx1 = 4 and idx2 = 8, so Substring(5, 3) gives "job".
                Dim idx1 As Integer = Math.Max(MyProjectFilename.LastIndexOf("\"), MyProjectFilename.LastIndexOf("/"))
                Dim idx2 As Integer = MyProjectFilename.LastIndexOf(".")
                If idx1 > 0 Then
                    text = text.Replace("{project_name}", IIf(idx2 > 0, MyProjectFilename.Substring(idx1 + 1, idx2 - idx1 - 1), MyProjectFilename.Substring(idx1 + 1)))
                Else
                    text = text.Replace("{project_name}", MyProjectFilename)
                End If
            End If
        Catch ex As Exception
        End Try
        Return text
    End Function
End Class
Partial Public Class Utils
    Public Shared Function infoRectOwner() As String
        Return "Example Software LLC"
    End Function
    Public Shared Function infoRectVersion() As String
        ' Picks one of two fixed version labels based on VersionNonHelical.
        If VersionNonHelical Then Return "DeepFND 2017" Else Return "HelixPile 2017"
    End Function
    Public Shared Function isAbsolutePath(ByRef path As String) As Boolean
        ' Only drive-letter paths such as "C:\x" count as absolute; UNC paths and "C:/x" return
        ' False.
        If path.IndexOf(":\") = 1 Then Return True Else Return False
    End Function
    ' convert a bmp to xml and store as base64
    Public Shared Sub writeImageToXML(ByRef bmp As Bitmap, ByRef xml As Xml.XmlTextWriter)
        Dim img As Image
        img = Bitmap.FromHbitmap(bmp.GetHbitmap)
        Dim bmpStream As New IO.MemoryStream()
        ' The copy is encoded as an uncompressed BMP in memory, and the stream's buffer is then
        ' written as base64 into the current XML element.
        img.Save(bmpStream, System.Drawing.Imaging.ImageFormat.Bmp)
        Dim buffer() As Byte = bmpStream.GetBuffer
        xml.WriteBase64(buffer, 0, buffer.Length)
    End Sub
    Public Shared Function insertInfoRectangle(ByRef bmp As Bitmap, ByRef title As String, ByRef author As String, ByRef company As String, ByRef owner As String, ByRef version As String, ByRef fileName As String, ByRef time As String) As Bitmap
        ' Uses the shared logoImage as the logo argument.
        Return insertInfoRectangle(bmp, title, author, company, owner, version, fileName, time, logoImage)
    End Function
    ''' <summary>
    ''' Returns a new bitmap 60 pixels taller than the input, with the input at the top and a ruled
    ''' strip below. The strip has a 200-pixel left block for company and author, a 20-pixel
    ''' file-name row, and a 150-pixel right column split into owner, version and time rows. For a
    ''' 622x500 input the result is 622x560, the right column starts at x = 472, and its rows split
    ''' at y = 520 and y = 540.
    ''' </summary>
    Public Shared Function insertInfoRectangle(ByRef bmp As Bitmap, ByRef title As String, ByRef author As String, ByRef company As String, ByRef owner As String, ByRef version As String, ByRef fileName As String, ByRef time As String, ByRef logo As Bitmap) As Bitmap
        Dim infoRectWidth As Integer = 200
        Dim dataRectWidth As Integer = 150
        Dim infoRectHeight As Integer = 60
        Dim fileNameHeight As Integer = 20

        Dim newBmpWidth As Integer = bmp.Width
        Dim newBmpHeight As Integer = bmp.Height + infoRectHeight

        Dim resBmp As New Bitmap(newBmpWidth, newBmpHeight, Imaging.PixelFormat.Format32bppArgb)
        Dim resG As Graphics = Graphics.FromImage(resBmp)
        Dim pn As Pen = New Pen(Brushes.Black, 1)

        resG.Clear(Color.White)

        resG.DrawImage(bmp, 0, 0)

        ' lines for info rectangle and filename
        resG.DrawLine(pn, 1, 1, newBmpWidth - 1, 1)
        resG.DrawLine(pn, 1, 1, 1, newBmpHeight - 1)
        resG.DrawLine(pn, 1, newBmpHeight - 1, newBmpWidth - 1, newBmpHeight - 1)
        resG.DrawLine(pn, newBmpWidth - 1, 1, newBmpWidth - 1, newBmpHeight - 1)

        resG.DrawLine(pn, 1, newBmpHeight - infoRectHeight, newBmpWidth - 1, newBmpHeight - infoRectHeight)
        resG.DrawLine(pn, 1, newBmpHeight - fileNameHeight, newBmpWidth - dataRectWidth, newBmpHeight - fileNameHeight)

        ' CInt(60 × 0.666) = 40 and CInt(60 × 0.333) = 20 give three rows of equal height in the
        ' right column.
        resG.DrawLine(pn, newBmpWidth - dataRectWidth, newBmpHeight - CInt(infoRectHeight * 0.666), newBmpWidth - 1, newBmpHeight - CInt(infoRectHeight * 0.666))
        resG.DrawLine(pn, newBmpWidth - dataRectWidth, newBmpHeight - CInt(infoRectHeight * 0.333), newBmpWidth - 1, newBmpHeight - CInt(infoRectHeight * 0.333))

        ' The left block's divider stops at the file-name row, so that row runs from the left edge
        ' to the right column.
        resG.DrawLine(pn, infoRectWidth, newBmpHeight - infoRectHeight, infoRectWidth, newBmpHeight - fileNameHeight)
        resG.DrawLine(pn, newBmpWidth - dataRectWidth, newBmpHeight - infoRectHeight, newBmpWidth - dataRectWidth, newBmpHeight - 1)

        ' textboxex for project info
        Dim fnt As Font = New Font("Times New Roman", 9, FontStyle.Regular)
        ' Author is drawn on the lower line of the left block and company on the upper line, each
        ' after its lstr prefix.
        resG.DrawString(lstr(346) & author, fnt, Brushes.Black, 6, newBmpHeight - infoRectHeight + 22)
        resG.DrawString(lstr(347) & company, fnt, Brushes.Black, 6, newBmpHeight - infoRectHeight + 2)
        resG.DrawString(fileName, fnt, Brushes.Black, 6, newBmpHeight - fileNameHeight + 2)

        Dim fnt2 As Font = New Font("Times New Roman", 7, FontStyle.Regular)
        resG.DrawString(owner, fnt2, Brushes.Black, newBmpWidth - dataRectWidth + 5, newBmpHeight - infoRectHeight + 3)
        resG.DrawString(version, fnt2, Brushes.Black, newBmpWidth - dataRectWidth + 5, newBmpHeight - CInt(infoRectHeight * 0.666) + 3)
        resG.DrawString(time, fnt2, Brushes.Black, newBmpWidth - dataRectWidth + 5, newBmpHeight - CInt(infoRectHeight * 0.333) + 3)

        Dim titleFont As Font = New Font("Times New Roman", 10, FontStyle.Regular)
        ' The title is centred between the left block's edge and the right column. In the 622-wide
        ' example the midpoint is (200 + 472) / 2 = 336, minus half the measured text width.
        resG.DrawString(title, titleFont, Brushes.Black, CInt((infoRectWidth + (newBmpWidth - dataRectWidth)) / 2) - CInt(resG.MeasureString(title, titleFont).Width / 2), newBmpHeight - infoRectHeight + 8)
        Return resBmp
    End Function
End Class
End Module
