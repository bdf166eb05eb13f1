Partial Module BeamDesignHelpers

    Partial Public Class LoadRecord

        '###WALER

        ''' <summary>
        ''' Creates table with cross-sectional wale results.
        ''' </summary>
        Public Sub CreateResultsTable(ByRef resultsTable As String(,), ByRef sections As List(Of WaleSectionModule.WaleSection), ByRef pConnect As ProjectInfoHelper.ProjectInfo2)

            ' i = Me.Index picks which entry of sections supplies the section Type in the first
            ' branch. sections must hold an item at that position, otherwise indexing the list
            ' throws before anything is written.
            Dim i As Integer = Me.Index
            ' IsActiveU is the upper bound of IsActive along the dimension chosen by
            ' BinaryResources.GetInt(1). It sets both how many stage columns the table gets and
            ' the last stage c the fill loops visit, so IsActive and every per-stage result array
            ' read below must reach at least this index.
            Dim IsActiveU As Integer = Me.IsActive.GetUpperBound(BinaryResources.GetInt(1))
            Dim j, c As Integer
            ' The three project strings are appended to field labels: Material to some, Packaging
            ' to others, Panel to one. Changing pConnect therefore changes header text but never
            ' the numbers.
            Dim strMrd As String = pConnect.Material
            Dim strQrd As String = pConnect.Packaging
            Dim strNrd As String = pConnect.Panel

            ' The layout is chosen by WalerSectionType and, in the first branch, by the Type of
            ' the section at Me.Index. When no Case matches, resultsTable is left exactly as the
            ' caller passed it. Select Case stops at the first matching Case, so a value that
            ' satisfies both an earlier and a later Case gets the earlier layout.
            Select Case Me.WalerSectionType

                Case 0

                    ' The inner choice is between the shorter layout and the extended layout that
                    ' adds the BeamChecks fields. A section Type matching neither Case leaves the
                    ' table untouched.
                    Select Case sections(i).Type

                        ' ReDim on the ByRef parameter replaces the caller's array and discards
                        ' anything passed in. The first index is the field and the second is the
                        ' stage column, sized so that column j = c + GetInt(0) fits for every
                        ' stage up to IsActiveU.
                        Case 0

                            'Create Table
                            ReDim resultsTable(BinaryResources.GetInt(24) - 1, IsActiveU + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

                            ' Each field's label is written at second index GetInt(1), the cell
                            ' GenerateGrid later reads as that field's column header. Field
                            ' GetInt(1) is the stage-name field: its header is set here and each
                            ' stage column gets its own name in the loop.
                            resultsTable(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57619)
                            resultsTable(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62269) & strMrd
                            resultsTable(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59175) & strQrd
                            resultsTable(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57804) & strQrd
                            resultsTable(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61463) & strQrd
                            resultsTable(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61009) & strQrd
                            resultsTable(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62041) & strMrd
                            resultsTable(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59968) & strMrd
                            resultsTable(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63239) & strNrd
                            resultsTable(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62862)
                            resultsTable(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58409) & strMrd
                            resultsTable(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58830) & strQrd
                            resultsTable(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58434) & strQrd

                            ' Stages are visited in order from GetInt(1) to IsActiveU and each
                            ' fills exactly one column j, so stage order equals column order.
                            For c = BinaryResources.GetInt(1) To IsActiveU

                                ' Column offset from stage to table column. GenerateGrid undoes it
                                ' with rowIndex = col - GetInt(0), so both offsets must stay the
                                ' same resource value.
                                j = c + BinaryResources.GetInt(0)

                                ' The stage name is a decoded prefix plus the stage number, so
                                ' stage 3 gets the prefix followed by "3". It is written for
                                ' inactive stages too, so every column is labelled.
                                resultsTable(BinaryResources.GetInt(1), j) = TextDecoder.Decode("", 57953) & CStr(c)

                                'FillResults
                                If Me.IsActive(c) = True Then
                                    ' AxialForce is rounded to pConnect.Style digits, most moments
                                    ' and loads to pConnect.Flags, and the check-type rows to a
                                    ' fixed count from BinaryResources.GetInt(2). Math.Round
                                    ' accepts only 0 to 15 digits and throws
                                    ' ArgumentOutOfRangeException otherwise, so these settings
                                    ' must stay in that range. CStr formats with the current
                                    ' culture, so the decimal separator follows the machine
                                    ' settings.
                                    resultsTable(BinaryResources.GetInt(0), j) = CStr(Math.Round(Me.AxialForce(c), pConnect.Style))
                                    resultsTable(BinaryResources.GetInt(3), j) = CStr(Math.Round(Me.MomentX(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(2), j) = CStr(Math.Round(Me.LeftWallLoad(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(15), j) = CStr(Math.Round(Me.MomentY(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(16), j) = CStr(Math.Round(Me.Curvatures(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(17), j) = CStr(Math.Round(Me.NormalForces(c), BinaryResources.GetInt(2)))
                                    resultsTable(BinaryResources.GetInt(18), j) = CStr(Math.Round(Me.Bearings(c), BinaryResources.GetInt(2)))
                                    ' LunbracedY is a single value, not indexed by c, so every
                                    ' active stage column shows the same number in this field.
                                    resultsTable(BinaryResources.GetInt(19), j) = CStr(Math.Round(Me.LunbracedY, BinaryResources.GetInt(2)))
                                    resultsTable(BinaryResources.GetInt(20), j) = CStr(Math.Round(Me.StressCheck(c), BinaryResources.GetInt(2)))
                                    resultsTable(BinaryResources.GetInt(21), j) = CStr(Math.Round(Me.AxialCapacity(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(22), j) = CStr(Math.Round(Me.Curvature(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(23), j) = CStr(Math.Round(Me.BottomLoad(c), pConnect.Flags))
                                Else
                                    ' An inactive stage gets the same decoded placeholder in every
                                    ' result field and none of its result arrays are read. The
                                    ' grid still gets a full row for it.
                                    resultsTable(BinaryResources.GetInt(0), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(3), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(2), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(15), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(17), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(21), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(22), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(23), j) = TextDecoder.Decode("", 58636)
                                End If
                            Next

                        ' This is the extended layout with GetInt(67) fields. The first ten labels
                        ' and values match the shorter layout; it then adds StressCheckV, paired
                        ' BeamChecks quantities and AxialValues.
                        Case BinaryResources.GetInt(0)

                            'Create Table
                            ReDim resultsTable(BinaryResources.GetInt(67) - 1, IsActiveU + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

                            resultsTable(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57619)
                            resultsTable(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62269) & strMrd
                            resultsTable(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59175) & strQrd
                            resultsTable(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57804) & strQrd
                            resultsTable(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61463) & strQrd
                            resultsTable(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61009) & strQrd
                            resultsTable(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62041) & strMrd
                            resultsTable(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59968) & strMrd
                            resultsTable(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63239) & strNrd
                            resultsTable(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62862)
                            ' From this field on, labels and contents differ from the shorter
                            ' layout, so the same field index does not hold the same quantity in
                            ' both layouts. Code reading the table by index must know which layout
                            ' was built.
                            resultsTable(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61900)
                            resultsTable(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63008) & strMrd
                            resultsTable(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59465) & strMrd
                            resultsTable(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62648) & strQrd
                            resultsTable(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63258) & strQrd
                            resultsTable(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59172) & strQrd
                            resultsTable(BinaryResources.GetInt(27), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61147) & strQrd
                            resultsTable(BinaryResources.GetInt(28), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60830) & strMrd
                            resultsTable(BinaryResources.GetInt(14), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60864) & strMrd
                            resultsTable(BinaryResources.GetInt(66), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60677)
                            resultsTable(BinaryResources.GetInt(42), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57649)

                            For c = BinaryResources.GetInt(1) To IsActiveU

                                j = c + BinaryResources.GetInt(0)

                                resultsTable(BinaryResources.GetInt(1), j) = TextDecoder.Decode("", 57953) & CStr(c)

                                'FillResults
                                If Me.IsActive(c) = True Then
                                    resultsTable(BinaryResources.GetInt(0), j) = CStr(Math.Round(Me.AxialForce(c), pConnect.Style))
                                    resultsTable(BinaryResources.GetInt(3), j) = CStr(Math.Round(Me.MomentX(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(2), j) = CStr(Math.Round(Me.LeftWallLoad(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(15), j) = CStr(Math.Round(Me.MomentY(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(16), j) = CStr(Math.Round(Me.Curvatures(c), pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(17), j) = CStr(Math.Round(Me.NormalForces(c), BinaryResources.GetInt(2)))
                                    resultsTable(BinaryResources.GetInt(18), j) = CStr(Math.Round(Me.Bearings(c), BinaryResources.GetInt(2)))
                                    resultsTable(BinaryResources.GetInt(19), j) = CStr(Math.Round(Me.LunbracedY, BinaryResources.GetInt(2)))
                                    resultsTable(BinaryResources.GetInt(20), j) = CStr(Math.Round(Me.StressCheck(c), BinaryResources.GetInt(2)))
                                    resultsTable(BinaryResources.GetInt(21), j) = CStr(Math.Round(Me.StressCheckV(c), BinaryResources.GetInt(2)))
                                    ' BeamChecks is indexed by GetInt(1) or GetInt(0) first and
                                    ' the stage c second. Pcap, SlendernessRatio, Eccentricity and
                                    ' Inertia each fill a pair of adjacent fields, one per first
                                    ' index. BeamChecks must be populated for every active stage
                                    ' or the property read fails.
                                    resultsTable(BinaryResources.GetInt(22), j) = CStr(Math.Round(Me.BeamChecks(BinaryResources.GetInt(1), c).Pcap, pConnect.Style))
                                    resultsTable(BinaryResources.GetInt(23), j) = CStr(Math.Round(Me.BeamChecks(BinaryResources.GetInt(0), c).Pcap, pConnect.Style))
                                    resultsTable(BinaryResources.GetInt(24), j) = CStr(Math.Round(Me.BeamChecks(BinaryResources.GetInt(1), c).SlendernessRatio, pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(25), j) = CStr(Math.Round(Me.BeamChecks(BinaryResources.GetInt(0), c).SlendernessRatio, pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(26), j) = CStr(Math.Round(Me.BeamChecks(BinaryResources.GetInt(1), c).Eccentricity, pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(27), j) = CStr(Math.Round(Me.BeamChecks(BinaryResources.GetInt(0), c).Eccentricity, pConnect.Flags))
                                    resultsTable(BinaryResources.GetInt(28), j) = CStr(Math.Round(Me.BeamChecks(BinaryResources.GetInt(1), c).Inertia, pConnect.Style))
                                    resultsTable(BinaryResources.GetInt(14), j) = CStr(Math.Round(Me.BeamChecks(BinaryResources.GetInt(0), c).Inertia, pConnect.Style))
                                    ' AxialValues(c) fills two fields with identical rounding, so
                                    ' both show the same value.
                                    resultsTable(BinaryResources.GetInt(66), j) = CStr(Math.Round(Me.AxialValues(c), BinaryResources.GetInt(2)))
                                    resultsTable(BinaryResources.GetInt(42), j) = CStr(Math.Round(Me.AxialValues(c), BinaryResources.GetInt(2)))
                                Else
                                    ' The placeholder list mirrors the fields written in the
                                    ' active branch. A field added to one branch but not the other
                                    ' stays Nothing for inactive stages, and the grid shows an
                                    ' empty cell there.
                                    resultsTable(BinaryResources.GetInt(0), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(3), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(2), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(15), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(17), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(21), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(22), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(23), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(24), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(25), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(26), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(27), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(28), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(14), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(66), j) = TextDecoder.Decode("", 58636)
                                    resultsTable(BinaryResources.GetInt(42), j) = TextDecoder.Decode("", 58636)
                                End If
                            Next

                    End Select

                ' A range Case covering WalerSectionType from GetInt(0) up to twice that value. It
                ' builds the same fields, labels and rounding as the shorter layout above but
                ' never reads sections, so for these types the section list is not consulted.
                Case BinaryResources.GetInt(0) To BinaryResources.GetInt(0) + BinaryResources.GetInt(0)

                    'Create Table
                    ReDim resultsTable(BinaryResources.GetInt(24) - 1, IsActiveU + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)

                    resultsTable(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57619)
                    resultsTable(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62269) & strMrd
                    resultsTable(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59175) & strQrd
                    resultsTable(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57804) & strQrd
                    resultsTable(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61463) & strQrd
                    resultsTable(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61009) & strQrd
                    resultsTable(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62041) & strMrd
                    resultsTable(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59968) & strMrd
                    resultsTable(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63239) & strNrd
                    resultsTable(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62862)
                    resultsTable(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58409) & strMrd
                    resultsTable(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58830) & strQrd
                    resultsTable(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58434) & strQrd

                    For c = BinaryResources.GetInt(1) To IsActiveU

                        j = c + BinaryResources.GetInt(0)

                        resultsTable(BinaryResources.GetInt(1), j) = TextDecoder.Decode("", 57953) & CStr(c)

                        'FillResults
                        If Me.IsActive(c) = True Then
                            resultsTable(BinaryResources.GetInt(0), j) = CStr(Math.Round(Me.AxialForce(c), pConnect.Style))
                            resultsTable(BinaryResources.GetInt(3), j) = CStr(Math.Round(Me.MomentX(c), pConnect.Flags))
                            resultsTable(BinaryResources.GetInt(2), j) = CStr(Math.Round(Me.LeftWallLoad(c), pConnect.Flags))
                            resultsTable(BinaryResources.GetInt(15), j) = CStr(Math.Round(Me.MomentY(c), pConnect.Flags))
                            resultsTable(BinaryResources.GetInt(16), j) = CStr(Math.Round(Me.Curvatures(c), pConnect.Flags))
                            resultsTable(BinaryResources.GetInt(17), j) = CStr(Math.Round(Me.NormalForces(c), BinaryResources.GetInt(2)))
                            resultsTable(BinaryResources.GetInt(18), j) = CStr(Math.Round(Me.Bearings(c), BinaryResources.GetInt(2)))
                            resultsTable(BinaryResources.GetInt(19), j) = CStr(Math.Round(Me.LunbracedY, BinaryResources.GetInt(2)))
                            resultsTable(BinaryResources.GetInt(20), j) = CStr(Math.Round(Me.StressCheck(c), BinaryResources.GetInt(2)))
                            resultsTable(BinaryResources.GetInt(21), j) = CStr(Math.Round(Me.AxialCapacity(c), pConnect.Flags))
                            resultsTable(BinaryResources.GetInt(22), j) = CStr(Math.Round(Me.Curvature(c), pConnect.Flags))
                            resultsTable(BinaryResources.GetInt(23), j) = CStr(Math.Round(Me.BottomLoad(c), pConnect.Flags))
                        Else
                            resultsTable(BinaryResources.GetInt(0), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(3), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(2), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(15), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(16), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(17), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(18), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(19), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(20), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(21), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(22), j) = TextDecoder.Decode("", 58636)
                            resultsTable(BinaryResources.GetInt(23), j) = TextDecoder.Decode("", 58636)
                        End If
                    Next

            End Select

        End Sub

        ''' <summary>
        ''' Rebuilds the grid from CreateResultsTable on every call: each table field becomes a grid
        ''' column headed by its label cell, and each stage column becomes a grid row. Existing
        ''' columns are cleared first.
        ''' </summary>
        Public Sub GenerateGrid(ByRef grid As DataGridView, ByRef sections As List(Of WaleSectionModule.WaleSection), ByRef pConnect As ProjectInfoHelper.ProjectInfo2)

            ' table starts as Nothing. CreateResultsTable must match one of its cases, otherwise
            ' table is still Nothing here and the GetUpperBound call below throws
            ' NullReferenceException.
            Dim table As String(,) = Nothing
            CreateResultsTable(table, sections, pConnect)
            ' fieldUpper and stageUpper are the upper bounds of the table dimensions picked by
            ' GetInt(1) and GetInt(0). fieldUpper drives the column loop and stageUpper the row
            ' loop.
            Dim fieldUpper As Integer = table.GetUpperBound(BinaryResources.GetInt(1))
            Dim stageUpper As Integer = table.GetUpperBound(BinaryResources.GetInt(0))
            grid.Columns.Clear()
            Dim col, field, rowIndex As Integer

            For col = BinaryResources.GetInt(1) To fieldUpper
                ' Each column is named with a decoded prefix plus the field index and headed by
                ' table(col, GetInt(1)), the label written by CreateResultsTable. Columns(col) on
                ' the next lines relies on the column just added sitting at position col after the
                ' Clear.
                grid.Columns.Add(TextDecoder.Decode("", 63228) & CStr(col), table(col, BinaryResources.GetInt(1)))
                grid.Columns(col).Width = BinaryResources.GetInt(290)
                ' ReadOnly comes from comparing GetInt(0) with zero, and SortMode from GetInt(1)
                ' cast to DataGridViewColumnSortMode. The grid's editing and sorting behaviour
                ' therefore follow these resource values.
                grid.Columns(col).ReadOnly = BinaryResources.GetInt(0) <> 0
                grid.Columns(col).SortMode = CType(BinaryResources.GetInt(1), DataGridViewColumnSortMode)
            Next

            ' Rows.Add(count) adds stageUpper rows in one call. DataGridView throws
            ' ArgumentOutOfRangeException when count is below 1, so stageUpper must be at least 1.
            grid.Rows.Add(stageUpper)

            ' rowIndex = col - GetInt(0) reverses the j = c + GetInt(0) offset from
            ' CreateResultsTable, so each stage lands in its own grid row.
            For col = BinaryResources.GetInt(0) To stageUpper
                rowIndex = col - BinaryResources.GetInt(0)
                For field = BinaryResources.GetInt(1) To fieldUpper
                    ' The DataGridView indexer takes the column first and the row second, so field
                    ' picks the column and rowIndex the row, matching table(field, col).
                    grid(field, rowIndex).Value = table(field, col)
                Next
            Next

        End Sub

    End Class

End Module
