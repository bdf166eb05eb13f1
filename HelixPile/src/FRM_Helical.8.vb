Partial Class FRM_Helical
    Inherits System.Windows.Forms.Form

    Private Sub TXT_PIPE_r_Validated(sender As Object, e As System.EventArgs) Handles PipeRTextBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        ' Reads properties of sender by name through CallByName. CDbl throws an
        ' InvalidCastException if the value it receives is not numeric.
        Dim text As String = CStr(CallByName(sender, StringResources.Decode("", 62763), CallType.Get))
        Dim index As Integer = SectionList.SelectedIndex
        _sections(index).ExternalPipe.r = CDbl(CallByName(sender, StringResources.Decode("", 61764), CallType.Get))
    End Sub

    Private Sub TXT_Dp_TextChanged(sender As Object, e As System.EventArgs) Handles DpBox.TextChanged
    End Sub

    Private Sub BTN_SelectConfig_Click(sender As Object, e As System.EventArgs) Handles SelectConfigButton.Click
        ' Copies a saved plate configuration onto the selected section's plates. Combo entries map
        ' to HelicalPlateConfigs through the offset GetInt(0), the same offset the save and remove
        ' handlers subtract, and entries at or below the GetInt(1) threshold are skipped.
        If PileTypeComboBox.SelectedIndex > NumericConstants.GetInt(1) Then
            Dim index As Integer = SectionList.SelectedIndex
            Dim configIndex As Integer = PileTypeComboBox.SelectedIndex - NumericConstants.GetInt(0)
            _sections(index).HelicalPlateConfigs(configIndex).PassConfigurationToPile(_sections(index))
            UpdateDGV(_sections(index))
            ' After the grid is redrawn from the new plates, UseDifferentPlatesCheck is reset from
            ' a constant.
            UseDifferentPlatesCheck.Checked = NumericConstants.GetInt(0) <> 0
        End If
    End Sub

    Private Sub BTN_SaveConfig_Click(sender As Object, e As System.EventArgs) Handles SaveConfigButton.Click
        ' Captures the section's current plates as a new configuration.
        Dim config As New MOD_Helical.HelicalPlateConfiguration(CountryLookup.GeneralInfo().UnitSystem)
        Dim index As Integer = SectionList.SelectedIndex
        config.PassPileSectionPlatesToConfig(_sections(index), NumericConstants.GetInt(0) <> 0)
        ' selectIndex is read before any Add, so on the append path it holds the count from before
        ' the new entry.
        Dim selectIndex As Integer = _sections(index).HelicalPlateConfigs.Count
        ' A list of at most GetInt(1) entries gets the configuration appended. Otherwise it
        ' replaces the entry picked in PileTypeComboBox, and a pick below the GetInt(1) threshold
        ' shows a message and returns with nothing changed.
        If selectIndex <= NumericConstants.GetInt(1) Then
            _sections(index).HelicalPlateConfigs.Add(config)
        Else
            Dim configIndex As Integer = PileTypeComboBox.SelectedIndex - NumericConstants.GetInt(0)
            If configIndex >= NumericConstants.GetInt(1) Then
                _sections(index).HelicalPlateConfigs(configIndex) = config
                selectIndex = configIndex + NumericConstants.GetInt(0)
            Else
                MsgBox(StringResources.Decode("", 58070), CType(NumericConstants.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & StringResources.Decode("", 63456))
                Return
            End If
        End If
        ' The combo is rebuilt from the list before its selection is set, so selectIndex must name
        ' an entry of the rebuilt list.
        UpdatePlateConfigList(_sections(index))
        PileTypeComboBox.SelectedIndex = selectIndex
    End Sub

    Private Sub BTN_AddConfig_Click(sender As Object, e As System.EventArgs) Handles AddConfigButton.Click
        Dim config As New MOD_Helical.HelicalPlateConfiguration(CountryLookup.GeneralInfo().UnitSystem)
        Dim index As Integer = SectionList.SelectedIndex
        config.PassPileSectionPlatesToConfig(_sections(index), NumericConstants.GetInt(0) <> 0)
        _sections(index).HelicalPlateConfigs.Add(config)
        UpdatePlateConfigList(_sections(index))
        ' Unlike in the save handler, the count here is read after Add, so it already includes the
        ' new configuration.
        Dim selectIndex As Integer = _sections(index).HelicalPlateConfigs.Count
        PileTypeComboBox.SelectedIndex = selectIndex
    End Sub

    Private Sub Button2_Click(sender As Object, e As System.EventArgs) Handles ApplyButton.Click
        ' Removes the configuration picked in PileTypeComboBox, mapped with the same GetInt(0)
        ' offset. The combo is then rebuilt and entry GetInt(1) is selected.
        Dim index As Integer = SectionList.SelectedIndex
        Dim configIndex As Integer = PileTypeComboBox.SelectedIndex
        If configIndex >= NumericConstants.GetInt(0) Then
            _sections(index).HelicalPlateConfigs.RemoveAt(configIndex - NumericConstants.GetInt(0))
        End If
        UpdatePlateConfigList(_sections(index))
        PileTypeComboBox.SelectedIndex = NumericConstants.GetInt(1)
    End Sub

    Private Sub BTN_Ideal_Click(sender As Object, e As System.EventArgs) Handles IdealButton.Click
        Dim manufacturer As String = StringResources.Decode("", 63455)
        OpenStandardManufacturer(manufacturer)
    End Sub

    Private Sub CBX_PlateShape_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles PlateShapeComboBox.SelectedIndexChanged
        ' Shows the depth columns that apply to each plate shape. Shapes 0 and 1 share a layout,
        ' and any other index leaves the columns as they were.
        Select Case PlateShapeComboBox.SelectedIndex
            Case 0, 1
                TopDepthColumn.Visible = NumericConstants.GetInt(0) <> 0
                MidDepthColumn.Visible = NumericConstants.GetInt(1) <> 0
                LowDepthColumn.Visible = NumericConstants.GetInt(1) <> 0
            Case 2
                TopDepthColumn.Visible = NumericConstants.GetInt(0) <> 0
                MidDepthColumn.Visible = NumericConstants.GetInt(0) <> 0
                LowDepthColumn.Visible = NumericConstants.GetInt(1) <> 0
            Case 3
                TopDepthColumn.Visible = NumericConstants.GetInt(1) <> 0
                MidDepthColumn.Visible = NumericConstants.GetInt(0) <> 0
                LowDepthColumn.Visible = NumericConstants.GetInt(0) <> 0
        End Select
    End Sub

    Private Sub CBX_PlateShape_SelecttionCommitted(sender As Object, e As System.EventArgs) Handles PlateShapeComboBox.SelectionChangeCommitted
        Dim index As Integer = SectionList.SelectedIndex
        ' Acts only when the committed shape differs from the stored one, so re-picking the same
        ' shape recalculates nothing.
        If index >= NumericConstants.GetInt(1) AndAlso _sections(index).PlateShape <> PlateShapeComboBox.SelectedIndex Then
            _sections(index).PlateShape = PlateShapeComboBox.SelectedIndex
            ' The shaft area is computed once before the loop, and every plate of the section uses
            ' that same value. Each plate then takes the section shape and gets its effective area
            ' recalculated from Dp, the shaft area and the project settings.
            Dim shaftArea As Double = _sections(index).ReturnFullShaftArea()
            For Each plate As MOD_Helical.Helical_Plate In _sections(index).MyPlates
                plate.Shape = _sections(index).PlateShape
                plate.AhelixEffective = plate.RecalculateArea(_sections(index).Dp, CountryLookup.Project3D.GeneralInfo, shaftArea)
            Next
            UpdateDGV(_sections(index))
        End If
    End Sub

    Private Sub BTN_EditRC_Click(sender As Object, e As System.EventArgs) Handles EditRcButton.Click
        Dim index As Integer = SectionList.SelectedIndex
        If index >= NumericConstants.GetInt(1) Then
            Dim readOnlyMode As Boolean = NumericConstants.GetInt(1) <> 0
            Dim sectionCount As Integer = NumericConstants.GetInt(0)
            ' Hands the section's RC object to the concrete-section form, together with a
            ' read-only flag and a section count taken from NumericConstants.
            Dim concreteForm As New FRM_ConcreteSectionsNew(sectionCount, _sections(index).RC, readOnlyMode)
        End If
    End Sub

    Private Sub CHK_UseRC_Click(sender As Object, e As System.EventArgs) Handles UseRcCheckBox.Click
        Dim index As Integer = SectionList.SelectedIndex
        If index >= NumericConstants.GetInt(1) Then
            ' Sets HasExternalRC from the box and HasExternalPipe from a constant. This is the
            ' counterpart of CHK_HasExternalPipe_Click, which clears HasExternalRC.
            _sections(index).HasExternalRC = UseRcCheckBox.Checked
            _sections(index).HasExternalPipe = NumericConstants.GetInt(1) <> 0
        End If
    End Sub

    Private Sub UpdateCBXfins(ByRef cbx As System.Windows.Forms.ComboBox, ByRef configs As List(Of PileFinModule.PileFinConfiguration))
        ' One fixed leading entry precedes the configuration names, so combo item i+1 shows
        ' configs(i). The fin handlers subtract GetInt(0) to map back.
        cbx.Items.Clear()
        cbx.Items.Add(StringResources.Decode("", 60803))
        For Each config As PileFinModule.PileFinConfiguration In configs
            cbx.Items.Add(config.NAME)
        Next
    End Sub

    Private Sub CBX_FINS_SelectedValChanged(sender As Object, e As System.EventArgs) Handles PileFinComboBox.SelectionChangeCommitted
        Dim index As Integer = SectionList.SelectedIndex
        If index >= NumericConstants.GetInt(1) Then
            ' The section keeps the chosen configuration's TAG rather than its position.
            ' BTN_FINS_EDIT_Click maps the tag back to a position with ReturnIndexFromTag. A pick
            ' below the GetInt(1) threshold clears the tag instead.
            Dim finIndex As Integer = PileFinComboBox.SelectedIndex - NumericConstants.GetInt(0)
            If finIndex < NumericConstants.GetInt(1) Then
                _sections(index).MyFin.ConfigTag = ""
                Return
            End If
            _sections(index).MyFin.ConfigTag = CountryLookup.Project3D.PileFinConfigs(finIndex).TAG
        End If
    End Sub

    Private Sub CHK_UseFins_CheckedChanged(sender As Object, e As System.EventArgs) Handles UseFinsCheckBox.CheckedChanged
        ' As with the other check boxes, CheckedChanged also fires when code sets Checked, so it
        ' only shows or hides ConfigPanel; the Click handler writes HasFins.
        ConfigPanel.Visible = UseFinsCheckBox.Checked
    End Sub

    Private Sub CHK_UseFins_Click(sender As Object, e As System.EventArgs) Handles UseFinsCheckBox.Click
        Dim index As Integer = SectionList.SelectedIndex
        If index >= NumericConstants.GetInt(1) Then
            _sections(index).HasFins = UseFinsCheckBox.Checked
        End If
    End Sub

    Private Sub TXT_FIN_START_Validated(sender As Object, e As System.EventArgs) Handles FinStartTextBox.Validated
        Dim index As Integer = SectionList.SelectedIndex
        If index >= NumericConstants.GetInt(1) Then
            ' CDbl throws an InvalidCastException if the box text is not a number.
            _sections(index).MyFin.Offset = CDbl(FinStartTextBox.Text)
        End If
    End Sub

    Private Sub TXT_FIN_THETA_Validated(sender As Object, e As System.EventArgs) Handles FinThetaTextBox.Validated
        Dim index As Integer = SectionList.SelectedIndex
        If index >= NumericConstants.GetInt(1) Then
            _sections(index).MyFin.THETA_DEG = CDbl(FinThetaTextBox.Text)
        End If
    End Sub

    Private Sub BTN_FINS_EDIT_Click(sender As Object, e As System.EventArgs) Handles EditFinsButton.Click
        Dim index As Integer = SectionList.SelectedIndex
        If index >= NumericConstants.GetInt(1) Then
            ' The current tag is resolved to a list position so the fin editor can open on that
            ' configuration.
            Dim finIndex As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, _sections(index).MyFin.ConfigTag)
            ' After the editor returns True, the combo is rebuilt and the tag is looked up again,
            ' so the selection follows the configuration by tag even if list positions changed.
            If (New FRM_PileFins(CountryLookup.Project3D.PileFinConfigs, finIndex)).GetVals Then
                UpdateCBXfins(PileFinComboBox, CountryLookup.Project3D.PileFinConfigs)
                finIndex = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, _sections(index).MyFin.ConfigTag)
                PileFinComboBox.SelectedIndex = finIndex + NumericConstants.GetInt(0)
                ' If the lookup falls below the GetInt(1) threshold, the tag is cleared, and both
                ' the HasFins flag and UseFinsCheckBox are set from a constant.
                If finIndex < NumericConstants.GetInt(1) Then
                    _sections(index).MyFin.ConfigTag = ""
                    _sections(index).HasFins = NumericConstants.GetInt(1) <> 0
                    UseFinsCheckBox.Checked = NumericConstants.GetInt(1) <> 0
                End If
            End If
        End If
    End Sub
End Class
