Partial Public Class FRM_Tiebacks
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Imports an anchor from FRM_AnchorDataBase, and only when its PassValues is True. The message
    ''' box answer decides between overwriting the tieback at the computed index and appending a new
    ''' one. In both cases the material combos are refreshed afterwards and the list text follows
    ''' the imported name.
    ''' </summary>
    Private Sub BTN_Import_Click(sender As Object, e As EventArgs) Handles ImportButton.Click
        Dim anchorDatabase As New FRM_AnchorDataBase
        If anchorDatabase.PassValues = True Then
            Dim message = StringResources.Decode("", 60048) & StringResources.Decode("", 61014)
            Dim index = _tiebacks.GetUpperBound(NumericConstants.GetInt(1))
            Select Case MsgBox(message, CType(NumericConstants.GetInt(15), MsgBoxStyle), StringResources.Decode("", 57721))
                Case NumericConstants.GetInt(17)
                    anchorDatabase.PassToTieback(_tiebacks(index))
                    UpdateMaterials1()
                    TiebackList.Items(index) = _tiebacks(index).Name
                Case Else
                    index += NumericConstants.GetInt(0)
                    ' For an appended entry the array is grown first. The safety factor and AllSTR
                    ' are carried over from an earlier entry and the display colours are set
                    ' before PassToTieback fills in the rest.
                    ReDim Preserve _tiebacks(index)
                    _tiebacks(index).GeoSafetyFactor = _tiebacks(index - NumericConstants.GetInt(0)).GeoSafetyFactor
                    _tiebacks(index).AllSTR = _tiebacks(index - NumericConstants.GetInt(0)).AllSTR
                    _tiebacks(index).FixColor = Color.Gray
                    _tiebacks(index).StrandColor = Color.Black
                    anchorDatabase.PassToTieback(_tiebacks(index))
                    UpdateMaterials1()
                    TiebackList.Items.Add(_tiebacks(index).Name)
            End Select
            ' Selecting the index raises the list's SelectedIndexChanged, which loads the imported
            ' tieback into the form.
            TiebackList.SelectedIndex = index
        End If


    End Sub

    Private Sub EfgGroupBox_ShearResistance_Enter(sender As Object, e As EventArgs) Handles GeoGroup.Enter

    End Sub

    ''' <summary>
    ''' Both geotechnical groups are shown or hidden together, following the toggle's pressed state.
    ''' </summary>
    Private Sub TOG_AdvancedGEO_PressedChanged(sender As Object, e As EventArgs) Handles AdvancedGeoToggle.PressedChanged
        GeoDetailsGroup.Visible = AdvancedGeoToggle.Pressed
        GeoGroup.Visible = AdvancedGeoToggle.Pressed
    End Sub

    ''' <summary>
    ''' Reads a property of the clicked radio button by name through late-bound CallByName and
    ''' stores it as the tieback's Type. The form is then rebuilt from the tieback so the dependent
    ''' controls match the new type.
    ''' </summary>
    Private Sub RB_Type_Click(sender As Object, e As EventArgs) Handles TypeRadioOne.Click, TypeRadioTwo.Click, TypeRadioThree.Click
        Try
            Dim selected As Integer = TiebackList.SelectedIndex
            _tiebacks(selected).Type = CInt(CallByName(sender, StringResources.Decode("", 59514), CallType.Get))
            UpdateTBform(_tiebacks(selected))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The sender's property value chooses which one of the three flags gets set; the others keep
    ''' their default False. CheckedChanged fires for the button losing the check as well as the one
    ''' gaining it, so the panels end up following the last event raised. PanelOne is only enabled
    ''' or disabled, never hidden.
    ''' </summary>
    Private Sub RB_Type_0_CheckedChanged(sender As Object, e As EventArgs) Handles TypeRadioOne.CheckedChanged, TypeRadioTwo.CheckedChanged, TypeRadioThree.CheckedChanged
        Dim panelFourOn, panelThreeOn, panelOneOn As Boolean
        Select Case CallByName(sender, StringResources.Decode("", 59318), CallType.Get)
            Case NumericConstants.GetInt(1)
                panelFourOn = CBool(NumericConstants.GetInt(0))
            Case NumericConstants.GetInt(0)
                panelThreeOn = CBool(NumericConstants.GetInt(0))
            Case NumericConstants.GetInt(3)
                panelOneOn = CBool(NumericConstants.GetInt(0))
        End Select
        PanelFour.Visible = panelFourOn
        PanelThree.Visible = panelThreeOn
        PanelFour.Enabled = panelFourOn
        PanelThree.Enabled = panelThreeOn
        PanelOne.Enabled = panelOneOn
    End Sub


End Class
