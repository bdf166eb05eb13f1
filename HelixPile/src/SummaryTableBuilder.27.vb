Imports System.Drawing.Drawing2D
Imports GeometryLibNet
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports Microsoft.VisualBasic.ApplicationServices

Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Rebuilds the deck-section list from a parent XML node and discards whatever the list held
    ''' before. Each "Section" child is scanned for its "type" child, and a matching type adds a new
    ''' box girder section. The last item in the list then reads the rest of that node itself. The
    ''' list length comes from the number of Section elements, not from the NumberOfSections value.
    ''' </summary>
    Sub ReadDeckSectionsFromXML(ByRef a As Xml.XmlNode, ByRef b As List(Of DeckSection))
        b.Clear()
        Dim sectionname As String
        For Each e As Xml.XmlNode In a.ChildNodes
            Select Case e.LocalName
                Case "NumberOfSections"
                    Dim NSections As Integer = CInt(e.InnerText)
                Case "Section"

                    For Each c As Xml.XmlNode In e.ChildNodes
                        Select Case c.LocalName

                            Case "type"
                                sectionname = c.InnerText

                        End Select
                    Next
                    ' Only a type text equal to "Boxgirdersection" creates a new entry.
                    If sectionname = "Boxgirdersection" Then
                        b.Add(New boxgirderSection(sectionname))
                    End If
                    ' ReadFromXML receives the whole Section node, so the section reads its own
                    ' children, including the type that chose it.
                    b(b.Count - 1).ReadFromXML(e)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes the list under an element named by c, whose Name attribute repeats c.
    ''' NumberOfSections holds the item count, or -1 when the list is Nothing. Each item then writes
    ''' itself with its zero-based position. Items are late-bound Objects, so each one must expose
    ''' WriteToXML(writer, index) at run time.
    ''' </summary>
    Sub WritenNonHelicalsectionsToXML(ByRef a As Xml.XmlWriter, ByRef b As List(Of Object), ByRef c As String)
        a.WriteStartElement(c)
        a.WriteAttributeString("Name", c)

        Dim NumberOffsections As Integer = -1
        If Not b Is Nothing Then
            NumberOffsections = b.Count
            a.WriteElementString("NumberOfSections", CStr(NumberOffsections))
            For j As Integer = 0 To NumberOffsections - 1
                b(j).WriteToXML(a, j)
            Next
        Else
            a.WriteElementString("NumberOfSections", CStr(NumberOffsections))
        End If


        a.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reverses WritenNonHelicalsectionsToXML. It clears the list, reads each Section's
    ''' SectionType_integer child, creates the matching section class and then lets it read the
    ''' node. The mapping is 0 to circular concrete, 1 to ReinforcedConcreteSection3, 2 to
    ''' ReinforcedConcreteSection2, 19 to ReinforcedConcreteSection, 15 to CircularSection, and the
    ''' code held in BinaryResources.GetInt(2) to BeamElement.
    ''' </summary>
    Sub ReadNonHelicalSectionsFromXML(ByRef a As Xml.XmlNode, ByRef b As List(Of Object))
        b.Clear()
        ' Declared outside the loop, so sectype starts at 0 and keeps its value from one Section
        ' to the next when a Section has no SectionType_integer child.
        Dim sectype As Integer

        For Each e As Xml.XmlNode In a.ChildNodes
            Select Case e.LocalName
                Case "NumberOfSections"
                    Dim NSections As Integer = CInt(e.InnerText)
                Case "Section"

                    For Each c As Xml.XmlNode In e.ChildNodes
                        Select Case c.LocalName
                            Case "SectionType_integer"
                                sectype = CInt(c.InnerText)
                        End Select
                    Next
                    If sectype = 0 Then
                        b.Add(New CircularConcreteSection("CircularNonHelicalSection"))
                    ElseIf sectype = 2 Then
                        b.Add(New ReinforcedConcreteSection2("CircularSection_With_inner_W12_Section"))
                    ElseIf sectype = 1 Then
                        b.Add(New ReinforcedConcreteSection3("circularSectionWith2W"))
                    ElseIf sectype = 19 Then
                        b.Add(New ReinforcedConcreteSection("boxGirderSectionNonHelical"))
                    ElseIf sectype = BinaryResources.GetInt(2) Then
                        b.Add(New BeamElement("RectangularSection"))
                    ElseIf sectype = 15 Then
                        b.Add(New CircularSection("SpecialBoxgirderSection"))

                    End If
                    Dim qa As Object = b(b.Count - 1)
                    qa.ReadFromXML(e)

            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes the anchor array under nodeName. NumberOfSections stores the array's upper bound, not
    ''' its length, which matches ReadHelicalSectionsFromXML: three anchors give upper bound 2, and
    ''' the reader's ReDim b(2) again makes three slots. A Nothing array writes -1, and ReDim b(-1)
    ''' on reading gives an empty array.
    ''' </summary>
    Sub WriteHelicalsectionsToXML(ByRef a As Xml.XmlWriter, ByVal b() As MOD_Helical.Helical_Anchor, ByRef nodeName As String)
        a.WriteStartElement(nodeName)
        a.WriteAttributeString("Name", nodeName)

        Dim q, NumberOffsections As Integer
        NumberOffsections = -1
        If Not b Is Nothing Then
            q = b.GetUpperBound(0)
            NumberOffsections = q
            a.WriteElementString("NumberOfSections", CStr(NumberOffsections))
            For j As Integer = 0 To q
                ' Each anchor writes itself with its index j; the reader places sections by their
                ' Index attribute.
                b(j).WriteToXML(a, j)
            Next
        Else
            a.WriteElementString("NumberOfSections", CStr(NumberOffsections))
        End If

        a.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Replaces the caller's array. It is set to Nothing first, NumberOfSections then sizes it to
    ''' upper bound N, and each Section is placed at the slot named by its Index attribute. A
    ''' Section that comes before NumberOfSections, or whose Index exceeds N, throws because the
    ''' array is Nothing or too small.
    ''' </summary>
    Sub ReadHelicalSectionsFromXML(ByRef a As Xml.XmlNode, ByRef b() As MOD_Helical.Helical_Anchor)
        b = Nothing
        Dim e As Integer
        For Each d As Xml.XmlNode In a.ChildNodes
            Select Case d.LocalName
                Case "NumberOfSections"
                    Dim NSections As Integer = CInt(d.InnerText)
                    ReDim b(NSections)
                Case "Section"
                    Dim index As Integer = CInt(d.Attributes.ItemOf("Index").InnerText)
                    b(index) = New MOD_Helical.Helical_Anchor
                    ' The second argument is the local e, which holds its default 0 for every
                    ' anchor.
                    Call b(index).ReadFromXML(d, e)
            End Select
        Next
    End Sub


    ''' <summary>
    ''' Uses the same upper-bound convention as the helical writer, so five sections are written
    ''' with NumberOfSections 4. The Name attribute is "DesignSectionList" whatever element name c
    ''' gives. b must not be Nothing, since GetUpperBound is called on it directly.
    ''' </summary>
    Sub WriteAllDesignSectionsToXML(ByRef a As Xml.XmlWriter, ByRef b() As DesignSection, ByRef c As String)
        a.WriteStartElement(c)
        a.WriteAttributeString("Name", "DesignSectionList")

        Dim NumberOffsections As Integer = b.GetUpperBound(0)
        a.WriteElementString("NumberOfSections", CStr(NumberOffsections))

        Dim q As Integer = b.GetUpperBound(0)
        For j As Integer = 0 To q
            b(j).WriteToXml(a, j)
        Next
        a.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Rebuilds design sections by their ID attribute, recalculates their loads, then adjusts the
    ''' piles of their anchors according to two shared flags. The array is sized from
    ''' NumberOfSections, so that element must come before any DesignSection element.
    ''' </summary>
    Sub ReadAllDesignSectionsFromXML(ByRef a As Xml.XmlNode, ByRef b() As DesignSection)
        b = Nothing
        Dim e As Integer
        For Each d As Xml.XmlNode In a.ChildNodes
            Select Case d.LocalName
                Case "NumberOfSections"
                    Dim NSections As Integer = CInt(d.InnerText)
                    ReDim b(NSections)
                Case "DesignSection"
                    e = CInt(d.Attributes.ItemOf("ID").InnerText)
                    b(e) = New DesignSection
                    Call b(e).ReadFromXML(d)
                    ' Errors from the load calculation are swallowed, so the section stays in the
                    ' array even when CalculateAllLoads throws.
                    Try
                        'calculate all the load factors based on current program settings (do not use values from file)
                        Call b(e).CalculateAllLoads()
                    Catch ex As Exception
                    End Try

            End Select
        Next

        'recreate all helical informations
        If UnitConversions.ShowWarnings Then
            ' There are three outcomes. With ShowWarnings on and EnableLogging off, helical
            ' anchors are reset to GeneralType 0. With both flags on, anchors are left untouched.
            ' With ShowWarnings off, non-helical anchors get GeneralType 1 and Index 0, and their
            ' plate positions are regenerated.
            If Not UnitConversions.EnableLogging Then
                ' Every slot up to the upper bound is dereferenced, so a NumberOfSections larger
                ' than the number of DesignSection elements leaves Nothing slots that throw here.
                Dim q As Integer = b.GetUpperBound(0)
                For j As Integer = 0 To q
                    For j2 As Integer = 0 To b(j).Anchors3.Count - 1
                        If b(j).Anchors3(j2).IsHelical Then
                            b(j).Anchors3(j2).MyPile.GeneralType = 0
                        End If
                    Next
                Next
            End If
        Else
            Dim q As Integer = b.GetUpperBound(0)
            For j As Integer = 0 To q
                For j2 As Integer = 0 To b(j).Anchors3.Count - 1
                    If Not b(j).Anchors3(j2).IsHelical Then
                        b(j).Anchors3(j2).MyPile.GeneralType = 1
                        b(j).Anchors3(j2).MyPile.Index = 0
                        ' Runs after GeneralType and Index are set, so generation sees the new
                        ' values together with the project's ExtraSettings.
                        b(j).Anchors3(j2).MyPile.GeneratePlatePositions(True, CountryLookup.Project3D.ExtraSettings)
                    End If
                Next
            Next
        End If

    End Sub

    'sub saving xml file
    Sub SaveXMLFileProject(ByVal Filename As String)
        ' If the delete fails, for example because no file exists yet, the error is ignored and
        ' writing goes ahead.
        Try
            My.Computer.FileSystem.DeleteFile(Filename)
        Catch ex As Exception
        End Try
        ' WriteStartDocument(True) marks the declaration standalone. The body comes entirely from
        ' WriteProjectToXML, and Close flushes and releases the file.
        Dim a As New Xml.XmlTextWriter(Filename, System.Text.Encoding.UTF8)
        a.WriteStartDocument(True)
        WriteProjectToXML(a)
        a.WriteEndDocument()
        a.Close()
    End Sub
    'define the files or project functions
    Function FileToString(ByRef filename As String, ByRef filenum As Integer) As String
        ' allText starts as Nothing, so a missing file or a file with no lines returns Nothing
        ' rather than text. Otherwise every line, the last one included, ends with CR LF: a file
        ' with lines "a" and "b" gives "a" CR LF "b" CR LF.
        Dim allText As String
        If My.Computer.FileSystem.FileExists(filename) Then
            Dim templine As String
            Try
                ' If the first open throws, the handler closes that file number and opens once
                ' more. A second failure propagates to the caller.
                FileOpen(filenum, filename, OpenMode.Input, OpenAccess.Default)
            Catch ex As Exception
                FileClose(filenum)
                FileOpen(filenum, filename, OpenMode.Input, OpenAccess.Default)
            End Try
            While Not EOF(filenum)
                templine = LineInput(filenum)
                allText += templine + ControlChars.NewLine
            End While
            Try
                FileClose(filenum)
            Catch ex As Exception
            End Try
        End If
        If Not allText = "" Then FileToString = allText
    End Function

    ''' <summary>
    ''' Projects saved at or below the version threshold from BinaryResources get two SoilCode_Index
    ''' values remapped in every stage of every design section of the shared project. The two tests
    ''' run in order on the same stage, so the second test sees the result of the first.
    ''' </summary>
    Sub CheckASloadCombOldVersion(ByRef version As Double)
        If version <= BinaryResources.GetDouble(4067) Then
            For Each section As DesignSection In CountryLookup.Project3D.DesignSections
                For Each stage As StageListHelpers.StageSettings In section.Stages()
                    If stage.SoilCode_Index = BinaryResources.GetInt(81) Then
                        stage.SoilCode_Index = BinaryResources.GetInt(257)
                    End If
                    If stage.SoilCode_Index = BinaryResources.GetInt(82) Then
                        stage.SoilCode_Index = BinaryResources.GetInt(37)
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills a grid from a 2-D array whose first index is the grid column and whose second index is
    ''' the grid row, with index 0 of each dimension holding headers. Row k-1 takes its header from
    ''' arraystring(0, k) and its cells from arraystring(1..sizerows, k) in columns 0..sizerows-1.
    ''' For example, upper bounds (3, 2) give 2 rows, and arraystring(2, 1) lands in column 1 of row
    ''' 0.
    ''' </summary>
    Sub GenerateGridFromString(ByRef datagridname As DataGridView, ByRef arraystring(,) As String, ByRef generatecolumn As Boolean)
        Dim sizerows As Integer = arraystring.GetUpperBound(0)
        Dim sizecols As Integer = arraystring.GetUpperBound(1)
        datagridname.Rows.Clear()
        'create columns
        Dim k, l, l2, colcount As Integer
        If generatecolumn Then
            datagridname.Columns.Clear()
            colcount = sizerows - 1
            For k = 1 To colcount
                ' The caption index runs one ahead of k, so captions start at arraystring(2, 0).
                datagridname.Columns.Add("fokolomn" + CStr(k), arraystring(k + 1, 0)) 'skip the first row that is row header
                datagridname.Columns(k).Width = 290
                datagridname.Columns(k).ReadOnly = True
                datagridname.Columns(k).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End If
        ' Rows.Add(count) appends that many empty rows. User adding and deleting are switched off,
        ' so the row count stays tied to the array.
        datagridname.Rows.Add(sizecols)
        datagridname.AllowUserToAddRows = False
        datagridname.AllowUserToDeleteRows = False

        For k = 1 To sizecols
            l2 = k - 1
            datagridname.Rows(l2).HeaderCell.Value = arraystring(0, k) 'transfer first colum to first header of the column
            For l = 1 To sizerows
                datagridname(l - 1, l2).Value = arraystring(l, k)

            Next
        Next

    End Sub
    'overload functions
    Sub GenerateGridFromString(ByRef datagridname As DataGridView, ByRef arraystring(,) As String, ByRef generatecolumn As Boolean, ByVal disablesorting As Boolean)
        ' In this overload, columns are captioned from arraystring(1..sizerows, 0) and rows are
        ' headed by their 1-based number instead of array text. Array index l goes to grid column
        ' l rather than l - 1, so arraystring(2, 1) lands in column 2 of row 0 and the loop writes
        ' nothing to column 0. The row header area is set to 45 pixels to hold the numbers.
        Dim sizerows As Integer = arraystring.GetUpperBound(0)
        Dim sizecols As Integer = arraystring.GetUpperBound(1)
        datagridname.Rows.Clear()
        'create columns
        Dim k, l, l2, colcount As Integer
        If generatecolumn Then
            datagridname.Columns.Clear()
            colcount = sizerows
            For k = 1 To colcount
                datagridname.Columns.Add("fokolomn" + CStr(k), arraystring(k, 0))
                datagridname.Columns(k).Width = 290
                datagridname.Columns(k).ReadOnly = True
                datagridname.Columns(k).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End If
        datagridname.Rows.Add(sizecols)
        datagridname.AllowUserToAddRows = False
        datagridname.AllowUserToDeleteRows = False

        For k = 1 To sizecols
            l2 = k - 1
            datagridname.Rows(l2).HeaderCell.Value = k
            For l = 1 To sizerows
                datagridname(l, l2).Value = arraystring(l, k)
            Next
        Next
        datagridname.RowHeadersWidth = 45

    End Sub

    ''' <summary>
    ''' Works out a per-user folder tree under the documents folder and creates any missing folders.
    ''' On first creation it also copies a default load file. It then publishes the resulting paths
    ''' into shared settings read elsewhere.
    ''' </summary>
    Sub ExamineTemporaryFileDirectory()

        Dim TempFileDirectory = "C:\Users\Public\PeldaTro" + "\TEMPORARY"
        Dim SettingsFileDirectory = "C:\Users\Public\PeldaTro" + "\SETTINGS"
        Dim ProjectDirectory = "C:\Users\Public\PeldaTro" + "\PROJECTS"
        Dim DeepEX_ResultDirectory = "C:\Users\Public\PeldaTro" + "\DeepEXResult_Report"
        Dim PostResultDirectory = "C:\Users\Public\PeldaTro" + "\DeepEXResult_Report"
        Dim BridgeDefaultDirectory = "C:\Users\Public\PeldaTro" + "\BridgeStandardLibrary"
        Dim BridgeStandardLibraryDirectory = "C:\Users\Public\PeldaTro" + "\BridgeStandardLibrary" + "\" + "LoadingCodes"
        Dim StandardLibraryDirectory = "C:\Users\Public\PeldaTro" + "\StandardLibrary"
        Dim StandardSoilThumbnailDirectory = StandardLibraryDirectory & "\" + "SoilThumbnails"
        Dim StandardPilePropertyDirectory = StandardLibraryDirectory & "\" + "PileLibrary"
        Dim StandardSoilCodeLibraryDirectory = StandardLibraryDirectory & "\" + "SoilCodeLibrary"
        Dim soilthumbnailFolder = DeepEX_ResultDirectory & "\DesignFigures"
        Dim MainDirectory As String
        Dim SoilcodeDocumentationDirectory = DeepEX_ResultDirectory + "\SoilCodeDocumentation"

        Try

            MainDirectory = FileUtilities.GetDeepEXDocumentsFolder()
            MainDirectory += "\"

            ' The root folder name comes from UnitConversions.FileNameZ. MaterialName and
            ' DemoSettings both receive this root, with trailing forward slashes trimmed from
            ' DemoSettings. CopyDefaultSettingsToDocFolder builds its settings path from
            ' MaterialName, so this method must run first.
            Dim TemporaryFileFolder = MainDirectory + UnitConversions.FileNameZ
            UnitConversions.MaterialName = TemporaryFileFolder
            UnitConversions.DemoSettings = TemporaryFileFolder
            UnitConversions.DemoSettings = UnitConversions.DemoSettings.TrimEnd("/"c)


            ' Every path built above is prefixed with the root folder.
            TempFileDirectory = TemporaryFileFolder + TempFileDirectory
            SettingsFileDirectory = TemporaryFileFolder + SettingsFileDirectory
            ProjectDirectory = TemporaryFileFolder + ProjectDirectory
            DeepEX_ResultDirectory = TemporaryFileFolder + DeepEX_ResultDirectory
            PostResultDirectory = TemporaryFileFolder + PostResultDirectory
            BridgeDefaultDirectory = TemporaryFileFolder + BridgeDefaultDirectory
            BridgeStandardLibraryDirectory = TemporaryFileFolder + BridgeStandardLibraryDirectory
            StandardLibraryDirectory = TemporaryFileFolder + StandardLibraryDirectory
            StandardSoilThumbnailDirectory = TemporaryFileFolder + StandardSoilThumbnailDirectory
            StandardPilePropertyDirectory = TemporaryFileFolder + StandardPilePropertyDirectory
            StandardSoilCodeLibraryDirectory = TemporaryFileFolder + StandardSoilCodeLibraryDirectory
            soilthumbnailFolder = TemporaryFileFolder + soilthumbnailFolder

            SoilcodeDocumentationDirectory = TemporaryFileFolder + SoilcodeDocumentationDirectory


            ' My.Computer.FileSystem.CreateDirectory also creates missing parent folders, so
            ' creation does not depend on the order of these checks.
            If Not My.Computer.FileSystem.DirectoryExists(TemporaryFileFolder) Then
                My.Computer.FileSystem.CreateDirectory(TemporaryFileFolder)
                MainDirectory = MainDirectory
            End If
            If Not My.Computer.FileSystem.DirectoryExists(TempFileDirectory) Then
                My.Computer.FileSystem.CreateDirectory(TempFileDirectory)
                MainDirectory = MainDirectory
            End If
            If Not My.Computer.FileSystem.DirectoryExists(DeepEX_ResultDirectory) Then
                My.Computer.FileSystem.CreateDirectory(DeepEX_ResultDirectory)
                MainDirectory = MainDirectory
            End If
            If Not My.Computer.FileSystem.DirectoryExists(BridgeStandardLibraryDirectory) Then
                My.Computer.FileSystem.CreateDirectory(BridgeStandardLibraryDirectory)
                MainDirectory = MainDirectory
            End If
            If Not My.Computer.FileSystem.DirectoryExists(StandardLibraryDirectory) Then
                My.Computer.FileSystem.CreateDirectory(StandardLibraryDirectory)
                MainDirectory = MainDirectory
            End If
            If Not My.Computer.FileSystem.DirectoryExists(StandardSoilCodeLibraryDirectory) Then
                My.Computer.FileSystem.CreateDirectory(StandardSoilCodeLibraryDirectory)
            End If
            If Not My.Computer.FileSystem.DirectoryExists(soilthumbnailFolder) Then
                My.Computer.FileSystem.CreateDirectory(soilthumbnailFolder)
            End If
            If Not My.Computer.FileSystem.DirectoryExists(SoilcodeDocumentationDirectory) Then
                My.Computer.FileSystem.CreateDirectory(SoilcodeDocumentationDirectory)
            End If

            'settings
            If Not My.Computer.FileSystem.DirectoryExists(SettingsFileDirectory) Then
                ' BasePath gets the settings folder whether the folder was just created or already
                ' existed.
                My.Computer.FileSystem.CreateDirectory(SettingsFileDirectory)
                FileUtilities.DefaultLog.BasePath = SettingsFileDirectory
                MainDirectory = MainDirectory
            Else
                FileUtilities.DefaultLog.BasePath = SettingsFileDirectory
            End If
            '' do not delete settings file directory

            If Not My.Computer.FileSystem.DirectoryExists(BridgeDefaultDirectory) Then
                'copy default load file
                My.Computer.FileSystem.CreateDirectory(BridgeDefaultDirectory)
                ' This runs only when the bridge default folder is first created: a
                ' LoadDefaultYdcs subfolder is made and loaddefault.joiml is copied in from the
                ' program folder. If the folder already exists, nothing is copied again, even when
                ' the file is gone.
                BridgeDefaultDirectory += "\" & "LoadDefaultYdcs" & "\"
                My.Computer.FileSystem.CreateDirectory(BridgeDefaultDirectory)
                Dim pathstring = UnitConversions.ProjectFolder & "\" & "loaddefault.joiml"
                Dim tempdoc = BridgeDefaultDirectory & "\" & "loaddefault.joiml"
                My.Computer.FileSystem.CopyFile(pathstring, tempdoc)
            End If

            'standard library soil thumbnail, pile library and soil code library
            If Not My.Computer.FileSystem.DirectoryExists(StandardSoilThumbnailDirectory) Then
                My.Computer.FileSystem.CreateDirectory(StandardSoilThumbnailDirectory)
            End If
            If Not My.Computer.FileSystem.DirectoryExists(StandardPilePropertyDirectory) Then
                My.Computer.FileSystem.CreateDirectory(StandardPilePropertyDirectory)
            Else
                ' When the pile library folder already exists, the file named by
                ' MapData.MapFileName is deleted on every start.
                If My.Computer.FileSystem.FileExists(StandardPilePropertyDirectory + "\" + MapDataHelpers.MapData.MapFileName) Then
                    My.Computer.FileSystem.DeleteFile(StandardPilePropertyDirectory + "\" + MapDataHelpers.MapData.MapFileName)
                End If
            End If
            If Not My.Computer.FileSystem.DirectoryExists(ProjectDirectory) Then
                My.Computer.FileSystem.CreateDirectory(ProjectDirectory)
            End If

            'assign current temporary library, project library and settings libray
            UnitConversions.TitleText = TempFileDirectory
            ' HeaderText gets the same result-report folder as DeepEX_ResultDirectory because both
            ' were built from the same subfolder. ErrorMessage mirrors RowHeaderText.
            UnitConversions.HeaderText = PostResultDirectory
            UnitConversions.RowHeaderText = StandardSoilCodeLibraryDirectory
            UnitConversions.ErrorMessage = UnitConversions.RowHeaderText
            UnitConversions.DefaultSoilThumbnailDirectory = soilthumbnailFolder
            UnitConversions.ColumnHeaderText = SoilcodeDocumentationDirectory
            UnitConversions.DefaultTemporaryFileFolder = TemporaryFileFolder
            ' Both library paths are stored with a trailing backslash, so a bare file name can be
            ' appended.
            StandardSoilThumbnail.StandardSoilThumbNailDirectory = StandardSoilThumbnailDirectory + "\"
            MapDataHelpers.MapData.BasePath = StandardPilePropertyDirectory + "\"
        Catch ex As Exception
            ' Any failure while building or creating folders ends here with a message box. Shared
            ' paths assigned before the failure keep their new values, and the rest keep their old
            ' ones.
            MsgBox("Your current window account have issue. Make sure: A) you are using window administrator, b) you have window administrator rights. Error message generated: " + ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle + " error!")
        End Try

        ' Sits after the Try block, so it runs even when folder setup failed.
        EarthPressure.IsMetric = UnitConversions.AnalysisCheckEnabled
    End Sub

    Sub CopyDefaultSettingsToDocFolder()
        ' MaterialName holds the per-user root set by ExamineTemporaryFileDirectory.
        Dim SettingsFilePath = UnitConversions.MaterialName & "\" + "DefaultSettings.ini"

        ' SettingsManager first points at the template in the program folder. It switches to the
        ' per-user copy only once that copy exists or has just been copied, so a failed copy
        ' leaves it on the template.
        SettingsManager.SettingsFilePath = UnitConversions.ProjectFolder & "\" + "DefaultSettings.ini"
        If Not My.Computer.FileSystem.FileExists(SettingsFilePath) Then
            Try


                Dim templateFileOrig = UnitConversions.ProjectFolder & "\" + "DefaultSettings.ini"

                Call My.Computer.FileSystem.CopyFile(templateFileOrig, SettingsFilePath)
                SettingsManager.SettingsFilePath = SettingsFilePath
            Catch ex As Exception

            End Try

        Else
            SettingsManager.SettingsFilePath = SettingsFilePath
        End If

    End Sub

    ' The standard library's soil thumbnail folder, set where the start examines its folders.
    Public Class StandardSoilThumbnail
        ''' <summary>
        ''' Once set, the value ends with a backslash.
        ''' </summary>
        Public Shared StandardSoilThumbNailDirectory As String
    End Class
End Module
