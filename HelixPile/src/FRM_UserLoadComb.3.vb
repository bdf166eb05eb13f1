Partial Public Class FRM_UserLoadComb
    Inherits Form

    'объявляем промежуточные списки 

    Private Sub UpdatePileRform(ByRef pile As SoilCodeDefaults.PileResistanceFactors)
        PileTypeCombo.SelectedIndex = pile.PileType
        UpdateDVD_PileResistanceSets(pile, PileRGrid)
    End Sub

    Private Sub CBX_PileType1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PileTypeCombo.Validated
        Dim ls = PileRList.SelectedIndex
        'проверка первого уровня +
        If ls >= NumericConstants.GetInt(1) Then
            Me._pileFactors(ls).PileType = PileTypeCombo.SelectedIndex
            'обновляем элемент листбокса списка
            PileRList.Items(ls) = GetLstItemPiler(Me._pileFactors(ls))
        Else
            Exit Sub
        End If
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    Private Sub CHK_HasExtendedBS_6349_definitions_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HasExtendedBs6349Check.CheckedChanged
        ExtendedBs6349Grid.Visible = HasExtendedBs6349Check.Checked
    End Sub

    Private Sub CHK_UseExtendedAASHTOdefinitions_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UseExtendedAASHTODefinitionsCheckBox.CheckedChanged
        ExtendedAashtoGrid.Visible = UseExtendedAASHTODefinitionsCheckBox.Checked
    End Sub

    'обрабатываем список свай 	
    Private Sub BTN_PILE_AASGTO_DEL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PileAashtoDeleteButton.Click
        ' Every AASHTO handler uses the list box's SelectedIndex to index _aashtoPiles, so both
        ' must hold the same entries in the same order. Deleting from both at the same index keeps
        ' them aligned.
        Dim ls = AashtoPileList.SelectedIndex
        'проверка первого уровня 
        If ls >= NumericConstants.GetInt(1) Then
            Try
                'удаляем элемент свайного фундамента
                Me._aashtoPiles.RemoveAt(ls)
                AashtoPileList.Items.RemoveAt(ls)
                'проверяем если это был последний элемент
                If Me._aashtoPiles.Count = 0 Then
                    'скрываем форму
                    GroupBoxFour.Visible = CBool(NumericConstants.GetInt(1))
                Else 'иначе выделяем элемент списка
                    ' Setting SelectedIndex raises AashtoPileList.SelectedIndexChanged when the
                    ' index changes. LST_PILE_AASHTO_SelectedIndexChanged then reloads the details
                    ' for the pile now at that position.
                    AashtoPileList.SelectedIndex = NumericConstants.GetInt(1)
                    GroupBoxFour.Visible = CBool(NumericConstants.GetInt(0))
                End If
            Catch ex As Exception
                ' Any exception from the removal or the reselection is swallowed. The rest of the
                ' block is skipped, and the form keeps whatever state it reached.
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends one AASHTO pile with defaults chosen by how many piles exist before the add. The
    ''' first matching Case wins, so an empty list always takes the Case 0 branch.
    ''' </summary>
    Private Sub BTN_PILE_AASHTO_ADD_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PileAashtoAddButton.Click
        Dim ls As New SoilCodeDefaults.PileResistanceFactor

        Select Case Me._aashtoPiles.Count
            Case 0
                ls.SetAASHTO_DrivenPile()
            Case NumericConstants.GetInt(0)
                ls.SetAASHTO_DrilledPile()
            Case Else
                ls.SetAASHTO_Micropile()
        End Select
        ' The type is assigned after the SetAASHTO_* call. The stored type therefore comes from
        ' the old count, limited by the Math.Min cap, whatever that call set. Once the count
        ' passes the cap, every new pile gets the capped type.
        ls.PileType = Me._aashtoPiles.Count
        'приводим к дефаултным типам
        ls.PileType = Math.Min(ls.PileType, NumericConstants.GetInt(3))
        ' The new pile is appended to both collections so the indices stay paired. It is not
        ' selected, so the details group keeps showing the previous selection.
        Me._aashtoPiles.Add(ls) 'добавляем в наш список
        AashtoPileList.Items.Add(GetLstItemPileAASHTO(ls))

    End Sub

    ''' <summary>
    ''' Builds the list-box label from PileType alone. Types 0, 1 and 2 each have their own label,
    ''' and every other value, including -1 and anything above 2, shares the Case Else label.
    ''' </summary>
    Private Function GetLstItemPileAASHTO(ByRef pile As SoilCodeDefaults.PileResistanceFactor) As String
        Select Case pile.PileType
            Case 0
                Return StringResources.Decode("", 57361)
            Case 1
                Return StringResources.Decode("", 63417)
            Case 2
                Return StringResources.Decode("", 58327)
            Case Else
                Return StringResources.Decode("", 60298)
        End Select
    End Function

    ''' <summary>
    ''' This runs on Validated, not SelectedIndexChanged, so a new type is stored only when the
    ''' combo loses focus after a change. Loading a pile into the combo does not write it back.
    ''' </summary>
    Private Sub CBX_PileTypeAASHTO_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AashtoTypeCombo.Validated
        Dim ls = AashtoPileList.SelectedIndex
        'проверка первого уровня +
        If ls >= NumericConstants.GetInt(1) Then
            ' The combo's index is copied unchanged. A combo with no selection reports -1, and
            ' that value is then shown with the Case Else label.
            Me._aashtoPiles(ls).PileType = AashtoTypeCombo.SelectedIndex
            'обновляем элемент листбокса списка
            AashtoPileList.Items(ls) = GetLstItemPileAASHTO(Me._aashtoPiles(ls))
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with one row per layer, in layer order. Row position therefore equals the
    ''' index into pile.Layers, which the CellValidating handler relies on.
    ''' </summary>
    Private Sub UpdateDGVAASHTOPILESETS(ByRef pile As SoilCodeDefaults.PileResistanceFactor, ByRef b As DataGridView)
        b.Rows.Clear()
        ' ik is advanced before each row is added, and it then addresses that new row's cells and
        ' picks the description by layer position.
        Dim ik As Integer = -1
        For Each item In pile.Layers
            ik += NumericConstants.GetInt(0)
            b.Rows.Add()
            ' Only types 0, 1 and 2 fill the description columns. For any other type those cells
            ' stay empty, while the numeric columns below are still written for every layer.
            Select Case pile.PileType
                Case 0
                    b.Item(NumericConstants.GetInt(1), ik).Value = SoilCodeDefaults.PileResistanceFactor.ReturnDescriptionDriven(ik)
                    b.Item(NumericConstants.GetInt(2), ik).Value = SoilCodeDefaults.PileResistanceFactor.ReturnDescriptionDrivenUplift(ik)
                Case 1
                    b.Item(NumericConstants.GetInt(1), ik).Value = SoilCodeDefaults.PileResistanceFactor.ReturnDescriptionDriven(ik)
                    ' For this type, the second description column shows the same text as the
                    ' first.
                    b.Item(NumericConstants.GetInt(2), ik).Value = b.Item(NumericConstants.GetInt(1), ik).Value.ToString()
                Case 2
                    b.Item(NumericConstants.GetInt(1), ik).Value = SoilCodeDefaults.PileResistanceFactor.ReturnDescriptionMicropile(ik)
                    b.Item(NumericConstants.GetInt(2), ik).Value = StringResources.Decode("", 57635)
            End Select
            ' These numeric values are written outside the Select, so they appear whatever the
            ' pile type.
            b.Item(NumericConstants.GetInt(0), ik).Value = item.SideValue
            b.Item(NumericConstants.GetInt(3), ik).Value = item.TipValue
            b.Item(NumericConstants.GetInt(15), ik).Value = item.UpValue
        Next
    End Sub

    Private Sub LST_PILE_AASHTO_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AashtoPileList.SelectedIndexChanged
        Dim ls = AashtoPileList.SelectedIndex
        'проверка первого уровня +
        If ls < NumericConstants.GetInt(1) Then
            AashtoDetailsGroup.Visible = CBool(NumericConstants.GetInt(1))
        Else
            AashtoDetailsGroup.Visible = CBool(NumericConstants.GetInt(0))
            UpdateAASHTOPILE_FORM(Me._aashtoPiles(ls))
        End If
    End Sub


    ''' <summary>
    ''' Setting the combo does not change pile.PileType, because its handler listens to Validated.
    ''' The grid is then rebuilt from the pile's own layers.
    ''' </summary>
    Private Sub UpdateAASHTOPILE_FORM(ByRef pile As SoilCodeDefaults.PileResistanceFactor)
        AashtoTypeCombo.SelectedIndex = pile.PileType
        UpdateDGVAASHTOPILESETS(pile, AashtoSetGrid)
    End Sub

    ''' <summary>
    ''' Rebuilds the labels from the pile list in order. The selection is set only when the count
    ''' exceeds the target index, so the index is always in range.
    ''' </summary>
    Private Sub UpdateLstPileAASHTO(ByRef piles As List(Of SoilCodeDefaults.PileResistanceFactor))
        AashtoPileList.Items.Clear()
        For Each item In piles
            AashtoPileList.Items.Add(GetLstItemPileAASHTO(item))
        Next
        If piles.Count > NumericConstants.GetInt(1) Then
            ' This assignment raises SelectedIndexChanged, which loads the selected pile's
            ' details. An empty list leaves no selection and no details shown.
            AashtoPileList.SelectedIndex = NumericConstants.GetInt(1)
        End If
    End Sub


    ''' <summary>
    ''' Writes the edited cell straight into the selected pile's layer while the cell is being
    ''' validated. e.RowIndex addresses Layers directly because the grid holds one row per layer.
    ''' </summary>
    Private Sub DGV_PILE_AASHTO_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles AashtoSetGrid.CellValidating
        Dim ls = AashtoPileList.SelectedIndex
        If ls >= NumericConstants.GetInt(1) Then
            Try
                ' The column offset maps 0 to SideValue, 1 to TipValue and 3 to UpValue. Any other
                ' column, such as a description column, is not written back.
                Select Case e.ColumnIndex - NumericConstants.GetInt(0)
                    Case 0
                        ' CDbl uses the current culture and throws InvalidCastException on text it
                        ' cannot parse. The Catch below catches it, and no value is stored for
                        ' that edit.
                        Me._aashtoPiles(ls).Layers(e.RowIndex).SideValue = CDbl(e.FormattedValue)
                    Case 1
                        Me._aashtoPiles(ls).Layers(e.RowIndex).TipValue = CDbl(e.FormattedValue)
                    Case 3
                        Me._aashtoPiles(ls).Layers(e.RowIndex).UpValue = CDbl(e.FormattedValue)
                End Select
            Catch ex As Exception
                e.Cancel = CBool(NumericConstants.GetInt(0))
            End Try
        End If
    End Sub

    Private Sub DGV_Pile_AASHTO_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles AashtoSetGrid.CellValidated
        Dim ls = AashtoPileList.SelectedIndex
        If ls >= NumericConstants.GetInt(1) Then
        End If
    End Sub

    ''' <summary>
    ''' Resets the selected pile's layers to defaults. The defaults are chosen from the combo's
    ''' current index, not from the PileType stored on the pile.
    ''' </summary>
    Private Sub BTN_AASHTO_SETPILE_DEF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AashtoSetPileDefaultButton.Click
        Dim ls = AashtoPileList.SelectedIndex
        'проверка первого уровня +
        If ls >= NumericConstants.GetInt(1) Then
            'в зависимости от выбранного типа сваи 
            Select Case AashtoTypeCombo.SelectedIndex
                ' The first range starts at -1, the index a combo reports with no selection. The
                ' first matching Case wins.
                Case -1 To NumericConstants.GetInt(0) - 1
                    Me._aashtoPiles(ls).SetAASHTO_DrivenPile()
                Case NumericConstants.GetInt(0)
                    Me._aashtoPiles(ls).SetAASHTO_DrilledPile()
                Case Else
                    Me._aashtoPiles(ls).SetAASHTO_Micropile()
            End Select

            ' The grid is rebuilt so it shows the reset values. The list-box label is not
            ' refreshed here.
            UpdateDGVAASHTOPILESETS(Me._aashtoPiles(ls), AashtoSetGrid)
        Else
            Exit Sub
        End If

    End Sub


    Private Sub CHK_HasAccidentalEC7_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HasAccidentalEc7Check.CheckedChanged
        AccidentalEc7Panel.Visible = HasAccidentalEc7Check.Checked
    End Sub

    Private Sub CHK_FloodFactors_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FloodFactorsCheck.CheckedChanged
        FloodFactorsPanel.Visible = FloodFactorsCheck.Checked
    End Sub

    ''' <summary>
    ''' Hiding the group does not clear its text boxes, so their values are still read back by
    ''' GetAS1170_Parameters.
    ''' </summary>
    Private Sub CHK_HasAS1170_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HasAs1170Check.CheckedChanged
        As1170Group.Visible = HasAs1170Check.Checked
    End Sub


    ''' <summary>
    ''' Copies the AS1170 flag and fifteen max/min ranges into pairs of text boxes.
    ''' GetAS1170_Parameters must pair the same boxes with the same ranges, or edits are saved into
    ''' the wrong range.
    ''' </summary>
    Private Sub UpdateAS1170_Parameters(ByRef soilCase As SoilCodeDefaults.SoilCodeCase)
        ' Setting Checked raises CheckedChanged when the value changes, which shows or hides
        ' As1170Group to match the loaded flag.
        Me.HasAs1170Check.Checked = soilCase.HasAS1170Factors

        UpdateLoadFactorTextBoxes(FloorsDistributedMaxBox,
                                  FloorsDistributedMinBox,
                                  soilCase.FS_AS1170_FLOORS_DISTRIBUTED)

        UpdateLoadFactorTextBoxes(FloorsStorageOtherMaxBox,
                          FloorsStorageOtherMinBox,
                          soilCase.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER)

        UpdateLoadFactorTextBoxes(RoofsUsedFloorActMaxBox,
                          RoofsUsedFloorActMinBox,
                          soilCase.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT)

        UpdateLoadFactorTextBoxes(RoofsOtherMaxBox,
                          RoofsOtherMinBox,
                          soilCase.FS_AS1170_ROOFS_DISTRIBUTED_OTHER)

        UpdateLoadFactorTextBoxes(FloorsConcentratedMaxBox,
                          FloorsConcentratedMinBox,
                          soilCase.FS_AS1170_FLOORS_CONCENTRATED)

        UpdateLoadFactorTextBoxes(FloorsDomesticMaxBox,
                          FloorsDomesticMinBox,
                          soilCase.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC)

        UpdateLoadFactorTextBoxes(RoofsConcentratedUsedFloorActMaxBox,
                          RoofsConcentratedUsedFloorActMinBox,
                          soilCase.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT)

        UpdateLoadFactorTextBoxes(RoofsConcentratedOtherMaxBox,
                          RoofsConcentratedOtherMinBox,
                          soilCase.FS_AS1170_ROOFS_CONCENTRATED_OTHER)

        UpdateLoadFactorTextBoxes(BalustradesMaxBox,
                          BalustradesMinBox,
                          soilCase.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES)

        UpdateLoadFactorTextBoxes(MachineTareMaxBox,
                          MachineTareMinBox,
                          soilCase.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT)

        UpdateLoadFactorTextBoxes(FactorKMaxBox,
                          FactorKMinBox,
                          soilCase.FS_Additional4)

        UpdateLoadFactorTextBoxes(FactorLMaxBox,
                          FactorLMinBox,
                          soilCase.FS_Additional5)

        UpdateLoadFactorTextBoxes(FactorJMaxBox,
                          FactorJMinBox,
                          soilCase.FS_Additional3)

        UpdateLoadFactorTextBoxes(FactorHMaxBox,
                          FactorHMinBox,
                          soilCase.FS_Additional1)

        UpdateLoadFactorTextBoxes(FactorIMaxBox,
                          FactorIMinBox,
                          soilCase.FS_Additional2)
    End Sub

    Private Sub UpdateLoadFactorTextBoxes(ByRef tbmax As TextBox,
                                          ByRef tbmin As TextBox,
                                          ByRef c As SoilCodeDefaults.ValueRange)
        ' CStr formats with the current culture, which matches the culture CDbl uses when the text
        ' is read back.
        tbmax.Text = CStr(c.ValMax)
        tbmin.Text = CStr(c.ValMin)
    End Sub

    ''' <summary>
    ''' Reads the flag and the fifteen ranges back in the same pairing used by
    ''' UpdateAS1170_Parameters. There is no Catch here, so an unparsable box throws out of this
    ''' method. Ranges processed before it keep their new values, and the later ones are left as
    ''' they were.
    ''' </summary>
    Private Sub GetAS1170_Parameters(ByRef soilCase As SoilCodeDefaults.SoilCodeCase)
        soilCase.HasAS1170Factors = Me.HasAs1170Check.Checked
        GetLoadFactorTextBoxes(FloorsDistributedMaxBox,
                           FloorsDistributedMinBox,
                           soilCase.FS_AS1170_FLOORS_DISTRIBUTED)

        GetLoadFactorTextBoxes(FloorsStorageOtherMaxBox,
                          FloorsStorageOtherMinBox,
                          soilCase.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER)

        GetLoadFactorTextBoxes(RoofsUsedFloorActMaxBox,
                          RoofsUsedFloorActMinBox,
                          soilCase.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT)

        GetLoadFactorTextBoxes(RoofsOtherMaxBox,
                          RoofsOtherMinBox,
                          soilCase.FS_AS1170_ROOFS_DISTRIBUTED_OTHER)

        GetLoadFactorTextBoxes(FloorsConcentratedMaxBox,
                          FloorsConcentratedMinBox,
                          soilCase.FS_AS1170_FLOORS_CONCENTRATED)

        GetLoadFactorTextBoxes(FloorsDomesticMaxBox,
                          FloorsDomesticMinBox,
                          soilCase.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC)

        GetLoadFactorTextBoxes(RoofsConcentratedUsedFloorActMaxBox,
                          RoofsConcentratedUsedFloorActMinBox,
                          soilCase.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT)

        GetLoadFactorTextBoxes(RoofsConcentratedOtherMaxBox,
                          RoofsConcentratedOtherMinBox,
                          soilCase.FS_AS1170_ROOFS_CONCENTRATED_OTHER)

        GetLoadFactorTextBoxes(BalustradesMaxBox,
                          BalustradesMinBox,
                          soilCase.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES)

        GetLoadFactorTextBoxes(MachineTareMaxBox,
                          MachineTareMinBox,
                          soilCase.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT)

        GetLoadFactorTextBoxes(FactorKMaxBox,
                          FactorKMinBox,
                          soilCase.FS_Additional4)

        GetLoadFactorTextBoxes(FactorLMaxBox,
                          FactorLMinBox,
                          soilCase.FS_Additional5)

        GetLoadFactorTextBoxes(FactorJMaxBox,
                          FactorJMinBox,
                          soilCase.FS_Additional3)

        GetLoadFactorTextBoxes(FactorHMaxBox,
                          FactorHMinBox,
                          soilCase.FS_Additional1)

        GetLoadFactorTextBoxes(FactorIMaxBox,
                          FactorIMinBox,
                          soilCase.FS_Additional2)

    End Sub


    ''' <summary>
    ''' ValMax is assigned before ValMin. If only the min box fails to parse, the range keeps the
    ''' new maximum alongside its old minimum.
    ''' </summary>
    Private Sub GetLoadFactorTextBoxes(ByRef tbmax As TextBox,
                                       ByRef tbmin As TextBox,
                                       ByRef c As SoilCodeDefaults.ValueRange)
        c.ValMax = CDbl(tbmax.Text)
        c.ValMin = CDbl(tbmin.Text)
    End Sub

End Class
