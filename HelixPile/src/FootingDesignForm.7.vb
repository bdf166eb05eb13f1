Imports System.ComponentModel

Partial Class FootingDesignForm
    Inherits Form

    ''' <summary>
    ''' Checks reinforcement and cover inputs and writes accepted values into the slab design data
    ''' of `_footing`, and keeps `SlabStripGrid` in step with `_footing.SlabStrips`. Each numeric
    ''' Validating handler follows the same path: call `ValidateNumber`, read the late-bound
    ''' `Value`, then store it. Any exception cancels the focus change and puts the message on
    ''' `InputErrorProvider`, and a later Validated handler clears it with an empty string. Grid
    ''' rows map to strips by index, so adding, deleting and rebuilding rows must keep that
    ''' alignment. The button handlers regenerate reinforcement or copy the first pile's settings
    ''' onto the other piles, then refresh the grid from the model.
    ''' </summary>
    Private Sub CBX_RTop_Validating(sender As Object, e As CancelEventArgs) Handles RTopComboBox.Validating, die.Validating, dio.Validating, RTopTextBox.Validating
        ' `sender` is typed `Object`, so `Text` and `Items` are resolved at run time. Any failure
        ' here, including a missing member, reaches the same Catch as a failed match.
        Try
            Dim txt As String = sender.Text
            Dim itm As String
            For qx As Integer = 0 To sender.Items.Count - 1
                itm = sender.Items.Item(qx)
                ' `CompareMethod.Text` makes the match ignore case, so "n12" matches an item
                ' "N12". The first match leaves the Try block with no error set.
                If StrComp(txt, itm, CompareMethod.Text) = 0 Then
                    Exit Try
                End If
            Next
            ' This is reached only when no item matched. The exception exists only to send control
            ' into the shared Catch, which shows this text.
            txt = "Reinforcing cant be validated because user has not entered values at all required textboxes"
            Throw New Exception(txt)
        Catch ex As Exception
            ' Cancelling Validating keeps focus on the control until the entry is accepted.
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Ctop_xx_Validated(sender As Object, e As System.EventArgs) Handles dhs.Validated
        ' An empty string removes the error icon set by the matching Validating handler.
        Me.InputErrorProvider.SetError(sender, "")
    End Sub

    Private Sub TXT_Ctop_XX_Validating(sender As Object, e As CancelEventArgs) Handles dhs.Validating
        Try
            ' The model is written only after `ValidateNumber` and the read of `Value` both
            ' succeed. If either throws, the assignment is skipped and the previous model value
            ' stays.
            Me.ValidateNumber(sender)
            Dim rdx As Double = sender.Value
            ' The value goes to the top primary layer's centre coordinate. The sibling handlers
            ' below differ only in which layer and which property they write.
            Me._footing.SlabDesignData.TopPrimary.CentreCoord = rdx
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Cbot_XX_Validating(sender As Object, e As CancelEventArgs) Handles dhz.Validating
        Try
            Me.ValidateNumber(sender)
            Dim rdx As Double = sender.Value
            Me._footing.SlabDesignData.BottomPrimary.CentreCoord = rdx
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_CtopYY_Validating(sender As Object, e As CancelEventArgs) Handles CTopTextBox.Validating
        Try
            Me.ValidateNumber(sender)
            Dim rdx As Double = sender.Value
            Me._footing.SlabDesignData.TopSecondary.CentreCoord = rdx

        Catch ex As Exception
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Cbot_YY_Validating(sender As Object, e As CancelEventArgs) Handles dij.Validating
        Try
            Me.ValidateNumber(sender)
            Dim rdx As Double = sender.Value
            Me._footing.SlabDesignData.BottomSecondary.CentreCoord = rdx
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_RTOP_S_xx_Validated(sender As Object, e As System.EventArgs) Handles dhp.Validating, dhw.Validated, dig.Validating, diq.Validating
        Me.InputErrorProvider.SetError(sender, "")
    End Sub

    Private Sub BTN_RegenDefaultR_Click(sender As Object, e As EventArgs) Handles RegenDefaultButton.Click
        ' The defaults are rebuilt from the country's general information first, and the form then
        ' reloads from the model. Reversing these two steps would show the old values.
        Me._footing.SlabDesignData.SetDefaultPreferredReinforcements(CountryLookup.GeneralInfo)
        UpdateSlabStripFormData(Me._footing)
        Exit Sub
    End Sub
    Private Sub BTN_RegenStripReinforcements_Click(sender As Object, e As EventArgs) Handles RegenStripReinforcementsButton.Click
        ' After standard reinforcements are pushed into the strips, the embed box is ticked and
        ' the whole grid is rebuilt so the description columns reflect the new bars.
        MOD_SlabStripGenerator.SlabStripGenerator.PassStandardReinforcements(Me._footing)
        Me.EmbedCheckBox.Checked = True
        UpdateDVG_SlabStrips(Me.SlabStripGrid, Me._footing)
        Exit Sub
    End Sub
    Private Sub TXT_RTOP_S_XX_Validating(sender As Object, e As CancelEventArgs) Handles dhp.Validating
        Try
            Me.ValidateNumber(sender)
            Dim rdx As Double = sender.Value
            Me._footing.SlabDesignData.TopPrimary.Space = rdx

        Catch ex As Exception
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_RBOT_S_XX_Validating(sender As Object, e As CancelEventArgs) Handles dhw.Validating
        Try
            Me.ValidateNumber(sender)
            Dim rdx As Double = sender.Value
            Me._footing.SlabDesignData.BottomPrimary.Space = rdx
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Rtop_S_YY_Validating(sender As Object, e As CancelEventArgs) Handles diq.Validating
        Try
            Me.ValidateNumber(sender)
            Dim rdx As Double = sender.Value
            Me._footing.SlabDesignData.TopSecondary.Space = rdx
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Rbot_S_YY_Validating(sender As Object, e As CancelEventArgs) Handles dig.Validating
        Try
            Me.ValidateNumber(sender)
            Dim rdx As Double = sender.Value
            Me._footing.SlabDesignData.BottomSecondary.Space = rdx

        Catch ex As Exception
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from nothing: one row per strip, with row i filled from `SlabStrips(i)`.
    ''' Other handlers depend on this index match between rows and strips. Layout is suspended while
    ''' the rows are added.
    ''' </summary>
    Private Sub UpdateDVG_SlabStrips(ByRef dvg As DataGridView, ByRef ftg As FootingModule.Footing)

        dvg.Rows.Clear()
        dvg.SuspendLayout()
        For i As Integer = 0 To ftg.SlabStrips.Count - 1
            dvg.Rows.Add()
            UpdateDVG_SlabStripRow(dvg, i, ftg.SlabStrips(i))
        Next
        dvg.ResumeLayout()
    End Sub
    Private Sub TXT_Ctop_xx_Validated(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles dhz.Validating, dij.Validating, CTopTextBox.Validating
    End Sub

    Private Sub CBX_PileCapStripMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DesignCodeCombo.SelectedIndexChanged

        ' Only the third choice (index 2) shows `ActionPanel`. Every other index hides it.
        If Me.DesignCodeCombo.SelectedIndex = 2 Then
            Me.ActionPanel.Visible = True
        Else
            Me.ActionPanel.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' `SelectionChangeCommitted` fires only on a user choice, not when code sets `SelectedIndex`,
    ''' so loading the form does not overwrite `Category`.
    ''' </summary>
    Private Sub CBX_PileCapStripMode_User(sender As Object, e As EventArgs) Handles DesignCodeCombo.SelectionChangeCommitted
        'When USER selects it
        Me._footing.SlabDesignData.Category = DesignCodeCombo.SelectedIndex
    End Sub
    ''' <summary>
    ''' Writes one strip into row i: node coordinates in columns 0–3, width in 15, the pile-strip
    ''' flag in 16, and reinforcement text in 17–20. Column 21 gets the "Edit" label that
    ''' `DGV_R_CellClick` reacts to.
    ''' </summary>
    Private Sub UpdateDVG_SlabStripRow(ByRef dvg As DataGridView, ByRef i As Integer, ByRef strp As StripModel.SlabStrip)
        dvg.Item(0, i).Value = strp.StartNode.X
        dvg.Item(1, i).Value = strp.StartNode.Y
        dvg.Item(3, i).Value = strp.EndNode.X
        dvg.Item(2, i).Value = strp.EndNode.Y
        dvg.Item(15, i).Value = strp.Width
        dvg.Item(16, i).Value = strp.IsPileStrip
        Dim rcx As String = ""
        ' Only the first segment describes the strip. A strip with no segments shows blank
        ' required text and "0" for the placed text.
        If strp.Strips.Count > 0 Then rcx = strp.Strips(0).GetReinfDescribeTop(CountryLookup.GeneralInfo)
        dvg.Item(17, i).Value = rcx
        rcx = ""
        If strp.Strips.Count > 0 Then rcx = strp.Strips(0).GetReinfDescribebot(CountryLookup.GeneralInfo)
        dvg.Item(18, i).Value = rcx


        If strp.Strips.Count > 0 Then
            dvg.Item(19, i).Value = strp.Strips(0).GetPlacedReinforcementDescribeTop
            dvg.Item(20, i).Value = strp.Strips(0).GetPlacedReinforcementDescribeBottom
        Else
            dvg.Item(19, i).Value = "0"
            dvg.Item(20, i).Value = "0"
        End If
        dvg.Item(21, i).Value = "Edit"

    End Sub

    ''' <summary>
    ''' Index 0 shows `MaterialPanel` and adds `ExtraTab`; index 1 shows `MaterialPanelPrimary` and
    ''' removes the tab. The `Contains` checks stop the tab from being added twice or removed when
    ''' absent. Any other index changes nothing.
    ''' </summary>
    Private Sub CBX_MaterialType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MaterialTypeBox.SelectedIndexChanged
        Select Case Me.MaterialTypeBox.SelectedIndex
            Case 0
                Me.MaterialPanel.Visible = True
                Me.MaterialPanelPrimary.Visible = False
                If Me.MainTabControl.TabPages.Contains(Me.ExtraTab) = False Then
                    Me.MainTabControl.TabPages.Add(Me.ExtraTab)
                End If
            Case 1
                Me.MaterialPanel.Visible = False
                Me.MaterialPanelPrimary.Visible = True
                If Me.MainTabControl.TabPages.Contains(Me.ExtraTab) = True Then
                    Me.MainTabControl.TabPages.Remove(Me.ExtraTab)
                End If
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Copies an edited cell back into the strip with the same index. The bounds check skips any
    ''' row that has no strip behind it.
    ''' </summary>
    Private Sub DGV_R_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles SlabStripGrid.CellValidated
        If e.RowIndex >= 0 Then
            If e.RowIndex <= Me._footing.SlabStrips.Count - 1 Then
                Dim strp As StripModel.SlabStrip = Me._footing.SlabStrips.Item(e.RowIndex)
                Select Case e.ColumnIndex
                    Case 0
                        Dim rvl As Double = Me.SlabStripGrid.Item(e.ColumnIndex, e.RowIndex).Value
                        strp.StartNode.X = rvl
                    Case 1
                        Dim rvl As Double = Me.SlabStripGrid.Item(e.ColumnIndex, e.RowIndex).Value
                        strp.StartNode.Y = rvl
                    Case 2
                        Dim rvl As Double = Me.SlabStripGrid.Item(e.ColumnIndex, e.RowIndex).Value
                        strp.EndNode.X = rvl
                    Case 3
                        Dim rvl As Double = Me.SlabStripGrid.Item(e.ColumnIndex, e.RowIndex).Value
                        strp.EndNode.Y = rvl
                    Case 4
                        Dim rvl As Double = Me.SlabStripGrid.Item(e.ColumnIndex, e.RowIndex).Value
                        strp.Width = rvl
                    Case 5
                        ' Only 1 marks a pile strip. Any other number, such as 0 or 2, clears the
                        ' flag.
                        Dim rvl As Integer = Me.SlabStripGrid.Item(e.ColumnIndex, e.RowIndex).Value
                        If rvl = 1 Then
                            strp.IsPileStrip = True
                        Else
                            strp.IsPileStrip = False
                        End If
                    Case 6, 7, 8, 9, 10
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' The strip is removed at the row's index before the grid drops the row, which keeps rows and
    ''' strips aligned. A failed removal is ignored, and the row is still deleted.
    ''' </summary>
    Private Sub DGV_R_UserDeletingRow(sender As Object, e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles SlabStripGrid.UserDeletingRow
        Dim rcx As Integer = e.Row.Index
        Try
            Me._footing.SlabStrips.RemoveAt(rcx)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BTN_REGEN_PLACED_R_Click(sender As Object, e As EventArgs) Handles RegenPlacedButton.Click
        ' Bars are regenerated from the project's general information, then every row is rebuilt
        ' so the placed-reinforcement columns update.
        MOD_SlabStripGenerator.SlabStripGenerator.GenerateFootingCapBars(Me._footing, CountryLookup.Project3D.GeneralInfo)
        UpdateDVG_SlabStrips(Me.SlabStripGrid, Me._footing)
    End Sub


    Private Sub CHK_SideWalls_CheckedChanged(sender As Object, e As EventArgs) Handles SideWallsCheck.CheckedChanged
        Me.ParametersGroup.Visible = Me.SideWallsCheck.Checked
    End Sub
    ''' <summary>
    ''' Creating a row also creates a strip. If the last existing strip has segments, the new strip
    ''' gets one segment whose top and bottom reinforcement are cloned from that strip's first
    ''' segment. For example, with 3 strips the new strip becomes index 3 and fills grid row 3.
    ''' </summary>
    Private Sub DGV_R_UserAddedRow(sender As Object, e As DataGridViewRowEventArgs) Handles SlabStripGrid.UserAddedRow
        Dim strp As New StripModel.SlabStrip
        If Me._footing.SlabStrips.Count > 0 Then
            Dim sndx As Integer = Me._footing.SlabStrips.Count - 1
            Dim lastStrp As StripModel.SlabStrip = Me._footing.SlabStrips(sndx)
            If lastStrp.Strips.Count > 0 Then
                strp.Strips.Add(New StripModel.StripSegment)
                lastStrp.Strips(0).CloneBotReinforcementSetTo(strp.Strips(0))
                lastStrp.Strips(0).CloneTopReinforcementSetTo(strp.Strips(0))
            End If
        End If

        Me._footing.SlabStrips.Add(strp)
        Dim rcx As Integer = Me._footing.SlabStrips.Count - 1
        Me.UpdateDVG_SlabStripRow(Me.SlabStripGrid, rcx, Me._footing.SlabStrips(rcx))
    End Sub


    ''' <summary>
    ''' The number entered here is stored as `SlabDesignData.MaxSpacing`.
    ''' </summary>
    Private Sub TXT_PileStripWidth_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles djz.Validating
        Try
            Me.ValidateNumber(sender)
            Dim rdx As Double = sender.Value
            Me._footing.SlabDesignData.MaxSpacing = rdx
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Needs at least two piles. The length in row 0, column 2 is applied to piles 1 onward, then
    ''' each of those rows is reloaded from the pile's `GetLength`, so the grid shows what the model
    ''' actually kept.
    ''' </summary>
    Private Sub BTN_MATCH_PILE_LENGTHS_Click(sender As Object, e As EventArgs) Handles MatchPileLengthsButton.Click
        If Me._footing.Piles.Count > 1 Then
            Dim l_m As Double = Me.PilesGrid.Item(2, 0).Value
            Dim rcx As Integer = Me._footing.Piles.Count - 1
            For i As Integer = 1 To rcx
                UpdatePileLength(Me._footing.Piles(i), l_m)
            Next

            Dim rdc As Integer = Me._footing.Piles.Count - 1
            For j As Integer = 1 To rdc
                Me.PilesGrid.Item(2, j).Value = Me._footing.Piles(j).Element.MyPile.GetLength
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies every unbraced-length setting from pile 0 (`s`) to each other pile. Only the model
    ''' changes here; no grid cell is rewritten.
    ''' </summary>
    Private Sub BTN_MatchUnbraced_Click(sender As Object, e As EventArgs) Handles MatchUnbracedButton.Click
        If Me._footing.Piles.Count > 1 Then
            Dim s As Integer = 0
            Dim rcx As Integer = Me._footing.Piles.Count - 1
            For i As Integer = 1 To rcx
                Me._footing.Piles(i).Element.MyPile.kUnbraced = Me._footing.Piles(s).Element.MyPile.kUnbraced
                Me._footing.Piles(i).Element.MyPile.LuH = Me._footing.Piles(s).Element.MyPile.LuH
                Me._footing.Piles(i).Element.MyPile.LuV = Me._footing.Piles(s).Element.MyPile.LuV
                Me._footing.Piles(i).Element.MyPile.UseCustomUnbraced = Me._footing.Piles(s).Element.MyPile.UseCustomUnbraced
                Me._footing.Piles(i).Element.MyPile.UnbracedMainShaftDoNotUse = Me._footing.Piles(s).Element.MyPile.UnbracedMainShaftDoNotUse
            Next
        End If
    End Sub
    Private Sub BTN_MATCH_EMBED_Click(sender As Object, e As EventArgs) Handles MatchEmbedButton.Click
        If Me._footing.Piles.Count > 1 Then
            ' Columns are found by object rather than by fixed position, so reordering the columns
            ' does not break the copy.
            Dim c1 As Integer = Me.PilesGrid.Columns.IndexOf(Me.EmbedmentColumn)
            Dim c2 As Integer = Me.PilesGrid.Columns.IndexOf(Me.StripSelectColumn)
            Dim c3 As Integer = Me.PilesGrid.Columns.IndexOf(Me.PlateBColumn)
            Dim c4 As Integer = Me.PilesGrid.Columns.IndexOf(Me.PlateTColumn)

            Try
                Dim L1 As Double = Me.PilesGrid.Item(c1, 0).Value
                Dim P2 As Boolean = True
                ' Only a cell value equal to "False" turns the header plate off. Any other value
                ' keeps it on.
                If Me.PilesGrid.Item(c2, 0).Value = "False" Then P2 = False
                Dim L3 As Double = Me.PilesGrid.Item(c3, 0).Value
                Dim L4 As Double = Me.PilesGrid.Item(c4, 0).Value

                ' The loop runs from 0 so pile 0 also receives the values read from row 0. The
                ' grid refresh below starts at row 1 because row 0 already holds them.
                For i As Integer = 0 To Me._footing.Piles.Count - 1
                    Me._footing.Piles.Item(i).EmbedmentIntoCap = L1
                    Me._footing.Piles.Item(i).UseHeaderPlate = P2
                    Me._footing.Piles.Item(i).PlateB = L3
                    Me._footing.Piles.Item(i).PlateT = L4
                Next

                For i As Integer = 1 To Me.PilesGrid.Rows.Count - 1
                    Me.PilesGrid.Item(c1, i).Value = L1
                    Me.PilesGrid.Item(c2, i).Value = P2
                    Me.PilesGrid.Item(c3, i).Value = L3
                    Me.PilesGrid.Item(c4, i).Value = L4
                Next

            Catch ex As Exception

            End Try
        End If

    End Sub
    Private Sub DGV_R_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles SlabStripGrid.CellClick
        Select Case e.ColumnIndex
            ' Clicking the "Edit" column opens the strip editor on the matching strip. The row is
            ' redrawn only when `GetVals` reports that values were accepted.
            Case 21 'Edit Reinforcements
                If e.RowIndex >= 0 AndAlso e.RowIndex < Me._footing.SlabStrips.Count Then
                    Dim frm As New HelixPile.FRM_SlabStrip(Me._footing.SlabStrips.Item(e.RowIndex))
                    If frm.GetVals Then
                        UpdateDVG_SlabStripRow(Me.SlabStripGrid, e.RowIndex, Me._footing.SlabStrips.Item(e.RowIndex))
                    End If
                End If
        End Select
    End Sub


End Class
