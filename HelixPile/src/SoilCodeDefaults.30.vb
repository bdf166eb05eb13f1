Partial Module SoilCodeDefaults

    ''' <summary>
    ''' CodeFifty works out to 50. Elsewhere in this module it is passed as an index to
    ''' BinaryResources.GetDouble, so the value it selects is whatever that lookup returns, not 50
    ''' itself.
    ''' </summary>
    Public Const CodeFifty As Integer = 34 + 16 + 0

    ''' <summary>
    ''' Builds a two-dimensional string table for display, with a header row at index
    ''' BinaryResources.GetInt(1) and one data row per enabled ooc entry. Columns are appended left
    ''' to right in a fixed order, and each show flag switches a group on or off. eTableData is
    ''' replaced by ReDim, so the caller's old array contents are lost. so and ooc are passed ByRef
    ''' but are only read.
    ''' </summary>
    Public Sub GenerateUserSoilCodeCaseTableVertical(ByRef eTableData As String(,), ByRef so As List(Of SoilCodeSet), ByRef ooc As List(Of StageListHelpers.SoilCodeEntry), ByVal showCode As Boolean, ByVal showNail As Boolean, ByVal showFS As Boolean, ByVal showMSE As Boolean, ByVal showOverstress As Boolean)

        'generar tabla  
        Dim aSol As Integer = -1
        ' Locals start at 0. nRows counts table rows, bez is the base column count, ish is the
        ' current row and aSol is the current column.
        Dim bez, i, ish, isr, nRows As Integer
        ' Any exception while counting, such as ooc being Nothing, is swallowed by the empty
        ' Catch. nRows then keeps whatever it had reached, and the code goes on to size the table
        ' from that count.
        Try
            ' Rows are counted with the same start index, step and Enabled filter as the filling
            ' loops below. The array therefore has exactly one data row per entry those loops
            ' write.
            For i = BinaryResources.GetInt(1) To ooc.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' Only enabled entries become rows. Disabled ones take no row and leave no gap in
                ' the table.
                If ooc(i).Enabled Then nRows = nRows + BinaryResources.GetInt(0)
            Next
        Catch ex As Exception
        End Try
        ' The column count starts from a resource value and grows by a resource amount for each
        ' optional group. Each amount added here must cover the columns that group writes below,
        ' or the writes run past the array bounds.
        bez = BinaryResources.GetInt(BaseColumnCount)
        ' The nail group below writes five columns (QskinNails, PL, FrNailM, CnailM, SuNailM), so
        ' the width added here has to match.
        If showNail Then bez += BinaryResources.GetInt(FactorDdrag)
        ' The FS group below writes two columns, Bearing and Sliding.
        If showFS Then bez += BinaryResources.GetInt(3)
        ' The overstress group below writes a single column.
        If showOverstress Then bez += BinaryResources.GetInt(0)
        ' ReDim without Preserve gives a fresh, empty array. VB bounds are upper indices, which is
        ' why each dimension ends in "- 1".
        If Not showCode Then
            ReDim eTableData(nRows + BinaryResources.GetInt(0) - 1, bez + BinaryResources.GetInt(0) - 1)
        Else
            ' With showCode, extra width is reserved for the three code columns: set name, case
            ' name and service text.
            ReDim eTableData(nRows + BinaryResources.GetInt(0) - 1, bez + BinaryResources.GetInt(2) + BinaryResources.GetInt(0) - 1)
        End If
        ' ish starts on the header row and is advanced before each data row is written, so data
        ' never overwrites the headers.
        ish = BinaryResources.GetInt(1)
        ' Both branches fill the same cells in the same column order from the same fields. They
        ' differ only in the header text resources, and the branch is chosen by comparing
        ' UnitConversions.StageCount with a resource value.
        If UnitConversions.StageCount <> BinaryResources.GetInt(0) Then
            For i = BinaryResources.GetInt(1) To ooc.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If ooc(i).Enabled Then
                    ' The column cursor is reset for every row, so each row starts at the same
                    ' column. The header cells are rewritten on every iteration with the same
                    ' text.
                    aSol = -1
                    ish = ish + BinaryResources.GetInt(0)
                    Dim ji As New SoilCodeCase
                    ' CodeIndex selects the SoilCodeSet in so. Only the case at index GetInt(1) of
                    ' that set is shown. An out-of-range index throws here, and this loop has no
                    ' Try around it.
                    isr = ooc(i).CodeIndex
                    ji = so(isr).Cases(BinaryResources.GetInt(1))
                    ' The code group shows the set name, the case name, and a text cell that is
                    ' replaced by another text when that case IsService.
                    If showCode Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 63172)
                        eTableData(ish, aSol) = so(isr).Name
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58149)
                        eTableData(ish, aSol) = so(isr).Cases(BinaryResources.GetInt(1)).Name
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60348)
                        eTableData(ish, aSol) = TextDecoder.Decode("", 62514)
                        If so(isr).Cases(BinaryResources.GetInt(1)).IsService Then
                            eTableData(ish, aSol) = TextDecoder.Decode("", 62464)
                        End If
                    End If
                    ' The overstress cell holds a default text unless HasOverstress is set. In
                    ' that case it holds Overstress times a resource factor, rounded to a resource
                    ' digit count, and the Double is stored into the String array by implicit
                    ' conversion.
                    If showOverstress Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58586)
                        eTableData(ish, aSol) = TextDecoder.Decode("", 60294)
                        If ji.HasOverstress Then
                            eTableData(ish, aSol) = Math.Round(ji.Overstress * BinaryResources.GetDouble(88), BinaryResources.GetInt(0))
                        End If
                    End If
                    ' Sixteen factor columns follow unconditionally, from F_EQ through F_gSTAB.
                    ' For example, with showCode and showOverstress set and the other flags clear,
                    ' a row gets 3 code cells, 1 overstress cell, these 16, then the wall and skin
                    ' cells: 22 cells in all.
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 61601)
                    eTableData(ish, aSol) = ji.F_EQ
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58254)
                    eTableData(ish, aSol) = ji.F_LV
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 57420)
                    eTableData(ish, aSol) = ji.F_LP
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 62880)
                    eTableData(ish, aSol) = ji.F_ANCH_T
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 57389)
                    eTableData(ish, aSol) = ji.F_ANCH_P
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 61225)
                    eTableData(ish, aSol) = ji.F_Fr
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 62060)
                    eTableData(ish, aSol) = ji.F_C
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60563)
                    eTableData(ish, aSol) = ji.F_Su
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 57521)
                    eTableData(ish, aSol) = ji.F_DriveEarth
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60172)
                    eTableData(ish, aSol) = ji.F_RES
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60838)
                    eTableData(ish, aSol) = ji.F_WaterDR
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 59118)
                    eTableData(ish, aSol) = ji.F_WaterRES
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60390)
                    eTableData(ish, aSol) = ji.F_HYDgDST
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60102)
                    eTableData(ish, aSol) = ji.F_HYDgSTAB
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 63736)
                    eTableData(ish, aSol) = ji.F_gDSTAB
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58778)
                    eTableData(ish, aSol) = ji.F_gSTAB
                    ' Bearing and Sliding are shown only with showFS. Their position shifts every
                    ' later column, so header and value stay paired only because both are written
                    ' with the same aSol.
                    If showFS Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 59774)
                        eTableData(ish, aSol) = ji.F_Bearing
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60292)
                        eTableData(ish, aSol) = ji.F_Sliding
                    End If
                    ' The wall cell holds F_Wall when UseWallFS is set and a fixed text otherwise.
                    ' The IsService check comes after and overwrites either choice, so for service
                    ' cases the service text always wins.
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 57915)
                    If ji.UseWallFS Then
                        eTableData(ish, aSol) = ji.F_Wall
                    Else
                        eTableData(ish, aSol) = TextDecoder.Decode("", 61448)
                    End If
                    If ji.IsService Then
                        eTableData(ish, aSol) = TextDecoder.Decode("", 59876)
                    End If
                    aSol = aSol + BinaryResources.GetInt(0)
                    ' When AllowFSgeoUSER is False, the skin cell shows F_Qskin with a text suffix
                    ' appended by string concatenation. Otherwise it shows a fixed text and no
                    ' number.
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 63601)
                    If Not ji.AllowFSgeoUSER Then
                        eTableData(ish, aSol) = ji.F_Qskin & TextDecoder.Decode("", 58084)
                    Else
                        eTableData(ish, aSol) = TextDecoder.Decode("", 60924)
                    End If
                    ' Five nail-related factor columns, added only when showNail is set.
                    If showNail Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60721)
                        eTableData(ish, aSol) = ji.F_QskinNails
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58229)
                        eTableData(ish, aSol) = ji.F_PL
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 62088)
                        eTableData(ish, aSol) = ji.F_FrNailM
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60970)
                        eTableData(ish, aSol) = ji.F_CnailM
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58507)
                        eTableData(ish, aSol) = ji.F_SuNailM
                    End If
                    ' The single MSE bearing column is the last one written for the row.
                    If showMSE Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 62869)
                        eTableData(ish, aSol) = ji.F_BearingMSE
                    End If
                End If
            Next
        Else
            ' Same traversal as the loop above, using the alternate header strings. Keep the two
            ' loops in step when adding or reordering columns, or the two table layouts will
            ' diverge.
            For i = BinaryResources.GetInt(1) To ooc.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If ooc(i).Enabled Then
                    aSol = -1
                    ish = ish + BinaryResources.GetInt(0)
                    Dim ji As New SoilCodeCase
                    isr = ooc(i).CodeIndex
                    ' As above, only the case at index GetInt(1) of the selected set supplies this
                    ' row's values.
                    ji = so(isr).Cases(BinaryResources.GetInt(1))
                    If showCode Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58712)
                        eTableData(ish, aSol) = so(isr).Name
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 63519)
                        eTableData(ish, aSol) = so(isr).Cases(BinaryResources.GetInt(1)).Name
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 57433)
                        eTableData(ish, aSol) = TextDecoder.Decode("", 62514)
                        If so(isr).Cases(BinaryResources.GetInt(1)).IsService Then
                            eTableData(ish, aSol) = TextDecoder.Decode("", 62464)
                        End If
                    End If
                    ' Overstress is handled exactly as in the first branch, with the same header,
                    ' default text and rounding.
                    If showOverstress Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58586)
                        eTableData(ish, aSol) = TextDecoder.Decode("", 60294)
                        If ji.HasOverstress Then
                            eTableData(ish, aSol) = Math.Round(ji.Overstress * BinaryResources.GetDouble(88), BinaryResources.GetInt(0))
                        End If
                    End If
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 61166)
                    eTableData(ish, aSol) = ji.F_EQ
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 63649)
                    eTableData(ish, aSol) = ji.F_LV
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 57707)
                    eTableData(ish, aSol) = ji.F_LP
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 62468)
                    eTableData(ish, aSol) = ji.F_ANCH_T
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60589)
                    eTableData(ish, aSol) = ji.F_ANCH_P
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 63610)
                    eTableData(ish, aSol) = ji.F_Fr
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60539)
                    eTableData(ish, aSol) = ji.F_C
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 57793)
                    eTableData(ish, aSol) = ji.F_Su
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60024)
                    eTableData(ish, aSol) = ji.F_DriveEarth
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 57499)
                    eTableData(ish, aSol) = ji.F_RES
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 59631)
                    eTableData(ish, aSol) = ji.F_WaterDR
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58220)
                    eTableData(ish, aSol) = ji.F_WaterRES
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58141)
                    eTableData(ish, aSol) = ji.F_HYDgDST
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 61680)
                    eTableData(ish, aSol) = ji.F_HYDgSTAB
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 62977)
                    eTableData(ish, aSol) = ji.F_gDSTAB
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58297)
                    eTableData(ish, aSol) = ji.F_gSTAB
                    If showFS Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 61494)
                        eTableData(ish, aSol) = ji.F_Bearing
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 61256)
                        eTableData(ish, aSol) = ji.F_Sliding
                    End If
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58865)
                    ' F_Wall or a fixed text, then the service text overrides both when IsService
                    ' is set, matching the first branch.
                    If ji.UseWallFS Then
                        eTableData(ish, aSol) = ji.F_Wall
                    Else
                        eTableData(ish, aSol) = TextDecoder.Decode("", 62121)
                    End If
                    If ji.IsService Then
                        eTableData(ish, aSol) = TextDecoder.Decode("", 59876)
                    End If
                    aSol = aSol + BinaryResources.GetInt(0)
                    eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 58544)
                    ' The skin cell is formatted as in the first branch, with a suffix or a fixed
                    ' text chosen by AllowFSgeoUSER, but using this branch's own strings.
                    If Not ji.AllowFSgeoUSER Then
                        eTableData(ish, aSol) = ji.F_Qskin & TextDecoder.Decode("", 58742)
                    Else
                        eTableData(ish, aSol) = TextDecoder.Decode("", 59792)
                    End If
                    If showNail Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 60414)
                        eTableData(ish, aSol) = ji.F_QskinNails
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 59400)
                        eTableData(ish, aSol) = ji.F_PL
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 59040)
                        eTableData(ish, aSol) = ji.F_FrNailM
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 59089)
                        eTableData(ish, aSol) = ji.F_CnailM
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 57954)
                        eTableData(ish, aSol) = ji.F_SuNailM
                    End If
                    ' The MSE header uses the same text resource as in the first branch.
                    If showMSE Then
                        aSol = aSol + BinaryResources.GetInt(0)
                        eTableData(BinaryResources.GetInt(1), aSol) = TextDecoder.Decode("", 62869)
                        eTableData(ish, aSol) = ji.F_BearingMSE
                    End If
                End If
            Next
        End If

    End Sub

End Module
