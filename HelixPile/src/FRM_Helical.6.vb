Imports System.Math

Partial Public Class FRM_Helical
    Inherits Form

    ''' <summary>
    ''' Checks only that kT is positive.
    ''' </summary>
    Private Sub TXT_kT_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles KtBox.Validating
        Try
            Dim j As Integer = SectionList.SelectedIndex

            UnitConversions.ValidatePositiveNumber(sender)

        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Appends a section that starts as a copy of the current last one. Example: with three
    ''' sections (upper bound 2), the new entry gets index 3 and the name "4", is added to
    ''' SectionList and is selected.
    ''' </summary>
    Private Sub BTNNew_Click(sender As Object, e As System.EventArgs) Handles NewButton.Click
        Try
            Dim N As Integer = Me._sections.GetUpperBound(0)
            N = N + 1
            ReDim Preserve Me._sections(N)


            Me._sections(N) = New MOD_Helical.Helical_Anchor
            Dim DesignSectionHelical As New MOD_Helical.Helical_Anchor
            ' Copy is called on a scratch Helical_Anchor, with the previous last section as first
            ' argument and the new slot as second. The scratch instance itself is never stored.
            DesignSectionHelical.Copy(Me._sections(N - 1), Me._sections(N))
            Me._sections(N).Name = "" & N + 1
            SectionList.Items.Add(Me._sections(N).Name)
            SectionList.SelectedIndex = N
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removes the selected section after confirmation while keeping at least one. With an upper
    ''' bound of 0 the method returns before asking.
    ''' </summary>
    Private Sub RBTN_Delete_Click(sender As Object, e As System.EventArgs) Handles DeleteButton.Click
        Try
            Dim j As Integer = SectionList.SelectedIndex
            Dim i As Integer

            Dim n As Integer
            n = Me._sections.GetUpperBound(0)
            If n <= 0 Then Exit Sub


            ' Both the message style and the answer it must match come from NumericConstants. Any
            ' other answer leaves the sections untouched.
            If CInt(MsgBox("" & "New helical plate will be removed", CType(NumericConstants.GetInt(15), MsgBoxStyle), "")) <> NumericConstants.GetInt(17) Then Exit Sub
            If j = n Then
                n -= 1
                ReDim Preserve Me._sections(n)


                SectionList.Items.RemoveAt(j)
                ' In both branches the selection moves to the new last section, not to a neighbour
                ' of the deleted one.
                SectionList.SelectedIndex = n
            Else



                ' Shifts later sections down over the deleted one. Example: with four sections (n
                ' = 3), deleting j = 1 moves 2→1 and 3→2, then the array is cut to upper bound 2
                ' and index 2 is selected.
                For i = j To n - 1
                    Me._sections(i) = Me._sections(i + 1)

                Next i
                n -= 1
                ReDim Preserve Me._sections(n)


                SectionList.Items.RemoveAt(j)
                SectionList.SelectedIndex = n

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Accepts the dialog. When results are already calculated, the user must confirm with OK. That
    ''' sets GetValues and clears IsCalculated on the design section at _sectionIndex and on its
    ''' current stage. Cancelling the prompt leaves GetValues as it was, but the form still hides.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As System.EventArgs) Handles OkButton.Click
        If IsCalculated = True Then
            Dim k As Integer
            ' The prompt text differs only by whether UnitConversions.StageCount equals 1.
            If UnitConversions.StageCount = 1 Then k = CInt(MsgBox("" & "new tiebacks", MsgBoxStyle.OkCancel, UnitConversions.AppTitle & "")) Else k = CInt(MsgBox("new" & "s will not be saved ", MsgBoxStyle.OkCancel, UnitConversions.AppTitle & ""))
            If k = vbOK Then
                GetValues = True
                CountryLookup.DesignSections(_sectionIndex).IsCalculated = False
                CountryLookup.DesignSections(_sectionIndex).Stages(CountryLookup.DesignSections(_sectionIndex).CurrentStage).IsCalculated = False
            End If

        Else
            GetValues = True
        End If

        ' Hide, unlike Close, leaves the form instance and its _sections in place for the code
        ' that showed it.
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Sets GetValues to False before hiding; BTNOk_Click is the only handler here that sets it
    ''' True.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As System.EventArgs) Handles CancelButton.Click

        GetValues = False

        Me.Hide()
    End Sub

    ''' <summary>
    ''' Pushes the edited sections out to CountryLookup, then clamps pile indices that would point
    ''' past the last section and refreshes plate positions.
    ''' </summary>
    Private Sub GetTiebackValues()

        Dim N As Integer = Me._sections.GetUpperBound(0)
        ' ExtraSettings is resized to the section count and refilled with new Helical_Anchor
        ' objects, while each section's data is copied into CountryLookup.HelicalAnchors.
        ReDim Preserve CountryLookup.Project3D.ExtraSettings(N)
        Dim i As Integer
        For i = 0 To N
            CountryLookup.Project3D.ExtraSettings(i) = New MOD_Helical.Helical_Anchor
            ' In per-plate mode, Nhelix is first set to the actual plate count so the copied
            ' anchor carries a matching number.
            If Me._sections(i).UseDifferentPlates = True Then
                Me._sections(i).Nhelix = Me._sections(i).MyPlates.GetUpperBound(0) + 1
            End If
            Me._sections(i).Copy(Me._sections(i), CountryLookup.HelicalAnchors(i))


        Next
        Dim J As Integer
        Dim k As Integer
        Try
            For J = 0 To CountryLookup.DesignSections.GetUpperBound(0)
                ' The inner Try isolates each design section, so an exception in one does not stop
                ' the others from being processed.
                Try

                    For k = 0 To CountryLookup.DesignSections(J).Anchors3.Count - 1
                        ' Piles of Type 0 refer to a section through Index, which is clamped to N.
                        ' Example: with N = 2, an Index of 4 becomes 2.
                        ' UpdateAllPlatePositions(True) then runs once for each anchor.
                        If CountryLookup.DesignSections(J).Anchors3(k).MyPile.Type = 0 Then CountryLookup.DesignSections(J).Anchors3(k).MyPile.Index = Math.Min(CountryLookup.DesignSections(J).Anchors3(k).MyPile.Index, N)
                        CountryLookup.DesignSections(J).UpdateAllPlatePositions(True)

                    Next k
                Catch ex As Exception

                End Try
            Next J
        Catch ex As Exception

        End Try




    End Sub


    ''' <summary>
    ''' Per-plate mode shows DetailPanel and hides HostPanel and SectionPanel; unchecking reverses
    ''' all three.
    ''' </summary>
    Private Sub CHK_UseDifferentPlates_CheckedChanged(sender As Object, e As System.EventArgs) Handles UseDifferentPlatesCheck.CheckedChanged
        DetailPanel.Visible = UseDifferentPlatesCheck.Checked
        If UseDifferentPlatesCheck.Checked = True Then
            HostPanel.Visible = False


            SectionPanel.Visible = False
        Else
            HostPanel.Visible = True


            SectionPanel.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Resizes the plate array of the selected section to match the mode. Checked already holds the
    ''' new state when Click is raised. In per-plate mode the array gets NHelixBox plates (upper
    ''' bound nHe − 1); otherwise it keeps one plate.
    ''' </summary>
    Private Sub CHK_UseDifferentPlates_Clicked(sender As Object, e As System.EventArgs) Handles UseDifferentPlatesCheck.Click
        Dim nHe As Integer = CInt(NHelixBox.Text)
        Dim Nhz As Integer = SectionList.SelectedIndex


        Try
            Dim i As Integer
            Dim lastPlate As Integer
            nHe = nHe - 1
            Me._sections(Nhz).UseDifferentPlates = UseDifferentPlatesCheck.Checked
            If UseDifferentPlatesCheck.Checked = True Then
                lastPlate = Me._sections(Nhz).MyPlates.GetUpperBound(0)

                ' When growing, each new slot is filled from MyPlates(lastPlate). Example: one
                ' plate and NHelixBox = 3 give slots 1 and 2 taken from plate 0.
                If nHe > Me._sections(Nhz).MyPlates.GetUpperBound(0) Then
                    ReDim Preserve Me._sections(Nhz).MyPlates(nHe)
                    For i = lastPlate + 1 To nHe
                        Me._sections(Nhz).MyPlates(i) = New MOD_Helical.Helical_Plate
                        Me._sections(Nhz).MyPlates(i) = Me._sections(Nhz).MyPlates(lastPlate)
                    Next i


                ElseIf nHe < lastPlate Then

                    ReDim Preserve Me._sections(Nhz).MyPlates(nHe)


                End If
            Else
                ' Leaving per-plate mode keeps only plate 0.
                ReDim Preserve Me._sections(Nhz).MyPlates(0)
            End If
        Catch ex As Exception

        End Try
        ' Refreshes the form from the section even when the resize threw.
        UpdateHelicalForm(Me._sections(Nhz), 0)
    End Sub

    Private Sub DGV_MultiR_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles PlatesGrid.CellValidating

    End Sub

    ''' <summary>
    ''' Writes one edited grid cell into the matching plate of the selected section. The row index
    ''' is the plate index. Columns are matched by looking up each known column object, so their
    ''' order in the grid does not matter.
    ''' </summary>
    Private Sub DGV_MultiR_CellValidated(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PlatesGrid.CellValidated
        Dim iH As Integer, i As Integer, j As Integer
        ' Does nothing while _isInitialized is True.
        If _isInitialized = True Then Exit Sub
        j = SectionList.SelectedIndex
        ' Falls back to section 0 when nothing is selected.
        j = Math.Max(j, 0)

        i = e.RowIndex
        iH = e.ColumnIndex
        ' Header cells report −1 and are ignored. Because iH is then at least 0, a column missing
        ' from the grid (IndexOf returns −1) never matches a Case.
        If iH < 0 Or i < 0 Then Exit Sub

        Dim s As String
        Try


            s = CStr(PlatesGrid.Item(iH, i).Value)
        Catch ex As Exception

        End Try

        Dim DhC As Integer, BC As Integer, BextC As Integer, SC As Integer, ThC As Integer, AheffC As Integer, QsC As Integer
        DhC = PlatesGrid.Columns.IndexOf(TopDepthColumn)
        BC = PlatesGrid.Columns.IndexOf(MidDepthColumn)
        BextC = PlatesGrid.Columns.IndexOf(LowDepthColumn)
        SC = PlatesGrid.Columns.IndexOf(TopPanColumn)
        ThC = PlatesGrid.Columns.IndexOf(BottomDepthColumn)
        AheffC = PlatesGrid.Columns.IndexOf(BottomPanColumn)
        QsC = PlatesGrid.Columns.IndexOf(WidthColumn)
        Try
            ' Validation throws before the assignment, so an invalid entry leaves the plate value
            ' unchanged and the exception is swallowed by the Catch.
            Select Case iH
                Case DhC
                    UnitConversions.ValidatePositiveNumber(s)
                    Dim Old As Double = Me._sections(j).MyPlates(i).Dh
                    Me._sections(j).MyPlates(i).Dh = CDbl(s)
                    ' Changing Dh, B or Bext offers to recompute the effective area, using the
                    ' same NumericConstants style and answer as section deletion. On confirmation
                    ' the new area is also written into the area column of the same row.
                    If CDbl(s) <> Old Then
                        If CInt(MsgBox("", CType(NumericConstants.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle & "")) = NumericConstants.GetInt(17) Then
                            RecalculatePlateEffectiveArea(Me._sections(j), Me._sections(j).MyPlates(i))
                            PlatesGrid.Item(AheffC, i).Value = Me._sections(j).MyPlates(i).AhelixEffective
                        End If

                    End If
                Case BC
                    Dim Old As Double = Me._sections(j).MyPlates(i).B
                    UnitConversions.ValidatePositiveNumber(s)
                    Me._sections(j).MyPlates(i).B = CDbl(s)
                    If CDbl(s) <> Old Then
                        If CInt(MsgBox("", CType(NumericConstants.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle & "")) = NumericConstants.GetInt(17) Then
                            RecalculatePlateEffectiveArea(Me._sections(j), Me._sections(j).MyPlates(i))
                            PlatesGrid.Item(AheffC, i).Value = Me._sections(j).MyPlates(i).AhelixEffective

                        End If
                    End If
                Case BextC
                    Dim Old As Double = Me._sections(j).MyPlates(i).Bext
                    UnitConversions.ValidatePositiveNumber(s)
                    Me._sections(j).MyPlates(i).Bext = CDbl(s)
                    If CDbl(s) <> Old Then
                        If CInt(MsgBox("", CType(NumericConstants.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle & "")) = NumericConstants.GetInt(17) Then
                            RecalculatePlateEffectiveArea(Me._sections(j), Me._sections(j).MyPlates(i))
                            PlatesGrid.Item(AheffC, i).Value = Me._sections(j).MyPlates(i).AhelixEffective

                        End If
                    End If
                ' S, Th, AhelixEffective and Qs are stored directly, with no dependent updates.
                Case SC
                    UnitConversions.ValidatePositiveNumber(s)
                    Me._sections(j).MyPlates(i).S = CDbl(s)
                Case ThC
                    UnitConversions.ValidatePositiveNumber(s)
                    Me._sections(j).MyPlates(i).Th = CDbl(s)
                Case AheffC
                    UnitConversions.ValidatePositiveNumber(s)
                    Me._sections(j).MyPlates(i).AhelixEffective = CDbl(s)
                Case QsC
                    UnitConversions.ValidatePositiveNumber(s)
                    Me._sections(j).MyPlates(i).Qs = CDbl(s)
            End Select
        Catch ex As Exception

        End Try
    End Sub
    Private Sub DGR_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles PlatesGrid.DataError

    End Sub
    ''' <summary>
    ''' The effective area comes from the plate's own RecalculateArea. It is given the anchor's Dp,
    ''' the project GeneralInfo and the full shaft area from ReturnFullShaftArea.
    ''' </summary>
    Private Sub RecalculatePlateEffectiveArea(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef plate As MOD_Helical.Helical_Plate)
        Dim Ashaft As Double = anchor.ReturnFullShaftArea


        plate.AhelixEffective = plate.RecalculateArea(anchor.Dp, CountryLookup.Project3D.GeneralInfo, Ashaft)
    End Sub
    ''' <summary>
    ''' When the grid loses focus, rebuilds the plate array of the selected section from its rows.
    ''' ReDim without Preserve drops the old plates, and Nhelix and NHelixBox are both set to the
    ''' row count.
    ''' </summary>
    Private Sub DGR_MultiR_Validated(sender As Object, e As System.EventArgs) Handles PlatesGrid.Validated
        _currentAnchorIndex = SectionList.SelectedIndex
        Try
            Dim N As Integer
            N = PlatesGrid.Rows.Count


            Me._sections(_currentAnchorIndex).Nhelix = N
            NHelixBox.Text = CStr(N)
            ReDim Me._sections(_currentAnchorIndex).MyPlates(N - 1)
            Dim i As Integer
            Dim DhC As Integer, BC As Integer, BextC As Integer, SC As Integer, ThC As Integer, AheffC As Integer, QsC As Integer
            DhC = PlatesGrid.Columns.IndexOf(TopDepthColumn)
            BC = PlatesGrid.Columns.IndexOf(MidDepthColumn)
            BextC = PlatesGrid.Columns.IndexOf(LowDepthColumn)
            SC = PlatesGrid.Columns.IndexOf(TopPanColumn)
            ThC = PlatesGrid.Columns.IndexOf(BottomDepthColumn)
            AheffC = PlatesGrid.Columns.IndexOf(BottomPanColumn)
            QsC = PlatesGrid.Columns.IndexOf(WidthColumn)
            For i = 0 To N - 1
                Me._sections(_currentAnchorIndex).MyPlates(i) = New MOD_Helical.Helical_Plate
                ' Every plate gets the shape chosen in PlateShapeComboBox, with no selection (−1)
                ' mapped to 0.
                Me._sections(_currentAnchorIndex).MyPlates(i).Shape = Math.Max(PlateShapeComboBox.SelectedIndex, 0)
                ' A column absent from the grid (index −1) leaves that field at the value of a new
                ' Helical_Plate. A cell that cannot be converted ends the loop in the Catch.
                If DhC >= 0 Then Me._sections(_currentAnchorIndex).MyPlates(i).Dh = CDbl(PlatesGrid.Item(DhC, i).Value)
                If BC >= 0 Then Me._sections(_currentAnchorIndex).MyPlates(i).B = CDbl(PlatesGrid.Item(BC, i).Value)
                If BextC >= 0 Then Me._sections(_currentAnchorIndex).MyPlates(i).Bext = CDbl(PlatesGrid.Item(BextC, i).Value)
                If SC >= 0 Then Me._sections(_currentAnchorIndex).MyPlates(i).S = CDbl(PlatesGrid.Item(SC, i).Value)
                If ThC >= 0 Then Me._sections(_currentAnchorIndex).MyPlates(i).Th = CDbl(PlatesGrid.Item(ThC, i).Value)
                If AheffC >= 0 Then Me._sections(_currentAnchorIndex).MyPlates(i).AhelixEffective = CDbl(PlatesGrid.Item(AheffC, i).Value)
                If QsC >= 0 Then Me._sections(_currentAnchorIndex).MyPlates(i).Qs = CDbl(PlatesGrid.Item(QsC, i).Value)
            Next i

        Catch ex As Exception

        End Try
    End Sub

    Private Sub DGR_MultiR_UserAddingROw(sender As Object, e As System.EventArgs) Handles PlatesGrid.UserAddedRow


    End Sub
    ''' <summary>
    ''' Appends a plate filled from the current last plate and sets Nhelix to the new count.
    ''' Example: plates 0..2 become 0..3 with Nhelix 4. The grid is redrawn even if this throws.
    ''' </summary>
    Private Sub BTN_AddPlate_Click(sender As Object, e As System.EventArgs) Handles AddPlateButton.Click
        _currentAnchorIndex = SectionList.SelectedIndex
        Try
            Dim n As Integer
            n = Me._sections(_currentAnchorIndex).MyPlates.GetUpperBound(0)

            Dim i As Integer
            i = n
            n += 1

            ReDim Preserve Me._sections(_currentAnchorIndex).MyPlates(n)
            Me._sections(_currentAnchorIndex).MyPlates(n) = New MOD_Helical.Helical_Plate
            Me._sections(_currentAnchorIndex).MyPlates(n) = Me._sections(_currentAnchorIndex).MyPlates(i)


            Me._sections(_currentAnchorIndex).Nhelix = n + 1
        Catch ex As Exception

        End Try
        UpdateDGV(Me._sections(_currentAnchorIndex))
    End Sub
    ''' <summary>
    ''' Removes the plate at the grid's current row by shifting later plates down. With a single
    ''' plate (upper bound 0) the thrown exception skips the deletion. Example: deleting row 1 of
    ''' four plates leaves three and Nhelix 3. _currentAnchorIndex is not refreshed here and holds
    ''' whatever another handler last set.
    ''' </summary>
    Private Sub BTN_DelPlate_Click(sender As Object, e As System.EventArgs) Handles DelPlateButton.Click
        Try
            Dim K As Integer = PlatesGrid.CurrentRow.Index
            Dim i As Integer
            Dim n As Integer

            n = Me._sections(_currentAnchorIndex).MyPlates.GetUpperBound(0)
            If n = 0 Then Throw New Exception

            For i = K To n - 1
                Me._sections(_currentAnchorIndex).MyPlates(i) = Me._sections(_currentAnchorIndex).MyPlates(i + 1)
            Next i
            ReDim Preserve Me._sections(_currentAnchorIndex).MyPlates(n - 1)

            Me._sections(_currentAnchorIndex).Nhelix = n
        Catch ex As Exception
        End Try
        UpdateDGV(Me._sections(_currentAnchorIndex))
    End Sub
    ''' <summary>
    ''' Opens the estimate menu beside the button. X adds the tab and button offsets, a
    ''' NumericConstants margin and the button width. Y adds the tab, SettingsGroup and button
    ''' offsets plus another constant, all measured relative to the form.
    ''' </summary>
    Private Sub BTN_KT_EST_Click(sender As Object, e As System.EventArgs) Handles EstButton.Click


        Dim X As Integer
        X = MainTabs.Location.X + sender.Location.X + NumericConstants.GetInt(3) + sender.Width
        Dim y As Integer
        y = MainTabs.Location.Y + SettingsGroup.Location.Y + sender.Location.Y + NumericConstants.GetInt(69)
        Try
            ContextMenu.Show(Me, X, y)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Every menu item listed here sets kT from its own Tag. A Tag that CDbl cannot convert throws,
    ''' the exception is swallowed, and kT stays unchanged.
    ''' </summary>
    Private Sub InchKt10ftToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles InchKt10ftMenuItem.Click, MetricMenuItem.Click, ImperialMenuItem.Click, ExportMenuItem.Click, ImportMenuItem.Click, SettingsMenuItem.Click, HelpMenuItem.Click, AboutMenuItem.Click
        _currentAnchorIndex = SectionList.SelectedIndex

        Try
            Dim Kt As Double

            Kt = CDbl(sender.Tag)
            ' When UnitSystem is above 1, the value is multiplied by NumericConstants.GetDouble(9)
            ' and divided by MaterialTable(0).L / MaterialTable(UnitSystem − 1).L. The result is
            ' then rounded to NumericConstants.GetInt(2) digits and shown in KtBox.
            If CountryLookup.GeneralInfo.UnitSystem > 1 Then
                Kt *= NumericConstants.GetDouble(9) / (UnitConversions.MaterialTable(0).L / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).L)


            End If
            Me._sections(_currentAnchorIndex).kT = Math.Round(Kt, NumericConstants.GetInt(2))
            KtBox.Text = CStr(Me._sections(_currentAnchorIndex).kT)
        Catch ex As Exception

        End Try
    End Sub


End Class
