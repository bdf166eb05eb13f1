Partial Module SteelBeamXml
    ''' <summary>
    ''' Walks the fields in a fixed order and returns False at the first one that differs, or True
    ''' only when every compared field is equal. Numbers are compared with exact &lt;&gt;, so a
    ''' depth of 12.0 against 12.0000001 already counts as a mismatch, and a value recomputed with
    ''' different rounding will not match the stored one. MyColor, which SteelBeamToXML writes out,
    ''' is not compared, so two sections that differ only in color match. Both parameters are ByRef
    ''' but neither is changed.
    ''' </summary>
    Public Function SteelBeamMatches(ByRef M_a As SteelBeamSection, ByRef M_b As SteelBeamSection) As Boolean
        If M_a.DES <> M_b.DES Then
            Return False
        ElseIf M_a.Name <> M_b.Name Then
            Return False
        ElseIf M_a.Section <> M_b.Section Then
            Return False
        ElseIf M_a.Type <> M_b.Type Then
            Return False
        ElseIf M_a.IsCustom <> M_b.IsCustom Then
            Return False
        ElseIf M_a.IsComposite <> M_b.IsComposite Then
            Return False
        ElseIf M_a.WebIsCompact <> M_b.WebIsCompact Then
            Return False
        ElseIf M_a.WebIsCompactB <> M_b.WebIsCompactB Then
            Return False
        ElseIf M_a.FlangeIsCompact <> M_b.FlangeIsCompact Then
            Return False
        ElseIf M_a.FlangeIsCompactB <> M_b.FlangeIsCompactB Then
            Return False
        ElseIf M_a.Rotation <> M_b.Rotation Then
            Return False
        ElseIf M_a.IsFlat <> M_b.IsFlat Then
            Return False
        ElseIf M_a.E <> M_b.E Then
            Return False
        ElseIf M_a.Ixx <> M_b.Ixx Then
            Return False
        ElseIf M_a.Iyy <> M_b.Iyy Then
            Return False
        ElseIf M_a.Sxx <> M_b.Sxx Then
            Return False
        ElseIf M_a.Syy <> M_b.Syy Then
            Return False
        ElseIf M_a.A <> M_b.A Then
            Return False
        ElseIf M_a.D <> M_b.D Then
            Return False
        ElseIf M_a.tP <> M_b.tP Then
            Return False
        ElseIf M_a.bf <> M_b.bf Then
            Return False
        ElseIf M_a.tf <> M_b.tf Then
            Return False
        ElseIf M_a.tw <> M_b.tw Then
            Return False
        ElseIf M_a.T <> M_b.T Then
            Return False
        ElseIf M_a.k <> M_b.k Then
            Return False
        ElseIf M_a.Fy <> M_b.Fy Then
            Return False
        ElseIf M_a.Fall <> M_b.Fall Then
            Return False
        ElseIf M_a.Fmax <> M_b.Fmax Then
            Return False
        ElseIf M_a.rX <> M_b.rX Then
            Return False
        ElseIf M_a.rY <> M_b.rY Then
            Return False
        ElseIf M_a.rT <> M_b.rT Then
            Return False
        ElseIf M_a.J <> M_b.J Then
            Return False
        ElseIf M_a.W <> M_b.W Then
            Return False
        ElseIf M_a.Cw <> M_b.Cw Then
            Return False
        ElseIf M_a.Zxx <> M_b.Zxx Then
            Return False
        ElseIf M_a.Zyy <> M_b.Zyy Then
            Return False
        ElseIf M_a.Standard <> M_b.Standard Then
            Return False
        ElseIf M_a.IsWelded <> M_b.IsWelded Then
            Return False
        ElseIf M_a.IsColdFormed <> M_b.IsColdFormed Then
            Return False
        End If

        Return True
    End Function

#Region "Reading DataBase"
    ''' <summary>
    ''' Clears the late-bound M_DBConnector.Shapes collection, then adds the designation from column
    ''' 0 of each row that passes the standard and shape-type filters. It takes its own file number
    ''' from FreeFile and neither waits on nor sets IsFileBusy, unlike the two array readers.
    ''' </summary>
    Public Sub UpdateBeamListFromDataBase(ByRef M_DBConnector As Object, ByVal M_StandardIndexSelected As Integer, ByVal M_IsCustomShapesExcluded As Boolean, ByVal M_IsHSteel As Boolean, ByVal M_IsAllTypeSelected As Boolean, ByRef isInTransientMode As Boolean)

        Dim fileName As String = ProjectFolder & DernierAxcelFichrierCréé

        ' The transient file replaces the default only for standard 1 in transient mode. Standard
        ' 0 (all standards) reads the default file even when isInTransientMode is True.
        If M_StandardIndexSelected = 1 And isInTransientMode Then
            fileName = ProjectFolder & DernierAxcelFichrierCréé_TRANSIENT
        End If

        Dim stdStr As String
        Dim desStr As String

        Dim fileNum As Integer, line As String
        Dim lineParsed() As String
        Dim Standard As Integer

        Dim addProfile As Boolean

        Try
            ' Any error from Close is ignored and the refill goes on; rows are added only after
            ' this call.
            Call M_DBConnector.Shapes.Close()
        Catch ex As Exception
        End Try

        Try
            fileNum = FreeFile()
            FileOpen(fileNum, fileName, OpenMode.Input)
            ' These two reads discard the header lines, so data starts at the third line. The
            ' array readers skip three lines instead.
            Call LineInput(fileNum)
            Call LineInput(fileNum)
            Do While Not EOF(fileNum)
                line = LineInput(fileNum)
                ' The columns are tab-separated: 0 is the designation added to Shapes, 3 is the
                ' standard number and 15 is the shape tag tested against "C" and "T".
                lineParsed = line.Split(vbTab)

                desStr = lineParsed(0)
                stdStr = lineParsed(3)
                Dim tags As String = lineParsed(15)

                Standard = CInt(stdStr)

                ' An exception inside this block, such as a failing Shapes.Add, drops only the
                ' current row, and the loop goes on with the next line.
                Try
                    Standard = CInt(stdStr)

                    addProfile = False

                    ' Selection 0 keeps rows of every standard. Any other value keeps only rows
                    ' whose column 3 equals it and jumps to the next line otherwise: with
                    ' selection 2, a row of standard 2 goes on to the type filter and a row of
                    ' standard 1 is skipped.
                    If M_StandardIndexSelected = 0 Then
                        addProfile = True
                    ElseIf M_StandardIndexSelected = Standard Then
                        addProfile = True
                    Else
                        Continue Do
                    End If

                    If Not M_IsAllTypeSelected Then
                        ' With H steel selected, rows tagged "C" or "T" are left out and all other
                        ' rows are added.
                        If M_IsHSteel Then
                            If tags = "C" Or tags = "T" Then
                                addProfile = False
                            Else
                                addProfile = True
                            End If
                        Else
                            If tags = "C" Or tags = "T" Then
                                addProfile = True
                            End If
                        End If
                    End If

                    If addProfile Then
                        Call M_DBConnector.Shapes.Add(desStr)
                    End If
                Catch ex As Exception
                End Try

            Loop

        Catch ex As Exception
            ' Anything that escapes the per-row block, including a missing file, ends the read
            ' with the rows added so far and shows this message with the full path.
            MsgBox("Ensure that the file below exists:" & vbNewLine & fileName)
        Finally
            ' The number from FreeFile is closed whether the loop finished or threw.
            FileClose(fileNum)
        End Try

    End Sub

    ''' <summary>
    ''' Fills five parallel ByRef arrays (designation, depth D, weight W, Sxx and standard) with one
    ''' entry per row that passes the group, standard and size filters, after converting that row to
    ''' unitIndex's units. The arrays are set to Nothing first and grown by ReDim Preserve for each
    ''' kept row. Entry i of every array therefore belongs to the same section, and a call that
    ''' keeps nothing leaves all five as Nothing.
    ''' </summary>
    Public Sub UpdateBeamListFromDataBase_ARRAY(ByRef M_ShapeList() As String,
                                          ByRef M_SdepthList() As Double,
                                          ByRef M_JWeight() As Double,
                                          ByRef M_SxValue() As Double,
                                          ByRef M_StandardIndex() As Integer,
                                          ByRef M_StandardIndexSelected As Integer,
                                          ByRef M_IsFlatSteel As Boolean,
                                          ByRef GroupType As Integer,
                                          ByRef unitIndex As Integer,
                                          ByVal isInTransientMode As Boolean,
                                          Optional ByVal MinSizeList As List(Of Double) = Nothing)

        Dim updateBeamList As Boolean = False

        Dim fileName As String = ProjectFolder & DernierAxcelFichrierCréé

        If M_StandardIndexSelected = 1 And isInTransientMode Then
            fileName = ProjectFolder & DernierAxcelFichrierCréé_TRANSIENT
        End If

        Dim fileNum As Integer, line As String
        Dim lineParsed() As String
        Dim Beam As SteelBeamSection

        Dim addProfile As Boolean

        ' Index of the last filled entry; starting at -1 puts the first kept row at index 0.
        Dim compositeValueToDisplay As Integer = -1

        M_ShapeList = Nothing
        M_SdepthList = Nothing
        M_JWeight = Nothing
        M_SxValue = Nothing
        M_StandardIndex = Nothing

        Dim increasingIndex As Integer = -1

        Try
            fileNum = 1

            ' The other array reader uses the same file number 1 and the same flag, so this wait
            ' keeps one reader from closing or reopening number 1 while the other is reading.
            Do While IsFileBusy
                Call UnitConversions.Wait(25)
            Loop

            Try
                ' Closes number 1 in case an earlier read left it open; the error raised when it
                ' is not open is ignored.
                Call FileClose(fileNum)
            Catch ex As Exception
            End Try

            ' The open is retried after each Wait(25) with no limit, and the loop is left only
            ' when FileOpen succeeds.
            Do
                Try
                    Call FileOpen(fileNum, fileName, OpenMode.Input)
                    Exit Do
                Catch ex As Exception
                    Call UnitConversions.Wait(25)
                End Try
            Loop

            ' Set only after the open succeeds. It is cleared at the end of the Sub, after the
            ' close, even when the read threw, because every exception is caught before that
            ' point.
            IsFileBusy = True

            Do While Not EOF(fileNum)
                increasingIndex = increasingIndex + 1
                line = LineInput(fileNum)
                If increasingIndex >= 3 Then
                    Call UnitConversions.Smart_DecimalStringReplace(line, ",")
                    lineParsed = line.Split(vbTab)
                    ' Rows with 16 or fewer columns are skipped. Columns up to index 66 are read
                    ' below, so a row with 17 to 66 columns throws at the first missing index, and
                    ' the outer Catch ends the whole read with the entries gathered so far.
                    If lineParsed.GetUpperBound(0) > 15 Then

                        Beam.DES = lineParsed(0)
                        Beam.Section = lineParsed(0)
                        Beam.W = CDbl(lineParsed(1))
                        Beam.Standard = CInt(lineParsed(3))
                        ' Column 2 is the row's unit index: it is compared with unitIndex and used
                        ' as MaterialTable(tags - 1) below.
                        Dim tags As Integer = CInt(lineParsed(2))

                        ' "C" or "T" in column 15 gives Type 2 and anything else gives Type 0;
                        ' GroupType below selects on this value.
                        Beam.Type = 0
                        If lineParsed(15) = "C" Then
                            Beam.Type = 2
                        End If
                        If lineParsed(15) = "T" Then
                            Beam.Type = 2
                        End If
                        Beam.A = CDbl(lineParsed(16))
                        Beam.D = CDbl(lineParsed(17))
                        Beam.bf = CDbl(lineParsed(18))
                        Beam.tw = CDbl(lineParsed(19))
                        Beam.tf = CDbl(lineParsed(20))
                        Beam.k = CDbl(lineParsed(21))
                        ' T is the depth less twice k: D = 12 and k = 1 give T = 10.
                        Beam.T = Beam.D - 2 * Beam.k
                        Beam.Ixx = CDbl(lineParsed(22))
                        Beam.Zxx = CDbl(lineParsed(23))
                        Beam.Sxx = CDbl(lineParsed(24))
                        Beam.rX = CDbl(lineParsed(25))

                        Beam.Iyy = CDbl(lineParsed(26))
                        Beam.Zyy = CDbl(lineParsed(27))
                        Beam.Syy = CDbl(lineParsed(28))
                        Beam.rY = CDbl(lineParsed(14))

                        ' rT_Beam receives Iyy, A, tw, D - 2k, D and k, and its result is rounded
                        ' to 3 decimals.
                        Beam.rT = System.Math.Round(rT_Beam(Beam.Iyy, Beam.A, Beam.tw, Beam.D - 2 * Beam.k, Beam.D, Beam.k), 3)

                        Beam.J = CDbl(lineParsed(66))
                        Beam.Cw = CDbl(lineParsed(42))

                        addProfile = False

                        ' GroupType 1 keeps Type 0 rows, -1 keeps Type 2 rows, and any other value
                        ' keeps none. A nonzero M_StandardIndexSelected then also drops rows of
                        ' other standards.
                        If GroupType = 1 AndAlso Beam.Type = 0 Then
                            addProfile = True
                        End If
                        If GroupType = -1 AndAlso Beam.Type = 2 Then
                            addProfile = True
                        End If
                        If M_StandardIndexSelected <> 0 AndAlso Beam.Standard <> M_StandardIndexSelected Then
                            addProfile = False
                        End If

                        If addProfile Then
                            ' The row is converted in place from MaterialTable(tags - 1) to
                            ' MaterialTable(unitIndex - 1) only when the two unit indexes differ,
                            ' so D, W and Sxx below are stored in unitIndex's units. Both indexes
                            ' are taken as 1-based.
                            If Not unitIndex = tags Then
                                Dim unitFactors As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(MaterialTable(tags - 1), MaterialTable(unitIndex - 1))
                                Call ModifyUnits_SteelBeam(Beam, unitFactors, False)
                            End If

                            updateBeamList = False
                            ' With no MinSizeList, every row kept so far is listed. Otherwise the
                            ' diagonal sqrt(D² + bf²), taken after conversion, must be below at
                            ' least one entry, which is the same as being below the largest: D =
                            ' 12 and bf = 5 give 13, which is listed when some entry exceeds 13.
                            ' An empty list lists nothing.
                            If MinSizeList Is Nothing Then
                                updateBeamList = True
                            Else
                                Dim size As Double = System.Math.Sqrt(System.Math.Pow(Beam.D, 2) + System.Math.Pow(Beam.bf, 2))
                                For i As Integer = 0 To MinSizeList.Count - 1
                                    If size < MinSizeList(i) Then
                                        updateBeamList = True
                                        Exit For
                                    End If
                                Next

                            End If

                            If updateBeamList Then
                                compositeValueToDisplay = compositeValueToDisplay + 1

                                ' All five arrays grow by one together, so their indexes stay
                                ' aligned.
                                ReDim Preserve M_ShapeList(compositeValueToDisplay)
                                ReDim Preserve M_SdepthList(compositeValueToDisplay)
                                ReDim Preserve M_JWeight(compositeValueToDisplay)
                                ReDim Preserve M_SxValue(compositeValueToDisplay)
                                ReDim Preserve M_StandardIndex(compositeValueToDisplay)

                                M_ShapeList(compositeValueToDisplay) = Beam.DES
                                M_SdepthList(compositeValueToDisplay) = Beam.D
                                M_JWeight(compositeValueToDisplay) = Beam.W
                                M_SxValue(compositeValueToDisplay) = Beam.Sxx
                                M_StandardIndex(compositeValueToDisplay) = Beam.Standard
                            End If
                        End If
                    End If
                End If
            Loop
        Catch ex As Exception
        End Try

        ' Closed after the main Try so the file is released even when reading threw; errors from
        ' the close are ignored.
        Try
            Call FileClose(fileNum)
        Catch ex As Exception
        End Try

        IsFileBusy = False
    End Sub

#End Region

    Public IsReady As Boolean

    Public Const IndexZero As Integer = 0
    Public Const IndexOne As Integer = 1

    Private StringCache As Dictionary(Of String, String) = New Dictionary(Of String, String)
End Module
