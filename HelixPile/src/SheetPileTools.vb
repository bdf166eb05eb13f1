''' <summary>
''' Reads sheet-pile sections from tab-separated catalogue files under ProjectFolder, fills combo
''' boxes and parallel lists from them, and loads one chosen row into a SheetPileSection, converting
''' units through MaterialTable when the row's unit code differs from the caller's. That structure
''' is then written to and read from XML and delimited text, mapped onto a
''' SteelBeamXml.SteelBeamSection, drawn as a filled outline, and used to estimate a plastic section
''' modulus. CombinedSheetPileData gets its own XML, text and unit-conversion routines. The readers
''' that open T or T.va0 share the FileBusy flag: each waits while it is set, sets it around its
''' read and clears it in Finally.
''' </summary>
Module SheetPileTools
    ' Separator between ProjectFolder (held without a trailing one) and the catalogue file names.
    Private Const tds As String = "\"

    ''' <summary>
    ''' Flag shared by the catalogue readers in this module: each loops on UnitConversions.Wait
    ''' while it is True, sets it before or after opening its file, and resets it to False in
    ''' Finally, so a read that throws still releases it.
    ''' </summary>
    Public FileBusy As Boolean
    ''' <summary>
    ''' One catalogue row as GetSheetPileFromDatabase fills it from text columns 0 to 5 and numeric
    ''' columns 7 to 15 of the T file; Zxx is not read from the catalogue and only travels through
    ''' the XML writer and reader.
    ''' </summary>
    Public Structure SheetPileSection
        Dim Designation As String
        Dim Manufacturer As String
        Dim Country As String
        Dim Shape As String
        Dim Interlock As String
        Dim HotRolled As String
        ''' <summary>
        ''' Alpha is in degrees wherever this module uses it: the drawing multiplies it by PI/180,
        ''' the modulus estimate passes it to GeometryHelpers.ToRadians, and an old-format string
        ''' without it gets 90.
        ''' </summary>
        Dim Area, Mass, FlangeWidth, Height, Tw, Tf, Ixx, Sxx, Zxx, Alpha As Double
    End Structure

    ''' <summary>
    ''' Appends the countries to whatever the box already holds without clearing it, so calling this
    ''' twice lists every country twice.
    ''' </summary>
    Sub SheetPileListOfCountries(ByRef ComboBox_Countries As ComboBox)
        Dim CountriesList As New List(Of String)
        CountriesList = SheetPileListOfCountries()

        For i = 0 To CountriesList.Count - 1
            ComboBox_Countries.Items.Add(CountriesList(i))
        Next

    End Sub
    ''' <summary>
    ''' Returns one column of every data row of the T file in file order, after passing the list to
    ''' GeometryHelpers.ListRemoveDuplicates. The header row picks the column. A missing file shows
    ''' a message and yields an empty list; an empty file yields an empty list with no message.
    ''' </summary>
    Public Function SheetPileListOfCountries() As List(Of String)

        Dim CountriesList As New List(Of String)
        Dim FileNo As Integer
        Dim FileName As String
        Dim l As Integer

        Try
            ' A fixed file number 1 is used here and closed in Finally, unlike the SheetAdOnList
            ' readers below, which ask FreeFile for one.
            FileNo = 1
            FileName = ProjectFolder & tds & "T"
            FileOpen(FileNo, FileName, OpenMode.Input)
            ' Column 2 is used when no header cell starts with "Designation".
            Dim CountryIndex As Integer = 2
            Do Until EOF(FileNo)

                Dim str7 As String
                str7 = LineInput(FileNo)
                l += 1
                Dim ending(0) As Char
                ' Tab is the only field separator, and consecutive tabs give empty fields, so
                ' column positions stay fixed: A, tab, tab, C splits into "A", "" and "C".
                ending(0) = ChrW(9)
                Dim tline() As String
                tline = str7.Split(ending)
                If l >= 2 Then
                    If tline Is Nothing = False Then
                        ' A data row with fewer fields than the chosen index throws
                        ' IndexOutOfRangeException here; the Catch ends the read, and the values
                        ' gathered so far are still returned.
                        CountriesList.Add(tline(CountryIndex))
                    End If
                Else
                    For k = 0 To tline.GetUpperBound(0)
                        ' The first header cell beginning with "Designation" wins, and Exit For
                        ' keeps later matches from moving the index.
                        If tline(k).StartsWith("Designation") Then
                            CountryIndex = k
                            Exit For
                        End If
                    Next
                End If
            Loop

        Catch ex As Exception
            ' l counts the lines read, so this message appears only when the failure came before
            ' the first line, for example when FileOpen cannot find the file; later failures end
            ' the read silently.
            If l = 0 Then MsgBox("cold-formed sections database " & FileName)
        Finally
            FileClose(1)
        End Try
        ' This runs after Finally has closed the file, whether or not the read failed.
        GeometryHelpers.ListRemoveDuplicates(CountriesList)

        Return CountriesList

    End Function

    ''' <summary>
    ''' Appends to the existing items without clearing, as the countries overload does.
    ''' </summary>
    Public Sub SheetPileListOfManufacturers(ByRef ComboBox_Manufacturers As ComboBox)

        Dim ManufacturersList As New List(Of String)
        ManufacturersList = SheetPileListOfManufacturers()
        For i = 0 To ManufacturersList.Count - 1
            ComboBox_Manufacturers.Items.Add(ManufacturersList(i))
        Next

    End Sub

    ''' <summary>
    ''' Uses the same scan over the same T file as SheetPileListOfCountries, but the column defaults
    ''' to 1 and is chosen by the first header cell starting with "Manufacturer".
    ''' </summary>
    Public Function SheetPileListOfManufacturers() As List(Of String)

        Dim ManufacturersList As New List(Of String)

        Dim FileNo As Integer
        Dim FileName As String
        Dim l As Integer

        Try
            FileNo = 1
            FileName = ProjectFolder & tds & "T"
            FileOpen(FileNo, FileName, OpenMode.Input)
            Dim ManufacturerIndex As Integer = 1
            Do Until EOF(FileNo)

                Dim str7 As String
                str7 = LineInput(FileNo)
                l += 1
                Dim ending(0) As Char
                ending(0) = ChrW(9)
                Dim tline() As String
                tline = str7.Split(ending)
                If l >= 2 Then
                    If tline Is Nothing = False Then
                        ' A short row throws here and ends the scan, keeping the manufacturers
                        ' already collected.
                        ManufacturersList.Add(tline(ManufacturerIndex))
                    End If
                Else
                    For k = 0 To tline.GetUpperBound(0)
                        If tline(k).StartsWith("Manufacturer") Then
                            ManufacturerIndex = k
                            Exit For
                        End If
                    Next
                End If
            Loop

        Catch ex As Exception
            ' Shown only when nothing was read, as in the countries reader.
            If l = 0 Then MsgBox("cold-formed sections database " & FileName)
        Finally
            FileClose(1)
        End Try
        GeometryHelpers.ListRemoveDuplicates(ManufacturersList)

        Return ManufacturersList

    End Function
    ''' <summary>
    ''' Appends column 0 of every data row of SheetAdOnList.va0 to the box, in file order, with no
    ''' filtering and no clearing; the first line is skipped as a header.
    ''' </summary>
    Sub PopulateSheetPileList(ByRef ComboBox_Shapes As ComboBox)

        Dim l As Integer
        Dim FileNo As Integer, FileName As String
        Try

            ' FileNo is set before FileOpen, so the Finally can close this number even when the
            ' open throws.
            FileNo = FreeFile()
            FileName = ProjectFolder & tds & "SheetAdOnList.va0"

            FileOpen(FileNo, FileName, OpenMode.Input)
            Dim ShapeIndex As Integer = 0
            Do Until EOF(FileNo)

                Dim str7 As String
                str7 = LineInput(FileNo)
                l += 1
                Dim ending(0) As Char
                ending(0) = ChrW(9)
                Dim tline() As String
                tline = str7.Split(ending)

                ' l >= 2 skips the header line; a line without tabs still gives a one-element
                ' array, so column 0 always exists.
                If l >= 2 AndAlso tline Is Nothing = False Then
                    ComboBox_Shapes.Items.Add(tline(ShapeIndex))
                End If
            Loop

        Catch ex As Exception
            ' Only a failure before the first line, such as a missing file, shows this message.
            If l = 0 Then MsgBox("adobe database " & FileName)
        Finally
            FileClose(FileNo)
        End Try

    End Sub
    ''' <summary>
    ''' Performs the same read as the overload above for an Elegant.Ui.ComboBox; a change to the
    ''' file layout has to be made in both.
    ''' </summary>
    Public Sub PopulateSheetPileList(ByRef Cmbx As Elegant.Ui.ComboBox)

        Dim l As Integer
        Dim FileNo As Integer, FileName As String
        Try

            FileNo = FreeFile()
            FileName = ProjectFolder & tds & "SheetAdOnList.va0"

            FileOpen(FileNo, FileName, OpenMode.Input)
            Dim ShapeIndex As Integer = 0
            Do Until EOF(FileNo)

                Dim str7 As String
                str7 = LineInput(FileNo)
                l += 1
                Dim ending(0) As Char
                ending(0) = ChrW(9)
                Dim tline() As String
                tline = str7.Split(ending)

                If l >= 2 AndAlso tline Is Nothing = False Then
                    Cmbx.Items.Add(tline(ShapeIndex))
                End If
            Loop

        Catch ex As Exception
            If l = 0 Then MsgBox("adobe database " & FileName)
        Finally
            FileClose(FileNo)
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the box from SheetAdOnList.va0, keeping rows whose column 1 equals countrySelection
    ''' and whose column 2 equals manufacturerSelection. A selection starting with "All" matches
    ''' every row for that column, so "All" with "M1" lists every row whose column 2 is M1, whatever
    ''' its column 1.
    ''' </summary>
    Sub PopulateSheetPileList(ByRef ComboBox_Shapes As ComboBox, ByRef countrySelection As String, ByRef manufacturerSelection As String)

        ' Clearing first means the box shows only this call's matches, and stays empty if the file
        ' fails to open.
        ComboBox_Shapes.Items.Clear()
        Dim l As Integer = 0
        Dim FileNo As Integer, FileName As String
        Try
            FileNo = 1
            FileNo = FreeFile()
            FileName = ProjectFolder & tds & "SheetAdOnList.va0"

            FileOpen(FileNo, FileName, OpenMode.Input)
            Do Until EOF(FileNo)

                Dim str7 As String
                str7 = LineInput(FileNo)
                l += 1
                Dim ending(0) As Char
                ending(0) = ChrW(9)
                Dim tline() As String
                tline = str7.Split(ending)
                Dim Country As String
                Dim Manufacturer As String

                If l >= 2 AndAlso tline Is Nothing = False Then
                    ' In this file column 1 is read as country and column 2 as manufacturer, while
                    ' the T-file readers take manufacturer from 1 and country from 2, so the two
                    ' files keep separate layouts.
                    Country = tline(1)
                    Manufacturer = tline(2)
                    Dim IsCountryEntityFound As Boolean = False
                    Dim IsManufacturerEntityFound As Boolean = False


                    ' A Nothing selection throws NullReferenceException at StartsWith; the Catch
                    ' then ends the scan without a message, because l is already at least 2.
                    If countrySelection.StartsWith("All") Then
                        IsCountryEntityFound = True
                    ElseIf countrySelection = Country Then
                        IsCountryEntityFound = True
                    End If
                    If manufacturerSelection.StartsWith("All") Then
                        IsManufacturerEntityFound = True
                    ElseIf manufacturerSelection = Manufacturer Then
                        IsManufacturerEntityFound = True
                    End If

                    ' Both flags must be True for the row's column 0 to be added.
                    If IsManufacturerEntityFound And IsCountryEntityFound Then
                        ComboBox_Shapes.Items.Add(tline(0))
                    End If
                End If
            Loop

        Catch ex As Exception
            ' As in the other readers, only a failure before any line was read shows this message.
            If l = 0 Then MsgBox("Sheet Pile database couldnot be read, check " & FileName)
        Finally
            FileClose(FileNo)
        End Try

    End Sub
    ''' <summary>
    ''' Finds the first row of the T file whose column 0 equals ShapesStr ignoring case, and copies
    ''' its columns into aSheetPileData. Units are converted when the row's column 6 differs from
    ''' LengthUnitConvertor. If no row matches, aSheetPileData is left as it came in. A positive
    ''' CustoFileno replaces the number from FreeFile.
    ''' </summary>
    Public Sub GetSheetPileFromDatabase(ByVal ShapesStr As String, ByRef aSheetPileData As SheetPileSection,
                                        ByRef LengthUnitConvertor As Integer, ByRef IsDatabaseMetric As Boolean, Optional CustoFileno As Integer = -1)

        Dim FileNo As Integer, FileName As String
        Dim l As Integer
        Try
            ' Waits while another reader holds FileBusy, then claims it; Finally and the last line
            ' of the method release it.
            While FileBusy = True
                UnitConversions.Wait(0.2)
            End While
            FileBusy = True
            FileNo = FreeFile()
            If CustoFileno > 0 Then
                FileNo = CustoFileno
            End If
            FileName = ProjectFolder & tds & "T"

            Dim str7 As String
            Try
                ' Closes whatever is open on the chosen number first, so a number passed in
                ' through CustoFileno can be reopened; any error from that close is ignored.
                FileClose(FileNo)
            Catch ex As Exception

            End Try
            Dim trial As Integer = 0
            Dim IsFileOpen As Boolean
            ' Makes up to eleven attempts (trial 0 to 10), with UnitConversions.Wait(0.4) after
            ' each failure; a successful open sets IsFileOpen and leaves the loop.
            Do
                Try
                    FileOpen(FileNo, FileName, OpenMode.Input)
                    FileBusy = True
                    IsFileOpen = CByte(True)
                    Exit Do
                Catch ex As Exception
                    UnitConversions.Wait(0.4)
                End Try
                trial += 1
            Loop Until trial > 10
            ' One more open is tried after the retries; if it fails too, the exception goes to the
            ' outer Catch and then to Finally.
            If IsFileOpen = False Then FileOpen(FileNo, FileName, OpenMode.Input)

            ' The header line is read and discarded, so data starts at the second line.
            str7 = LineInput(FileNo)
            Do Until EOF(FileNo)
                str7 = LineInput(FileNo)
                Dim ending(0) As Char
                ending(0) = ChrW(9)
                Dim tline() As String
                Dim newline = "Shape Designation"
                ' Each row passes through UnitConversions.Smart_DecimalStringReplace before it is
                ' split, the same step the list loaders apply.
                UnitConversions.Smart_DecimalStringReplace(str7, newline)
                tline = str7.Split(ending)

                ' Both sides are upper-cased and compared in text mode, so "s1" finds a row whose
                ' designation is "S1".
                If StrComp(ShapesStr.ToUpper(), tline(0).ToUpper(), CompareMethod.Text) = 0 Then
                    aSheetPileData.Designation = tline(0)
                    aSheetPileData.Manufacturer = tline(1)
                    aSheetPileData.Country = tline(2)
                    aSheetPileData.Shape = tline(3)
                    aSheetPileData.Interlock = tline(4)
                    aSheetPileData.HotRolled = tline(5)
                    ' Column 6 is the row's unit code. It is compared with LengthUnitConvertor,
                    ' and both are used as 1-based indexes into MaterialTable.
                    Dim l0Type As Integer = CInt(tline(6))
                    aSheetPileData.Area = CDbl(tline(7))
                    ' Column order here is 7 Area, 8 FlangeWidth, 9 Mass, 10 Height, 11 Tf and 12
                    ' Tw; the XML and string formats below use other orders.
                    aSheetPileData.FlangeWidth = CDbl(tline(8))
                    aSheetPileData.Mass = CDbl(tline(9))
                    aSheetPileData.Height = CDbl(tline(10))
                    aSheetPileData.Tf = CDbl(tline(11))
                    aSheetPileData.Tw = CDbl(tline(12))
                    aSheetPileData.Ixx = CDbl(tline(13))
                    aSheetPileData.Sxx = CDbl(tline(14))
                    aSheetPileData.Alpha = CDbl(tline(15))
                    If l0Type <> LengthUnitConvertor Then
                        ' For example, a row with code 1 read for LengthUnitConvertor 2 builds a
                        ' converter from MaterialTable(0) to MaterialTable(1) and hands it, with
                        ' IsDatabaseMetric, to ModifyUnits_SheetPile.
                        Dim unit_Cm As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(MaterialTable(l0Type - 1), MaterialTable(LengthUnitConvertor - 1))
                        ModifyUnits_SheetPile(aSheetPileData, unit_Cm, IsDatabaseMetric)
                    End If
                    ' Only the first matching row is used.
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            ' l is never advanced in this method, so every caught exception shows the message with
            ' the file number, path and exception text.
            If l = 0 Then MsgBox("cold-formed sections database " & FileNo & "-" & FileName & "customcoldformedbeamcatalogue" & vbCrLf & ex.ToString)
        Finally
            ' Finally closes the file and releases FileBusy on every path, including the Exit Do
            ' and a failed open.
            FileClose(FileNo)
            FileBusy = False
        End Try
        FileBusy = False
    End Sub
    ''' <summary>
    ''' Variant of the lookup that reads the whole T.va0 file into one string, appending "|" after
    ''' each line. It then walks that string with GetTextToChar from a moving textStart cursor and
    ''' returns from inside the loop at the first token that matches ShapesStr, ignoring case.
    ''' </summary>
    Public Sub GetSheetPileFromDatabase_OLD(ByVal ShapesStr As String, ByRef aSheetPileData As SheetPileSection,
                                        ByRef LengthUnitConvertor As Integer, ByRef IsDatabaseMetric As Boolean, Optional CustoFileno As Integer = -1)
        Dim FileName As String = ProjectFolder & tds & "customcoldformedbeamcatalogue.va0"
        Dim FileNo As Integer
        Dim l As Integer
        Try


            FileNo = FreeFile()
            If CustoFileno > 0 Then
                FileNo = CustoFileno
            End If
            FileName = ProjectFolder & tds & "T.va0"


            ' Waits on FileBusy here, but sets the flag only after the open has succeeded.
            While FileBusy = True
                UnitConversions.Wait(0.4)
            End While

            Dim str7, strTotal As String
            Try
                FileClose(FileNo)
            Catch ex As Exception

            End Try
            Dim trial As Integer = 0
            Dim IsFileOpen As Boolean

            ' Makes three open attempts (trial 0 to 2) before the final unguarded open.
            Do
                Try
                    FileOpen(FileNo, FileName, OpenMode.Input)
                    IsFileOpen = CByte(True)
                    Exit Do
                Catch ex As Exception
                    UnitConversions.Wait(0.4)
                End Try
                trial += 1
            Loop Until trial > 2

            If IsFileOpen = False Then FileOpen(FileNo, FileName, OpenMode.Input)

            FileBusy = True

            ' l counts the lines read, and the For loop below runs at most that many times.
            Do Until EOF(FileNo)
                str7 = LineInput(FileNo)
                ' Lines "H" and "S1" become "H|S1|", so "|" separates lines in strTotal.
                strTotal &= str7 & "|"
                l += 1
            Loop

            Dim Newline As String = "|"
            UnitConversions.Smart_DecimalStringReplace(strTotal, Newline)

            Dim textEnd As Integer = strTotal.Length
            Dim textStart As Integer = 0
            Dim tline As String

            For contrl = 1 To l
                tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                ' The cursor moves past the token and one separator.
                textStart += tline.Length + 1
                If StrComp(ShapesStr.ToUpper(), tline.ToUpper(), CompareMethod.Text) = 0 Then
                    aSheetPileData.Designation = tline
                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Manufacturer = tline
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Country = tline
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Shape = tline
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Interlock = tline
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.HotRolled = tline
                    textStart += tline.Length + 1
                    Dim l0Type As Integer
                    ' l0Type is read with UnitConversions.GetTextToCharNew and its own terminator
                    ' character, from the current textStart, before Area is taken.
                    l0Type = CInt(UnitConversions.GetTextToCharNew(strTotal, textStart, ChrW(829)))

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Area = CDbl(tline)
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.FlangeWidth = CDbl(tline)
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Mass = CDbl(tline)
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Height = CDbl(tline)
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Tf = CDbl(tline)
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Tw = CDbl(tline)
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Ixx = CDbl(tline)
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Sxx = CDbl(tline)
                    textStart += tline.Length + 1

                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    aSheetPileData.Alpha = CDbl(tline)
                    textStart += tline.Length + 1


                    ' Uses the same unit conversion as GetSheetPileFromDatabase.
                    If l0Type <> LengthUnitConvertor Then
                        Dim unit_Cm As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(MaterialTable(l0Type - 1), MaterialTable(LengthUnitConvertor - 1))
                        ModifyUnits_SheetPile(aSheetPileData, unit_Cm, IsDatabaseMetric)
                    End If
                    ' Exit Sub still runs Finally, which closes the file and clears FileBusy.
                    Exit Sub
                Else
                    tline = GetTextToChar(strTotal, textStart, textEnd, "|", True)
                    ' A non-matching entry moves the cursor by the token length plus two, where a
                    ' match advances by one per field.
                    textStart += tline.Length + 2
                End If
            Next
        Catch ex As Exception
            ' l is set while reading, so only failures before the first line, such as an open that
            ' never succeeds, show the message.
            If l = 0 Then MsgBox("cold-formed sections database " & FileNo & "-" & FileName & "customcoldformedbeamcatalogue" & vbCrLf & ex.ToString)
        Finally
            FileClose(FileNo)
            FileBusy = False
        End Try
    End Sub
    ''' <summary>
    ''' Appends one entry per data row of T.va0 to five parallel lists: column 0 to ShapesEng, 1 to
    ''' ShapesMetric, 7 to ShapeAreaProp, 9 to ShapeGeomProp and 10 to ShapeStaticProp. The three
    ''' numeric entries are scaled when the row's unit code differs from LengthUnitConvertor. The
    ''' lists are not cleared first.
    ''' </summary>
    Public Sub UpdateSheetPileListFromDatabase_ARRAY(ByRef ShapesEng As List(Of String), ByRef ShapesMetric As List(Of String),
                                                     ByRef ShapeStaticProp As List(Of Double), ByRef ShapeAreaProp As List(Of Double),
                                                     ByRef ShapeGeomProp As List(Of Double), ByRef LengthUnitConvertor As Integer, ByVal CustoFileno As Integer)


        Dim FileNo As Integer, FileName As String = ProjectFolder & tds & "customcoldformedbeamcatalogue.va0"
        Dim l As Integer
        Try
            While FileBusy = True
                UnitConversions.Wait(0.4)
            End While
            FileBusy = True
            FileNo = FreeFile()

            If CustoFileno > 0 Then
                FileNo = CustoFileno
            End If

            FileName = ProjectFolder & tds & "T.va0"
            Dim str7 As String
            Try
                FileClose(FileNo)
            Catch ex As Exception

            End Try
            Dim trial As Integer = 0
            Dim IsFileOpen As Boolean
            Do
                Try
                    FileOpen(FileNo, FileName, OpenMode.Input)
                    FileBusy = True
                    IsFileOpen = CByte(True)
                    Exit Do
                Catch ex As Exception
                    UnitConversions.Wait(0.4)
                End Try
                trial += 1
            Loop Until trial > 2
            If IsFileOpen = False Then FileOpen(FileNo, FileName, OpenMode.Input)
            str7 = LineInput(FileNo)
            ' indexer counts the rows read in this call from 0, so it addresses the just-added
            ' entries only when the three numeric lists come in empty; with earlier entries
            ' present, the scaling would land on those instead.
            Dim indexer As Integer = -1
            Do Until EOF(FileNo)
                indexer += 1

                str7 = LineInput(FileNo)
                Dim newline = "Shape Designation"

                UnitConversions.Smart_DecimalStringReplace(str7, newline)

                Dim ending(0) As Char
                ending(0) = ChrW(9)
                Dim tline() As String
                tline = str7.Split(ending)

                ShapesEng.Add(tline(0))
                ShapesMetric.Add(tline(1))
                ' A row with fewer than 11 fields, or non-numeric text in columns 6, 7, 9 or 10,
                ' throws and ends the scan. The two string lists already hold that row, so the
                ' five lists can then differ in length.
                Dim l0Type As Integer = CInt(tline(6))
                Dim PropValue As Double
                PropValue = CDbl(tline(7))
                ShapeAreaProp.Add(PropValue)
                PropValue = CDbl(tline(9))
                ShapeGeomProp.Add(PropValue)
                PropValue = CDbl(tline(10))
                ShapeStaticProp.Add(PropValue)

                If l0Type <> LengthUnitConvertor Then
                    Dim unit_Cm As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(MaterialTable(l0Type - 1), MaterialTable(LengthUnitConvertor - 1))
                    ' Each list gets its own factor from the converter between the two
                    ' MaterialTable entries: ShapeStaticProp by Dx, ShapeAreaProp by
                    ' CrossSectionArea divided by L, and ShapeGeomProp by Weight.
                    ShapeStaticProp(indexer) *= unit_Cm.Dx
                    ShapeAreaProp(indexer) *= unit_Cm.CrossSectionArea / unit_Cm.L
                    ShapeGeomProp(indexer) *= unit_Cm.Weight
                End If
            Loop
        Catch ex As Exception
            ' l is never advanced here, so every caught exception shows this message.
            If l = 0 Then MsgBox("cold-formed sections database " & FileName & "-" & FileNo & "|" & ex.ToString)
        Finally
            FileClose(FileNo)
            FileBusy = False
        End Try
        FileBusy = False
    End Sub


    ''' <summary>
    ''' Performs the same load as the overload above, but clears the five lists first and keeps only
    ''' rows whose column 1 equals DesType, ignoring case. It makes eleven open attempts instead of
    ''' three.
    ''' </summary>
    Public Sub UpdateSheetPileListFromDatabase_ARRAY(ByRef ShapesEng As List(Of String), ByRef ShapesMetric As List(Of String),
                                         ByRef ShapeStaticProp As List(Of Double), ByRef ShapeAreaProp As List(Of Double),
                                         ByRef ShapeGeomProp As List(Of Double), ByRef DesType As String, ByRef LengthUnitConvertor As Integer,
                                         ByVal CustoFileno As Integer)

        Dim FileNo As Integer, FileName As String
        Dim l As Integer
        Try
            While FileBusy = True
                UnitConversions.Wait(0.4)
            End While
            FileBusy = True
            FileNo = FreeFile()

            If CustoFileno > 0 Then
                FileNo = CustoFileno
            End If

            FileName = ProjectFolder & tds & "T.va0"
            Dim str7 As String
            Try
                FileClose(FileNo)
            Catch ex As Exception

            End Try
            Dim trial As Integer = 0
            Dim IsFileOpen As Boolean
            Do
                Try
                    FileOpen(FileNo, FileName, OpenMode.Input)
                    FileBusy = True
                    IsFileOpen = CByte(True)
                    Exit Do
                Catch ex As Exception
                    UnitConversions.Wait(0.4)
                End Try
                trial += 1
            Loop Until trial > 10

            If IsFileOpen = False Then FileOpen(FileNo, FileName, OpenMode.Input)
            ' The lists are cleared only after the file has opened, so a failed open leaves the
            ' caller's lists untouched.
            ShapesEng.Clear()
            ShapesMetric.Clear()
            ShapeStaticProp.Clear()
            ShapeAreaProp.Clear()
            ShapeGeomProp.Clear()
            str7 = LineInput(FileNo)
            Dim indexer As Integer = -1
            Do Until EOF(FileNo)

                str7 = LineInput(FileNo)
                Dim newline = "Shape Designation"
                UnitConversions.Smart_DecimalStringReplace(str7, newline)
                Dim ending(0) As Char
                ending(0) = ChrW(9)
                Dim tline() As String
                tline = str7.Split(ending)
                ' A Nothing DesType throws NullReferenceException at ToUpper, which the Catch
                ' reports with the message.
                If DesType.ToUpper() = tline(1).ToUpper() Then
                    ' indexer advances only for kept rows, and the lists were just cleared, so it
                    ' always points at the entry added for this row.
                    indexer += 1
                    ShapesEng.Add(tline(0))
                    ShapesMetric.Add(tline(1))
                    Dim l0Type As Integer = CInt(tline(6))
                    Dim PropValue As Double
                    PropValue = CDbl(tline(7))
                    ShapeAreaProp.Add(PropValue)
                    PropValue = CDbl(tline(9))
                    ShapeGeomProp.Add(PropValue)
                    PropValue = CDbl(tline(10))
                    ShapeStaticProp.Add(PropValue)

                    If l0Type <> LengthUnitConvertor Then
                        Dim unit_Cm As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(MaterialTable(l0Type - 1), MaterialTable(LengthUnitConvertor - 1))
                        ShapeStaticProp(indexer) *= unit_Cm.Dx
                        ShapeAreaProp(indexer) *= unit_Cm.CrossSectionArea / unit_Cm.L
                        ShapeGeomProp(indexer) *= unit_Cm.Weight
                    End If
                End If

            Loop
        Catch ex As Exception
            If l = 0 Then MsgBox("cold-formed sections database customcoldformedbeamcatalogue could not be read, database path: " & FileName & "-" & FileNo & vbCrLf & ex.ToString)
        Finally
            FileClose(FileNo)
            FileBusy = False
        End Try
        FileBusy = False
    End Sub
    ''' <summary>
    ''' Writes one element named objectType, with a name attribute and one child per field. The
    ''' numeric children use short names (A for Area, W for Mass, b for FlangeWidth, h for Height)
    ''' that ReadSheetPileXML maps back.
    ''' </summary>
    Public Sub WriteSheetPileToXML(ByRef E As Xml.XmlWriter, ByRef mSheetPile As SheetPileSection, ByRef objectType As String, ByRef objectName As String)

        E.WriteStartElement(objectType)
        E.WriteAttributeString("name", objectName)

        E.WriteElementString("Designation", mSheetPile.Designation)
        E.WriteElementString("Manufacturer", mSheetPile.Manufacturer)
        E.WriteElementString("Country", mSheetPile.Country)
        E.WriteElementString("Shape", mSheetPile.Shape)
        E.WriteElementString("Interlock", mSheetPile.Interlock)
        E.WriteElementString("HotRolled", mSheetPile.HotRolled)
        ' CStr follows the current culture, and ReadSheetPileXML converts back with CDbl, which
        ' does too.
        E.WriteElementString("A", CStr(mSheetPile.Area))
        E.WriteElementString("W", CStr(mSheetPile.Mass))
        E.WriteElementString("b", CStr(mSheetPile.FlangeWidth))
        E.WriteElementString("h", CStr(mSheetPile.Height))
        E.WriteElementString("Tw", CStr(mSheetPile.Tw))
        E.WriteElementString("Tf", CStr(mSheetPile.Tf))
        E.WriteElementString("Ixx", CStr(mSheetPile.Ixx))
        E.WriteElementString("Sxx", CStr(mSheetPile.Sxx))
        E.WriteElementString("Alpha", CStr(mSheetPile.Alpha))
        E.WriteElementString("Zxx", CStr(mSheetPile.Zxx))
        E.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Fills the fields from child elements whose local names match those WriteSheetPileToXML
    ''' writes. Unknown children are ignored, and a missing child leaves its field as it came in.
    ''' </summary>
    Public Sub ReadSheetPileXML(ByRef E As Xml.XmlNode, ByRef mSheetPile As SheetPileSection)

        ' Zxx is preset to -1, so a node without a Zxx child leaves that marker instead of a stale
        ' value.
        mSheetPile.Zxx = -1
        For Each item As Xml.XmlNode In E.ChildNodes
            Select Case item.LocalName
                Case "Designation" : mSheetPile.Designation = item.InnerText
                Case "Manufacturer" : mSheetPile.Manufacturer = item.InnerText
                Case "Country" : mSheetPile.Country = item.InnerText
                Case "Shape" : mSheetPile.Shape = item.InnerText
                Case "Interlock" : mSheetPile.Interlock = item.InnerText
                Case "HotRolled" : mSheetPile.HotRolled = item.InnerText
                ' Non-numeric text makes CDbl throw, and nothing here catches it, so the exception
                ' reaches the caller.
                Case "A" : mSheetPile.Area = CDbl(item.InnerText)
                Case "W" : mSheetPile.Mass = CDbl(item.InnerText)
                Case "b" : mSheetPile.FlangeWidth = CDbl(item.InnerText)
                Case "h" : mSheetPile.Height = CDbl(item.InnerText)
                Case "Tw" : mSheetPile.Tw = CDbl(item.InnerText)
                Case "Tf" : mSheetPile.Tf = CDbl(item.InnerText)
                Case "Ixx" : mSheetPile.Ixx = CDbl(item.InnerText)
                Case "Sxx" : mSheetPile.Sxx = CDbl(item.InnerText)
                Case "Alpha" : mSheetPile.Alpha = CDbl(item.InnerText)
                Case "Zxx" : mSheetPile.Zxx = CDbl(item.InnerText)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Appends the section to dataText as four CRLF-ended lines: Designation; Shape; eight numbers,
    ''' each followed by dlmchar, with the four text fields after them; and Alpha. StringToSheetPile
    ''' reads the same layout back.
    ''' </summary>
    Sub SheetPileToString(ByRef dataText As String, ByRef mSheetPileData As SheetPileSection, ByRef dlmchar As String)

        ' Empty text fields become "none" in the caller's structure too, since it is passed ByRef;
        ' in VB string comparison Nothing equals "", so an unset field is replaced as well.
        If mSheetPileData.Designation = "" Then mSheetPileData.Designation = "none"
        dataText &= mSheetPileData.Designation & vbCrLf
        If mSheetPileData.Shape = "" Then mSheetPileData.Shape = "none"
        dataText &= mSheetPileData.Shape & vbCrLf

        ' With dlmchar ";" and Area 10, FlangeWidth 0.6, Height 0.3, Ixx 2, Sxx 3, Tf 0.01, Tw
        ' 0.01 and Mass 50, a culture using a decimal point gives "10;0.6;0.3;2;3;0.01;0.01;50;",
        ' and the text fields follow on the same line.
        dataText &= mSheetPileData.Area & dlmchar & mSheetPileData.FlangeWidth & dlmchar & mSheetPileData.Height & dlmchar &
            mSheetPileData.Ixx & dlmchar & mSheetPileData.Sxx & dlmchar & mSheetPileData.Tf & dlmchar &
            mSheetPileData.Tw & dlmchar & mSheetPileData.Mass & dlmchar

        If mSheetPileData.Country = "" Then mSheetPileData.Country = "none"
        If mSheetPileData.Manufacturer = "" Then mSheetPileData.Manufacturer = "none"
        If mSheetPileData.HotRolled = "" Then mSheetPileData.HotRolled = "none"
        If mSheetPileData.Interlock = "" Then mSheetPileData.Interlock = "none"
        dataText &= mSheetPileData.Country & dlmchar & mSheetPileData.Manufacturer & dlmchar &
            mSheetPileData.HotRolled & dlmchar & mSheetPileData.Interlock & vbCrLf

        dataText &= mSheetPileData.Alpha & vbCrLf

    End Sub
    ''' <summary>
    ''' Parses the layout SheetPileToString writes, starting at startIndex, and returns the index
    ''' just past the last field read, so a caller can go on with the next item. A vrsn below 1.03
    ''' means the Alpha line is absent, and Alpha becomes 90.
    ''' </summary>
    Function StringToSheetPile(ByRef dataText As String, ByVal startIndex As Integer, ByRef mSheetPileData As SheetPileSection, ByRef dlmchar As String, ByRef vrsn As Double) As Integer

        Dim tString As String
        Dim indLen As Integer
        Dim universalStart As Integer

        ' indLen, the last index of dataText, is passed to every GetTextToChar call as its end
        ' argument.
        indLen = dataText.Length - 1
        universalStart = startIndex
        mSheetPileData.Designation = GetTextToChar(dataText, universalStart, indLen, "none", True)
        tString = mSheetPileData.Designation.ToString
        ' Designation and Shape each end with a CRLF, so the cursor skips their length plus two
        ' characters.
        universalStart += tString.Length + 2

        mSheetPileData.Shape = GetTextToChar(dataText, universalStart, indLen, "none", True)
        tString = mSheetPileData.Shape.ToString
        universalStart += tString.Length + 2

        mSheetPileData.Area = CDbl(GetTextToChar(dataText, universalStart, indLen, dlmchar, True))
        tString = mSheetPileData.Area.ToString
        ' The cursor advances by the length of Area.ToString, not of the text read, so it stays
        ' aligned only when each number prints back with exactly the characters that were written;
        ' the same holds for the numeric fields below.
        universalStart += tString.Length + 1

        mSheetPileData.FlangeWidth = CDbl(GetTextToChar(dataText, universalStart, indLen, dlmchar, True))
        tString = mSheetPileData.FlangeWidth.ToString
        universalStart += tString.Length + 1

        mSheetPileData.Height = CDbl(GetTextToChar(dataText, universalStart, indLen, dlmchar, True))
        tString = mSheetPileData.Height.ToString
        universalStart += tString.Length + 1

        mSheetPileData.Ixx = CDbl(GetTextToChar(dataText, universalStart, indLen, dlmchar, True))
        tString = mSheetPileData.Ixx.ToString
        universalStart += tString.Length + 1

        mSheetPileData.Sxx = CDbl(GetTextToChar(dataText, universalStart, indLen, dlmchar, True))
        tString = mSheetPileData.Sxx.ToString
        universalStart += tString.Length + 1

        mSheetPileData.Tf = CDbl(GetTextToChar(dataText, universalStart, indLen, dlmchar, True))
        tString = mSheetPileData.Tf.ToString
        universalStart += tString.Length + 1

        ' Tw advances by the length of the text actually read, not by its ToString form.
        Dim tString1 As String = GetTextToChar(dataText, universalStart, indLen, dlmchar, True)
        mSheetPileData.Tw = CDbl(tString1)
        tString = tString1
        universalStart += tString.Length + 1

        mSheetPileData.Mass = CDbl(GetTextToChar(dataText, universalStart, indLen, dlmchar, True))
        tString = mSheetPileData.Mass.ToString
        universalStart += tString.Length + 1

        mSheetPileData.Country = GetTextToChar(dataText, universalStart, indLen, dlmchar, True)
        tString = mSheetPileData.Country.ToString
        universalStart += tString.Length + 1

        mSheetPileData.Manufacturer = GetTextToChar(dataText, universalStart, indLen, dlmchar, True)
        tString = mSheetPileData.Manufacturer.ToString
        universalStart += tString.Length + 1

        mSheetPileData.HotRolled = GetTextToChar(dataText, universalStart, indLen, dlmchar, True)
        tString = mSheetPileData.HotRolled.ToString
        universalStart += tString.Length + 1

        mSheetPileData.Interlock = GetTextToChar(dataText, universalStart, indLen, "none", True)
        tString = mSheetPileData.Interlock.ToString
        ' Interlock ends its line, hence plus two.
        universalStart += tString.Length + 2

        ' From version 1.03 on, the Alpha line is read and skipped along with its CRLF.
        If vrsn >= 1.03 Then
            tString = GetTextToChar(dataText, universalStart, indLen, "none", True)
            mSheetPileData.Alpha = CDbl(tString)
            universalStart += tString.Length + 2
        Else
            mSheetPileData.Alpha = 90
        End If


        Return universalStart

    End Function
    ''' <summary>
    ''' Maps a sheet-pile section onto a SteelBeamXml.SteelBeamSection. Area, Ixx and Sxx are scaled
    ''' by SheetPileReduction, and the other members are filled from fixed values, E, Fy and ratios
    ''' taken from MaterialTable.
    ''' </summary>
    Public Sub Transfer_Sheet_To_Beam(ByRef mSheet As SheetPileSection, ByRef mBeam As SteelBeamXml.SteelBeamSection, ByRef E As Double, ByRef Fy As Double, ByRef LengthUnitConvertor As Integer, ByVal SheetPileReduction As Double)

        Dim B As Double = 2
        ' B starts at 2. For LengthUnitConvertor 2 or more it becomes 2/12 times
        ' MaterialTable(1).Dx over MaterialTable(LengthUnitConvertor - 1).Dx; for
        ' LengthUnitConvertor 2 both entries are the same, giving exactly 2/12, about 0.1667.
        If LengthUnitConvertor >= 2 Then
            B = 2 / 12 * MaterialTable(1).Dx / MaterialTable(LengthUnitConvertor - 1).Dx
        End If

        mBeam.Type = 0
        mBeam.A = mSheet.Area * SheetPileReduction
        mBeam.bf = B
        mBeam.tf = mSheet.Tf
        ' When Tf is 0, the value is Area divided by 2/12 * B; with B = 2 that is Area * 3, so
        ' Area 0.6 gives 1.8.
        If mSheet.Tf = 0 Then mBeam.tf = mSheet.Area / (2 / 12 * B)
        mBeam.D = mSheet.Height
        ' T here, and k further down, are derived from this possibly-fallback value before tf is
        ' reset to the raw Tf near the end, so moving that reset earlier would change both.
        mBeam.T = mBeam.D - 2 * mBeam.tf
        mBeam.tP = mSheet.Tf
        If mSheet.Tf = 0 Then mBeam.tP = mSheet.Area / (2 / 12 * B)
        mBeam.E = E
        mBeam.Ixx = mSheet.Ixx * SheetPileReduction
        mBeam.Iyy = mBeam.Ixx
        ' J is set again at the end with the same expression; Ixx here already carries one
        ' SheetPileReduction factor, so J carries it twice.
        mBeam.J = mBeam.Ixx * 2 * SheetPileReduction
        mBeam.E = E
        mBeam.IsComposite = False

        mBeam.W = 0

        mBeam.Zxx = mSheet.Sxx * SheetPileReduction
        mBeam.Zyy = mSheet.Sxx * SheetPileReduction
        mBeam.Fy = Fy
        mBeam.k = mBeam.tf
        mBeam.Cw = 1 / 4
        If LengthUnitConvertor >= 2 Then
            ' Cw starts at 1/4 and, for LengthUnitConvertor 2 or more, is scaled by the square of
            ' MaterialTable(0).Dx over MaterialTable(LengthUnitConvertor - 1).Dx; this uses entry
            ' 0, where B uses entry 1.
            mBeam.Cw *= (MaterialTable(0).Dx / MaterialTable(LengthUnitConvertor - 1).Dx) ^ 2
        End If
        Try
            ' rX uses the unreduced Ixx and Area. Double division does not throw, so Area 0 gives
            ' Infinity (NaN when Ixx is also 0), and a negative ratio gives NaN from Math.Sqrt.
            mBeam.rX = Math.Sqrt(mSheet.Ixx / mSheet.Area)
        Catch ex As Exception
            mBeam.rX = 0
        End Try
        mBeam.rY = mBeam.rX
        mBeam.rT = mBeam.rX
        mBeam.Sxx = mSheet.Sxx * SheetPileReduction
        mBeam.Syy = mSheet.Sxx * SheetPileReduction
        ' tf is reset here to the raw Tf, so a zero Tf leaves it at 0, even though T and k above
        ' used the fallback.
        mBeam.tf = mSheet.Tf
        mBeam.tw = mSheet.Tw
        ' tw falls back the same way as tf and tP did when the catalogue Tw is 0.
        If mBeam.tw = 0 Then mBeam.tw = mSheet.Area / (2 / 12 * B)
        mBeam.W = mSheet.Mass
        mBeam.J = 2 * mBeam.Ixx * SheetPileReduction
    End Sub

    ''' <summary>
    ''' Draws the section outline filled with FrontColor and stroked in black. Shapes other than U
    ''' also get a four-point quad filled with BackColor. Points are built in model units, rotated
    ''' by SectionRotatedAlpha degrees when it is nonzero, then mapped to pixels with Vazif as the
    ''' scale and (cdX, cdY) as the origin.
    ''' </summary>
    Public Sub Draw_SheetPileSection(ByRef GR As System.Drawing.Graphics, ByRef mSheet As SheetPileSection, ByRef Vazif As Double,
                                      ByRef cdX As Integer, ByRef cdY As Integer, ByRef IsAxisSelected As Boolean,
                                      ByRef FrontColor As System.Drawing.Color, ByRef BackColor As System.Drawing.Color, ByRef SectionRotatedAlpha As Double)

        Dim SectionNumberFont As New System.Drawing.Font("Times New Roman", 14)

        Dim Y0() As Double
        Dim X0() As Double
        Dim SheetW As Double
        ' IsAxisSelected switches each shape to a second point set in which the Y0 offsets are
        ' flipped about zero; for P, the profile reaches -H instead of H.
        If IsAxisSelected = False Then
            ' Shape is upper-cased before matching, so "u" and "p" select the same cases, and any
            ' other text takes the eight-point Case Else. A Nothing Shape throws
            ' NullReferenceException, which nothing here catches.
            Select Case mSheet.Shape.ToUpper
                Case "U"
                    SheetW = mSheet.FlangeWidth
                    ReDim Y0(3)
                    ReDim X0(3)
                    ' For U, the outline is a rectangle from 0 to half the FlangeWidth along X0
                    ' and from +Tf/2 to -Tf/2 along Y0. FlangeWidth 1 and Tf 0.02 give the (X0,
                    ' Y0) corners (0, 0.01), (0.5, 0.01), (0.5, -0.01) and (0, -0.01).
                    SheetW = mSheet.FlangeWidth / 2
                    Dim Tf As Double = mSheet.Tf / 2

                    Y0(0) = Tf
                    Y0(1) = Tf
                    Y0(2) = -Tf
                    Y0(3) = -Tf
                    X0(0) = 0
                    X0(1) = SheetW
                    X0(2) = SheetW
                    X0(3) = 0
                Case "P"
                    ' P builds a twelve-point profile spanning H = Height/2 in Y0 with thickness
                    ' Tf; its sloped edges are offset along X0 by Tw or Tf times sin(Alpha).
                    SheetW = mSheet.Height * Math.Cos(mSheet.Alpha * Math.PI / 180) / 15
                    Dim H As Double = mSheet.Height / 2
                    ReDim Y0(11)
                    ReDim X0(11)
                    Y0(0) = 0
                    Y0(1) = 0
                    Y0(2) = H
                    Y0(3) = H
                    Y0(4) = 0
                    Y0(5) = 0
                    Y0(6) = -mSheet.Tf
                    Y0(7) = Y0(6)
                    Y0(8) = Y0(3) - mSheet.Tf
                    Y0(9) = Y0(8)
                    Y0(10) = Y0(6)
                    Y0(11) = Y0(6)
                    X0(0) = 2.39 * mSheet.Tf
                    X0(1) = 0.43 * mSheet.Tf
                    X0(2) = X0(1) + H
                    X0(4) = mSheet.FlangeWidth - 0.43 * mSheet.Tf
                    X0(3) = X0(4) - H
                    X0(5) = mSheet.FlangeWidth + 0.43 * mSheet.Tf
                    X0(6) = X0(5)
                    X0(7) = X0(4) - mSheet.Tw * Math.Sin(mSheet.Alpha * Math.PI / 180)
                    X0(8) = X0(3) - mSheet.Tf * Math.Sin(mSheet.Alpha * Math.PI / 180)
                    X0(9) = X0(2) + mSheet.Tf * Math.Sin(mSheet.Alpha * Math.PI / 180)
                    X0(10) = X0(1) + mSheet.Tw * Math.Sin(mSheet.Alpha * Math.PI / 180)
                    X0(11) = X0(0)
                Case Else
                    ReDim Y0(7)
                    ReDim X0(7)
                    ' Case Else builds an eight-point profile running between +H and -H. SheetW is
                    ' half of what remains of FlangeWidth after Height * cos(Alpha), and it places
                    ' the bends: FlangeWidth 1.2, Height 0.4 and Alpha 90 give SheetW 0.6.
                    SheetW = (mSheet.FlangeWidth - mSheet.Height * Math.Cos(mSheet.Alpha * Math.PI / 180)) / 2
                    Dim H As Double = mSheet.Height / 2
                    Y0(0) = H
                    Y0(1) = H
                    Y0(2) = -H + mSheet.Tf
                    Y0(3) = Y0(2)
                    Y0(4) = -H
                    Y0(5) = -H
                    Y0(6) = H - mSheet.Tf
                    Y0(7) = Y0(6)
                    X0(0) = 0
                    X0(1) = SheetW + mSheet.Tf / 2
                    X0(2) = mSheet.FlangeWidth - SheetW + mSheet.Tf / 2
                    X0(3) = mSheet.FlangeWidth
                    X0(4) = mSheet.FlangeWidth
                    X0(5) = mSheet.FlangeWidth - SheetW - mSheet.Tf / 2
                    X0(6) = SheetW - mSheet.Tf / 2
                    X0(7) = 0
            End Select
        Else
            Select Case mSheet.Shape.ToUpper
                Case "U"
                    SheetW = mSheet.FlangeWidth
                    ReDim Y0(3)
                    ReDim X0(3)
                    SheetW = mSheet.FlangeWidth / 2
                    Dim Tf As Double = mSheet.Tf / 2

                    Y0(0) = Tf
                    Y0(1) = Tf
                    Y0(2) = -Tf
                    Y0(3) = -Tf
                    X0(0) = 0
                    X0(1) = SheetW
                    X0(2) = SheetW
                    X0(3) = 0
                Case "P"
                    SheetW = mSheet.Height * Math.Cos(mSheet.Alpha * Math.PI / 180) / 15
                    Dim H As Double = mSheet.Height / 2
                    ReDim Y0(11)
                    ReDim X0(11)
                    Y0(0) = 0
                    Y0(1) = 0
                    Y0(2) = -H
                    Y0(3) = -H
                    Y0(4) = 0
                    Y0(5) = 0
                    Y0(6) = mSheet.Tf
                    Y0(7) = Y0(6)
                    Y0(8) = Y0(3) + mSheet.Tf
                    Y0(9) = Y0(8)
                    Y0(10) = Y0(6)
                    Y0(11) = Y0(6)
                    X0(0) = -mSheet.Tf * 0.43
                    X0(1) = 0.43 * mSheet.Tf
                    X0(2) = X0(1) + H
                    X0(4) = mSheet.FlangeWidth - 0.43 * mSheet.Tf
                    X0(3) = X0(4) - H
                    X0(5) = mSheet.FlangeWidth + mSheet.Tf * 0.43
                    X0(6) = X0(5)
                    X0(7) = X0(4) - mSheet.Tw * Math.Sin(mSheet.Alpha * Math.PI / 180)
                    X0(8) = X0(3) - mSheet.Tf * Math.Sin(mSheet.Alpha * Math.PI / 180)
                    X0(9) = X0(2) + mSheet.Tf * Math.Sin(mSheet.Alpha * Math.PI / 180)
                    X0(10) = X0(1) + mSheet.Tw * Math.Sin(mSheet.Alpha * Math.PI / 180)
                    X0(11) = X0(0)
                Case Else
                    ReDim Y0(7)
                    ReDim X0(7)
                    SheetW = (mSheet.FlangeWidth - mSheet.Height * Math.Cos(mSheet.Alpha * Math.PI / 180)) / 2
                    Dim H As Double = mSheet.Height / 2
                    Y0(0) = -H + mSheet.Tf
                    Y0(1) = Y0(0)
                    Y0(2) = H
                    Y0(3) = Y0(2)
                    Y0(4) = Y0(3) - mSheet.Tf
                    Y0(5) = Y0(4)
                    Y0(6) = -H
                    Y0(7) = Y0(6)
                    X0(0) = 0
                    X0(1) = SheetW - mSheet.Tf / 2
                    X0(2) = mSheet.FlangeWidth - SheetW - mSheet.Tf / 2
                    X0(3) = mSheet.FlangeWidth
                    X0(4) = mSheet.FlangeWidth
                    X0(5) = mSheet.FlangeWidth - SheetW + mSheet.Tf / 2
                    X0(6) = SheetW + mSheet.Tf / 2
                    X0(7) = 0
            End Select
        End If
        ' edN is the last outline index (3, 11 or 7) and sizes the pixel arrays below.
        Dim edN As Integer = Y0.GetUpperBound(0)
        Dim HoleY0(3) As Double
        Dim HoleX0(3) As Double
        ' The hole quad reuses outline points, and its fourth corner repeats an X0 from point 0 or
        ' point 3 so the quad closes. U gets no hole and leaves these arrays at zero.
        If IsAxisSelected And mSheet.Shape.ToUpper <> "U" Then
            HoleY0(0) = Y0(0)
            HoleY0(1) = Y0(1)
            HoleY0(2) = Y0(2)
            HoleY0(3) = Y0(2)
            HoleX0(0) = X0(0)
            HoleX0(1) = X0(1)
            HoleX0(2) = X0(2)
            HoleX0(3) = X0(0)

        ElseIf IsAxisSelected = False And mSheet.Shape.ToUpper <> "U" Then
            HoleY0(0) = Y0(1)
            HoleY0(1) = Y0(2)
            HoleY0(2) = Y0(3)
            HoleY0(3) = Y0(1)
            HoleX0(0) = X0(1)
            HoleX0(1) = X0(2)
            HoleX0(2) = X0(3)
            HoleX0(3) = X0(3)
        End If

        ' Outline and hole are rotated by the same call, with the same 0, 0 arguments and angle,
        ' so they stay aligned; rotation happens before the pixel mapping.
        If SectionRotatedAlpha <> 0 Then
            Dim rotationAngle As Double = SectionRotatedAlpha * Math.PI / 180
            Call GeometryHelpers.Rotate_CoordinatesMult(Y0, X0, 0, 0, rotationAngle)
            Call GeometryHelpers.Rotate_CoordinatesMult(HoleY0, HoleX0, 0, 0, rotationAngle)
        End If

        Dim grPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim holePath As New System.Drawing.Drawing2D.GraphicsPath
        Dim gpen As System.Drawing.Pen = New Pen(Color.Black)

        Dim drawBrush As New Drawing.SolidBrush(FrontColor)
        Dim holeBrush As New Drawing.SolidBrush(BackColor)
        Dim X(edN) As Integer
        Dim Y(edN) As Integer


        Dim cnt As Integer = 0

        ' Pixel mapping is screen x = cdX + Vazif * Y0 and screen y = cdY - Vazif * X0, rounded to
        ' Integer, so X0 points up on screen. Continuing the U example with Vazif 100 and origin
        ' (200, 300), (0.5, 0.01) maps to (201, 250).
        X(cnt) = cdX + Vazif * Y0(cnt)
        X0(cnt) -= 0 * mSheet.FlangeWidth / 2
        Y(cnt) = cdY - Vazif * X0(cnt)
        ' Each point adds the segment from the previous one, so the path holds edN segments, and
        ' CloseFigure below adds the edge back to point 0.
        For n = 1 To edN
            X(n) = cdX + Vazif * Y0(n)
            X0(n) -= 0 * mSheet.FlangeWidth / 2
            Y(n) = cdY - Vazif * X0(n)
            grPath.AddLine(X(n - 1), Y(n - 1), X(n), Y(n))
        Next

        If mSheet.Shape.ToUpper <> "U" Then

            ' The first four X and Y slots are overwritten with the hole corners, which works only
            ' because grPath has already stored the outline segments.
            For k = 0 To 3
                X(k) = cdX + Vazif * HoleY0(k)
                Y(k) = cdY - Vazif * HoleX0(k)
            Next
        End If

        'holeleri çiz
        If mSheet.Shape.ToUpper <> "U" Then
            holePath.AddLine(X(0), Y(0), X(1), Y(1))
            holePath.AddLine(X(1), Y(1), X(2), Y(2))
            holePath.AddLine(X(2), Y(2), X(3), Y(3))
            holePath.AddLine(X(3), Y(3), X(0), Y(0))
            holePath.CloseFigure()
            ' The hole quad is filled before the outline path is filled and stroked.
            GR.FillPath(holeBrush, holePath)
        End If

        grPath.CloseFigure()
        GR.FillPath(drawBrush, grPath)
        GR.DrawPath(gpen, grPath)

    End Sub
    ''' <summary>
    ''' Extra values stored alongside a combined sheet-pile section: eight section values, three Sxx
    ''' values, three steel-beam indexes, two perimeters and a system width. The XML, string and
    ''' unit routines below each handle them field by field.
    ''' </summary>
    Public Structure CombinedSheetPileData
        Dim SectionValueOne As Double
        Dim SectionValueTwo As Double
        Dim SectionValueThree As Double
        Dim SectionValueFour As Double
        Dim SectionValueB As Double
        Dim SectionValueB1 As Double
        Dim SectionValueB2 As Double
        Dim SectionValueB3 As Double
        Dim SteelBeamIndexBeam As Integer
        Dim SteelBeamIndexSheet As Integer
        Dim SteelBeamIndexConnectors As Integer
        Dim Sxx1 As Double
        Dim Sxx2 As Double
        Dim SxxB2 As Double
        Dim Perimeter As Double
        Dim PerimeterAlt As Double
        Dim SystemWidth As Double

    End Structure

    ''' <summary>
    ''' Writes the structure as one element, named CombinedSheetPileAdditionalData by default, with
    ''' a name attribute. The section values use the short names v, v1 to v3 and vB to vB3, the
    ''' perimeters u and u1, and ReadCombinedSheetPileXML reads the same names back.
    ''' </summary>
    Public Sub WriteCombinedSheetPileToXML(ByRef E As Xml.XmlWriter, ByRef mCombinedSheetPileAdditionalData As CombinedSheetPileData, ByRef beamName As String, Optional ByRef objectType As String = "CombinedSheetPileAdditionalData")

        E.WriteStartElement(objectType)
        E.WriteAttributeString("name", beamName)

        ' The numbers are passed where a string is expected, so VB's implicit conversion, which
        ' follows the current culture, produces the text.
        E.WriteElementString("v", mCombinedSheetPileAdditionalData.SectionValueOne)
        E.WriteElementString("v1", mCombinedSheetPileAdditionalData.SectionValueTwo)
        E.WriteElementString("v2", mCombinedSheetPileAdditionalData.SectionValueThree)
        E.WriteElementString("v3", mCombinedSheetPileAdditionalData.SectionValueFour)
        E.WriteElementString("vB", mCombinedSheetPileAdditionalData.SectionValueB)
        E.WriteElementString("vB1", mCombinedSheetPileAdditionalData.SectionValueB1)
        E.WriteElementString("vB2", mCombinedSheetPileAdditionalData.SectionValueB2)
        E.WriteElementString("vB3", mCombinedSheetPileAdditionalData.SectionValueB3)
        E.WriteElementString("SteelBeamIndexBeam", mCombinedSheetPileAdditionalData.SteelBeamIndexBeam)
        E.WriteElementString("SteelBeamIndexSheet", mCombinedSheetPileAdditionalData.SteelBeamIndexSheet)
        E.WriteElementString("SteelBeamIndexConnectors", mCombinedSheetPileAdditionalData.SteelBeamIndexConnectors)
        E.WriteElementString("Sxx1", mCombinedSheetPileAdditionalData.Sxx1)
        E.WriteElementString("Sxx2", mCombinedSheetPileAdditionalData.Sxx2)
        E.WriteElementString("SxxB2", mCombinedSheetPileAdditionalData.SxxB2)
        E.WriteElementString("u", mCombinedSheetPileAdditionalData.Perimeter)
        E.WriteElementString("u1", mCombinedSheetPileAdditionalData.PerimeterAlt)
        E.WriteElementString("SystemWidth", mCombinedSheetPileAdditionalData.SystemWidth)
        E.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Sets each field whose child element name matches. Missing children leave their fields as
    ''' they were, and CDbl or CInt throw to the caller on unreadable text.
    ''' </summary>
    Public Sub ReadCombinedSheetPileXML(ByRef E As Xml.XmlNode, ByRef mCombinedSheetPileAdditionalData As CombinedSheetPileData)

        For Each item As Xml.XmlNode In E.ChildNodes
            Select Case item.LocalName
                Case "v" : mCombinedSheetPileAdditionalData.SectionValueOne = CDbl(item.InnerText)
                Case "v1" : mCombinedSheetPileAdditionalData.SectionValueTwo = CDbl(item.InnerText)
                Case "v2" : mCombinedSheetPileAdditionalData.SectionValueThree = CDbl(item.InnerText)
                Case "v3" : mCombinedSheetPileAdditionalData.SectionValueFour = CDbl(item.InnerText)
                Case "vB" : mCombinedSheetPileAdditionalData.SectionValueB = CDbl(item.InnerText)
                Case "vB1" : mCombinedSheetPileAdditionalData.SectionValueB1 = CDbl(item.InnerText)
                Case "vB2" : mCombinedSheetPileAdditionalData.SectionValueB2 = CDbl(item.InnerText)
                Case "vB3" : mCombinedSheetPileAdditionalData.SectionValueB3 = CDbl(item.InnerText)
                Case "SteelBeamIndexBeam" : mCombinedSheetPileAdditionalData.SteelBeamIndexBeam = CInt(item.InnerText)
                Case "SteelBeamIndexSheet" : mCombinedSheetPileAdditionalData.SteelBeamIndexSheet = CInt(item.InnerText)
                Case "SteelBeamIndexConnectors" : mCombinedSheetPileAdditionalData.SteelBeamIndexConnectors = CInt(item.InnerText)
                Case "Sxx1" : mCombinedSheetPileAdditionalData.Sxx1 = CDbl(item.InnerText)
                Case "Sxx2" : mCombinedSheetPileAdditionalData.Sxx2 = CDbl(item.InnerText)
                Case "SxxB2" : mCombinedSheetPileAdditionalData.SxxB2 = CDbl(item.InnerText)
                Case "u" : mCombinedSheetPileAdditionalData.Perimeter = CDbl(item.InnerText)
                Case "u1" : mCombinedSheetPileAdditionalData.PerimeterAlt = CDbl(item.InnerText)
                Case "SystemWidth" : mCombinedSheetPileAdditionalData.SystemWidth = CDbl(item.InnerText)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Multiplies the eight section values, both perimeters and SystemWidth by Unitter.Dx, and the
    ''' three Sxx values by EnergyFactor / L; the three index fields are left unchanged.
    ''' </summary>
    Sub CombinedSheetPileAddData_ModifyUnits(ByRef Unitter As UnitConversions.UnitConversion, ByRef mAdditionalData As CombinedSheetPileData, ByRef AdjustNumber As Boolean)


        mAdditionalData.SectionValueOne *= Unitter.Dx
        mAdditionalData.SectionValueTwo *= Unitter.Dx
        mAdditionalData.SectionValueThree *= Unitter.Dx
        mAdditionalData.SectionValueFour *= Unitter.Dx
        mAdditionalData.SectionValueB *= Unitter.Dx
        mAdditionalData.SectionValueB1 *= Unitter.Dx
        mAdditionalData.SectionValueB2 *= Unitter.Dx
        mAdditionalData.SectionValueB3 *= Unitter.Dx
        mAdditionalData.Sxx1 *= Unitter.EnergyFactor / Unitter.L
        mAdditionalData.Sxx2 *= Unitter.EnergyFactor / Unitter.L
        mAdditionalData.SxxB2 *= Unitter.EnergyFactor / Unitter.L
        mAdditionalData.Perimeter *= Unitter.Dx
        mAdditionalData.PerimeterAlt *= Unitter.Dx
        mAdditionalData.SystemWidth *= Unitter.Dx

        ' With AdjustNumber set, values are rounded to Unitter.j digits and the Sxx values to
        ' Unitter.Code11 digits, while SystemWidth is scaled but not rounded. Math.Round accepts
        ' only 0 to 15 digits and throws otherwise.
        If AdjustNumber Then
            mAdditionalData.SectionValueOne = Math.Round(mAdditionalData.SectionValueOne, Unitter.j)
            mAdditionalData.SectionValueTwo = Math.Round(mAdditionalData.SectionValueTwo, Unitter.j)
            mAdditionalData.SectionValueThree = Math.Round(mAdditionalData.SectionValueThree, Unitter.j)
            mAdditionalData.SectionValueFour = Math.Round(mAdditionalData.SectionValueFour, Unitter.j)
            mAdditionalData.SectionValueB = Math.Round(mAdditionalData.SectionValueB, Unitter.j)
            mAdditionalData.SectionValueB1 = Math.Round(mAdditionalData.SectionValueB1, Unitter.j)
            mAdditionalData.SectionValueB2 = Math.Round(mAdditionalData.SectionValueB2, Unitter.j)
            mAdditionalData.SectionValueB3 = Math.Round(mAdditionalData.SectionValueB3, Unitter.j)
            mAdditionalData.Perimeter = Math.Round(mAdditionalData.Perimeter, Unitter.j)
            mAdditionalData.PerimeterAlt = Math.Round(mAdditionalData.PerimeterAlt, Unitter.j)
            mAdditionalData.Sxx1 = Math.Round(mAdditionalData.Sxx1, Unitter.Code11)
            mAdditionalData.Sxx2 = Math.Round(mAdditionalData.Sxx2, Unitter.Code11)
            mAdditionalData.SxxB2 = Math.Round(mAdditionalData.SxxB2, Unitter.Code11)

        End If

    End Sub

    ''' <summary>
    ''' Builds one line: the label, SystemWidth, the eight section values, the three Sxx values, the
    ''' indexes in Beam, Connectors, Sheet order, and the two perimeters. Each group ends with "|",
    ''' values within a group are split by dlmchar, and the line ends with CRLF.
    ''' </summary>
    Public Function CombinedSheetPileAdditionalData_ToString(ByRef mCombinedSheetPileAdditionalData As CombinedSheetPileData, ByRef Fp As Double, ByRef dlmchar As String) As String

        Dim dataText As String = "CombinedSheetPileAdditionalData "
        ' With dlmchar ";" and every value 1, the line reads "CombinedSheetPileAdditionalData
        ' 1|1;1;1;1;1;1;1;1|1;1;1|1;1;1|1;1|" followed by CRLF.
        dataText &= mCombinedSheetPileAdditionalData.SystemWidth & "|"

        dataText &= mCombinedSheetPileAdditionalData.SectionValueOne & dlmchar
        dataText &= mCombinedSheetPileAdditionalData.SectionValueTwo & dlmchar
        dataText &= mCombinedSheetPileAdditionalData.SectionValueThree & dlmchar
        dataText &= mCombinedSheetPileAdditionalData.SectionValueFour & dlmchar
        dataText &= mCombinedSheetPileAdditionalData.SectionValueB & dlmchar
        dataText &= mCombinedSheetPileAdditionalData.SectionValueB1 & dlmchar
        dataText &= mCombinedSheetPileAdditionalData.SectionValueB2 & dlmchar
        dataText &= mCombinedSheetPileAdditionalData.SectionValueB3 & "|"

        dataText &= mCombinedSheetPileAdditionalData.Sxx1 & dlmchar & mCombinedSheetPileAdditionalData.Sxx2 & dlmchar & mCombinedSheetPileAdditionalData.SxxB2 & "|"

        dataText &= mCombinedSheetPileAdditionalData.SteelBeamIndexBeam & dlmchar & mCombinedSheetPileAdditionalData.SteelBeamIndexConnectors & dlmchar & mCombinedSheetPileAdditionalData.SteelBeamIndexSheet & "|"

        dataText &= mCombinedSheetPileAdditionalData.Perimeter & dlmchar & mCombinedSheetPileAdditionalData.PerimeterAlt & "|"
        dataText &= vbCrLf

        Return dataText

    End Function
    ''' <summary>
    ''' Reads the fields in the order CombinedSheetPileAdditionalData_ToString writes them, each
    ''' through UnitConversions.GetTextToCharNew with ends as the position shared by every call. The
    ''' last value of each group is read with ChrW(13) as its terminator, and the others with
    ''' dlmchar.
    ''' </summary>
    Public Sub CombinedSheetPileAdditionalData_FromString(ByRef dataText As String, ByRef mCombinedSheetPileAdditionalData As CombinedSheetPileData, ByRef Vrsn As Double, ByRef dlmchar As String, ByRef ends As Integer)

        ' This call's result is discarded, so it matters only through what it does to ends before
        ' SystemWidth is read.
        UnitConversions.GetTextToCharNew(dataText, ends, ChrW(13))
        mCombinedSheetPileAdditionalData.SystemWidth = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, ChrW(13)))
        mCombinedSheetPileAdditionalData.SectionValueOne = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SectionValueTwo = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SectionValueThree = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SectionValueFour = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SectionValueB = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SectionValueB1 = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SectionValueB2 = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SectionValueB3 = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, ChrW(13)))

        mCombinedSheetPileAdditionalData.Sxx1 = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.Sxx2 = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SxxB2 = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, ChrW(13)))

        ' The indexes are read in Beam, Connectors, Sheet order, matching the writer rather than
        ' the structure's field order.
        mCombinedSheetPileAdditionalData.SteelBeamIndexBeam = CInt(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SteelBeamIndexConnectors = CInt(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.SteelBeamIndexSheet = CInt(UnitConversions.GetTextToCharNew(dataText, ends, ChrW(13)))

        mCombinedSheetPileAdditionalData.Perimeter = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, dlmchar))
        mCombinedSheetPileAdditionalData.PerimeterAlt = CDbl(UnitConversions.GetTextToCharNew(dataText, ends, ChrW(13)))
        ' A final unstored call moves ends past the rest of this item.
        UnitConversions.GetTextToCharNew(dataText, ends, ChrW(13))

    End Sub
    ''' <summary>
    ''' Compares two sections field by field, covering every field except Zxx. Doubles must be
    ''' exactly equal, so a value that went through a unit conversion and back may no longer match.
    ''' In VB string comparison Nothing equals "", so an unset text field matches an empty one.
    ''' </summary>
    Public Function SheetPileMatches(ByRef aSheetPileData As SheetPileSection, ByRef bSheetPileData As SheetPileSection) As Boolean

        If aSheetPileData.Designation <> bSheetPileData.Designation Then Return False
        If aSheetPileData.Manufacturer <> bSheetPileData.Manufacturer Then Return False
        If aSheetPileData.Country <> bSheetPileData.Country Then Return False
        If aSheetPileData.Shape <> bSheetPileData.Shape Then Return False
        If aSheetPileData.Interlock <> bSheetPileData.Interlock Then Return False
        If aSheetPileData.HotRolled <> bSheetPileData.HotRolled Then Return False
        If aSheetPileData.Area <> bSheetPileData.Area Then Return False
        If aSheetPileData.Mass <> bSheetPileData.Mass Then Return False
        If aSheetPileData.FlangeWidth <> bSheetPileData.FlangeWidth Then Return False
        If aSheetPileData.Height <> bSheetPileData.Height Then Return False
        If aSheetPileData.Tw <> bSheetPileData.Tw Then Return False
        If aSheetPileData.Tf <> bSheetPileData.Tf Then Return False
        If aSheetPileData.Ixx <> bSheetPileData.Ixx Then Return False
        If aSheetPileData.Sxx <> bSheetPileData.Sxx Then Return False
        If aSheetPileData.Alpha <> bSheetPileData.Alpha Then Return False
        Return True

    End Function
    ''' <summary>
    ''' Estimates a plastic modulus: MyID2 sums d1 and A1 from the section's dimensions and is
    ''' scaled by rcrit, the ratio of Sxx times FlangeWidth / Scale to Cb, then by Scale /
    ''' FlangeWidth. A result below mSheet.Sxx is raised to it by Math.Max.
    ''' </summary>
    Public Function SheetPilePlasticSectionModulus(ByVal mSheet As SheetPileSection, ByRef mSteelDesignSection As ProjectInfoHelper.ProjectInfo2) As Double

        Dim H As Double = mSheet.Height / 2

        ' mSheet is passed ByVal, so replacing an Alpha of 0 with 90 affects only this copy.
        If mSheet.Alpha = 0 Then mSheet.Alpha = 90

        Dim Bmm As Double = mSheet.FlangeWidth / 2

        Dim HcTany As Double = (mSheet.Height * 1 / 7)
        ' xMid is half the FlangeWidth less Height/7 times tan(90 - Alpha degrees); at Alpha 90
        ' the tangent is 0, and xMid is simply FlangeWidth/2.
        Dim xMid As Double = Bmm - HcTany * Math.Tan(GeometryHelpers.ToRadians(90 - mSheet.Alpha))

        Dim yMid As Double = mSheet.Height - 2 * mSheet.Tf


        Dim iyid2 As Double
        If mSheet.Shape.ToLower.Contains("p") Then
            iyid2 = (mSheet.Area * mSheet.FlangeWidth / mSteelDesignSection.Scale - xMid * mSheet.Tf * 2) - yMid * mSheet.Tw / Math.Sin(GeometryHelpers.ToRadians(mSheet.Alpha))
        End If

        Dim Tmm As Double = mSheet.Tf / 2

        ' Example: Height 0.4, Tf 0.01, Tw 0.01, FlangeWidth 1.2 and Alpha 90 give H 0.2, xMid 0.6
        ' and yMid 0.38, so d1 = 2 * 0.01 * (0.38/7) * 0.38, about 0.000413, A1 = 2 * 0.6 * 0.01 *
        ' 0.195 = 0.00234, and MyID2 is about 0.002753.
        Dim d1 = 2 * mSheet.Tw * (yMid * 1 / 7) * (yMid * 1)
        Dim yid As Double = mSheet.Height - 2 * mSheet.Tf
        Dim A1 As Double = 2 * xMid * mSheet.Tf * (H - mSheet.Tf / 2)
        Dim MyID2 As Double = d1 + A1

        Dim b99 As Double = SteelBeamXml.RectSxx(mSheet.Tw, yid)
        Dim sxify1 As Double = SteelBeamXml.RectIxx(xMid, mSheet.Height)
        Dim sxify2 As Double = SteelBeamXml.RectIxx(xMid, mSheet.Height - 2 * mSheet.Tf)
        Dim sxify3 As Double = SteelBeamXml.RectIxx(mSheet.Tw, mSheet.Height - 2 * mSheet.Tf)
        ' sxify4 is the full-height rectangle of width xMid, minus the inner one of height Height
        ' - 2*Tf, plus the Tw-wide rectangle of that inner height, each taken from
        ' SteelBeamXml.RectIxx.
        Dim sxify4 As Double = sxify1 - sxify2 + sxify3

        Dim Cb As Double = sxify4 / H

        ' lea rescales Sxx by FlangeWidth / Scale, and the return multiplies by Scale /
        ' FlangeWidth, so when Scale equals FlangeWidth the result is Max(MyID2 * Sxx / Cb, Sxx).
        Dim lea As Double = mSheet.Sxx * mSheet.FlangeWidth / mSteelDesignSection.Scale
        Dim rcrit As Double = 0.9
        ' When Cb is 0, rcrit keeps 0.9 instead of dividing by zero.
        If Cb <> 0 Then
            rcrit = lea / Cb
        End If
        Return Math.Max(MyID2 * rcrit * (mSteelDesignSection.Scale / mSheet.FlangeWidth), mSheet.Sxx)


    End Function

End Module
