Partial Public Class FRM_SoilCodeSummary
   Inherits System.Windows.Forms.Form

   'Required by the Windows Form Designer

   Private Sub BTN_Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
      ' Applies the code and case chosen in the two combo boxes to every selected row of the case
      ' grid, then redraws the design-section grid. The outer Try swallows any failure, which
      ' stops the remaining rows silently, but the redraw at the end still runs unless no row was
      ' selected.
      Try
         Dim selectedRows() As Integer
         Dim rowIndex As Integer
         ' kntr is the index of the last stored entry, so it starts at -1 and ends at the
         ' selection count minus one. With rows 1 and 4 selected the array becomes {1, 4} and kntr
         ' ends at 1.
         Dim kntr As Integer = -1
         For rowIndex = 0 To CaseGrid.Rows.Count - 1
            If CaseGrid.Rows(rowIndex).Selected Then
               kntr = kntr + 1
               ' Grows the array by one slot for each selected row and keeps the entries already
               ' stored.
               ReDim Preserve selectedRows(kntr)
               selectedRows(kntr) = rowIndex
            End If
         Next
         ' Exit Sub inside the Try leaves the whole method, so the design-section grid is not
         ' redrawn when nothing is selected.
         If kntr < 0 Then
            MsgBox("No rows selected!", MsgBoxStyle.OkOnly, "?")
            Exit Sub
         End If
         ' SelectedIndex is -1 when a combo box has no choice. That -1 is stored for the first
         ' row, and the name lookup below then throws into the outer Catch.
         Dim codeIndex As Integer = CodeComboBox.SelectedIndex
         Dim caseIndex As Integer = CaseComboBox.SelectedIndex
         For rowIndex = 0 To kntr
            ' The per-row arrays are indexed by case-grid row, while _rowFlags below is indexed by
            ' the section that the row maps to through _depthIndices.
            _codeIndexes(selectedRows(rowIndex)) = codeIndex
            _caseIndexes(selectedRows(rowIndex)) = caseIndex
            Try
               ' Choosing one code for a row turns off the multiple-codes flag of its section. An
               ' index outside _depthIndices or _rowFlags is swallowed here, so the loop goes on.
               _rowFlags(_depthIndices(selectedRows(rowIndex))) = False
            Catch ex As Exception

            End Try
            CaseGrid.Item(BinaryResources.GetInt(3), selectedRows(rowIndex)).Value = SoilCodeDefaults.Columns(codeIndex).Name
            CaseGrid.Item(BinaryResources.GetInt(2), selectedRows(rowIndex)).Value = SoilCodeDefaults.Columns(codeIndex).Cases(caseIndex).Name
         Next

         Try
            ' Refreshes the case grid from the chosen case, and its own empty Catch ignores any
            ' failure at this step.
            UpdateCaseGrid(SoilCodeDefaults.Columns(codeIndex).Cases(caseIndex))
         Catch ex As Exception

         End Try
      Catch ex As Exception

      End Try

      Try
         ' Redraws the design-section grid from the current sections and _rows, and its own Try
         ' keeps errors here out of the click event.
         Update_DGR_UserDSnew(DesignSectionGrid, CountryLookup.DesignSections(), _rows, True)
      Catch ex As Exception

      End Try
   End Sub

   Private Sub BTNok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportTextButton.Click
      ' Hide leaves the form undisposed, so the caller can still read _confirmed and the chosen
      ' values from the instance.
      _confirmed = True
      Me.Hide()
   End Sub

   ''' <summary>
   ''' Copies each case-grid row's code choice into the stages of its design section, then refills
   ''' the defaults' column list with clones of _rows. A negative _caseIndexMap entry means the row
   ''' covers every stage of its section; otherwise the entry names the one stage to set. Rows whose
   ''' code index is negative leave their stages untouched.
   ''' </summary>
   Private Sub GetValuesForm(ByRef sections() As SummaryTableBuilder.DesignSection)
      Dim sectionIndex, stage, stageCount, i As Integer
      ' One Try wraps the whole loop, so an exception on any row leaves every later row unwritten.
      Try
         For i = 0 To CaseGrid.Rows.Count - 1
            sectionIndex = _depthIndices(i)
            If _caseIndexMap(i) < 0 Then
               ' The stage count comes from the project's sections, not the sections argument, so
               ' both must describe the same sections. The loop below runs from 0 to that count
               ' inclusive and so touches count plus one stages.
               stageCount = CountryLookup.Project3D.DesignSections(sectionIndex).GetNumberOfStages()
               If _codeIndexes(i) >= 0 Then
                  For stage = 0 To stageCount
                     sections(sectionIndex).Stages(stage).SoilCode_Use = True
                     ' The multiple-codes flag is looked up by section, so every row of one
                     ' section writes the same flag.
                     sections(sectionIndex).Stages(stage).UseMultipleCodes = _rowFlags(sectionIndex)
                     ' Math.Max clamps at 0, so a stored case index of -1 is written as case 0.
                     ' The code index is already at least 0 because of the test above.
                     sections(sectionIndex).Stages(stage).SoilCode_Index = Math.Max(_codeIndexes(i), 0)
                     sections(sectionIndex).Stages(stage).SoilCode_Case = Math.Max(_caseIndexes(i), 0)
                  Next
               End If
            Else
               If _codeIndexes(i) >= 0 Then
                  stage = _caseIndexMap(i)
                  sections(sectionIndex).Stages(stage).SoilCode_Use = True
                  sections(sectionIndex).Stages(stage).UseMultipleCodes = _rowFlags(sectionIndex)
                  sections(sectionIndex).Stages(stage).SoilCode_Index = Math.Max(_codeIndexes(i), 0)
                  sections(sectionIndex).Stages(stage).SoilCode_Case = Math.Max(_caseIndexes(i), 0)
               End If
            End If
         Next
      Catch ex As Exception

      End Try

      Try
         Dim lastIndex As Integer = _rows.Count - 1
         ' The list is emptied and then refilled with clones, so the defaults hold the clones and
         ' not the _rows items themselves. If a Clone throws, the list keeps only the items copied
         ' so far.
         SoilCodeDefaults.ColumnList.Clear()
         For Each item In _rows
            SoilCodeDefaults.ColumnList.Add(item.Clone)
         Next
         GetUserMultipleCodes(sections, Nothing)
      Catch ex As Exception

      End Try
   End Sub
   Private Sub InitFormLocale()
      FormLocalizer.InitFormLocale(Me)
   End Sub

   ''' <summary>
   ''' Writes one code set's chosen case into one grid row: the names go into columns 0 and 1, and
   ''' each factor goes into a column whose index comes from the resource table. There is no Try, so
   ''' a bad row index or case index throws to the caller.
   ''' </summary>
   Private Sub UpdateROWfromCB(ByVal rowIndex As Integer, ByVal grid As DataGridView, ByVal codeSet As SoilCodeSet, ByVal caseIndex As Integer)

      grid.Item(0, rowIndex).Value = codeSet.Name
      grid.Item(1, rowIndex).Value = codeSet.Cases(caseIndex).Name

      ' Unlike in UpdateDGRuserCodes, IsService, UseGlobalMultiplierInParatie and UseWallFS are
      ' written here as Boolean values, not turned into 1 or 0.
      grid.Item(BinaryResources.GetInt(3), rowIndex).Value = codeSet.Cases(caseIndex).IsService
      grid.Item(BinaryResources.GetInt(2), rowIndex).Value = codeSet.Cases(caseIndex).F_Fr
      grid.Item(BinaryResources.GetInt(15), rowIndex).Value = codeSet.Cases(caseIndex).F_C
      grid.Item(BinaryResources.GetInt(16), rowIndex).Value = codeSet.Cases(caseIndex).F_Su
      grid.Item(BinaryResources.GetInt(17), rowIndex).Value = codeSet.Cases(caseIndex).F_Wall
      grid.Item(BinaryResources.GetInt(18), rowIndex).Value = codeSet.Cases(caseIndex).F_LV
      grid.Item(BinaryResources.GetInt(19), rowIndex).Value = codeSet.Cases(caseIndex).F_LP
      grid.Item(BinaryResources.GetInt(20), rowIndex).Value = codeSet.Cases(caseIndex).F_ANCH_T
      grid.Item(BinaryResources.GetInt(21), rowIndex).Value = codeSet.Cases(caseIndex).F_ANCH_P
      grid.Item(BinaryResources.GetInt(22), rowIndex).Value = codeSet.Cases(caseIndex).F_EQ
      grid.Item(BinaryResources.GetInt(23), rowIndex).Value = codeSet.Cases(caseIndex).F_gDSTAB
      grid.Item(BinaryResources.GetInt(24), rowIndex).Value = codeSet.Cases(caseIndex).F_gSTAB
      grid.Item(BinaryResources.GetInt(25), rowIndex).Value = codeSet.Cases(caseIndex).F_RES
      grid.Item(BinaryResources.GetInt(26), rowIndex).Value = codeSet.Cases(caseIndex).F_DriveEarth
      grid.Item(BinaryResources.GetInt(27), rowIndex).Value = codeSet.Cases(caseIndex).F_WaterDR
      grid.Item(BinaryResources.GetInt(28), rowIndex).Value = codeSet.Cases(caseIndex).F_WaterRES

      grid.Item(BinaryResources.GetInt(14), rowIndex).Value = codeSet.Cases(caseIndex).F_HYDgSTAB
      grid.Item(BinaryResources.GetInt(66), rowIndex).Value = codeSet.Cases(caseIndex).F_HYDgDST
      grid.Item(BinaryResources.GetInt(42), rowIndex).Value = codeSet.Cases(caseIndex).UseGlobalMultiplierInParatie

      grid.Item(BinaryResources.GetInt(67), rowIndex).Value = codeSet.Cases(caseIndex).UseWallFS

      ' The stored cell is inverted: True writes 0 and False writes 1, the same mapping
      ' UpdateDGRuserCodes uses.
      Select Case codeSet.Cases(caseIndex).AllowFSgeoUSER
         Case True
            grid.Item(BinaryResources.GetInt(68), rowIndex).Value = 0
         Case False
            grid.Item(BinaryResources.GetInt(68), rowIndex).Value = 1
      End Select

      grid.Item(BinaryResources.GetInt(69), rowIndex).Value = codeSet.Cases(caseIndex).F_Qskin
      grid.Item(BinaryResources.GetInt(70), rowIndex).Value = codeSet.Cases(caseIndex).F_QskinNails
      grid.Item(BinaryResources.GetInt(71), rowIndex).Value = codeSet.Cases(caseIndex).F_PL
      grid.Item(BinaryResources.GetInt(72), rowIndex).Value = codeSet.Cases(caseIndex).F_FrNailM
      grid.Item(BinaryResources.GetInt(73), rowIndex).Value = codeSet.Cases(caseIndex).F_CnailM
      grid.Item(BinaryResources.GetInt(74), rowIndex).Value = codeSet.Cases(caseIndex).F_SuNailM

      grid.Item(BinaryResources.GetInt(75), rowIndex).Value = codeSet.Cases(caseIndex).UseFS_STR_Nails
      grid.Item(BinaryResources.GetInt(76), rowIndex).Value = codeSet.Cases(caseIndex).FS_STR_NAILS
      grid.Item(BinaryResources.GetInt(43), rowIndex).Value = codeSet.Cases(caseIndex).DivideRatEnd


      grid.Item(BinaryResources.GetInt(77), rowIndex).Value = codeSet.Cases(caseIndex).UseFS_STR_SoinNailFacing
      grid.Item(BinaryResources.GetInt(78), rowIndex).Value = codeSet.Cases(caseIndex).FS_STR_SoilNailFacing
      grid.Item(BinaryResources.GetInt(79), rowIndex).Value = codeSet.Cases(caseIndex).FS_STR_SoilNailFacingPermanent

      grid.Item(BinaryResources.GetInt(80), rowIndex).Value = codeSet.Cases(caseIndex).UseSoilReinf_FS
      grid.Item(BinaryResources.GetInt(81), rowIndex).Value = codeSet.Cases(caseIndex).FS_SteelStrip_Static
      grid.Item(BinaryResources.GetInt(82), rowIndex).Value = codeSet.Cases(caseIndex).FS_SteelStrip_Eq

      grid.Item(BinaryResources.GetInt(256), rowIndex).Value = codeSet.Cases(caseIndex).FS_SteelGrid_Static
      grid.Item(BinaryResources.GetInt(257), rowIndex).Value = codeSet.Cases(caseIndex).FS_SteelGrid_Eq

      grid.Item(BinaryResources.GetInt(37), rowIndex).Value = codeSet.Cases(caseIndex).FS_Geosynthetics_Static
      grid.Item(BinaryResources.GetInt(39), rowIndex).Value = codeSet.Cases(caseIndex).FS_Geosynthetics_Eq

      ' DoNotUseNetWaterMethod, and UseSoilReinf_FS_GEO further down, map directly: True writes 1
      ' and False writes 0.
      If codeSet.Cases(caseIndex).DoNotUseNetWaterMethod Then
         grid.Item(BinaryResources.GetInt(172), rowIndex).Value = 1
      Else
         grid.Item(BinaryResources.GetInt(172), rowIndex).Value = 0
      End If

      grid.Item(BinaryResources.GetInt(258), rowIndex).Value = codeSet.Cases(caseIndex).F_Bearing
      grid.Item(BinaryResources.GetInt(259), rowIndex).Value = codeSet.Cases(caseIndex).F_Sliding
      grid.Item(BinaryResources.GetInt(260), rowIndex).Value = codeSet.Cases(caseIndex).F_LVfavor
      grid.Item(BinaryResources.GetInt(173), rowIndex).Value = codeSet.Cases(caseIndex).F_LPfavor

      If codeSet.Cases(caseIndex).UseSoilReinf_FS_GEO Then
         grid.Item(BinaryResources.GetInt(261), rowIndex).Value = 1
      Else
         grid.Item(BinaryResources.GetInt(261), rowIndex).Value = 0
      End If

      grid.Item(BinaryResources.GetInt(174), rowIndex).Value = codeSet.Cases(caseIndex).FS_SoilReinforcementGeo
      grid.Item(BinaryResources.GetInt(262), rowIndex).Value = codeSet.Cases(caseIndex).FS_SoilReinforcementGeo_EQ

      grid.Item(BinaryResources.GetInt(54), rowIndex).Value = codeSet.Cases(caseIndex).F_BearingMSE
   End Sub
   ''' <summary>
   ''' Rebuilds the grid with one row per code set, filled only from each set's first case. The rows
   ''' are cleared first, so an empty list leaves an empty grid. A failure part-way through is
   ''' swallowed and keeps the rows added so far.
   ''' </summary>
   Private Sub UpdateDGRuserCodes(ByRef codes As List(Of SoilCodeSet), ByRef grid As DataGridView)
      Try

         grid.Rows.Clear()
         Dim lastRow As Integer = codes.Count - 1

         If lastRow < 0 Then Exit Sub
         Dim row As Integer
         For row = 0 To lastRow
            grid.Rows.Add()
            grid.Item(0, row).Value = codes(row).Name
            ' Every set must have a Cases(0). A set with no cases throws, and the Catch stops the
            ' remaining rows.
            grid.Item(1, row).Value = codes(row).Cases(0).Name

            ' Some Boolean flags are written as 1 or 0 here, while the nail and reinforcement
            ' flags further down are written as raw values.
            If codes(row).Cases(0).IsService Then
               grid.Item(BinaryResources.GetInt(3), row).Value = 1
            Else
               grid.Item(BinaryResources.GetInt(3), row).Value = 0
            End If
            grid.Item(BinaryResources.GetInt(2), row).Value = codes(row).Cases(0).F_Fr
            grid.Item(BinaryResources.GetInt(15), row).Value = codes(row).Cases(0).F_C
            grid.Item(BinaryResources.GetInt(16), row).Value = codes(row).Cases(0).F_Su
            grid.Item(BinaryResources.GetInt(17), row).Value = codes(row).Cases(0).F_Wall
            grid.Item(BinaryResources.GetInt(18), row).Value = codes(row).Cases(0).F_LV
            grid.Item(BinaryResources.GetInt(19), row).Value = codes(row).Cases(0).F_LP
            grid.Item(BinaryResources.GetInt(20), row).Value = codes(row).Cases(0).F_ANCH_T
            grid.Item(BinaryResources.GetInt(21), row).Value = codes(row).Cases(0).F_ANCH_P
            grid.Item(BinaryResources.GetInt(22), row).Value = codes(row).Cases(0).F_EQ
            grid.Item(BinaryResources.GetInt(23), row).Value = codes(row).Cases(0).F_gDSTAB
            grid.Item(BinaryResources.GetInt(24), row).Value = codes(row).Cases(0).F_gSTAB
            grid.Item(BinaryResources.GetInt(25), row).Value = codes(row).Cases(0).F_RES
            grid.Item(BinaryResources.GetInt(26), row).Value = codes(row).Cases(0).F_DriveEarth
            grid.Item(BinaryResources.GetInt(27), row).Value = codes(row).Cases(0).F_WaterDR
            grid.Item(BinaryResources.GetInt(28), row).Value = codes(row).Cases(0).F_WaterRES

            grid.Item(BinaryResources.GetInt(14), row).Value = codes(row).Cases(0).F_HYDgSTAB
            grid.Item(BinaryResources.GetInt(66), row).Value = codes(row).Cases(0).F_HYDgDST
            If codes(row).Cases(0).UseGlobalMultiplierInParatie Then
               grid.Item(BinaryResources.GetInt(42), row).Value = 1
            Else
               grid.Item(BinaryResources.GetInt(42), row).Value = 0
            End If
            If codes(row).Cases(0).UseWallFS Then
               grid.Item(BinaryResources.GetInt(67), row).Value = 1
            Else
               grid.Item(BinaryResources.GetInt(67), row).Value = 0
            End If


            ' Inverted as in UpdateROWfromCB: an allowed user value writes 0.
            If codes(row).Cases(0).AllowFSgeoUSER Then
               grid.Item(BinaryResources.GetInt(68), row).Value = 0
            Else
               grid.Item(BinaryResources.GetInt(68), row).Value = 1
            End If


            grid.Item(BinaryResources.GetInt(69), row).Value = codes(row).Cases(0).F_Qskin
            grid.Item(BinaryResources.GetInt(70), row).Value = codes(row).Cases(0).F_QskinNails

            grid.Item(BinaryResources.GetInt(71), row).Value = codes(row).Cases(0).F_PL
            grid.Item(BinaryResources.GetInt(72), row).Value = codes(row).Cases(0).F_FrNailM
            grid.Item(BinaryResources.GetInt(73), row).Value = codes(row).Cases(0).F_CnailM
            grid.Item(BinaryResources.GetInt(74), row).Value = codes(row).Cases(0).F_SuNailM
            grid.Item(BinaryResources.GetInt(75), row).Value = codes(row).Cases(0).UseFS_STR_Nails
            grid.Item(BinaryResources.GetInt(76), row).Value = codes(row).Cases(0).FS_STR_NAILS
            grid.Item(BinaryResources.GetInt(43), row).Value = codes(row).Cases(0).DivideRatEnd

            grid.Item(BinaryResources.GetInt(77), row).Value = codes(row).Cases(0).UseFS_STR_SoinNailFacing
            grid.Item(BinaryResources.GetInt(78), row).Value = codes(row).Cases(0).FS_STR_SoilNailFacing
            grid.Item(BinaryResources.GetInt(79), row).Value = codes(row).Cases(0).FS_STR_SoilNailFacingPermanent

            grid.Item(BinaryResources.GetInt(80), row).Value = codes(row).Cases(0).UseSoilReinf_FS
            grid.Item(BinaryResources.GetInt(81), row).Value = codes(row).Cases(0).FS_SteelStrip_Static
            grid.Item(BinaryResources.GetInt(82), row).Value = codes(row).Cases(0).FS_SteelStrip_Eq

            grid.Item(BinaryResources.GetInt(256), row).Value = codes(row).Cases(0).FS_SteelGrid_Static
            grid.Item(BinaryResources.GetInt(257), row).Value = codes(row).Cases(0).FS_SteelGrid_Eq

            grid.Item(BinaryResources.GetInt(37), row).Value = codes(row).Cases(0).FS_Geosynthetics_Static
            grid.Item(BinaryResources.GetInt(39), row).Value = codes(row).Cases(0).FS_Geosynthetics_Eq

            If codes(row).Cases(0).DoNotUseNetWaterMethod Then
               grid.Item(BinaryResources.GetInt(172), row).Value = 1
            Else
               grid.Item(BinaryResources.GetInt(172), row).Value = 0
            End If
            grid.Item(BinaryResources.GetInt(258), row).Value = codes(row).Cases(0).F_Bearing
            grid.Item(BinaryResources.GetInt(259), row).Value = codes(row).Cases(0).F_Sliding
            grid.Item(BinaryResources.GetInt(260), row).Value = codes(row).Cases(0).F_LVfavor
            grid.Item(BinaryResources.GetInt(173), row).Value = codes(row).Cases(0).F_LPfavor
            If codes(row).Cases(0).UseSoilReinf_FS_GEO Then
               grid.Item(BinaryResources.GetInt(261), row).Value = 1
            Else
               grid.Item(BinaryResources.GetInt(261), row).Value = 0
            End If

            grid.Item(BinaryResources.GetInt(174), row).Value = codes(row).Cases(0).FS_SoilReinforcementGeo
            grid.Item(BinaryResources.GetInt(262), row).Value = codes(row).Cases(0).FS_SoilReinforcementGeo_EQ

            grid.Item(BinaryResources.GetInt(54), row).Value = codes(row).Cases(0).F_BearingMSE

         Next

      Catch ex As Exception

      End Try
   End Sub
   ''' <summary>
   ''' Lays out the design-section grid in three steps. First, when asked, it adds one row per
   ''' section with that section's use flag in column 0. Next it adds a fresh set of check-box
   ''' columns, one for each _rows entry after the first. Last it sets each check box from
   ''' _selectionMatrix.
   ''' </summary>
   Private Sub Update_DGR_UserDS(ByRef grid As DataGridView, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef codes() As SoilCodeSet, ByRef rebuildRows As Boolean)
      Dim lastSection, i As Integer
      If rebuildRows = True Then
         Try
            grid.Rows.Clear()
         Catch ex As Exception

         End Try
         ' The row count follows the sections argument, but the matrix fill below bounds its loop
         ' by CountryLookup's sections, so both must have the same length.
         lastSection = sections.GetUpperBound(0)
         For i = 0 To lastSection
            grid.Rows.Add()
            ' Each header pairs the index with the name, so section 2 named Wall shows "2: Wall".
            grid.Rows.Item(i).HeaderCell.Value = i & ": " & sections(i).Name
         Next
         Try
            For i = 0 To lastSection
               Dim usevalue As Integer
               ' _rowFlags needs at least as many entries as there are sections; a shorter array
               ' throws, and the Catch skips the remaining flags.
               If _rowFlags(i) = True Then
                  usevalue = 1
               Else
                  usevalue = 0
               End If

               grid.Item(0, i).Value = usevalue
            Next
         Catch ex As Exception

         End Try
      End If
      Try
         Dim lastColumn As Integer = grid.Columns.Count - 1
         If lastColumn >= BinaryResources.GetInt(3) Then
            ' Removes columns from the end downward so that each RemoveAt leaves the lower indices
            ' unchanged, which drops every column from the resource-table index onward.
            For i = lastColumn To BinaryResources.GetInt(3) Step -1
               grid.Columns.RemoveAt(i)
            Next
         End If
      Catch ex As Exception

      End Try

      Try
         Dim DGRnoSecCB As Integer = _rows.Count - 1
         ' The array has one slot per _rows entry, but only slots 1 upward are filled. With three
         ' entries DGRnoSecCB is 2, and columns S1 and S2 go in at positions 2 and 3. With one
         ' entry or none, nothing is added.
         Dim checkColumns(DGRnoSecCB) As DataGridViewCheckBoxColumn
         Dim headerText As String

         For i = 1 To DGRnoSecCB

            checkColumns(i) = New DataGridViewCheckBoxColumn
            checkColumns(i).FlatStyle = CType(BinaryResources.GetInt(3), FlatStyle)
            ' A checked cell stores 1, an unchecked cell 0 and an indeterminate cell -1, the same
            ' integers the matrix fill below writes.
            checkColumns(i).TrueValue = 1
            checkColumns(i).FalseValue = 0
            checkColumns(i).IndeterminateValue = -1

            headerText = "S" & i

            grid.Columns.Insert(i + 1, checkColumns(i))

            ' Sorting is turned off so that row order keeps matching section order, which the
            ' index-based reads and writes depend on.
            grid.Columns(i + 1).SortMode = DataGridViewColumnSortMode.NotSortable
            grid.Columns(i + 1).HeaderText = headerText
         Next
      Catch ex As Exception

      End Try

      Try

         Dim codeIndex As Integer

         'SECTIONS
         lastSection = CountryLookup.DesignSections().GetUpperBound(0)

         For i = 0 To lastSection
            For codeIndex = 0 To _selectionMatrix.GetUpperBound(1)
               ' Matrix column codeIndex maps to grid column codeIndex + 1, so code 0 lands in
               ' column 1.
               Dim coln As Integer = codeIndex + 1
               If _selectionMatrix(i, codeIndex) Then

                  grid.Item(coln, i).Value = 1
               Else

                  grid.Item(coln, i).Value = 0
               End If
            Next
         Next
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Rebuilds the usage array, one entry per section, from the first multiple-code entry of each
   ''' section's first stage, and appends that entry to _multiCodeUsages. The list is added to and
   ''' never cleared here, so repeated calls make it grow.
   ''' </summary>
   Private Sub UpdateUserCodeUsageFromDS(ByRef usage() As Boolean, ByRef sections() As SummaryTableBuilder.DesignSection, ByRef codes As List(Of SoilCodeSet))
      Try
         Dim sectionIndex As Integer
         Dim entry As SoilCodeEntry
         Dim totsec As Integer = sections.GetUpperBound(0)
         ' ReDim on the ByRef array hands the caller a new array with one entry per section, all
         ' False to start.
         ReDim usage(totsec)

         For sectionIndex = 0 To totsec
            If sections(sectionIndex).Stages(0).MultCode.Count > 0 Then
               ' entry is declared outside the loop, so a section whose first stage has no entries
               ' reuses the previous section's clone. If the first section has none, entry is
               ' Nothing, reading IsIncluded throws, and the Catch ends the loop.
               entry = sections(sectionIndex).Stages(0).MultCode(0).Clone
            End If
            usage(sectionIndex) = entry.IsIncluded
            _multiCodeUsages.Add(entry)
         Next

      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Resizes _selectionMatrix to sections by _rows entries, then reads the design-section grid
   ''' back into _rowFlags one section at a time. It also passes each row's column-0 value to
   ''' GetUserCombListVal.
   ''' </summary>
   Private Sub GetUserCodeUsageGrid()

      Dim uservalue As String
      Dim lastSection As Integer = CountryLookup.DesignSections().GetUpperBound(0)
         Dim lastCode As Integer = _rows.Count - 1
         ' ReDim Preserve can change only the last bound of a two-dimensional array, so the
         ' section count must match the matrix's existing first bound. This line sits outside the
         ' Try, so a mismatch throws to the caller.
         ReDim Preserve _selectionMatrix(lastSection, lastCode)

         Try
            Dim sectionRow As Integer
            Dim qq As String
            ReDim Preserve _selectionMatrix(lastSection, lastCode)
            For sectionRow = 0 To lastSection
               ' A cell with no value makes ToString throw, and the Catch then stops the remaining
               ' rows.
               qq = DesignSectionGrid.Item(1, sectionRow).Value.ToString
            ' Only these two exact texts change the flag; any other text leaves that section's
            ' flag as it was.
            Select Case qq
               Case "Do not use"
                  _rowFlags(sectionRow) = False
               Case "Use"
                  _rowFlags(sectionRow) = True
               End Select
            uservalue = CStr(DesignSectionGrid.Item(0, sectionRow).Value)
            GetUserCombListVal(uservalue, sectionRow)
         Next
      Catch ex As Exception

      End Try
   End Sub
   ''' <summary>
   ''' Re-reads the flags from the design-section grid, then rewrites the code-name and case-name
   ''' columns of every case-grid row that maps to each section. A section set to multiple codes
   ''' shows Multiple and various; any other section shows the row's chosen code and case, or the
   ''' defaults' first code and case when the code index is -1.
   ''' </summary>
   Private Sub DGR_DSuserValidated(ByVal sender As Object, ByVal e As System.EventArgs)
      Try
         GetUserCodeUsageGrid()
      Catch ex As Exception

      End Try

      Try
         Dim soma As String
         Dim soma2 As String
         Dim sectionIndex As Integer
         Dim k As Integer
         For sectionIndex = 0 To _rowFlags.GetUpperBound(0)
            ' Scans every case-grid row for each section, since several rows can map to the same
            ' section, so the work grows with sections times rows.
            For k = 0 To _depthIndices.GetUpperBound(0)
               If _depthIndices(k) = sectionIndex Then
                  If _rowFlags(sectionIndex) Then
                     soma = "Multiple"
                     soma2 = "various"
                     ' These two writes use the section index, not the row index k that the other
                     ' branch uses.
                     _caseIndexes(sectionIndex) = BinaryResources.GetInt(176)
                     _codeIndexes(sectionIndex) = BinaryResources.GetInt(176)
                  Else
                     ' A code index of -1 takes this branch and shows the first default code and
                     ' case; 0 or above overrides them, so code 2 with case 1 shows Columns(2) and
                     ' its Cases(1).
                     If _codeIndexes(k) >= -1 Then
                        soma = SoilCodeDefaults.Columns(0).Name
                        soma2 = SoilCodeDefaults.Columns(0).Cases(0).Name
                        If _codeIndexes(k) >= 0 Then
                           soma = SoilCodeDefaults.Columns(_codeIndexes(k)).Name
                           soma2 = SoilCodeDefaults.Columns(_codeIndexes(k)).Cases(_caseIndexes(k)).Name
                        End If
                     Else
                        ' Any index below -1 is reset to -1, so on the next pass the row takes the
                        ' branch above and shows the defaults.
                        soma = "NO codes selected"
                        soma2 = SoilCodeDefaults.Columns(0).Cases(0).Name
                        _codeIndexes(k) = -1
                        _caseIndexes(k) = -1
                     End If
                  End If
                  CaseGrid.Item(BinaryResources.GetInt(3), k).Value = soma
                  CaseGrid.Item(BinaryResources.GetInt(2), k).Value = soma2

               End If
            Next

         Next
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Numbers the summary grid's row headers from 0 as text, so the third row shows "2".
   ''' </summary>
   Private Sub UpdateDGRuserRowHeaders()
      Try
         Dim sim As Integer
         For sim = 0 To SummaryGrid.Rows.Count - 1
            SummaryGrid.Rows(sim).HeaderCell.Value = sim.ToString
         Next
      Catch ex As Exception

      End Try
   End Sub
End Class
