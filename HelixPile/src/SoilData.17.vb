Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

    '///////basic information

    Private Sub EFromNsptToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EFromNsptMenuItem.Click
        '///////// U s i n g   N s p t ===============================================================================
        If SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(0) Then
            ' Three soil-type indices are refused by the Nspt estimate. Each shows its own
            ' resource message and exits before any layer is read, so the selection and its data
            ' stay as they were.
            MsgBox(My.Resources.str_msg_ENspt_seabeddepth, vbOKOnly, Title:=sMsgBoxCaption)
            Exit Sub
        ElseIf SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(3) Then
            MsgBox(My.Resources.str_msg_ENspt_weathered, vbOKOnly, Title:=sMsgBoxCaption)
            Exit Sub
        ElseIf SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(16) Then
            MsgBox(My.Resources.str_msg_ENspt_customsoil, vbOKOnly, Title:=sMsgBoxCaption)
            Exit Sub
        Else
            ' Any exception inside this block, such as an index outside _layers or a failure in
            ' the dialog, is caught and discarded with no message.
            Try
                'Selected Layer ***********
                Dim r As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
                ' The list index is offset by BinaryResources.GetInt(0) to reach the layer in
                ' _layers, and every handler in this file uses that same offset. The dialog is
                ' seeded with the layer's current Nspt, modulus and Poisson ratio.
                Dim f As New ESTform_EvcNspt(_layers(r).nSPT, _layers(r).ElasticModulus, _layers(r).PoissonRatio)
                ' Nothing is written unless the dialog reports Result. On acceptance the Nspt
                ' passes through TEXT_ReturnParameterWhenDifferent together with its old value,
                ' the modulus is taken straight from the dialog, and both boxes are refreshed from
                ' the layer rather than from the dialog.
                If f.Result Then
                    _layers(r).nSPT = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers(r).nSPT, f.Nspt, "nspt", "value")
                    _layers(r).ElasticModulus = f.EVC
                    ETextBox.Text = _layers(r).ElasticModulus
                    NsptTextBox.Text = _layers(r).nSPT
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This is the cone-resistance form of the Nspt estimate. Only one soil-type index is refused
    ''' here, the same one the Nspt handler refuses last, so the other two types excluded there can
    ''' still use this estimate.
    ''' </summary>
    Private Sub EFromQcToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EFromQcMenuItem.Click
        '///////// U s i n g   Q c ===============================================================================
        If SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(16) Then
            MsgBox(My.Resources.str_msg_EQc_customsoil, vbOKOnly, Title:=sMsgBoxCaption)
            Exit Sub
        End If

        Try
            'Selected Layer ***********
            Dim r As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            Dim f As New ESTform_EsoilfromQc(_layers(r).qC, _layers(r).ElasticModulus)
            If f.Result Then
                ' Here the project's unit name is passed to TEXT_ReturnParameterWhenDifferent,
                ' where the Nspt handler passes the literal "value".
                _layers(r).qC = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers(r).qC, f.ConeResistance, "qc", CountryLookup.Project3D.GeneralInfo.UnitName)
                _layers(r).ElasticModulus = f.SoilModulus
                ETextBox.Text = _layers(r).ElasticModulus
                QcBox.Text = _layers(r).qC
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub E25NsptMPaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles E25NsptMpaMenuItem.Click
        Try
            Dim r As Integer, Esoil As Double
            r = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' There is no dialog: the modulus comes from the layer's stored nSPT, not from
            ' NsptTextBox, and is evaluated in the project's unit system.
            Esoil = EarthPressure.Soil_EST_E_25NSPT(_layers(r).nSPT, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            ' The value is rounded to BinaryResources.GetInt(3) decimals before it is stored, so
            ' the layer and ETextBox hold the same figure.
            _layers(r).ElasticModulus = Math.Round(Esoil, BinaryResources.GetInt(3))
            ETextBox.Text = _layers(r).ElasticModulus
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_EST_EloadMenu_Click(sender As Object, e As EventArgs) Handles LoadButton.Click
        ' The load menu opens beside LoadButton's right edge, with its vertical position measured
        ' from AtmSection.Top. The ATM button's menu uses the same offsets.
        LoadMenu.Show(Me, BinaryResources.GetInt(76) + LoadButton.Left + LoadButton.Width + BinaryResources.GetInt(1087), AtmSection.Top + LoadButton.Top + BinaryResources.GetInt(1519))
    End Sub

    ''' <summary>
    ''' The clicked item's Tag holds a multiplier. ETextBox times the multiplier becomes the layer's
    ''' EurRatio and is shown in ErTextBox, while BaseValueBox times the same multiplier goes only
    ''' to EurResultBox. Example: E 20 and Tag 3 give EurRatio 60.
    ''' </summary>
    Private Sub NCEurSandsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mrh.Click
        ' Sands
        '  Eur = Esoil*Multiply
        Try
            Dim r As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

            ' Tag is read late-bound from sender. A non-numeric Tag or E box throws before
            ' anything is stored, and the error is swallowed.
            Dim E2 As Double = CDbl(sender.Tag)
            Dim EurNew As Double = CDbl(ETextBox.Text)
            EurNew = EurNew * E2
            _layers(r).EurRatio = EurNew
            ' EurRatio is already stored at this point, so a non-numeric BaseValueBox leaves the
            ' layer updated while both result boxes keep their old text.
            Dim KurNew As Double = CDbl(BaseValueBox.Text)
            KurNew = KurNew * E2

            ErTextBox.Text = EurNew
            EurResultBox.Text = KurNew
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OCR_EurSQRT_Click(sender As Object, e As EventArgs) Handles mri.Click
        Try
            Dim r As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' EurRatio becomes the square root of the OCR entry; for example, OCR 4 gives 2.
            Dim OCR As Double = CDbl(OcrTextBox.Text)
            OCR = Math.Sqrt(OCR)
            _layers(r).EurRatio = OCR
            Dim Kur As Double = CDbl(BaseValueBox.Text)
            ErTextBox.Text = OCR
        Catch ex As Exception
            ' Unlike the other Eur handlers, a failed parse here is reported and focus returns to
            ' the OCR box.
            MsgBox("Invalid value", MsgBoxStyle.OkOnly, "Message")
            OcrTextBox.Focus()
        End Try
    End Sub

    Private Sub Eur3XEloadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Eur3XEloadMenuItem.Click
        Try
            Dim r As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' The Tag value is stored as the EurRatio unchanged, without scaling by E.
            Dim Eur As Double = CDbl(sender.Tag)
            _layers(r).EurRatio = Eur
            Dim Kur As Double = CDbl(BaseValueBox.Text)

            ErTextBox.Text = Eur
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_EUR_Click(sender As Object, e As EventArgs) Handles EurButton.Click
        CurrencyMenu.Left = EurButton.Left + EurButton.Width
        CurrencyMenu.Top = EurButton.Top
        ' Left and Top are set first, then Show positions the menu from EurSection plus the
        ' button's right edge and fixed offsets.
        CurrencyMenu.Show(Me, EurSection.Left + EurButton.Left + EurButton.Width + BinaryResources.GetInt(377), EurSection.Top + EurButton.Top + BinaryResources.GetInt(284))
    End Sub

    Private Sub BTN_KUR_Click(sender As Object, e As EventArgs) Handles KurButton.Click
        CurrencyMenu.Left = KurButton.Left + KurButton.Width
        CurrencyMenu.Top = KurButton.Top
        ' This shares CurrencyMenu with the Eur button, so both buttons open the same items. Here
        ' only the button's own coordinates and a different vertical offset are used, with no
        ' section added.
        CurrencyMenu.Show(Me, KurButton.Left + KurButton.Width + BinaryResources.GetInt(377), KurButton.Top + BinaryResources.GetInt(41))
    End Sub

    Private Sub BTN_ATM_Click(sender As Object, e As EventArgs) Handles AtmButton.Click
        AtmMenu.Show(Me, BinaryResources.GetInt(76) + AtmButton.Left + AtmButton.Width + BinaryResources.GetInt(1087), AtmSection.Top + AtmButton.Top + BinaryResources.GetInt(1519))
    End Sub

    Private Sub AtmToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AtmMenuItem.Click
        Dim Pa As Double
        Try
            Dim r As Integer
            ' Pa is chosen by unit system. The first case uses one stored constant and the next
            ' case a second constant. Higher systems take the second constant scaled by the ratio
            ' of MaterialTable section moduli, rounded to BinaryResources.GetInt(2) decimals. A
            ' unit system matching no case leaves Pa at its default of zero, which is then stored.
            Select Case CountryLookup.GeneralInfo().UnitSystem
                Case Is = BinaryResources.GetInt(0)
                    Pa = BinaryResources.GetDouble(11)
                Case BinaryResources.GetInt(3)
                    Pa = BinaryResources.GetDouble(323)
                Case Is > BinaryResources.GetInt(3)
                    ' The second table index is UnitSystem minus BinaryResources.GetInt(0), which
                    ' pairs each unit system with its MaterialTable entry.
                    Pa = BinaryResources.GetDouble(323) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                    Pa = Math.Round(Pa, BinaryResources.GetInt(2))
            End Select
            'Selected Layer ***********
            r = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            _layers(r).Pa = Pa
            AtmValueBox.Text = Pa
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SandStandardOttawaX20GwToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StandardMenuItem1.Click, StandardMenuItem2.Click, StandardMenuItem3.Click, StandardMenuItem4.Click, StandardMenuItem5.Click, StandardMenuItem6.Click, StandardMenuItem7.Click, StandardMenuItem8.Click, StandardMenuItem9.Click, StandardMenuItem10.Click, StandardMenuItem11.Click, StandardMenuItem12.Click
        Try
            ' All twelve standard items share this handler, and each item's Tag holds a factor.
            Dim g As Double = CDbl(sender.Tag)
            'Selected Layer ***********
            Dim r As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' Total unit weight is the factor times the water height of the first design section,
            ' rounded to BinaryResources.GetInt(3) decimals.
            Dim Gt = CountryLookup.DesignSections(0).Water().Height * g
            Gt = Math.Round(Gt, BinaryResources.GetInt(3))
            _layers(r).UnitWeightTotal = Gt
            ' Dry unit weight is capped at the new total: a larger dry weight is lowered to it,
            ' and a smaller one is kept.
            _layers(r).UnitWeightDry = Math.Min(Gt, _layers(r).UnitWeightDry)
            GtTextBox.Text = _layers(r).UnitWeightTotal
            GdTextBox.Text = _layers(r).UnitWeightDry
        Catch ex As Exception
        End Try
    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles mtq.Click
        Dim p1, p2 As Integer
        'determine location
        p1 = MainTabs.Location.X + sender.Parent.Left + BinaryResources.GetInt(3) + sender.Left
        ' The position adds the tab control, the button's parent and the button itself (all read
        ' late-bound from sender) plus fixed offsets, with ButtonSectionA supplying the vertical
        ' base.
        p2 = MainTabs.Location.Y + ButtonSectionA.Location.Y + sender.Parent.Top + BinaryResources.GetInt(69)
        SecondaryContextMenu.Show(Me, p1, p2)
    End Sub

    Private Sub BTN_c_Estimate_Click(sender As Object, e As EventArgs) Handles CEstimateButton.Click
        Dim p1, p2 As Integer
        'determine location
        p1 = MainTabs.Location.X + sender.Parent.Left + BinaryResources.GetInt(3) + sender.Left
        ' This uses the same sum as the secondary menu but with EstimateSection as the vertical
        ' base. A failing Show is ignored.
        p2 = MainTabs.Location.Y + EstimateSection.Location.Y + sender.Parent.Top + BinaryResources.GetInt(69)
        Try
            EstimateMenu.Show(Me, p1, p2)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub MNU_SetC_Zero_Click(sender As Object, e As EventArgs) Handles ZeroSetMenuItem.Click
        Dim r As Integer = BinaryResources.GetInt(0)
        Try
            r = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' Cohesion takes the stored constant BinaryResources.GetDouble(8), and CTextBox is
            ' refreshed from the layer.
            _layers(r).Cohesion = BinaryResources.GetDouble(8)
            CTextBox.Text = _layers(r).Cohesion
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CorrelationValuePicker1_Click_1(sender As Object, e As EventArgs)
        MessageBox.Show("LAlhallai")
    End Sub
    Private Sub CHK_UseParatieResistance_CheckedChanged(sender As Object, e As EventArgs) Handles moe.CheckedChanged

    End Sub

    Private Sub BNT_Copy_Click(sender As Object, e As EventArgs) Handles CopyButton.Click
        ' Only the index is remembered, not a copy. Edits made to the source layer before pasting
        ' are therefore part of what gets pasted.
        _copiedIndex = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
    End Sub

    Private Sub BNT_Paste_Click(sender As Object, e As EventArgs) Handles PasteButton.Click
        Dim i As Integer
        Dim msgtt As String
        Try
            i = LayerListBox.Items.Count()
            Dim r As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' Paste needs a copied index from BinaryResources.GetInt(0) up to the list count; a
            ' source outside that range does nothing.
            If _copiedIndex >= BinaryResources.GetInt(0) = True And _copiedIndex <= i = True Then
                msgtt = msgtt + My.Resources.str_msg_soil_copysp1
                msgtt = msgtt + My.Resources.str_msg_soil_copysp2 + _layers(_copiedIndex).Name + My.Resources.str_msg_soil_copysp3
                msgtt = msgtt + My.Resources.str_msg_soil_copysp4
                ' Only Yes copies; No and Cancel leave the target layer as it was. The prompt
                ' names the source layer.
                If MsgBox(msgtt, MsgBoxStyle.YesNoCancel, Title:=My.Resources.str_msg_soil_copyacp) = MsgBoxResult.Yes Then
                    msgtt = _layers(r).Name
                    ' The target slot takes the result of Clone(True) on the source and then gets
                    ' its own name back, so the parameters move but the name stays.
                    ' TransferSoiltoPanel then reloads the controls for that slot.
                    _layers(r) = _layers(_copiedIndex).Clone(True)
                    _layers(r).Name = msgtt
                    TransferSoiltoPanel(r)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


End Class
