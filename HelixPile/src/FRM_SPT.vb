''' <summary>
''' A dialog that edits a working copy of the project's SPT boring records and writes it back only
''' when OK is pressed. The constructor copies each project record into spt_db and stores each
''' copy's original position in origIndex. It then shows the form modally, and on OK it replaces the
''' project list and remaps the design sections' SPTindex through origIndex. While the form is open,
''' the boring list chooses which record the text boxes, the Texas cone check and the point grid
''' show, and the Validated handlers write straight into spt_db at the selected index. UpdateSPTgrid
''' raises IsDirty while it rebuilds the grid so that the cell handlers ignore its writes, and depth
''' edits go through SortLayerData to keep the points in ascending depth.
''' </summary>
Public Class FRM_SPT

   Public GetValues As Boolean
   Private spt_db() As SptAnalysis.BoringRecord
   Private IsDirty As Boolean = False
   Private origIndex As Integer()

   Sub New(ByRef nSEC As Integer, ByRef iRec As Integer)

      ' This call is required by the Windows Form Designer.
      InitializeComponent()
      ' Add any initialization after the InitializeComponent() call.
      AddHandler InsertButton.Click, AddressOf BTNinsert_Click
      ' FileOk fires once the user confirms a file, so the import itself runs in
      ' OpenFileDialog1_Ok rather than after ShowDialog returns.
      AddHandler ImportFileDialog.FileOk, AddressOf OpenFileDialog1_Ok
      ' The column starts hidden; loading a record sets IsTexasConeCheck.Checked, and its
      ' CheckedChanged handler shows or hides the column for that record.
      EnergyRatioColumn.Visible = False

      Dim i2, ic As Integer
      If CountryLookup.Project3D.SptRecords IsNot Nothing Then
         ic = CountryLookup.Project3D.SptRecords.Count - 1
         If ic >= 0 Then
            ' Both arrays are sized together so that index i of origIndex always describes
            ' spt_db(i); Add and Delete keep them in step.
            ReDim spt_db(ic)
            ReDim origIndex(ic)
            For i As Integer = 0 To CountryLookup.Project3D.SptRecords.Count - 1
               spt_db(i) = New SptAnalysis.BoringRecord
               origIndex(i) = i
               ' Each entry gets its own BoringRecord filled by CopyTo, so edits made in the
               ' dialog touch the project list only if OK is pressed.
               CountryLookup.Project3D.SptRecords(i).CopyTo(spt_db(i))
               BoringList.Items.Add(CountryLookup.Project3D.SptRecords(i).Name)
            Next
            ' A negative iRec selects the first record. Setting SelectedIndex raises
            ' SelectedIndexChanged, which loads that record into the controls.
            BoringList.SelectedIndex = Math.Max(iRec, 0)
         End If
      End If
      EnableBoxes(spt_db)

      ProjectLabel.Text = MOD_3D_Project.GeneralInfo().pan

      ' ShowDialog blocks until the OK or Cancel handler hides the form; only OK sets GetValues.
      Me.ShowDialog()

      If GetValues Then
         If Me.spt_db IsNot Nothing Then
            i2 = Me.spt_db.GetUpperBound(0)
            ' The project list is rebuilt from fresh copies rather than by handing over spt_db, so
            ' that later edits in another dialog session cannot reach it.
            CountryLookup.Project3D.SptRecords.Clear()
            For i As Integer = 0 To i2
               CountryLookup.Project3D.SptRecords.Add(New SptAnalysis.BoringRecord)
               Me.spt_db(i).CopyTo(CountryLookup.Project3D.SptRecords(i))
            Next
         Else
            CountryLookup.Project3D.SptRecords.Clear()
         End If
         ' Records may have been added, deleted or reordered, so each design section's SPTindex is
         ' translated from its old position to its new one.
         ExamineDSforSPT(CountryLookup.DesignSections(), origIndex)
      End If
   End Sub
   ''' <summary>
   ''' Rebuilds the grid from but.Points, one row per point, with column 3 derived as 510 / SPT when
   ''' SPT is above 8 (SPT 10 gives 51) and "N.A." otherwise. If Points is Nothing, GetUpperBound
   ''' throws and the grid is left empty.
   ''' </summary>
   Private Sub UpdateSPTgrid(ByRef but As SptAnalysis.BoringRecord)
      Dim i2, Init, lastrow As Integer
      Dim FaceCont As Double
      Dim somthnchngd As Boolean = False

      ' IsDirty makes DGV2_CellValidated skip the cell writes below, so that filling the grid does
      ' not write back into the record or re-sort it.
      IsDirty = True
      Try
         SptGrid.Rows.Clear()
      Catch ex As Exception
         ' If Clear fails and rows remain, the existing rows are overwritten and only the rows
         ' beyond the last one are added.
         If SptGrid.Rows.Count > 0 Then somthnchngd = True
      End Try

      Try
         i2 = but.Points.GetUpperBound(0)
         Init = 0
         Do While Init <= i2
            lastrow = SptGrid.Rows.Count - 1
            If somthnchngd = False Or Init > lastrow Then
               SptGrid.Rows.Add()
            End If
            With SptGrid
               .Item(0, Init).Value = but.Points(Init).Z
               .Item(1, Init).Value = but.Points(Init).SPT
               .Item(2, Init).Value = but.Points(Init).RQD
               If but.Points(Init).SPT > 8 Then
                  FaceCont = 510 / but.Points(Init).SPT
                  .Item(3, Init).Value = Math.Round(FaceCont, 3)
               Else
                  .Item(3, Init).Value = "N.A."
               End If
               .Item(4, Init).Value = but.Points(Init).REC
            End With

            Init += 1
         Loop
      Catch ex As Exception

      End Try
      IsDirty = False
   End Sub
   Private Sub BTNok_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles OkButton.Click
      GetValues = True
      Me.Hide()
   End Sub
   Private Sub BTNcancel_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CancelButton.Click
      Me.Hide()
   End Sub
   ''' <summary>
   ''' Appends a record to spt_db and a matching -1 to origIndex, which marks it as having no
   ''' original position, so ExamineDSforSPT maps no design section to it.
   ''' </summary>
   Private Sub RBTN_Add_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles AddButton.Click
      Dim newIndex As Integer = -1

      If spt_db IsNot Nothing Then
         newIndex = spt_db.GetUpperBound(0)
      End If
      ' With no records, newIndex goes from -1 to 0, so the first record is created at index 0.
      newIndex += 1
      ReDim Preserve spt_db(newIndex)
      ReDim Preserve origIndex(newIndex)
      spt_db(newIndex) = New SptAnalysis.BoringRecord
      origIndex(newIndex) = -1
      spt_db(newIndex).TopEL = CountryLookup.Project3D.Borings(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).BoringIndex).Z
      If newIndex > 0 Then
         ' Records after the first start as a copy of the previous record, cut down to its first
         ' point.
         spt_db(newIndex - 1).CopyTo(spt_db(newIndex))
         ReDim Preserve spt_db(newIndex).Points(0)
      End If
      ' The name is one-based: the third record, newIndex 2, is named "SPTboring 3".
      spt_db(newIndex).Name = "SPTboring " & newIndex + 1

      BoringList.Items.Add(spt_db(newIndex).Name)
      ' Selecting the new entry loads it into the controls through SelectedIndexChanged.
      BoringList.SelectedIndex = newIndex
      EnableBoxes(spt_db)

   End Sub
   Private Sub RBTN_Delete_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles DeleteButton.Click
      If Me.spt_db IsNot Nothing Then
         Dim graPa As Integer = BoringList.SelectedIndex
         Dim Matbuf As New SptAnalysis.BoringRecord
         Matbuf.DeleteRecord(spt_db, graPa)
         ' origIndex loses the same position so that it stays aligned with spt_db.
         GeometryHelpers.Array_RemoveItem(origIndex, graPa)
         BoringList.Items.RemoveAt(graPa)
         EnableBoxes(spt_db)
         ' If spt_db is Nothing after the removal, EnableBoxes has already disabled editing and
         ' nothing is selected. Otherwise the entry before the deleted one is selected, or the
         ' first entry when index 0 was removed.
         If Me.spt_db IsNot Nothing Then
            graPa = Math.Max(graPa - 1, 0)
            BoringList.SelectedIndex = graPa
         End If
      End If
   End Sub
   ''' <summary>
   ''' Enables the record editing controls only when the array exists. The Add button is left alone
   ''' so that a first record can still be created.
   ''' </summary>
   Private Sub EnableBoxes(ByRef A() As SptAnalysis.BoringRecord)
      Dim yes As Boolean = True

      If A Is Nothing Then yes = False

      InfoGroup.Enabled = yes
      SptGroup.Enabled = yes
      BoringList.Enabled = yes
      DeleteButton.Enabled = yes
   End Sub
   Private Sub BTN_DeleteLayer_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles DeleteLayerButton.Click
      Dim IR, LB, Fin As Integer
      IR = SptGrid.CurrentRow.Index
      LB = BoringList.SelectedIndex
      Fin = SptGrid.Rows.Count

      Try
         ' A layer is removed only when the grid has more than one row, a current row exists (IR
         ' >= 0) and the record has at least three points. The points are then rebuilt from the
         ' remaining rows, sorted and shown again.
         If Fin > 1 And IR < 0 = False And spt_db(LB).Points.GetUpperBound(0) > 1 Then
            SptGrid.Rows.RemoveAt(IR)
            GetBoringFromDG(spt_db(LB), SptGrid)
            SortLayerData(spt_db(LB))
            UpdateSPTgrid(spt_db(LB))
         Else
            MsgBox("Very Last row is not deletable", MsgBoxStyle.OkOnly, "MsgBox")
         End If
      Catch ex As Exception
      End Try
   End Sub
   Private Sub DGV2_CellValidating(ByVal a As System.Object, ByVal b As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles SptGrid.CellValidating
      Dim LB As Integer
      Try
         LB = BoringList.SelectedIndex + 1

      Catch ex As Exception

      End Try
   End Sub
   ''' <summary>
   ''' Writes an edited cell into the selected record's point Rw, using late-bound conversion of the
   ''' cell text. If conversion or indexing fails, the catch puts the stored value back into the
   ''' cell, and column 3 falls back to "N.A.".
   ''' </summary>
   Private Sub DGV2_CellValidated(ByVal a As System.Object, ByVal b As System.Windows.Forms.DataGridViewCellEventArgs) Handles SptGrid.CellValidated
      Dim Col As Integer
      Dim Rw As Integer
      Dim graPa As Integer
      Dim stringa As String

      If IsDirty = False Then
         Try
            graPa = BoringList.SelectedIndex
            Col = b.ColumnIndex
            Rw = b.RowIndex
            ' The sender is indexed late-bound as the grid, so a(Col, Rw) reads the same cell as
            ' SptGrid.Item(Col, Rw).
            stringa = a(Col, Rw).Value.ToString()
            Select Case Col
               Case 0  'spt in funzione della profondita
                  ' A new depth can break the ascending order, so the record is sorted and the
                  ' whole grid redrawn.
                  spt_db(graPa).Points(Rw).Z = stringa
                  SortLayerData(spt_db(graPa))
                  UpdateSPTgrid(spt_db(graPa))
               Case 1  'spt
                  spt_db(graPa).Points(Rw).SPT = stringa
                  If spt_db(graPa).Points(Rw).SPT > 8 Then
                     Dim tdouble As Double = spt_db(graPa).Points(Rw).SPT
                     tdouble = 510 / tdouble
                     ' Only the derived column is refreshed here, because the blow count does not
                     ' change the row order.
                     SptGrid.Item(3, Rw).Value = tdouble
                  Else
                     SptGrid.Item(3, Rw).Value = "N.A."
                  End If
               Case 2  'eff
                  spt_db(graPa).Points(Rw).RQD = stringa
               Case 3  'TX
                  Dim buf As Double = stringa
                  If buf > 8 Then
                     ' Typing into the derived column back-computes the blow count when the value
                     ' is above 8: entering 95 gives 88 / (95 / 95) = 88.
                     spt_db(graPa).Points(Rw).SPT = 88 / (buf / 95)
                     SptGrid.Item(1, Rw).Value = spt_db(graPa).Points(Rw).SPT
                  End If
               Case 4  'Rec
                  spt_db(graPa).Points(Rw).REC = stringa
            End Select
         Catch ex As Exception
            Try
               Select Case Col
                  Case 0  'spt in funzione della profondita
                     stringa = spt_db(graPa).Points(Rw).Z
                  Case 1  'spt
                     stringa = spt_db(graPa).Points(Rw).SPT
                  Case 2  'eff
                     stringa = spt_db(graPa).Points(Rw).RQD
                  Case 3  'TX
                     stringa = "N.A."
                  Case 4  'Rec
                     stringa = spt_db(graPa).Points(Rw).REC
               End Select
               SptGrid.Item(Col, Rw).Value = stringa
            Catch e As Exception

            End Try
         End Try
      End If
   End Sub
   ''' <summary>
   ''' Handles a row added by the user. The target index is Rows.Count plus 176; Points is extended
   ''' to that upper bound, and the new element takes its predecessor's blow count. The grid cells
   ''' at that row get the predecessor's depth plus step0, its SPT and its recovery. Any failure is
   ''' swallowed by the two Try blocks.
   ''' </summary>
   Private Sub DGV2_AddRow(ByVal a As System.Object, ByVal b As System.Windows.Forms.DataGridViewRowEventArgs) Handles SptGrid.UserAddedRow
      Dim i As Integer = b.Row.Index
      Dim graPa As Integer = BoringList.SelectedIndex
      Dim [out] As Integer = SptGrid.Rows.Count

      [out] += 176
      Dim index As Integer
      Dim step0 As Double = 60
      ' step0 is 60, or 83 when UnitSystem is above 1.
      If MOD_3D_Project.GeneralInfo().UnitSystem > 1 Then step0 = 83

      Try
         ReDim Preserve spt_db(graPa).Points([out])
         ' Set so that the cell writes below do not run the CellValidated logic.
         IsDirty = True

         Try
            index = [out]
            spt_db(graPa).Points(index).SPT = spt_db(graPa).Points(index - 1).SPT
            SptGrid.Item(0, index).Value = spt_db(graPa).Points(index - 1).Z + step0
            SptGrid.Item(1, index).Value = spt_db(graPa).Points(index - 1).SPT
            SptGrid.Item(4, index).Value = spt_db(graPa).Points(index - 1).REC

         Catch ee As Exception
         End Try
      Catch ex As Exception
      End Try
      IsDirty = False
   End Sub
   Private Sub DGV2_UserDeletingRow(ByVal a As System.Object, ByVal b As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles SptGrid.UserDeletingRow
      Dim i As Integer = b.Row.Index

      Dim graPa As Integer = BoringList.SelectedIndex
      If SptGrid.Rows.Count > 1 Then
         SptGrid.Rows.RemoveAt(i)
      Else
         ' Cancelling keeps at least one row in the grid.
         b.Cancel = True
      End If
   End Sub
   Private Sub DGV2_UserDeletedRow(ByVal a As System.Object, ByVal b As System.Windows.Forms.DataGridViewRowEventArgs) Handles SptGrid.UserDeletedRow
      Dim i As Integer = b.Row.Index
      Dim graPa As Integer = BoringList.SelectedIndex
      Dim count As Integer = SptGrid.Rows.Count
      ' Re-reads the points from what is left in the grid, then sorts them; the grid is redrawn
      ' only while at least one row remains.
      GetBoringFromDG(spt_db(graPa), SptGrid)
      SortLayerData(spt_db(graPa))

      If count >= 1 Then UpdateSPTgrid(spt_db(graPa))
   End Sub
   ''' <summary>
   ''' An exchange sort on depth: every out-of-order pair swaps all four fields, so each point's
   ''' values stay together. Depths 3, 1, 2 end as 1, 2, 3. The grid is redrawn only if a swap
   ''' happened; errors, such as Points being Nothing, are shown in a message box.
   ''' </summary>
   Private Sub SortLayerData(ByRef but As SptAnalysis.BoringRecord)
      Dim index2, i, ii As Integer
      Dim mustordere As Boolean = False
      Try
         index2 = but.Points.GetUpperBound(0)
         If index2 > 0 Then
            For i = 0 To index2 - 1
               For ii = i + 1 To index2
                  If but.Points(i).Z > but.Points(ii).Z Then
                     GeometryHelpers.SwapValues(but.Points(i).Z, but.Points(ii).Z)
                     GeometryHelpers.SwapValues(but.Points(i).SPT, but.Points(ii).SPT)
                     GeometryHelpers.SwapValues(but.Points(i).RQD, but.Points(ii).RQD)
                     GeometryHelpers.SwapValues(but.Points(i).REC, but.Points(ii).REC)
                     mustordere = True
                  End If
               Next ii
            Next i
         End If
      Catch ex As Exception
         MsgBox(ex)
      End Try
      Try
         If mustordere Then UpdateSPTgrid(but)
      Catch ex As Exception
      End Try
   End Sub
   ''' <summary>
   ''' Resizes Points to Rows.Count elements and copies columns 0, 1, 2 and 4 of every row except
   ''' the last; column 3 is not read because it is derived. With 4 rows, Points gets upper bound 3
   ''' and rows 0 to 2 are copied. A conversion failure stops the copy silently, leaving the earlier
   ''' points updated.
   ''' </summary>
   Private Sub GetBoringFromDG(ByRef but As SptAnalysis.BoringRecord, ByRef DGV As DataGridView)
      Dim i, index As Integer

      Try
         index = DGV.Rows.Count - 1
         ReDim Preserve but.Points(index)
         i = 0
         Do While i <= index - 1
            but.Points(i).Z = DGV.Item(0, i).Value
            but.Points(i).SPT = DGV.Item(1, i).Value
            but.Points(i).RQD = DGV.Item(2, i).Value
            but.Points(i).REC = DGV.Item(4, i).Value

            i += 1
         Loop
      Catch ex As Exception
      End Try
   End Sub
   Private Sub TXTZ_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles TopElevationBox.Validated
      ValidationErrors.SetError(a, "")
      Dim sp As Integer = BoringList.SelectedIndex
      Dim Text As String = a.Text
      ' Runs only after TXTZ_Validating let focus leave, so the text has already passed the number
      ' check before the implicit conversion to TopEL.
      spt_db(sp).TopEL = Text
   End Sub
   Private Sub TXTZ_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles TopElevationBox.Validating
      Dim X As Double
      Try
         ' Any exception, from this check or from converting the text to Double, cancels the focus
         ' change and shows its message next to the box.
         UnitConversions.ValidatePositiveNumber(a)
         X = a.Text
      Catch ex As Exception
         Dim err As Exception = ex
         b.Cancel = True
         ValidationErrors.SetError(a, err.Message)
      End Try
   End Sub
   Private Sub TXTZ_nEFF(ByVal a As Object, ByVal b As System.EventArgs) Handles EfficiencyBox.Validated
      ValidationErrors.SetError(a, "")
      Dim sp As Integer = BoringList.SelectedIndex
      Dim Text As String = a.Text
      spt_db(sp).nEfficiency = Text
   End Sub
   Private Sub TXT_Neff_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles EfficiencyBox.Validating
      Dim X As Double
      Try
         ' The efficiency is checked against the bounds 8 and 88; failures keep focus in the box,
         ' as for the top elevation.
         UnitConversions.ValidateNumber(a, 8, 88, "num. efficiency factor")
         X = a.Text
      Catch ex As Exception
         Dim err As Exception = ex
         b.Cancel = True
         ValidationErrors.SetError(a, err.Message)
      End Try
   End Sub
   Private Sub TXTName_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles NameBox.Validated
      'A es the TextBox
      ValidationErrors.SetError(a, "")
      Dim sp As Integer = BoringList.SelectedIndex
      Dim Text As String = a.Text
      spt_db(sp).Name = Text
      ' The list entry is renamed too, so the list and the record stay in step.
      BoringList.Items(BoringList.SelectedIndex) = spt_db(sp).Name
   End Sub
   Private Sub TXTOperator_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles OperatorBox.Validated
      'A es the TextBox
      ValidationErrors.SetError(a, "")
      Dim sp As Integer = BoringList.SelectedIndex
      Dim Text As String
      Text = a.Text
      spt_db(sp).MyOperator = Text
   End Sub
   Private Sub TXTMyCompany_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles CompanyBox.Validated
      'A es the TextBox
      ValidationErrors.SetError(a, "")
      Dim sp As Integer = BoringList.SelectedIndex
      Dim Text As String
      Text = a.Text
      spt_db(sp).MyCompany = Text
   End Sub
   Private Sub MyDate_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles DatePicker.Validated
      ValidationErrors.SetError(a, "")
      Dim sp As Integer = BoringList.SelectedIndex
      Dim Text As String
      Text = a.Text
      spt_db(sp).MyDate = DatePicker.Value
   End Sub
   ''' <summary>
   ''' Shared by the name, company and operator boxes: an empty entry is replaced by "*NULL*" before
   ''' Validated stores it.
   ''' </summary>
   Private Sub TXTName_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles NameBox.Validating, CompanyBox.Validating, OperatorBox.Validating
      Dim X As String
      Try
         X = a.Text
         If X = "" Then a.Text = "*NULL*"
      Catch ex As Exception
         Dim err As Exception = ex
         b.Cancel = True
         ValidationErrors.SetError(a, err.Message)
      End Try
   End Sub
   Private Sub BoringList_SelectedIndexChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles BoringList.SelectedIndexChanged
      Dim sp As Integer = BoringList.SelectedIndex
      ' SelectedIndex is -1 when nothing is selected, so the first record is shown instead.
      sp = Math.Max(sp, 0)
      UpdateSPT(spt_db(sp))
   End Sub
   Private Sub BTN_Import_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles ImportButton.Click
      Dim ift(0) As Integer
      ift(0) = 289
      ' File number 289 is the one OpenFileDialog1_Ok reads with; closing it first clears any
      ' handle left open before a new import starts.
      FileClose(ift)
      ImportFileDialog.ShowDialog()
   End Sub
   ''' <summary>
   ''' Reads the SPT points of the selected record from the file chosen after Import: one point a
   ''' line, depth then blow count, optionally RQD and recovery, separated by commas, semicolons,
   ''' tabs or spaces. Lines that do not start with two numbers (headers) are skipped; a file with
   ''' no point leaves the record as it was.
   ''' </summary>
   Private Sub OpenFileDialog1_Ok(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs)
      If spt_db Is Nothing OrElse BoringList.SelectedIndex < 0 Then Exit Sub
      Dim pts As New List(Of SptAnalysis.SPT_Point)
      FileOpen(289, ImportFileDialog.FileName, OpenMode.Input)
      Try
         Do While Not EOF(289)
            Dim parts() As String = LineInput(289).Split(New Char() {","c, ";"c, ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim v(3) As Double
            Dim n As Integer = 0
            ' Tokens are parsed with the invariant culture, so "2.5" reads the same in any locale.
            ' Parsing stops at the first non-number or after four values. The line "10, 12" gives
            ' Z 10 and SPT 12, with RQD and REC left at 0.
            Do While n < Math.Min(parts.Length, 4) AndAlso Double.TryParse(parts(n), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v(n))
               n += 1
            Loop
            If n >= 2 Then pts.Add(New SptAnalysis.SPT_Point With {.Z = v(0), .SPT = v(1), .RQD = v(2), .REC = v(3)})
         Loop
      Finally
         ' Finally releases file 289 even when reading a line throws.
         FileClose(289)
      End Try
      If pts.Count = 0 Then Exit Sub
      ' The imported points replace the record's whole point list; they are not merged with the
      ' old points.
      spt_db(BoringList.SelectedIndex).Points = pts.ToArray
      UpdateSPTgrid(spt_db(BoringList.SelectedIndex))
   End Sub
   ''' <summary>
   ''' Applies the remapping below to every design section in the array.
   ''' </summary>
   Private Sub ExamineDSforSPT(ByRef dss() As SummaryTableBuilder.DesignSection, ByRef ind() As Integer)
      Dim i2 As Integer = dss.GetUpperBound(0)
      For i As Integer = 0 To i2
         ExamineDSforSPT(dss(i), ind)
      Next
   End Sub
   ''' <summary>
   ''' SPTindex holds the section's old position in the project list. The new position is the slot
   ''' whose origIndex equals it, and -1 is used when the record was deleted or no records remain.
   ''' With origIndex {0, 2, -1}, SPTindex 2 becomes 1 and SPTindex 1 becomes -1. Sections with a
   ''' negative SPTindex are left as they are.
   ''' </summary>
   Private Sub ExamineDSforSPT(ByRef LCsec As SummaryTableBuilder.DesignSection, ByRef ind() As Integer)
      Dim i2 As Integer
      Dim i As Integer

      If LCsec.SPTindex >= 0 Then
         If ind Is Nothing Then
            LCsec.SPTindex = -1
            Exit Sub
         End If

         i2 = ind.GetUpperBound(0)
         For i = 0 To i2
            If ind(i) = LCsec.SPTindex Then
               LCsec.SPTindex = i
               Exit Sub
            End If
         Next
         LCsec.SPTindex = -1
      End If
   End Sub

   Private Sub CHK_IsTexasCone_CheckedChanged(sender As Object, e As EventArgs) Handles IsTexasConeCheck.CheckedChanged
      EnergyRatioColumn.Visible = IsTexasConeCheck.Checked
   End Sub

   ''' <summary>
   ''' Click fires only for user clicks, so UpdateSPT setting Checked while loading a record does
   ''' not write back into spt_db.
   ''' </summary>
   Private Sub CHK_IsTexasCone_Click(sender As Object, e As EventArgs) Handles IsTexasConeCheck.Click
      Dim sp As Integer = BoringList.SelectedIndex
      spt_db(sp).IsTexasCone = IsTexasConeCheck.Checked
   End Sub
   ''' <summary>
   ''' Copies the record's fields into the controls, then rebuilds the grid. Setting the texts does
   ''' not raise Validated, which runs only when focus leaves a box.
   ''' </summary>
   Private Sub UpdateSPT(ByRef but As SptAnalysis.BoringRecord)
      NameBox.Text = but.Name
      OperatorBox.Text = but.MyOperator
      CompanyBox.Text = but.MyCompany
      DatePicker.Value = but.MyDate
      TopElevationBox.Text = but.TopEL
      EfficiencyBox.Text = but.nEfficiency
      IsTexasConeCheck.Checked = but.IsTexasCone
      UpdateSPTgrid(but)
   End Sub
   ''' <summary>
   ''' Attached by AddHandler in the constructor instead of by a Handles clause.
   ''' </summary>
   Private Sub BTNinsert_Click(ByVal a As System.Object, ByVal b As System.EventArgs)
      'a point half way between the current row and the one above it
      Dim sp As Integer = BoringList.SelectedIndex
      If sp < 0 OrElse SptGrid.CurrentRow Is Nothing Then Exit Sub
      ' The row index is capped at the last point, and row 0 is refused because it has no row
      ' above it. For depths 2 and 5, InsertPoint gets index i and depth 3.5.
      Dim i As Integer = Math.Min(SptGrid.CurrentRow.Index, spt_db(sp).Points.GetUpperBound(0))
      If i < 1 Then Exit Sub
      spt_db(sp).InsertPoint(i, 0.5 * (spt_db(sp).Points(i - 1).Z + spt_db(sp).Points(i).Z))
      UpdateSPTgrid(spt_db(sp))
   End Sub
End Class
