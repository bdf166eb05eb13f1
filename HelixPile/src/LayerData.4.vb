Imports System.ComponentModel
Partial Public Class LayerData
    Inherits System.Windows.Forms.Form

#Region "Validation"
    ''' <summary>
    ''' An empty box becomes "0", so the matching Validated handler stores zero; non-numeric text
    ''' throws MSG22.
    ''' </summary>
    Private Sub ValidateNumber(ByVal target As Object)
        If target.Text.Length = 0 Then
            target.Text = "0"
        ElseIf Not IsNumeric(CStr(target.Text)) Then
            Throw New Exception(My.Resources.Messages.MSG22)
        End If
    End Sub
    ''' <summary>
    ''' Runs only after Validating passes. Stores the elevation into layer _layerIndex + 1 of boring
    ''' SelectedIndex + 1, since grid row 0 is layer 1 and list item 0 is boring 1.
    ''' </summary>
    Private Sub TXTelev_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElevationBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim h As Integer = _layerIndex + 1
        Dim HBORING As Integer = BoringListBox.SelectedIndex + 1
        Dim kq As String = sender.Text
        _boringList(HBORING).Layers(h).EL = kq
        LayerGrid(_layerIndex, 0) = kq
    End Sub
    Private Sub TXTelev_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ElevationBox.Validating
        Try
            ' Read before ValidateNumber, so a non-numeric top elevation also rejects this box.
            Dim Xp As Double = MaxValueBox.Text
            ValidateNumber(sender)
            Dim elev As Double = sender.Text
            ' The top elevation is raised before the duplicate check, so it stays raised even when
            ' the duplicate check then rejects the value.
            If elev > Xp Then MaxValueBox.Text = elev
            ' Example: rows 10, 8 and 5 with row 2 being edited; typing 8 matches i = 1, and the
            ' message reports row 2 and value 8.
            For i As Integer = 0 To _layerTable.Rows.Count - 1
                Xp = LayerGrid(i, 0)
                If Xp = elev And i <> _layerIndex Then Throw New Exception(My.Resources.Messages.MSG33 & (i + 1) & My.Resources.Messages.MSG34 & Xp)
            Next i

        Catch ex As Exception
            ' Cancelling keeps focus in the box until the value is accepted.
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message())
        End Try
    End Sub
    Private Sub TXTX_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles XCoordinateTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim h As Integer = _layerIndex + 1
        Dim HBORING As Integer = BoringListBox.SelectedIndex + 1
        Dim kq As String = sender.Text
        ' The text is assigned directly, and VB converts it to the property type.
        _boringList(HBORING).X = kq
    End Sub
    Private Sub TXTX_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles XCoordinateTextBox.Validating
        Try
            ValidateNumber(sender)
            ' The conversion exists only to throw on text that will not convert, which rejects the
            ' input.
            Dim elev As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message())
        End Try
    End Sub
    Private Sub TXTY_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles YCoordinateTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim h As Integer = _layerIndex + 1
        Dim HBORING As Integer = BoringListBox.SelectedIndex + 1
        Dim kq As String = sender.Text
        _boringList(HBORING).Y = kq
    End Sub
    Private Sub TXTY_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles YCoordinateTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim elev As Double = sender.Text
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message())
        End Try
    End Sub
    Private Sub TXTZ_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxValueBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim h As Integer = _layerIndex + 1
        Dim HBORING As Integer = BoringListBox.SelectedIndex + 1
        Dim kq As String = sender.Text
        _boringList(HBORING).Z = kq
    End Sub
    ''' <summary>
    ''' The top elevation may not lie below the first grid row's elevation: with row 0 at 12,
    ''' entering 10 raises MSG58.
    ''' </summary>
    Private Sub TXTZ_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaxValueBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim Elev As Double = sender.Text
            If CDbl(LayerGrid(0, 0)) > Elev Then Throw New Exception(My.Resources.Messages.MSG58)
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message())
        End Try
    End Sub

    Private Sub TXT_OCR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles OcrBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim h As Integer = _layerIndex + 1
        Dim HBORING As Integer = BoringListBox.SelectedIndex + 1
        Dim kq As String = sender.Text
        _boringList(HBORING).Layers(h).OCR = kq
        LayerGrid(_layerIndex, 3) = kq
        ' Ko is recomputed as KoNormallyConsolidated times OCR to the power NormalisedOcr, rounded
        ' to 2 places; for example, 0.5 with exponent 0.5 and OCR 4 gives 1.00.
        _boringList(HBORING).Layers(h).Ko = Math.Round(
                  CountryLookup.Project3D.Sleeves(_boringList(HBORING).Layers(h).SoilTypeIndex).KoNormallyConsolidated * (_boringList(HBORING).Layers(h).OCR) ^ (CountryLookup.Project3D.Sleeves(_boringList(HBORING).Layers(h).SoilTypeIndex).NormalisedOcr), 2)
        LayerGrid(_layerIndex, 2) = _boringList(HBORING).Layers(h).Ko

        KoTextBox.Text = _boringList(HBORING).Layers(h).Ko
        ' Called after each layer property change in this region.
        GetTemporaryBoring(HBORING)
    End Sub
    Private Sub TXT_OCR_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OcrBox.Validating

        Try
            ' Lower bound on OCR, checked against the text, while ValidatePositiveNumber checks
            ' the Tag.
            Dim mymin As Double = 0.3
            ValidatePositiveNumber(sender)
            Dim elev As Double = sender.Text
            If elev < mymin Then Throw New Exception(My.Resources.Messages.MSG76)
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message())
        End Try
    End Sub
    Private Sub TXT_Ko_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles KoTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim h As Integer = _layerIndex + 1
        Dim HBORING As Integer = BoringListBox.SelectedIndex + 1
        Dim kq As String = sender.Text
        _boringList(HBORING).Layers(h).Ko = kq
        LayerGrid(_layerIndex, 2) = kq
        GetTemporaryBoring(HBORING)
    End Sub
    Private Sub TXT_Ko_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles KoTextBox.Validating

        Try
            ' Lower bound on Ko, checked against the text as for OCR.
            Dim mymin As Double = 0.7
            ValidatePositiveNumber(sender)
            Dim elev As Double = sender.Text
            If elev < mymin Then Throw New Exception(My.Resources.Messages.MSG77)
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message())
        End Try
    End Sub
    Private Sub TXTName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoringNameTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim h As Integer = _layerIndex + 1
        Dim HBORING As Integer = BoringListBox.SelectedIndex + 1
        Dim kq As String = sender.Text
        _boringList(HBORING).Name = kq
        ' Keeps the list entry's text in step with the renamed boring.
        BoringListBox.Items(BoringListBox.SelectedIndex) = _boringList(HBORING).Name
    End Sub
    Private Sub TXTName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles BoringNameTextBox.Validating
        Try
            ' An empty name is replaced by MSG78, so a boring is not left unnamed.
            If sender.Text = "" Then sender.Text = My.Resources.Messages.MSG78
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message())
        End Try
    End Sub
#End Region

    Private Sub BTNadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub BTNdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim IndexN As Integer = _layerIndex
        Dim IndexB As Integer = BoringListBox.SelectedIndex + 1
        ' The last remaining row is never deleted. Only the table row goes; the boring's Layers
        ' list is not touched here.
        If _layerTable.Rows.Count > 1 Then
            LayerGrid.ReadOnly = False
            _layerTable.BeginInit()
            _layerTable.Rows(IndexN).Delete() ' xóa bỏ 1 lớp đất
            _layerTable.EndInit()
            _layerTable.AcceptChanges()
            Dim ma As Integer = _layerTable.Rows.Count
            LayerGrid.ReadOnly = True
            GetTemporaryBoring(IndexB)
        End If

    End Sub
    ''' <summary>
    ''' Thêm một lớp mới vào vị trí đang chọn
    ''' </summary>
    Private Sub BTNinsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButton.Click
        ' Inserts a layer into the selected boring at the current row of LayerGrid2, clamped to 0
        ' through the last layer index.
        Dim IndexN As Integer = LayerGrid2.CurrentRow.Index
        Dim IndexB As Integer = BoringListBox.SelectedIndex + 1
        Dim LN As Integer = LayerGrid2.Rows.Count

        IndexN = Math.Max(0, IndexN)
        IndexN = Math.Min(IndexN, _boringList(IndexB).Layers.Count - 1)  ' tránh chèn vào vị trí đáy hố khoan
        Dim eltemp As Double
        ' eltemp is still 0 here, so the method leaves only when the first elevation is 0;
        ' otherwise it falls through without inserting, and no refresh follows because IndexN is
        ' 0.
        If IndexN = 0 Then
            Dim elfirst As Double = LayerGrid2.Item(0, 0).Value
            If eltemp = elfirst Then Exit Sub
        Else
            ' The new elevation is the sum of the neighbouring rows' elevations scaled by
            ' BinaryResources.GetDouble(17).
            eltemp = (LayerGrid2.Item(0, IndexN - 1).Value + LayerGrid2.Item(0, IndexN).Value) * BinaryResources.GetDouble(17)
            Dim LN1 As Integer = LayerGrid2.Rows.Count
            If IndexN < LN1 - 1 Then  ' nếu không phải dòng cuối (vị trí nhập đẩy đi)
                _boringList(IndexB).Layers.Insert(IndexN + 1, New BoringHelpers.SoilLayer)
                ' Copy writes the receiver into its argument, so the new layer at IndexN + 1 takes
                ' the properties of the layer now at IndexN + 3, then gets eltemp.
                _boringList(IndexB).Layers(IndexN + 3).Copy(_boringList(IndexB).Layers(IndexN + 1)) ' chèn mới vào dòng này 
                _boringList(IndexB).Layers(IndexN + 1).EL = eltemp
            Else  ' nếu ở dòng cuối : vị trí đẩy xuống dưới
                IndexN = IndexN + 1
                ' At the last row, a layer is appended as a copy of the previous one, and its
                ' elevation is lowered by BinaryResources.GetDouble(85).
                _boringList(IndexB).Layers.Add(New BoringHelpers.SoilLayer)
                IndexN = _boringList(IndexB).Layers.Count - 1
                _boringList(IndexB).Layers(IndexN - 1).Copy(_boringList(IndexB).Layers(IndexN))
                _boringList(IndexB).Layers(IndexN).EL = _boringList(IndexB).Layers(IndexN).EL - BinaryResources.GetDouble(85)
            End If
        End If

        If IndexN <> 0 Then
            Update_DGV2(_boringList(IndexB)) ' cập nhập bảng hiển thị DGV
        End If
    End Sub
    Private Sub LISTsoils_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
    End Sub
    Private Sub LISTsoils_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.Enter
    End Sub
    ''' <summary>
    ''' Backspace is removed from the upper-cased text and the key is consumed; Enter commits the
    ''' typed name through SoilListEnter.
    ''' </summary>
    Private Sub LISTsoils_keypressed(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LayerComboBox.KeyPress
        Dim ttext As String = sender.Text
        ttext = ttext.ToUpper
        If e.KeyChar = vbBack Then
            ttext = ttext.Replace(vbBack, "")
            sender.Text = ttext
            e.Handled = True
        ElseIf (e.KeyChar = ControlChars.Cr) Then ' enter character
            SoilListEnter(ttext)
        Else
            ttext = ttext
        End If
    End Sub
    ''' <summary>
    ''' Finds the typed name among the combo items, ignoring case. Combo item i - 1 is sleeve i, so
    ''' SoilTypeIndex gets i; for example, the third item stores 3. With no match nothing is stored
    ''' and the grid stays editable.
    ''' </summary>
    Private Sub SoilListEnter(ByVal soilName As String)
        Dim s1 As String
        Dim i As Integer
        Dim h As Integer = _layerIndex + 1
        LayerGrid.ReadOnly = False
        Dim k As Integer = BoringListBox.SelectedIndex + 1
        For i = 1 To LayerComboBox.Items.Count
            s1 = LayerComboBox.Items().Item(i - 1)
            If StrComp(soilName.ToUpper, s1.ToUpper, CompareMethod.Text) = 0 Then
                LayerGrid(_layerIndex, 1) = soilName
                _layerTable.AcceptChanges()
                LayerGrid.ReadOnly = True
                s1 = LayerGrid(_layerIndex, 1)
                _boringList(k).Layers(h).SoilTypeIndex = i
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns the one-based position of MySoil in MySoilList, up to EarthPressure.LayerCount. It
    ''' returns 0 when nothing matches, because the function's default value is returned, and also
    ''' when any error occurs.
    ''' </summary>
    Public Function GetSoilNumber(ByVal MySoil As String, ByVal MySoilList As Object) As Integer
        Dim i As Integer
        Try
            For i = 1 To EarthPressure.LayerCount
                If StrComp(MySoil.ToUpper, MySoilList(i - 1).Name.ToUpper, CompareMethod.Text) = 0 Then Return i
            Next
        Catch
            Return 0 ' trường hợp không tìm được
        End Try
    End Function
    ''' <summary>
    ''' Appends a boring that copies the previous one's properties and takes copies of its first two
    ''' layers, so that boring needs at least two layers. Setting SelectedIndex to _boringCount - 1
    ''' selects the new entry because of the one-item list offset.
    ''' </summary>
    Private Sub BTNaddBoring_Click(sender As Object, e As EventArgs) Handles AddBoringButton.Click
        Try
            _boringList.Add(New BoringHelpers.Boring(False, False)) ' add boring object
            _boringCount = _boringList.Count - 1       ' set boring index = last one
            _boringList(_boringCount - 1).CopyTo(_boringList(_boringCount), False, False)  ' copy from previous boring
            _boringList(_boringCount).Name = "boring " & _boringCount
            _boringList(_boringCount).Layers.Clear()    ' clear soil layer list (empty)
            _boringList(_boringCount).Layers.Add(New BoringHelpers.SoilLayer)  ' add a first soil layer
            _boringList(_boringCount).Layers.Add(New BoringHelpers.SoilLayer)  ' add a second soil layer
            _boringList(_boringCount - 1).Layers(0).Copy(_boringList(_boringCount).Layers(0))
            _boringList(_boringCount - 1).Layers(1).Copy(_boringList(_boringCount).Layers(1))

            BoringListBox.Items.Add(_boringList(_boringCount).Name)
            BoringListBox.SelectedIndex = _boringCount - 1
            _baseIndex = _boringCount
            Update_DGV2(_boringList(_boringCount))   ' update datagrid view2

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a full copy of the selected boring, named after it, and selects it in the list.
    ''' </summary>
    Private Sub BTN_CloneBoring_click(sender As Object, e As EventArgs) Handles CloneButton.Click

        Dim myindex As Integer = BoringListBox.SelectedIndex + 1
        _boringCount += 1
        Try
            _boringList.Add(New BoringHelpers.Boring(False, False)) ' add boring object
            _boringCount = _boringList.Count - 1       ' set boring index = last one
            _boringList(myindex).CopyTo(_boringList(_boringCount), False, False)  ' copy the selected boring
            _boringList(_boringCount).Name = "Copy of " & _boringList(myindex).Name
            BoringListBox.Items.Add(_boringList(_boringCount).Name)
            BoringListBox.SelectedIndex = _boringCount - 1
            _baseIndex = _boringCount
            Update_DGV2(_boringList(_boringCount))   ' update datagrid view2

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub BoringList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BoringListBox.SelectedIndexChanged
        ' A cleared selection (-1) maps to _boringList(0).
        _baseIndex = sender.SelectedIndex + 1
        Update_DGV2(_boringList(_baseIndex))
    End Sub
End Class
