Partial Public Class FRM_SoilCodeSummary
        Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies each row of SummaryGrid into the shared list of code sets, one SoilCodeSet per row,
    ''' so that when no cell read fails the list ends with one entry per grid row, in row order. The
    ''' list is resized in place: extra trailing entries are dropped and missing ones are appended.
    ''' Then each entry's Name and its first case, Cases(0), are overwritten field by field from
    ''' that row's cells. Any exception is caught and ignored, so rows handled before it keep their
    ''' new values and later rows stay as they were.
    ''' </summary>
    Private Sub GetUserMultipleCodesOnly(ByRef SPHeap As List(Of SoilCodeDefaults.SoilCodeSet))

        Dim i As Integer


        ' Im is the index of the last grid row; with 3 rows it is 2, and the list must end with
        ' indices 0 to 2.
        Dim Im As Integer = SummaryGrid.Rows.Count - 1
        Try
            ' Entries past Im are removed from the end backwards, so each RemoveAt leaves the
            ' lower indices unchanged; with 5 entries and 3 rows, index 4 and then index 3 are
            ' removed.
            If SPHeap.Count - 1 > Im Then
                For i = SPHeap.Count - 1 To Im + 1 Step -1
                    SPHeap.RemoveAt(i)
                Next
            End If

            For i = 0 To Im

                ' A row beyond the list's current end gets a fresh SoilCodeSet(0) appended, so
                ' SPHeap(i) below always indexes an existing entry; with 2 entries and 4 rows,
                ' entries are added at i = 2 and i = 3.
                If i <= SPHeap.Count - 1 Then
                Else
                    SPHeap.Add(New SoilCodeDefaults.SoilCodeSet(0))
                End If
                ' A slot holding Nothing is replaced as well, because the assignments below
                ' dereference SPHeap(i) and its Cases(0).
                If SPHeap(i) Is Nothing Then
                    SPHeap(i) = New SoilCodeDefaults.SoilCodeSet(0)
                End If
                ' Column 0 holds the set name and column 1 the name of its single case; cell
                ' values are assigned directly and rely on Visual Basic's implicit conversion to
                ' the target type.
                SPHeap(i).Name = SummaryGrid(0, i).Value
                SPHeap(i).Cases(0).Name = SummaryGrid(1, i).Value

                ' Column 2 acts as a 0/1 switch: only a value equal to 1 marks the case as a
                ' service case, and any other value clears it.
                If SummaryGrid(2, i).Value = 1 Then
                    SPHeap(i).Cases(0).IsService = True
                Else
                    SPHeap(i).Cases(0).IsService = False
                End If

                ' The first three factors come from the fixed columns 3, 4 and 5; every later
                ' column is located through BinaryResources.GetInt, so the grid layout and these
                ' lookups must stay in step.
                SPHeap(i).Cases(0).F_Fr = SummaryGrid(3, i).Value
                SPHeap(i).Cases(0).F_C = SummaryGrid(4, i).Value
                SPHeap(i).Cases(0).F_Su = SummaryGrid(5, i).Value
                SPHeap(i).Cases(0).F_Wall = SummaryGrid(BinaryResources.GetInt(17), i).Value
                SPHeap(i).Cases(0).F_LV = SummaryGrid(BinaryResources.GetInt(18), i).Value
                SPHeap(i).Cases(0).F_LP = SummaryGrid(BinaryResources.GetInt(19), i).Value
                SPHeap(i).Cases(0).F_ANCH_T = SummaryGrid(BinaryResources.GetInt(20), i).Value
                SPHeap(i).Cases(0).F_ANCH_P = SummaryGrid(BinaryResources.GetInt(21), i).Value
                SPHeap(i).Cases(0).F_EQ = SummaryGrid(BinaryResources.GetInt(22), i).Value
                SPHeap(i).Cases(0).F_gDSTAB = SummaryGrid(BinaryResources.GetInt(23), i).Value
                SPHeap(i).Cases(0).F_gSTAB = SummaryGrid(BinaryResources.GetInt(24), i).Value
                SPHeap(i).Cases(0).F_RES = SummaryGrid(BinaryResources.GetInt(25), i).Value
                SPHeap(i).Cases(0).F_DriveEarth = SummaryGrid(BinaryResources.GetInt(26), i).Value
                SPHeap(i).Cases(0).F_WaterDR = SummaryGrid(BinaryResources.GetInt(27), i).Value
                SPHeap(i).Cases(0).F_WaterRES = SummaryGrid(BinaryResources.GetInt(28), i).Value
                SPHeap(i).Cases(0).F_HYDgSTAB = SummaryGrid(BinaryResources.GetInt(14), i).Value

                SPHeap(i).Cases(0).F_HYDgDST = SummaryGrid(BinaryResources.GetInt(66), i).Value

                ' For this column and the next, an empty cell text turns the option on and any
                ' non-empty text turns it off. A cell whose Value is Nothing makes ToString throw,
                ' and the outer Catch then ends the whole loop.
                If SummaryGrid(BinaryResources.GetInt(42), i).Value.ToString = "" Then
                    SPHeap(i).Cases(0).UseGlobalMultiplierInParatie = True
                Else
                    SPHeap(i).Cases(0).UseGlobalMultiplierInParatie = False
                End If
                'UseWallFS
                If SummaryGrid(BinaryResources.GetInt(67), i).Value.ToString = "" Then
                    SPHeap(i).Cases(0).UseWallFS = True
                Else
                    SPHeap(i).Cases(0).UseWallFS = False
                End If
                'UseAllowFSgeoUSER
                If SummaryGrid(BinaryResources.GetInt(68), i).Value.ToString = "ԼՐԱՑՈՒՑԻՉ" Then
                    SPHeap(i).Cases(0).AllowFSgeoUSER = True
                Else
                    SPHeap(i).Cases(0).AllowFSgeoUSER = False
                End If
                SPHeap(i).Cases(0).F_Qskin = SummaryGrid(BinaryResources.GetInt(69), i).Value
                SPHeap(i).Cases(0).F_QskinNails = SummaryGrid(BinaryResources.GetInt(70), i).Value

                SPHeap(i).Cases(0).F_PL = SummaryGrid(BinaryResources.GetInt(71), i).Value

                SPHeap(i).Cases(0).F_FrNailM = SummaryGrid(BinaryResources.GetInt(72), i).Value
                SPHeap(i).Cases(0).F_CnailM = SummaryGrid(BinaryResources.GetInt(73), i).Value
                SPHeap(i).Cases(0).F_SuNailM = SummaryGrid(BinaryResources.GetInt(74), i).Value
                ' Boolean options such as UseFS_STR_Nails are read straight from their cells, so
                ' the cell value must convert to Boolean or the assignment throws and ends the
                ' loop.
                SPHeap(i).Cases(0).UseFS_STR_Nails = SummaryGrid(BinaryResources.GetInt(75), i).Value
                SPHeap(i).Cases(0).FS_STR_NAILS = SummaryGrid(BinaryResources.GetInt(76), i).Value

                SPHeap(i).Cases(0).DivideRatEnd = SummaryGrid(BinaryResources.GetInt(43), i).Value

                SPHeap(i).Cases(0).UseFS_STR_SoinNailFacing = SummaryGrid(BinaryResources.GetInt(77), i).Value
                SPHeap(i).Cases(0).FS_STR_SoilNailFacing = SummaryGrid(BinaryResources.GetInt(78), i).Value
                SPHeap(i).Cases(0).FS_STR_SoilNailFacingPermanent = SummaryGrid(BinaryResources.GetInt(79), i).Value
                SPHeap(i).Cases(0).UseSoilReinf_FS = SummaryGrid(BinaryResources.GetInt(80), i).Value
                SPHeap(i).Cases(0).FS_SteelStrip_Static = SummaryGrid(BinaryResources.GetInt(81), i).Value
                SPHeap(i).Cases(0).FS_SteelStrip_Eq = SummaryGrid(BinaryResources.GetInt(82), i).Value
                SPHeap(i).Cases(0).FS_SteelGrid_Static = SummaryGrid(BinaryResources.GetInt(256), i).Value
                SPHeap(i).Cases(0).FS_SteelGrid_Eq = SummaryGrid(BinaryResources.GetInt(257), i).Value
                SPHeap(i).Cases(0).FS_Geosynthetics_Static = SummaryGrid(BinaryResources.GetInt(37), i).Value
                SPHeap(i).Cases(0).FS_Geosynthetics_Eq = SummaryGrid(BinaryResources.GetInt(39), i).Value

                ' This flag is inverted relative to the one above: a cell showing the marker text
                ' sets DoNotUseNetWaterMethod to False, and any other text sets it to True.
                If SummaryGrid(BinaryResources.GetInt(172), i).Value.ToString = "ԼՐԱՑՈՒՑԻՉ" Then
                    SPHeap(i).Cases(0).DoNotUseNetWaterMethod = False
                Else
                    SPHeap(i).Cases(0).DoNotUseNetWaterMethod = True
                End If


                SPHeap(i).Cases(0).F_Bearing = SummaryGrid(BinaryResources.GetInt(258), i).Value
                SPHeap(i).Cases(0).F_Sliding = SummaryGrid(BinaryResources.GetInt(259), i).Value
                SPHeap(i).Cases(0).F_LVfavor = SummaryGrid(BinaryResources.GetInt(260), i).Value
                SPHeap(i).Cases(0).F_LPfavor = SummaryGrid(BinaryResources.GetInt(173), i).Value
                ' The same inversion applies to UseSoilReinf_FS_GEO: the marker text turns it off
                ' and anything else turns it on. This comparison uses Value directly rather than
                ' Value.ToString.
                If SummaryGrid(BinaryResources.GetInt(261), i).Value = "ԼՐԱՑՈՒՑԻՉ" Then
                    SPHeap(i).Cases(0).UseSoilReinf_FS_GEO = False
                Else
                    SPHeap(i).Cases(0).UseSoilReinf_FS_GEO = True
                End If
                SPHeap(i).Cases(0).FS_SoilReinforcementGeo = SummaryGrid(BinaryResources.GetInt(174), i).Value
                SPHeap(i).Cases(0).FS_SoilReinforcementGeo_EQ = SummaryGrid(BinaryResources.GetInt(262), i).Value

                SPHeap(i).Cases(0).F_BearingMSE = SummaryGrid(BinaryResources.GetInt(54), i).Value
            Next


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reads the single grid row i into one SoilCodeSet, using the same column layout as
    ''' GetUserMultipleCodesOnly. Because SPHeap is passed ByRef, a caller variable that is Nothing
    ''' receives the new SoilCodeSet(0) created here; i is only read. Errors while reading cells are
    ''' caught and ignored, so the set may be left partly updated.
    ''' </summary>
    Private Sub GetUserMultipleCodeOnlyFromLine(ByRef SPHeap As SoilCodeDefaults.SoilCodeSet, ByRef i As Integer)
        Try

            If SPHeap Is Nothing Then
                SPHeap = New SoilCodeDefaults.SoilCodeSet(0)
            End If
            SPHeap.Name = SummaryGrid(0, i).Value
            SPHeap.Cases(0).Name = SummaryGrid(1, i).Value

            If SummaryGrid(2, i).Value = 1 Then
                SPHeap.Cases(0).IsService = True
            Else
                SPHeap.Cases(0).IsService = False
            End If

            SPHeap.Cases(0).F_Fr = SummaryGrid(3, i).Value
            SPHeap.Cases(0).F_C = SummaryGrid(4, i).Value
            SPHeap.Cases(0).F_Su = SummaryGrid(5, i).Value
            SPHeap.Cases(0).F_Wall = SummaryGrid(BinaryResources.GetInt(17), i).Value
            SPHeap.Cases(0).F_LV = SummaryGrid(BinaryResources.GetInt(18), i).Value
            SPHeap.Cases(0).F_LP = SummaryGrid(BinaryResources.GetInt(19), i).Value
            SPHeap.Cases(0).F_ANCH_T = SummaryGrid(BinaryResources.GetInt(20), i).Value
            SPHeap.Cases(0).F_ANCH_P = SummaryGrid(BinaryResources.GetInt(21), i).Value
            SPHeap.Cases(0).F_EQ = SummaryGrid(BinaryResources.GetInt(22), i).Value
            SPHeap.Cases(0).F_gDSTAB = SummaryGrid(BinaryResources.GetInt(23), i).Value
            SPHeap.Cases(0).F_gSTAB = SummaryGrid(BinaryResources.GetInt(24), i).Value
            SPHeap.Cases(0).F_RES = SummaryGrid(BinaryResources.GetInt(25), i).Value
            SPHeap.Cases(0).F_DriveEarth = SummaryGrid(BinaryResources.GetInt(26), i).Value
            SPHeap.Cases(0).F_WaterDR = SummaryGrid(BinaryResources.GetInt(27), i).Value
            SPHeap.Cases(0).F_WaterRES = SummaryGrid(BinaryResources.GetInt(28), i).Value
            SPHeap.Cases(0).F_HYDgSTAB = SummaryGrid(BinaryResources.GetInt(14), i).Value

            SPHeap.Cases(0).F_HYDgDST = SummaryGrid(BinaryResources.GetInt(66), i).Value

            ' The text tests in this method use a different marker string from
            ' GetUserMultipleCodesOnly: here that marker turns UseGlobalMultiplierInParatie,
            ' UseWallFS and AllowFSgeoUSER on, while an empty cell turns them off.
            If SummaryGrid(BinaryResources.GetInt(42), i).Value.ToString = "НЕ УЧИТЫВАТЬ" Then
                SPHeap.Cases(0).UseGlobalMultiplierInParatie = True
            Else
                SPHeap.Cases(0).UseGlobalMultiplierInParatie = False
            End If
            'UseWallFS
            If SummaryGrid(BinaryResources.GetInt(67), i).Value.ToString = "НЕ УЧИТЫВАТЬ" Then
                SPHeap.Cases(0).UseWallFS = True
            Else
                SPHeap.Cases(0).UseWallFS = False
            End If
            'UseAllowFSgeoUSER
            If SummaryGrid(BinaryResources.GetInt(68), i).Value.ToString = "НЕ УЧИТЫВАТЬ" Then
                SPHeap.Cases(0).AllowFSgeoUSER = True
            Else
                SPHeap.Cases(0).AllowFSgeoUSER = False
            End If
            SPHeap.Cases(0).F_Qskin = SummaryGrid(BinaryResources.GetInt(69), i).Value
            SPHeap.Cases(0).F_QskinNails = SummaryGrid(BinaryResources.GetInt(70), i).Value

            SPHeap.Cases(0).F_PL = SummaryGrid(BinaryResources.GetInt(71), i).Value

            SPHeap.Cases(0).F_FrNailM = SummaryGrid(BinaryResources.GetInt(72), i).Value
            SPHeap.Cases(0).F_CnailM = SummaryGrid(BinaryResources.GetInt(73), i).Value
            SPHeap.Cases(0).F_SuNailM = SummaryGrid(BinaryResources.GetInt(74), i).Value
            SPHeap.Cases(0).UseFS_STR_Nails = SummaryGrid(BinaryResources.GetInt(75), i).Value
            SPHeap.Cases(0).FS_STR_NAILS = SummaryGrid(BinaryResources.GetInt(76), i).Value

            SPHeap.Cases(0).DivideRatEnd = SummaryGrid(BinaryResources.GetInt(43), i).Value

            SPHeap.Cases(0).UseFS_STR_SoinNailFacing = SummaryGrid(BinaryResources.GetInt(77), i).Value
            SPHeap.Cases(0).FS_STR_SoilNailFacing = SummaryGrid(BinaryResources.GetInt(78), i).Value
            SPHeap.Cases(0).FS_STR_SoilNailFacingPermanent = SummaryGrid(BinaryResources.GetInt(79), i).Value
            SPHeap.Cases(0).UseSoilReinf_FS = SummaryGrid(BinaryResources.GetInt(80), i).Value
            SPHeap.Cases(0).FS_SteelStrip_Static = SummaryGrid(BinaryResources.GetInt(81), i).Value
            SPHeap.Cases(0).FS_SteelStrip_Eq = SummaryGrid(BinaryResources.GetInt(82), i).Value
            SPHeap.Cases(0).FS_SteelGrid_Static = SummaryGrid(BinaryResources.GetInt(256), i).Value
            SPHeap.Cases(0).FS_SteelGrid_Eq = SummaryGrid(BinaryResources.GetInt(257), i).Value
            SPHeap.Cases(0).FS_Geosynthetics_Static = SummaryGrid(BinaryResources.GetInt(37), i).Value
            SPHeap.Cases(0).FS_Geosynthetics_Eq = SummaryGrid(BinaryResources.GetInt(39), i).Value
            ' As in the list version, the marker text sets DoNotUseNetWaterMethod to False and any
            ' other text sets it to True.
            If SummaryGrid(BinaryResources.GetInt(172), i).Value.ToString = "НЕ УЧИТЫВАТЬ" Then
                SPHeap.Cases(0).DoNotUseNetWaterMethod = False
            Else
                SPHeap.Cases(0).DoNotUseNetWaterMethod = True
            End If
            SPHeap.Cases(0).F_Bearing = SummaryGrid(BinaryResources.GetInt(258), i).Value
            SPHeap.Cases(0).F_Sliding = SummaryGrid(BinaryResources.GetInt(259), i).Value
            SPHeap.Cases(0).F_LVfavor = SummaryGrid(BinaryResources.GetInt(260), i).Value
            SPHeap.Cases(0).F_LPfavor = SummaryGrid(BinaryResources.GetInt(173), i).Value
            ' The marker text clears UseSoilReinf_FS_GEO; any other value sets it.
            If SummaryGrid(BinaryResources.GetInt(261), i).Value = "НЕ УЧИТЫВАТЬ" Then
                SPHeap.Cases(0).UseSoilReinf_FS_GEO = False
            Else
                SPHeap.Cases(0).UseSoilReinf_FS_GEO = True
            End If
            SPHeap.Cases(0).FS_SoilReinforcementGeo = SummaryGrid(BinaryResources.GetInt(174), i).Value
            SPHeap.Cases(0).FS_SoilReinforcementGeo_EQ = SummaryGrid(BinaryResources.GetInt(262), i).Value
            SPHeap.Cases(0).F_BearingMSE = SummaryGrid(BinaryResources.GetInt(54), i).Value

        Catch ex As Exception

        End Try
    End Sub


#Region "USER DESIGN SOIL TABLE"

    ''' <summary>
    ''' Fills the design-section grid: column 0 holds each section's on/off switch taken from
    ''' _rowFlags, and column 1 shows the CodeTypeColumn item chosen in _selectionMatrix. Init
    ''' decides whether rows are rebuilt or only the combo texts are refreshed.
    ''' </summary>
    Private Sub Update_DGR_UserDSnew(ByRef Grid As DataGridView, ByRef Prof() As SummaryTableBuilder.DesignSection, ByRef UsColl As List(Of SoilCodeDefaults.SoilCodeSet), ByRef Init As Boolean)
        Dim Ub As Integer
        ' _isDirty stays True for the whole update, so DGR_DSuserNewCellValueChanged ignores the
        ' cell writes made here; it is cleared at the end so later user edits are handled again.
        _isDirty = True
        Dim i As Integer
        Grid.SuspendLayout()
        ' The combo items are rebuilt from UsColl before any column 1 value is written, so the
        ' texts set below match an existing item.
        UpdateUserCombList(UsColl)
        Grid.ResumeLayout()
        ' Only an initial call clears the grid, creates one row per design section and writes the
        ' column 0 switches.
        If Init Then
            Try

                Grid.Rows.Clear()
            Catch ex As Exception

            End Try
            ' Ub is assigned only in this branch; when Init is False it stays 0, and the loop
            ' below refreshes column 1 of row 0 only.
            Ub = Prof.GetUpperBound(0)
            For i = 0 To Ub
                Grid.Rows.Add()
                ' The row header shows the row number, a carriage return and the section name, for
                ' example "2", CR, "North" for section 2 named North.
                Grid.Rows(i).HeaderCell.Value = i & Chr(13) & Prof(i).Name
            Next
            Try

                For i = 0 To Ub
                    ' _rowFlags must hold at least Ub + 1 entries; an index past its end throws
                    ' and the Catch skips the switches of the remaining rows.
                    If _rowFlags(i) Then
                        Grid(0, i).Value = 1
                    Else
                        Grid(0, i).Value = 0
                    End If
                Next
            Catch ex As Exception

            End Try
        End If
        Grid.SuspendLayout()

        Try
            Dim x As Integer
            For i = 0 To Ub
                Dim Found As Boolean = False
                ' For row i, the first column x of _selectionMatrix that is True picks combo item
                ' x; if row 1 holds False, False, True, its cell shows item 2.
                For x = 0 To _selectionMatrix.GetUpperBound(1)
                    If _selectionMatrix(i, x) Then
                        Grid(1, i).Value = Me.CodeTypeColumn.Items(x).ToString()
                        Found = True
                        Exit For
                    End If
                Next
                ' A row with no True entry falls back to item 0.
                If Not Found Then
                    Grid(1, i).Value = Me.CodeTypeColumn.Items(0).ToString()
                End If
            Next
        Catch ex As Exception

        End Try
        Grid.ResumeLayout()
        _isDirty = False
    End Sub

    ''' <summary>
    ''' Rebuilds the items of CodeTypeColumn from the code sets, one item per set in list order, so
    ''' an item's position equals its set's index in UserColl.
    ''' </summary>
    Private Sub UpdateUserCombList(ByRef UserColl As List(Of SoilCodeDefaults.SoilCodeSet))


        Try
            Dim ColCount As Integer = UserColl.Count - 1
            Me.CodeTypeColumn.Items.Clear()
            For TCi = 0 To ColCount
                ' Each item reads as index, ". ", set name, " ::::: " and first case name; set 2
                ' named A with case B gives "2. A ::::: B". An empty list leaves the column with
                ' no items.
                Me.CodeTypeColumn.Items.Add(TCi & ". " & UserColl(TCi).Name & " ::::: " & UserColl(TCi).Cases(0).Name)
            Next

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Runs after the user leaves a cell of the design-section grid: a column 0 value of 0 or 1 is
    ''' stored in _rowFlags for that row, and a column 1 combo text is recorded in _selectionMatrix
    ''' through GetUserCombListVal.
    ''' </summary>
    Private Sub DGR_DSuserNew_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DesignSectionGrid.CellValidated
        Try
            Dim CellGro As Integer = e.RowIndex
            Dim CellGc As Integer = e.ColumnIndex

            If CellGc = 0 Then
                ' The value is converted to Integer; one that does not convert throws and the
                ' Catch ignores it. Values other than 0 and 1 leave _rowFlags unchanged.
                Dim CurVal As Integer = DesignSectionGrid(CellGc, CellGro).Value
                Select Case CurVal

                    Case 0

                        _rowFlags(CellGro) = False

                    Case 1

                        _rowFlags(CellGro) = True

                End Select

            End If

            ' Column 1 passes the chosen text and row index, so GetUserCombListVal can mark the
            ' matching item for that row.
            If CellGc = 1 Then


                GetUserCombListVal(DesignSectionGrid(1, CellGro).Value.ToString, CellGro)


            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the same updates as the validated handler, but on every value change and comparing
    ''' column 0 as text.
    ''' </summary>
    Private Sub DGR_DSuserNewCellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DesignSectionGrid.CellValueChanged

        ' While Update_DGR_UserDSnew fills the grid, _isDirty is True, so programmatic writes do
        ' not feed back into _rowFlags and _selectionMatrix.
        If Not _isDirty Then


            Try
                Dim CellGro As Integer = e.RowIndex
                Dim CellGc As Integer = e.ColumnIndex

                If CellGc = 0 Then
                    ' The value is converted to text, so a stored 1 compares equal to "1"; any
                    ' other text leaves the flag unchanged.
                    Dim CurVal As String = DesignSectionGrid(CellGc, CellGro).Value
                    If CurVal = "0" Then
                        _rowFlags(CellGro) = False
                    ElseIf CurVal = "1" Then
                        _rowFlags(CellGro) = True
                    End If

                End If

                If CellGc = 1 Then

                    GetUserCombListVal(CStr(DesignSectionGrid(1, CellGro).Value), CellGro)


                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

#End Region

End Class
